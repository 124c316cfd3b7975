' Looks up one account-table row by account name and returns its password, employee ID and
' fourteen permission columns through ByRef parameters. Column positions come from the COLS enum
' and column names from m_COLS_NAME. Both list the same eighteen columns in the same order, so
' they must be edited together. The shared AccessRight flags are checked before any SQL is built.
Imports OBVANIA.mdl_Defs
Imports OBVANIA.mdl_SQLAccessManage
Imports MySql.Data.MySqlClient


''' <summary>
''' 帐号表相关的数据库操作
''' </summary>
''' <remarks></remarks>
Public Class CAccountManage

    Private m_SQL As New CSQLInterface()
    Private Const cst_TABLE_NAME As String = "帐号表"
    Public m_COLS_NAME() As String = {"序号", "帐号", "密码", "员工ID", "登录", "系统记录", "用户管理", "料号管理", "原料库存管理", "成品库存管理", "BOM管理", "供应商管理", "ECN管理", "公司管理", "部门管理", "仓库管理", "库位管理", "财务管理"}

    ''' <summary>
    ''' 帐号表的各列定义
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum COLS
        序号 = 0
        帐号 = 1
        密码 = 2
        员工ID = 3
        登录 = 4
        系统记录 = 5
        用户管理 = 6
        料号管理 = 7
        原料库存管理 = 8
        成品库存管理 = 9
        BOM管理 = 10
        供应商管理 = 11
        ECN管理 = 12
        公司管理 = 13
        部门管理 = 14
        仓库管理 = 15
        库位管理 = 16
        财务管理 = 17
        max = 18
    End Enum

    ''' <summary>
    ''' 账户权限的访问权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared AccessRight As Int32 = 0


    ''' <summary>
    ''' 查询帐号对应的密码相关信息
    ''' </summary>
    ''' <param name="AccountName">需要查询的帐号</param>
    ''' <param name="Password">帐号的密码</param>
    ''' <param name="EmployeeID">帐号对应的员工ID</param>
    ''' <param name="right">帐号的各权限值</param>
    ''' <returns>返回正确或错误码</returns>
    ''' <remarks></remarks>
    Public Function QueryItem(ByVal AccountName As String, ByRef Password As String, ByRef EmployeeID As Int32, ByRef right() As String) As ERROR_CODE

        ' Bit value 1 of AccessRight gates this lookup. Because AccessRight starts at 0, every
        ' call returns NORIGHT until some code sets that bit.
        If (Not ((AccessRight And 1) <> 0)) Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim cmd As String = "SELECT * FROM `" + cst_TABLE_NAME + "` WHERE "
        ' The name is escaped before it goes between single quotes, and a Nothing name is searched
        ' as an empty string.
        cmd += "`" + m_COLS_NAME(COLS.帐号) + "` ='" + MySqlHelper.EscapeString(If(AccountName, "")) + "'"

        Dim result As New DataTable

        If (SQL_Query(RIGHTS.WRITE, cmd, result)) Then
            Try

                If (result.Rows.Count > 0) Then

                    Password = result.Rows(0).Item(CInt(COLS.密码))
                    EmployeeID = result.Rows(0).Item(CInt(COLS.员工ID))

                    ' right is filled by position, not by name: right(k) receives column k + 4.
                    ' For example, right(0) is 登录 (column 4) and right(13) is 财务管理 (column 17), so
                    ' the caller's array needs at least fourteen elements.
                    right(0) = result.Rows(0).Item(COLS.登录)
                    right(1) = result.Rows(0).Item(COLS.系统记录)
                    right(2) = result.Rows(0).Item(COLS.用户管理)
                    right(3) = result.Rows(0).Item(COLS.料号管理)
                    right(4) = result.Rows(0).Item(COLS.原料库存管理)
                    right(5) = result.Rows(0).Item(COLS.成品库存管理)
                    right(6) = result.Rows(0).Item(COLS.BOM管理)
                    right(7) = result.Rows(0).Item(COLS.供应商管理)
                    right(8) = result.Rows(0).Item(COLS.ECN管理)
                    right(9) = result.Rows(0).Item(COLS.公司管理)
                    right(10) = result.Rows(0).Item(COLS.部门管理)
                    right(11) = result.Rows(0).Item(COLS.仓库管理)
                    right(12) = result.Rows(0).Item(COLS.库位管理)
                    right(13) = result.Rows(0).Item(COLS.财务管理)

                    Return ERROR_CODE.SUCCESS
                End If
            Catch ex As Exception
            End Try

        End If


        ' Reached when the query fails, when no row matches, or when a read above throws, for
        ' example on a NULL that cannot convert to the ByRef type, since the Catch swallows it.
        Return ERROR_CODE.ACCESS
    End Function

End Class
