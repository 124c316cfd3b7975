' Keeps supplier records in 供应商信息表. AddItem takes parallel arrays of column names and values.
' CheckSupplierID and DeleteItem key on 供应商ID, and QueryAll_IDAndName returns just the ID and 中文名称
' columns. Each method checks the shared AccessRight mask, READ for lookups and READ_WRITE for
' changes, then runs its statement with COL_RIGHTS.供应商管理 and maps the result to SUCCESS or ACCESS.
Imports MySql.Data.MySqlClient

Public Class CSupplier
    Private m_SQL As New CSQLInterface

    ''' <summary>
    ''' Order matches m_COLS_NAME; max is 38, the number of names.
    ''' </summary>
    Public Enum COLS As Integer
        序号 = 0
        供应商ID
        中文名称
        英文名称
        供应商工厂全称
        供应商网址
        供应商地址
        公司资本类型
        公司主营产品
        公司现有人数
        公司电话1
        公司电话2
        公司电话3
        公司电话4
        公司传真
        主要业务联系人
        主要业务联系人职务
        主要业务联系人公司工作年限
        主要业务联系人联系电话
        主要业务联系人分机
        主要业务联系人手机
        主要业务联系人邮箱
        主要品质负责人
        主要品质负责人职务
        主要品质负责人公司工作年限
        主要品质负责人联系电话
        主要品质负责人分机
        主要品质负责人手机
        主要品质负责人邮箱
        对公账号
        对公账号开户行
        对公账号户名
        对公账号帐号
        对私帐号
        对私帐号开户行
        对私帐号户名
        对私帐号帐号
        年审情况
        max
    End Enum


    Public Shared cst_TABLE_NAME As String = "供应商信息表"
    Public Shared m_COLS_NAME As String() = {"序号", "供应商ID", "中文名称", "英文名称", "供应商工厂全称", "供应商网址", "供应商地址", "公司资本类型", "公司主营产品", "公司现有人数", "公司电话1", "公司电话2", "公司电话3", "公司电话4", "公司传真", "主要业务联系人", "主要业务联系人职务", "主要业务联系人公司工作年限", "主要业务联系人联系电话", "主要业务联系人分机", "主要业务联系人手机", "主要业务联系人邮箱", "主要品质负责人", "主要品质负责人职务", "主要品质负责人公司工作年限", "主要品质负责人联系电话", "主要品质负责人分机", "主要品质负责人手机", "主要品质负责人邮箱", "对公账号", "对公账号开户行", "对公账号户名", "对公账号帐号", "对私帐号", "对私帐号开户行", "对私帐号户名", "对私帐号帐号", "年审情况"}
    Public Shared AccessRight As Integer = 0

    ''' <summary>
    ''' Both loops start at index 1, so element 0 of each array is ignored, matching the 序号 slot of
    ''' m_COLS_NAME. Name i is paired with value i, so Value needs at least as many elements as
    ''' SectionName. For example, passing m_COLS_NAME gives 37 columns, and Value(1) goes to 供应商ID.
    ''' </summary>
    Public Function AddItem(ByRef SectionName() As String, ByRef Value() As String) As ERROR_CODE
        Dim Ret As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "INSERT INTO `" & cst_TABLE_NAME & "` ("
            Dim bFirstCol As Boolean = True
            For n = 1 To SectionName.Length - 1
                If bFirstCol Then
                    bFirstCol = False
                Else
                    Query = Query + ","
                End If
                Query = Query + "`" + SectionName(n) + "`"
            Next
            Query = Query + ") VALUES ("
            ' Reset so that the VALUES list also starts without a comma.
            bFirstCol = True
            For n = 1 To SectionName.Length - 1
                If bFirstCol Then
                    bFirstCol = False
                Else
                    Query = Query + ","
                End If
                Query = Query + "'" & MySqlHelper.EscapeString(If(Value(n), "")) & "'"
            Next

            Query = Query + ")"

            If SQL_ExeCommand(COL_RIGHTS.供应商管理, Query) Then
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Selects two named columns, so the result has 供应商ID first and 中文名称 second.
    ''' </summary>
    Public Function QueryAll_IDAndName(ByRef rTable As DataTable) As ERROR_CODE
        Dim Ret As ERROR_CODE

        If (AccessRight And RIGHTS.READ) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "SELECT 供应商ID,中文名称 FROM " & cst_TABLE_NAME
            If SQL_Query(COL_RIGHTS.供应商管理, Query, rTable) Then
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If

        Return Ret
    End Function
    ''' <summary>
    ''' Uses the same existence pattern as the part-number check but has no COLLATE clause, so the
    ''' comparison follows the column's own collation. isExist is written only when the query
    ''' succeeds.
    ''' </summary>
    Public Function CheckSupplierID(ByVal 供应商ID As String, ByRef isExist As Boolean) As ERROR_CODE
        Dim Ret As ERROR_CODE
        If (AccessRight And RIGHTS.READ) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String
            Dim tables As New DataTable

            Query = "SELECT `" + m_COLS_NAME(COLS.供应商ID) + "` FROM `" + cst_TABLE_NAME + "` WHERE "
            Query = Query + "`" + m_COLS_NAME(COLS.供应商ID) + "`='" + MySqlHelper.EscapeString(If(供应商ID, "")) + "'"
            If SQL_Query(COL_RIGHTS.供应商管理, Query, tables) Then
                isExist = False
                If tables.Rows.Count > 0 Then
                    isExist = True
                End If
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If
        Return Ret
    End Function


    ''' <summary>
    ''' The DELETE removes every row carrying that 供应商ID, not just the first; the ByRef argument is
    ''' not modified.
    ''' </summary>
    Public Function DeleteItem(ByRef 供应商ID As String) As ERROR_CODE
        Dim Ret As ERROR_CODE
        Dim Query As String
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Query = "DELETE FROM `" & cst_TABLE_NAME & "` WHERE "

            Query = Query + "`" + m_COLS_NAME(COLS.供应商ID) + "`= '" + MySqlHelper.EscapeString(If(供应商ID, "")) + "'"
            If SQL_ExeCommand(COL_RIGHTS.供应商管理, Query) Then
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If
        Return Ret
    End Function
End Class
