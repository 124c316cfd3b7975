' Reads one department record by its ID from DepartmentManageTable and returns the head's ID,
' address and contact through ByRef parameters. The single private QueryItem requires bit value 1
' of the shared AccessRight, which starts at 0, and queries with the 部门管理 column right.
Imports OBVANIA.mdl_Defs
Imports OBVANIA.mdl_SQLAccessManage
Imports MySql.Data.MySqlClient

''' <summary>
''' 部门管理表相关的数据库操作
''' </summary>
''' <remarks></remarks>
Public Class CDepartmentManage

    Private m_SQL As New CSQLInterface()
    Private Const cst_TABLE_NAME As String = "DepartmentManageTable"
    Private m_COLS_NAME() As String = {"部门ID", "负责人ID", "部门地址", "联系方式"}

    ''' <summary>
    ''' 部门管理表权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared AccessRight As Int32 = 0
    ''' <summary>
    ''' 部门管理表的列定义
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum COLS
        部门ID = 0
        负责人ID
        部门地址
        联系方式
    End Enum

    ''' <summary>
    ''' 查询一件部门信息
    ''' </summary>
    ''' <param name="departID">部门ID</param>
    ''' <param name="HeaderID">负责人ID</param>
    ''' <param name="departAddress">部门地址</param>
    ''' <param name="departLink">联系方式</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function QueryItem(ByVal departID As String, ByRef HeaderID As Int32, ByRef departAddress As String, ByRef departLink As String) As ERROR_CODE

        If (Not ((AccessRight And 1) <> 0)) Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim cmd As String = "SELECT * FROM DepartmentManageTable WHERE "

        ' The department ID is escaped and single-quoted; a Nothing ID is searched as an empty
        ' string.
        cmd += m_COLS_NAME(COLS.部门ID) + "='" + MySqlHelper.EscapeString(If(departID, "")) + "'"

        Dim result As New DataTable

        If (SQL_Query(COL_RIGHTS.部门管理, cmd, result)) Then
            ' Values are taken by positions 1 to 3 of the first row, relying on SELECT * returning
            ' columns in COLS order. Column 1 is converted implicitly to Int32 for HeaderID.
            HeaderID = result.Rows(0).Item(1)
            departAddress = result.Rows(0).Item(2)
            departLink = result.Rows(0).Item(3)

            Return ERROR_CODE.SUCCESS
        End If

        Return ERROR_CODE.ACCESS
    End Function

End Class
