' Reads one company record by its ID from CompanyManageTable and returns the name, registration
' date and address through ByRef parameters. QueryItem is private and is the only method. It
' requires bit value 1 of the shared AccessRight, which starts at 0, and queries with the 公司管理
' column right.
Imports OBVANIA.mdl_Defs
Imports OBVANIA.mdl_SQLAccessManage
Imports MySql.Data.MySqlClient

''' <summary>
''' 公司管理表相关的数据库操作
''' </summary>
''' <remarks></remarks>
Public Class CCompanyManage

    Private m_SQL As New CSQLInterface()
    Private Const cst_TABLE_NAME As String = "CompanyManageTable"
    Private m_COLS_NAME() As String = {"公司ID", "公司名称", "注册日期", "公司地址"}


    ''' <summary>
    ''' 公司管理表权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared AccessRight As Int32 = 0
    ''' <summary>
    ''' 公司管理表的列定义
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum COLS
        公司ID = 0
        公司名称
        注册日期
        公司地址
    End Enum

    ''' <summary>
    ''' 查询一件公司信息
    ''' </summary>
    ''' <param name="CopID">公司ID</param>
    ''' <param name="CopName">公司名称</param>
    ''' <param name="CopDate">注册日期</param>
    ''' <param name="CopAddress">公司地址</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function QueryItem(ByVal CopID As String, ByRef CopName As String, ByRef CopDate As String, ByRef CopAddress As String) As ERROR_CODE

        If (Not ((AccessRight And 1) <> 0)) Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim cmd As String = "SELECT * FROM CompanyManageTable WHERE "

        ' The ID is escaped and single-quoted; a Nothing ID is searched as an empty string.
        cmd += m_COLS_NAME(COLS.公司ID) + "='" + MySqlHelper.EscapeString(If(CopID, "")) + "'"

        Dim result As New DataTable

        If (SQL_Query(COL_RIGHTS.公司管理, cmd, result)) Then
            ' Values are taken by positions 1 to 3 of the first row, relying on SELECT * returning
            ' the table's columns in the same order as COLS.
            CopName = result.Rows(0).Item(1)
            CopDate = result.Rows(0).Item(2)
            CopAddress = result.Rows(0).Item(3)

            Return ERROR_CODE.SUCCESS
        End If

        Return ERROR_CODE.ACCESS
    End Function

End Class
