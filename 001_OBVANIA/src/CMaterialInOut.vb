' Records stock-in and stock-out rows in a MySQL table and reports the table's row count and index
' range. Both public methods first test bits of the shared AccessRight mask (value 2 to add, 1 to
' query) and return NORIGHT without touching the database when the bit is clear. AddItem lists
' every column after 序号 and quotes each value, passing strings through SqlText. It runs the
' statement via mdl_SQLAccessManage.SQL_ExeCommand. QueryInformation reads COUNT, MIN and MAX of
' 序号 via SQL_DataReader.
Imports MySql.Data.MySqlClient

Public Class CMaterialInOut
    Private m_SQL As New CSQLInterface
    Public Shared cst_TABLE_NAME As String = "原料库存表"
    Private IsOutStore As Boolean = False
    Public Property OutStore() As Boolean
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
    Public Shared AccessRight As Integer = 0
    Public Enum COLS
        序号
        入库出库
        料号PN
        订单号
        日期
        时间
        数量
        操作员ID
        仓库
        库位
        用途
        库位库存
        ''' <summary>
        ''' max equals the member count (12) and has no entry in m_COLS_NAME.
        ''' </summary>
        max
    End Enum
    ''' <summary>
    ''' One name per member before max, in enum order; AddItem relies on indexes 1 to 11 matching
    ''' the order of its VALUES.
    ''' </summary>
    Public Shared m_COLS_NAME() As String = {COLS.序号.ToString, COLS.入库出库.ToString, COLS.料号PN.ToString, COLS.订单号.ToString, COLS.日期.ToString, COLS.时间.ToString, COLS.数量.ToString, _
                                             COLS.操作员ID.ToString, COLS.仓库.ToString, COLS.库位.ToString, COLS.用途.ToString, COLS.库位库存.ToString}

    Private Shared Function SqlText(ByVal value As String) As String
        ' Nothing maps to an empty string, so null arguments are stored as ''.
        If value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(value)
    End Function

    Public Function AddItem(ByVal 入库出库 As Boolean, _
                                 ByVal 料号PN As String, ByVal 订单号 As String, _
                                 ByVal 日期 As String, ByVal 时间 As String, _
                                 ByVal 数量 As Integer, ByVal 操作员ID As String, ByVal 仓库 As String, ByVal 库位 As String, ByVal 用途 As String, ByVal 库位库存 As Integer) As mdl_Defs.ERROR_CODE
        ' E.g. AccessRight 1 lacks bit 2 and gets NORIGHT, while 3 passes.
        If (AccessRight And 2) = 0 Then
            Return mdl_Defs.ERROR_CODE.NORIGHT
        End If
        Dim strCmd As String = "INSERT INTO `" & cst_TABLE_NAME & "` ("
        Dim bFirst As Boolean = True
        For iCol As Integer = 1 To m_COLS_NAME.Length - 1
            If bFirst Then
                bFirst = False
            Else
                strCmd &= ","
            End If
            strCmd &= "`" & m_COLS_NAME(iCol) & "`"
        Next
        strCmd &= ") VALUES ("
        ' The Boolean is stored as '1' or '0'; the integer values are quoted as well.
        strCmd &= "'" & IIf(入库出库, 1, 0) & "',"
        strCmd &= "'" & SqlText(料号PN) & "',"
        strCmd &= "'" & SqlText(订单号) & "',"
        strCmd &= "'" & SqlText(日期) & "',"
        strCmd &= "'" & SqlText(时间) & "',"
        strCmd &= "'" & 数量 & "',"
        strCmd &= "'" & SqlText(操作员ID) & "',"
        strCmd &= "'" & SqlText(仓库) & "',"
        strCmd &= "'" & SqlText(库位) & "',"
        strCmd &= "'" & SqlText(用途) & "',"
        strCmd &= "'" & 库位库存 & "'"
        strCmd &= ")"

        If mdl_SQLAccessManage.SQL_ExeCommand(mdl_Defs.RIGHTS.MANAGE, strCmd) Then
            Return mdl_Defs.ERROR_CODE.SUCCESS
        Else
            Return mdl_Defs.ERROR_CODE.ACCESS
        End If

    End Function

    Public Function QueryInformation(ByRef Count As Integer, ByRef minIndex As Integer, ByRef maxIndex As Integer) As mdl_Defs.ERROR_CODE
        ' AccessRight 2 alone lacks bit 1 and gets NORIGHT.
        If (AccessRight And 1) = 0 Then
            Return mdl_Defs.ERROR_CODE.NORIGHT
        End If
        Dim strCmd As String = "SELECT COUNT(`" & m_COLS_NAME(COLS.序号) & "`), MIN(`" & m_COLS_NAME(COLS.序号) & "`), MAX(`" & m_COLS_NAME(COLS.序号) & "`) " & " FROM `" & cst_TABLE_NAME & "`"
        Dim Values(0 To 0) As Object
        If mdl_SQLAccessManage.SQL_DataReader(mdl_Defs.RIGHTS.MANAGE, strCmd, Values) Then
            Try
                ' With no rows, Count is 0 and SUCCESS is returned without reading the NULL MIN
                ' and MAX.
                Count = CInt(Values(0))
                If Count = 0 Then
                    Return mdl_Defs.ERROR_CODE.SUCCESS
                End If
                ' Needs three values from the reader; a missing value or failed conversion lands
                ' in the Catch and ACCESS is returned.
                minIndex = CInt(Values(1))
                maxIndex = CInt(Values(2))
                Return mdl_Defs.ERROR_CODE.SUCCESS
            Catch ex As Exception
            End Try
        End If
        Return mdl_Defs.ERROR_CODE.ACCESS
    End Function
End Class
