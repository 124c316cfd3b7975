' Keeps supplier records in the fixed table named by cst_TABLE_NAME, with COLS giving each
' column's index into m_COLS_NAME. AddItem inserts a row from caller-supplied column and value
' arrays, CheckSupplierID and DeleteItem look up or remove rows by 供应商ID, and QueryAll_IDAndName
' reads only the ID and Chinese name columns. Each method first tests the shared AccessRight mask
' and returns NORIGHT when the needed RIGHTS bit is clear. It then builds SQL text with values
' passed through EscapeSQLValue, and turns a false result from SQL_ExeCommand or SQL_Query into
' ACCESS.
Imports MySql.Data.MySqlClient

Public Class CSupplier
    Private m_SQL As New CSQLInterface
    Public Shared cst_TABLE_NAME As String = "供应商信息表"
    Public Enum COLS
        序号 = 0
        供应商ID = 1
        中文名称 = 2
        英文名称 = 3
        供应商工厂全称 = 4
        供应商网址 = 5
        供应商地址 = 6
        公司资本类型 = 7
        公司主营产品 = 8
        公司现有人数 = 9
        公司电话1 = 10
        公司电话2 = 11
        公司电话3 = 12
        公司电话4 = 13
        公司传真 = 14
        主要业务联系人 = 15
        主要业务联系人职务 = 16
        主要业务联系人公司工作年限 = 17
        主要业务联系人联系电话 = 18
        主要业务联系人分机 = 19
        主要业务联系人手机 = 20
        主要业务联系人邮箱 = 21

        主要品质负责人 = 22
        主要品质负责人职务 = 23
        主要品质负责人公司工作年限 = 24
        主要品质负责人联系电话 = 25
        主要品质负责人分机 = 26
        主要品质负责人手机 = 27
        主要品质负责人邮箱 = 28

        对公账号 = 29
        对公账号开户行 = 30
        对公账号户名 = 31
        对公账号帐号 = 32
        对私帐号 = 33
        对私帐号开户行 = 34
        对私帐号户名 = 35
        对私帐号帐号 = 36

        年审情况 = 37

        ''' <summary>
        ''' max is 38, one past 年审情况, and equals the length of m_COLS_NAME; a new column needs an
        ''' entry in both at the same position.
        ''' </summary>
        max
    End Enum
    ''' <summary>
    ''' Indexed by COLS values, e.g. m_COLS_NAME(COLS.供应商ID) is "供应商ID", so the order here must
    ''' follow the enum.
    ''' </summary>
    Public Shared m_COLS_NAME() As String = { _
        "序号", _
        "供应商ID", _
        "中文名称", _
        "英文名称", _
        "供应商工厂全称", _
        "供应商网址", _
        "供应商地址", _
        "公司资本类型", _
        "公司主营产品", _
        "公司现有人数", _
        "公司电话1", _
        "公司电话2", _
        "公司电话3", _
        "公司电话4", _
        "公司传真", _
        "主要业务联系人", _
        "主要业务联系人职务", _
        "主要业务联系人公司工作年限", _
        "主要业务联系人联系电话", _
        "主要业务联系人分机", _
        "主要业务联系人手机", _
        "主要业务联系人邮箱", _
        "主要品质负责人", _
        "主要品质负责人职务", _
        "主要品质负责人公司工作年限", _
        "主要品质负责人联系电话", _
        "主要品质负责人分机", _
        "主要品质负责人手机", _
        "主要品质负责人邮箱", _
        "对公账号", _
        "对公账号开户行", _
        "对公账号户名", _
        "对公账号帐号", _
        "对私帐号", _
        "对私帐号开户行", _
        "对私帐号户名", _
        "对私帐号帐号", _
        "年审情况" _
    }
    Public Shared AccessRight As Integer = 0

    Private Shared Function EscapeSQLValue(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(Value)
    End Function

    ''' <summary>
    ''' SectionName and Value are parallel: Value(I) goes into column SectionName(I), so Value needs
    ''' at least as many elements as SectionName or indexing it throws. Column names go between
    ''' backticks as given, and only the values are escaped.
    ''' </summary>
    Public Function AddItem(ByRef SectionName() As String, ByRef Value() As String) As ERROR_CODE
        '检查权限
        If (AccessRight And RIGHTS.Append) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If
        '->构建数据库语句
        Dim strSQL As String = "INSERT INTO `" & cst_TABLE_NAME & "` ("
        Dim First As Boolean = True
        For I As Integer = 0 To SectionName.Length - 1 Step 1
            If First Then
                First = False
            Else
                strSQL &= ","
            End If
            strSQL &= "`" & SectionName(I) & "`"
        Next
        strSQL &= ") VALUES ("
        First = True
        ' This second pass walks the same indexes so the values line up with the columns, e.g.
        ' {"供应商ID","中文名称"} and {"S01","甲"} give (`供应商ID`,`中文名称`) VALUES ('S01','甲').
        For I As Integer = 0 To SectionName.Length - 1 Step 1
            If First Then
                First = False
            Else
                strSQL &= ","
            End If
            strSQL &= "'" & EscapeSQLValue(Value(I)) & "'"
        Next
        strSQL &= ")"
        '->执行命令
        If SQL_ExeCommand(RIGHTS.Supplier, strSQL) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
    Public Function QueryAll_IDAndName(ByRef rTable As DataTable) As ERROR_CODE
        '检查权限
        If (AccessRight And RIGHTS.QUERY) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim strSQL As String = "SELECT 供应商ID,中文名称 FROM " & cst_TABLE_NAME
        If SQL_Query(RIGHTS.Supplier, strSQL, rTable) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
    Public Function CheckSupplierID(ByVal 供应商ID As String, ByRef isExist As Boolean) As ERROR_CODE
        '检查权限
        If (AccessRight And RIGHTS.QUERY) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim strSQL As String = "SELECT `" & _
            m_COLS_NAME(COLS.供应商ID) & _
            "` FROM `" & _
            cst_TABLE_NAME & _
            "` WHERE "
        strSQL &= "`" & m_COLS_NAME(COLS.供应商ID) & "`='" & EscapeSQLValue(供应商ID) & "'"

        Dim dt As New DataTable
        If SQL_Query(RIGHTS.Supplier, strSQL, dt) Then
            ' isExist is written only when the query succeeds; on ACCESS the caller's variable
            ' keeps its previous value.
            isExist = False
            If dt.Rows.Count > 0 Then isExist = True
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
    Public Function DeleteItem(ByRef 供应商ID As String) As ERROR_CODE
        '检查权限
        If (AccessRight And RIGHTS.Append) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim str As String = "DELETE FROM `" & cst_TABLE_NAME & "` WHERE "
        str &= "`" & m_COLS_NAME(COLS.供应商ID) & "`= '" & EscapeSQLValue(供应商ID) & "'"
        If SQL_ExeCommand(RIGHTS.Supplier, str) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
End Class
