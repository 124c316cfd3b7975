' Wraps one MySQL connection. ConnectionSetting only stores a connection string. Query,
' ExeCommand, ExeCommandWithParamters and DataReader each open the connection, run one statement
' and close it again, returning only a Boolean because they swallow their exceptions. Query keeps
' its data adapter in a field, and Update reuses that adapter to write a changed table back, so
' Update needs an earlier Query on the same instance. The module at the end escapes text that
' callers concatenate into quoted SQL literals.
Imports MySql.Data.MySqlClient
Imports System.Data
Public Class CMSQL_Interface
    ''' <summary>
    ''' Stays Nothing until ConnectionSetting runs. Before that, the Open calls in the Try blocks
    ''' throw, so those methods return False.
    ''' </summary>
    Private m_SqlConn As MySql.Data.MySqlClient.MySqlConnection = Nothing
    ''' <summary>
    ''' Set by each Query, so Update works against the SELECT text of the most recent Query.
    ''' </summary>
    Private m_SqlAdapter As MySql.Data.MySqlClient.MySqlDataAdapter
    Private m_DTable As DataTable = New DataTable
    Private m_BaseName As String = ""
    Public Sub New()

    End Sub

    Public Function ConnectionSetting(ByVal strHostIp As String, ByVal DataBaseName As String, ByVal user As String, ByVal password As String) As Boolean
        ' The connection object is reused. It is closed first because ADO.NET refuses a new
        ' ConnectionString on an open connection.
        If IsNothing(m_SqlConn) Then
            m_SqlConn = New MySql.Data.MySqlClient.MySqlConnection()
        Else
            m_SqlConn.Close()
        End If
        ' CharSet=utf8 lets the Chinese table and column names and values travel intact.
        Dim strConnection As String = "server=" + strHostIp + ";database=" + DataBaseName + ";uid=" + user + ";pwd=" + password + ";CharSet=utf8"
        m_SqlConn.ConnectionString = strConnection
        m_BaseName = DataBaseName
        ' Always True. A bad host or login only shows up when a later call fails to Open.
        Return True
    End Function

    Public Function Query(ByVal strQuery As String, ByRef r_Table As DataTable) As Boolean
        Dim Success As Boolean = False
        Try
            ' Opened explicitly, so Fill leaves it open; the separate Close block below is what
            ' releases it.
            m_SqlConn.Open()
            m_SqlAdapter = New MySqlDataAdapter(strQuery, m_SqlConn)
            ' Clear drops old rows but keeps the columns, so reusing one DataTable across calls
            ' does not pile up rows.
            r_Table.Clear()
            m_SqlAdapter.Fill(r_Table)
            Success = True
        Catch ex As Exception
            Dim msg As String = ex.Message
        End Try
        ' Runs after both success and failure, and an error while closing does not change the
        ' result.
        Try
            m_SqlConn.Close()
        Catch ex As Exception
        End Try
        Return Success
    End Function

    Public Function Update(ByRef upTable As DataTable) As Boolean
        Dim Success As Boolean = True
        ' The builder derives DELETE, UPDATE and INSERT from the adapter's SELECT. That needs a
        ' primary or unique key in the selected columns.
        Dim cb As New MySql.Data.MySqlClient.MySqlCommandBuilder(m_SqlAdapter)
        m_SqlAdapter.DeleteCommand = cb.GetDeleteCommand
        m_SqlAdapter.UpdateCommand = cb.GetUpdateCommand
        m_SqlAdapter.InsertCommand = cb.GetInsertCommand

        Try
            m_SqlAdapter.Update(upTable)
        Catch ex As Exception
            Success = False
        End Try
        cb.Dispose()
        Return Success
    End Function

    ''' <summary>
    ''' Success means the statement ran, even if it affected zero rows.
    ''' </summary>
    Public Function ExeCommand(ByVal strExe As String) As Boolean
        Dim Success As Boolean = False
        Dim cm As MySql.Data.MySqlClient.MySqlCommand = Nothing
        Try
            m_SqlConn.Open()
            cm = New MySql.Data.MySqlClient.MySqlCommand(strExe, m_SqlConn)
            cm.ExecuteNonQuery()
            Success = True
        Catch ex As Exception
            Dim msg As String = ex.Message
        End Try
        ' cm is still Nothing if Open failed; the resulting exception is absorbed here.
        Try
            cm.Dispose()
        Catch ex As Exception

        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception

        End Try
        Return Success
    End Function

    Public Function ExeCommandWithParamters(ByVal strExe As String, ByRef ParamName() As String, ByRef ParamValue() As Object) As Boolean
        Dim Success As Boolean = False
        Dim cm As MySql.Data.MySqlClient.MySqlCommand = Nothing
        Try
            m_SqlConn.Open()
            cm = New MySql.Data.MySqlClient.MySqlCommand(strExe, m_SqlConn)
            ' Names and values pair by index, as in {"@pic"} with {bytes}. A shorter ParamValue
            ' throws before execution and gives False.
            For i As Integer = 0 To ParamName.Length - 1
                cm.Parameters.AddWithValue(ParamName(i), ParamValue(i))
            Next
            cm.ExecuteNonQuery()
            Success = True
        Catch ex As Exception

        End Try

        Try
            cm.Dispose()
        Catch ex As Exception

        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception

        End Try

        Return Success
    End Function

    Public Function DataReader(ByVal strSelect As String, ByRef valueTable() As Object) As Boolean
        Dim Success As Boolean = False
        Dim cm As MySql.Data.MySqlClient.MySqlCommand = Nothing
        Try
            m_SqlConn.Open()
            cm = New MySql.Data.MySqlClient.MySqlCommand(strSelect, m_SqlConn)
            ' CloseConnection ties the connection to the reader, but the explicit Close below
            ' still runs.
            Dim reader As MySql.Data.MySqlClient.MySqlDataReader = cm.ExecuteReader(CommandBehavior.CloseConnection)
            ' Only the first row is used. With no row, reading a field fails, the method returns
            ' False and valueTable keeps its old contents.
            reader.Read()
            ' Replaces the caller's array with one entry per selected column, in SELECT order.
            Dim values(reader.FieldCount - 1) As Object
            For i As Integer = 0 To reader.FieldCount - 1
                values(i) = reader.Item(i)
            Next
            valueTable = values
            Success = True
        Catch ex As Exception

        End Try
        Try
            cm.Dispose()
        Catch ex As Exception

        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception

        End Try
        Return Success
    End Function

End Class

Friend Module mdl_SqlText
    ' Escapes a value for use inside a quoted MySQL string literal
    Friend Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        ' Backslashes are doubled, then quotes. For example, a\'b becomes a\\''b, which MySQL
        ' reads back as a\'b inside '...'. Nothing becomes an empty string.
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function
End Module
