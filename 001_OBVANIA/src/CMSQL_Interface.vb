' Thin wrapper over one MySqlConnection, which ConnectionSetting must create before any other
' call. Query, ExeCommand, ExeCommandWithParamters and DataReader each open the connection, run
' one statement and close it again. Each returns success as a Boolean and catches exceptions
' internally. Query also stores its adapter in m_SqlAdapter, and Update reuses that adapter to
' build INSERT, UPDATE and DELETE commands. Update therefore depends on an earlier Query against
' one table whose selection includes a key.
Imports MySql.Data.MySqlClient

Public Class CMSQL_Interface
    Private m_SqlConn As MySqlConnection = Nothing
    Private m_SqlAdapter As MySqlDataAdapter
    Private m_DTable As New DataTable
    Private m_BaseName As String = ""

    Public Sub New()

    End Sub

    Public Function ConnectionSetting(ByVal strHostIp As String, ByVal DataBaseName As String, ByVal user As String, ByVal password As String) As Boolean
        ' Reuse closes the existing connection before its string is replaced; the port is fixed at
        ' 3307 and SSL is off.
        If m_SqlConn Is Nothing Then
            m_SqlConn = New MySqlConnection
        Else
            m_SqlConn.Close()
        End If

        Dim strConnection As String = "server=" & strHostIp & ";database=" & DataBaseName & ";uid=" & user & ";pwd=" & password & ";SslMode=none;CharSet=utf8mb4;PORT=3307"
        m_SqlConn.ConnectionString = strConnection
        m_BaseName = DataBaseName
        ' The connection is not opened here, so bad settings only appear later as a False result
        ' from a call.
        Return True
    End Function

    Public Function Query(ByVal strQuery As String, ByRef r_Table As DataTable) As Boolean
        Dim bSuccess As Boolean = False

        Try
            m_SqlConn.Open()
            m_SqlAdapter = New MySqlDataAdapter(strQuery, m_SqlConn)
            ' Clear removes rows but keeps existing columns; Fill adds any columns the new query
            ' brings.
            r_Table.Clear()
            m_SqlAdapter.Fill(r_Table)
            bSuccess = True
        Catch ex As Exception
            Dim errInfo As String = ex.Message
        End Try
        Try
            ' Closed in its own Try, so a failure to close cannot change the result.
            m_SqlConn.Close()
        Catch ex As Exception

        End Try
        Return bSuccess
    End Function

    Public Function Update(ByRef upTable As DataTable) As Boolean
        Dim bSuccess As Boolean = True
        ' The builder derives its commands from the SELECT of the last Query, which fixes the
        ' target table.
        Dim SqlCmdBuilder As MySqlCommandBuilder = New MySqlCommandBuilder(m_SqlAdapter)
        m_SqlAdapter.DeleteCommand = SqlCmdBuilder.GetDeleteCommand()
        m_SqlAdapter.UpdateCommand = SqlCmdBuilder.GetUpdateCommand()
        m_SqlAdapter.InsertCommand = SqlCmdBuilder.GetInsertCommand()
        Try
            ' The adapter opens and closes the connection itself when it is closed.
            m_SqlAdapter.Update(upTable)
        Catch ex As Exception
            bSuccess = False
        End Try
        SqlCmdBuilder.Dispose()
        Return bSuccess
    End Function

    Public Function ExeCommand(ByVal strExe As String) As Boolean
        Dim bSuccess As Boolean = False
        Dim SqlCmd As MySqlCommand = Nothing
        Try
            m_SqlConn.Open()
            SqlCmd = New MySqlCommand(strExe, m_SqlConn)
            SqlCmd.ExecuteNonQuery()
            bSuccess = True
        Catch ex As Exception
            Dim errInfo As String = ex.Message
        End Try
        Try
            ' SqlCmd is still Nothing if Open failed; the empty Catch absorbs that.
            SqlCmd.Dispose()
        Catch ex As Exception

        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception

        End Try
        Return bSuccess
    End Function
    Public Function ExeCommandWithParamters(ByVal strExe As String, ByRef ParamName() As String, ByRef ParamValue() As Object) As Boolean
        Dim bSuccess As Boolean = False
        Dim SqlCmd As MySqlCommand = Nothing
        Try
            m_SqlConn.Open()
            SqlCmd = New MySqlCommand(strExe, m_SqlConn)
            For i As Integer = 0 To ParamName.Length - 1
                ' Names and values are paired by index, so ParamValue needs at least as many items
                ' as ParamName.
                SqlCmd.Parameters.AddWithValue(ParamName(i), ParamValue(i))
            Next

            SqlCmd.ExecuteNonQuery()
            bSuccess = True
        Catch ex As Exception
        End Try
        Try
            SqlCmd.Dispose()
        Catch ex As Exception

        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception

        End Try
        Return bSuccess
    End Function

    Public Function DataReader(ByVal strSelect As String, ByRef valueTable() As Object) As Boolean
        Dim bSuccess As Boolean = False
        Dim SqlCmd As MySqlCommand = Nothing
        Try
            m_SqlConn.Open()
            SqlCmd = New MySqlCommand(strSelect, m_SqlConn)
            Dim MREADER As MySqlDataReader = SqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Only the first row is read; with no rows, reading Item throws and False is returned.
            MREADER.Read()
            ' valueTable is replaced by an array sized to the column count, e.g. three for a
            ' COUNT, MIN, MAX select.
            Dim vTable(0 To MREADER.FieldCount - 1) As Object
            For i As Integer = 0 To MREADER.FieldCount - 1
                vTable(i) = MREADER.Item(i)
            Next

            valueTable = vTable
            bSuccess = True
        Catch ex As Exception

        End Try
        Try
            SqlCmd.Dispose()
        Catch ex As Exception

        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception

        End Try
        Return bSuccess
    End Function
End Class
