' Wraps a single SqlConnection from System.Data.SqlClient. ConnectionSetting must run first to
' create the connection and set its string. After that, Query and ExeCommand each open the
' connection, run one statement and close it again, reporting success as a Boolean and swallowing
' every exception.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Public Class CSQLInterface
    Private m_SqlConn As SqlConnection = Nothing
    Private m_DTable As New DataTable
    Private m_BaseName As String = ""

    ''' <summary>
    ''' Calling this again closes the existing connection before its string is replaced. Nothing is
    ''' validated here, so the method returns True; for example, host h and database d give
    ''' "server=h;database=d;uid=...;pwd=...".
    ''' </summary>
    Public Function ConnectionSetting(ByVal strHostIp As String, ByVal DataBaseName As String, ByVal user As String, ByVal password As String) As Boolean
        If m_SqlConn Is Nothing Then
            m_SqlConn = New SqlConnection
        Else
            m_SqlConn.Close()
        End If
        Dim connstr As String = "server=" + strHostIp + ";database=" + DataBaseName + ";uid=" + user + ";pwd=" + password
        m_SqlConn.ConnectionString = connstr
        m_BaseName = DataBaseName

        Return True
    End Function

    Public Function Query(ByVal strQuery As String, ByRef r_Table As DataTable) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim Cmd As SqlDataAdapter

            ' If ConnectionSetting has not run, m_SqlConn is Nothing; the resulting exception is
            ' caught and False is returned.
            m_SqlConn.Open()
            Cmd = New SqlDataAdapter(strQuery, m_SqlConn)
            Cmd.Fill(r_Table)
            bRet = True
        Catch ex As Exception

        End Try
        ' The close sits in its own Try, so it runs whether filling succeeded or failed.
        Try
            m_SqlConn.Close()
        Catch ex As Exception

        End Try

        Return bRet
    End Function

    Public Function ExeCommand(ByVal strExe As String) As Boolean
        Dim bRet As Boolean = False
        Dim Cmd As SqlCommand
        Try
            Dim Ret As Integer

            m_SqlConn.Open()
            Cmd = New SqlCommand(strExe, m_SqlConn)
            Ret = Cmd.ExecuteNonQuery()
            ' Only a statement that affects at least one row counts as success, so an UPDATE or
            ' DELETE matching no rows returns False.
            If Ret > 0 Then
                bRet = True
            End If
        Catch ex As Exception

        End Try
        Try
            m_SqlConn.Close()
        Catch ex As Exception

        End Try

        Return bRet
    End Function

End Class
