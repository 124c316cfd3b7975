' Wraps one SQL Server connection. ConnectionSetting stores the string, and Query and ExeCommand
' each open the connection, run one statement and close it again. Both write any exception to
' Trace and return False instead of throwing.
Imports System.Data.SqlClient
Imports System.Data
Public Class CSQLInterface
    Private m_SqlConn As SqlConnection = Nothing
    Private m_DTable As DataTable = New DataTable
    Private m_BaseName As String = ""

    Public Sub New()

    End Sub

    Public Function ConnectionSetting(ByVal strHostIp As String, ByVal DataBaseName As String, ByVal user As String, ByVal password As String) As Boolean
        If m_SqlConn Is Nothing Then
            m_SqlConn = New SqlConnection()
        Else
            m_SqlConn.Close()
        End If

        ' Values are joined as given, with no character-set setting.
        m_SqlConn.ConnectionString = "server=" + strHostIp + ";database=" + DataBaseName + ";uid=" + user + ";pwd=" + password
        m_BaseName = DataBaseName
        Return True
    End Function

    Public Function Query(ByVal strQuery As String, ByRef r_Table As DataTable) As Boolean
        Dim Success As Boolean = False
        Dim sdAdapter As SqlDataAdapter
        Try
            m_SqlConn.Open()
            sdAdapter = New SqlDataAdapter(strQuery, m_SqlConn)
            ' Fill adds rows to whatever r_Table already holds, because nothing clears it first.
            sdAdapter.Fill(r_Table)
            Success = True
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("Query failed: " + ex.ToString())
        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception
        End Try
        Return Success
    End Function

    Public Function ExeCommand(ByVal strExe As String) As Boolean
        Dim Success As Boolean = False
        Try
            m_SqlConn.Open()
            Dim sC As SqlCommand = New SqlCommand(strExe, m_SqlConn)
            ' Only a positive affected-row count counts as success. A statement touching no rows,
            ' or one for which ExecuteNonQuery returns -1, gives False.
            If sC.ExecuteNonQuery > 0 Then
                Success = True
            End If
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("ExeCommand failed: " + ex.ToString())
        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception
        End Try
        Return Success
    End Function

End Class
