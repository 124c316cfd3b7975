' Writes audit rows into a MySQL log table and counts them. AddItem builds its column list from
' m_COLS_NAME, skipping index 0 (序号), which gets no value from the insert. The current date and
' time are inlined as formatted text, and the other five values go through
' mdl_SQLAccessManage.m_SQL as named parameters. GetLogCounts reads a single COUNT value.
Imports MySql.Data

Public Class CLogManage
    Public Const cst_TABLE_NAME As String = "系统记录表"
    Public Enum COLS
        序号 = 0
        日期
        时间
        操作对象
        操作内容
        帐号
        PC名称
        IP地址
    End Enum
    ''' <summary>
    ''' Column names come from the enum member names, so the enum order must match the order of
    ''' values in the INSERT.
    ''' </summary>
    Public Shared m_COLS_NAME() As String = {COLS.序号.ToString, COLS.日期.ToString, COLS.时间.ToString, COLS.操作对象.ToString, COLS.操作内容.ToString, COLS.帐号.ToString, COLS.PC名称.ToString, COLS.IP地址.ToString}
    Public Shared AccessRight As Integer = 0
    Public Function AddItem(ByVal 操作对象 As String, ByVal 操作内容 As String, ByVal 帐号 As String) As mdl_Defs.ERROR_CODE
        Dim newTime As DateTime = Now
        Dim PC_NAME As String = My.Computer.Name
        Dim IP_ADDRESS As String = GetLocalIPAddress()

        Dim strCmd As String = "INSERT INTO `" & cst_TABLE_NAME & "`("
        For iCol As Integer = 1 To m_COLS_NAME.Length - 1
            ' E.g. iCol 1 writes `日期` and every later column is preceded by a comma.
            If iCol > 1 Then strCmd &= ","
            strCmd &= "`" & m_COLS_NAME(iCol) & "`"
        Next
        strCmd &= ") VALUES ("
        strCmd &= "'" & newTime.ToString("yyyy-MM-dd") & "'"
        strCmd &= ",'" & newTime.ToString("HH:mm:ss") & "'"
        strCmd &= ",@obj"
        strCmd &= ",@content"
        strCmd &= ",@account"
        strCmd &= ",@pcname"
        strCmd &= ",@ip"
        strCmd &= ")"

        Dim ParamNames() As String = {"@obj", "@content", "@account", "@pcname", "@ip"}
        ' Null arguments are stored as empty strings; the order must match ParamNames.
        Dim ParamValues() As Object = {If(操作对象, ""), If(操作内容, ""), If(帐号, ""), If(PC_NAME, ""), If(IP_ADDRESS, "")}
        If mdl_SQLAccessManage.m_SQL.ExeCommandWithParamters(strCmd, ParamNames, ParamValues) Then
            Return mdl_Defs.ERROR_CODE.SUCCESS
        End If
        Return mdl_Defs.ERROR_CODE.ACCESS
    End Function
    Public Function GetLogCounts(ByRef Count As Long) As Boolean
        Dim strCmd As String = "SELECT COUNT(" & m_COLS_NAME(COLS.序号) & ") " & "FROM " & cst_TABLE_NAME
        Dim Tbl As New DataTable
        If mdl_SQLAccessManage.m_SQL.Query(strCmd, Tbl) Then
            Try
                ' Any failure to read or convert the single cell returns False.
                Count = CLng(Tbl.Rows(0)(0))
                Return True
            Catch ex As Exception

            End Try
        End If
        Return False
    End Function
End Class
