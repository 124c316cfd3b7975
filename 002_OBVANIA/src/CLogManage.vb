' Appends entries to the system log table and counts its rows. AddItem stamps each entry with the
' current date, time, computer name and local IP address. It writes through m_SQL, passing the
' object and content as command parameters. Neither method checks AccessRight.
Imports OBVANIA.mdl_Defs
Imports OBVANIA.mdl_SQLAccessManage
Imports MySql.Data.MySqlClient

''' <summary>
''' 系统记录表相关的数据库操作
''' </summary>
''' <remarks></remarks>
Public Class CLogManage

    Public Const cst_TABLE_NAME As String = "系统记录表"

    ''' <summary>
    ''' 系统记录表的列定义
    ''' </summary>
    ''' <remarks></remarks>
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

    Public Shared m_COLS_NAME() As String = {"序号", "日期", "时间", "操作对象", "操作内容", "帐号", "PC名称", "IP地址"}

    ''' <summary>
    ''' 系统记录表权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared AccessRight As Int32 = 0

    ''' <summary>
    ''' 添加一个新的系统记录
    ''' </summary>
    ''' <param name="操作对象"></param>
    ''' <param name="操作内容"></param>
    ''' <param name="帐号"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddItem(ByVal 操作对象 As String, ByVal 操作内容 As String, ByVal 帐号 As String) As ERROR_CODE

        Dim nowTime As Date = Now
        Dim PC名称 As String = My.Computer.Name
        Dim IP地址 As String = GetLocalIPAddress()

        Dim cmd As String = "INSERT INTO `" + cst_TABLE_NAME + "`("
        ' Starting at 1 leaves 序号 out, so no value is sent for it. The seven remaining columns
        ' line up in order with the seven values appended below.
        For i As Int32 = 1 To m_COLS_NAME.Length - 1
            If i > 1 Then
                cmd += ","
            End If
            cmd += "`" + m_COLS_NAME(i) + "`"
        Next

        cmd += ") VALUES ("

        ' Date and time are stored as text in the current culture's short formats, so their form
        ' depends on the machine's regional settings.
        cmd += "'" + nowTime.ToShortDateString + "'"
        cmd += ",'" + nowTime.ToShortTimeString + "'"
        cmd += ", " + "@objName"
        cmd += ", " + "@objContent"
        cmd += ",'" + MySqlHelper.EscapeString(If(帐号, "")) + "'"
        cmd += ",'" + MySqlHelper.EscapeString(If(PC名称, "")) + "'"
        cmd += ",'" + MySqlHelper.EscapeString(If(IP地址, "")) + "'"

        cmd += ")"

        ' These names must match the placeholders written into cmd above. Object and content are
        ' bound as values rather than escaped.
        Dim COL_NAME() As String = {"@objName", "@objContent"}
        Dim COL_VALUE() As Object = {操作对象, 操作内容}

        If (m_SQL.ExeCommandWithParamters(cmd, COL_NAME, COL_VALUE)) Then
            Return ERROR_CODE.SUCCESS
        End If

        Return ERROR_CODE.ACCESS

    End Function

    ''' <summary>
    ''' 获取系统记录表的总记录数
    ''' </summary>
    ''' <param name="Count">总记录数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLogCounts(ByRef Count As Int64) As Boolean

        Dim cmd As String = "SELECT COUNT(" + m_COLS_NAME(COLS.序号) + ") FROM " + cst_TABLE_NAME

        Dim result As New DataTable

        If (m_SQL.Query(cmd, result)) Then

            Try
                ' Any conversion or access error here is swallowed, and the method returns False.
                Count = result.Rows(0).Item(0)

                Return True
            Catch ex As Exception

            End Try

        End If

        Return False

    End Function

End Class
