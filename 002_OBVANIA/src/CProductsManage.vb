''' <summary>
''' Records finished-goods stock movements in 成品库存表. AddItem checks the shared AccessRight mask. It
''' then builds an INSERT for every column after 序号, with values escaped through SqlText, and passes
''' it to SQL_ExeCommand with COL_RIGHTS.成品库存管理. The OutStore property only stores a flag; AddItem
''' takes the direction as its own 入库出库 argument.
''' </summary>
Public Class CProductsManage
    ''' <summary>
    ''' Must stay in the same order as m_COLS_NAME; max is 11.
    ''' </summary>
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
        max
    End Enum
    Public Shared m_COLS_NAME() As String = {"序号",
                                               "入库出库",
                                               "料号PN",
                                               "订单号",
                                               "日期",
                                               "时间",
                                               "数量",
                                               "操作员ID",
                                               "仓库",
                                               "库位",
                                               "用途"}
    Public Shared AccessRight As Integer = 0

    Private m_SQL As CSQLInterface = New CSQLInterface
    Private cst_TABLE_NAME As String = "成品库存表" ' -> Table Name
    ''' <summary>
    ''' AddItem does not read this flag.
    ''' </summary>
    Private IsOutStore As Boolean = False
    Public Property OutStore() As Boolean
        Set(ByVal value As Boolean)
            IsOutStore = value
        End Set
        Get
            Return IsOutStore
        End Get
    End Property
    Public Sub New()
        IsOutStore = False
    End Sub


    Public Function AddItem(ByVal 入库出库 As Boolean, _
                               ByVal 料号PN As String, _
                               ByVal 订单号 As String, _
                               ByVal 日期 As String, _
                               ByVal 时间 As String, _
                               ByVal 数量 As Integer, _
                               ByVal 操作员ID As String, _
                                ByVal 仓库 As String, _
                                 ByVal 库位 As String, _
                                 ByVal 用途 As String) As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qcmd As String = "INSERT INTO `" + cst_TABLE_NAME + "` ("
        Dim bFirst As Boolean = True

        ' The bound comes from the array length, 11, so columns 1 to 10 are listed. That is ten
        ' names for the ten values below.
        For i As Integer = 1 To m_COLS_NAME.Length - 1
            If bFirst Then
                bFirst = False
            Else
                qcmd += ","
            End If
            qcmd += "`" + m_COLS_NAME(i) + "`"
        Next

        qcmd += ") VALUES ("

        ' True is written as '1' and False as '0'.
        qcmd += "'" & IIf(入库出库, 1, 0) & "',"
        qcmd += "'" & SqlText(料号PN) & "',"
        qcmd += "'" & SqlText(订单号) & "',"
        qcmd += "'" & SqlText(日期) & "',"
        qcmd += "'" & SqlText(时间) & "',"
        ' An Integer's text holds only digits and a sign, so it skips SqlText.
        qcmd += "'" & CStr(数量) & "',"
        qcmd += "'" & SqlText(操作员ID) & "',"
        qcmd += "'" & SqlText(仓库) & "',"
        qcmd += "'" & SqlText(库位) & "',"
        qcmd += "'" & SqlText(用途) & "'"

        qcmd += ")"
        If SQL_ExeCommand(COL_RIGHTS.成品库存管理, qcmd) Then
            Return ERROR_CODE.SUCCESS
        End If
        Return ERROR_CODE.ACCESS
    End Function


End Class
