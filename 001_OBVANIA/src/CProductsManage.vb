' Records stock movements in 成品库存表. AddItem builds one INSERT that names every column after 序号 and
' runs it with RIGHTS.ProductsStore. It returns NORIGHT when AccessRight lacks the READ_WRITE bit
' and ACCESS when execution fails. The OutStore property holds a flag that AddItem does not read.
Imports MySql.Data.MySqlClient

Public Class CProductsManage
    Private m_SQL As New CSQLInterface
    Private cst_TABLE_NAME As String = "成品库存表"
    ''' <summary>
    ''' Positions match m_COLS_NAME; max equals the name count (11).
    ''' </summary>
    Public Enum COLS As Integer
        序号 = 0
        入库出库 = 1
        料号PN = 2
        订单号 = 3
        日期 = 4
        时间 = 5
        数量 = 6
        操作员ID = 7
        仓库 = 8
        库位 = 9
        用途 = 10
        max = 11

    End Enum
    Public Shared m_COLS_NAME As String() = {"序号", "入库出库", "料号PN", "订单号", "日期", "时间", "数量", "操作员ID", "仓库", "库位", "用途"}
    Public Shared AccessRight As Integer = 0
    Private IsOutStore As Boolean = False
    Public Property OutStore As Boolean
        Get
            Return IsOutStore
        End Get
        Set(ByVal value As Boolean)
            IsOutStore = value
        End Set
    End Property
    Public Sub New()
        IsOutStore = False
    End Sub


    Public Function AddItem(ByVal 入库出库 As Boolean, ByVal 料号PN As String, ByVal 订单号 As String, ByVal 日期 As String, ByVal 时间 As String, ByVal 数量 As Integer, ByVal 操作员ID As String, ByVal 仓库 As String, ByVal 库位 As String, ByVal 用途 As String) As ERROR_CODE
        Dim Ret As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "INSERT INTO `" & cst_TABLE_NAME & "` ("
            Dim bFirstCol As Boolean = True
            ' The bound comes from m_COLS_NAME.Length - 1 (10), so columns 1..10 are named, and
            ' ten values are appended below in the same order.
            For n = 1 To m_COLS_NAME.Length - 1
                If bFirstCol Then
                    bFirstCol = False
                Else
                    Query = Query + ","
                End If
                Query = Query + "`" + m_COLS_NAME(n) + "`"
            Next
            Query = Query + ") VALUES ("
            ' The Boolean is stored as a quoted '1' or '0'. IIf returns Object, so & is used to
            ' join it.
            Query = Query & ("'" & IIf(入库出库, 1, 0) & "',")
            Query = Query + "'" + MySqlHelper.EscapeString(If(料号PN, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(订单号, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(日期, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(时间, "")) + "',"
            ' The Integer is inserted as quoted text; for example, 25 becomes '25'.
            Query = Query + "'" & 数量 & "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(操作员ID, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(仓库, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(库位, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(用途, "")) + "'"
            Query = Query + ")"

            If SQL_ExeCommand(RIGHTS.ProductsStore, Query) Then
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If
        Return Ret
    End Function


End Class
