' Writes raw-material stock-in and stock-out records to one shared table and reports the table's
' row count and lowest and highest 序号. Writing requires bit value 2 and reading requires bit value
' 1 of the shared AccessRight, and both go through the SQL helpers with the MANAGE right. Column
' order is defined twice, by the COLS enum and by m_COLS_NAME, and AddItem pairs columns with
' values by that order.
Imports OBVANIA.mdl_Defs
Imports OBVANIA.mdl_SQLAccessManage
Imports MySql.Data.MySqlClient


''' <summary>
''' 原料库存和原料出库相关的数据库操作
''' </summary>
''' <remarks></remarks>
Public Class CMaterialInOut

    Private m_SQL As New CSQLInterface()
    Private IsOutStore As Boolean = False

    Public Sub New()
        IsOutStore = False
    End Sub

    Public Property OutStore() As Boolean
        Set(ByVal value As Boolean)
            IsOutStore = value
        End Set
        Get
            Return IsOutStore
        End Get
    End Property

    ''' <summary>
    ''' 原料库存和原料出库的表的名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared cst_TABLE_NAME As String = "原料库存表"

    ''' <summary>
    ''' 原料库存和原料出库的表的列定义
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum COLS
        序号 = 0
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
        ''' max is 12, the number of columns and the length of m_COLS_NAME.
        ''' </summary>
        max
    End Enum

    ''' <summary>
    ''' 原料库存和原料出库的表的列名字符串数组
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared m_COLS_NAME() As String = {"序号", "入库出库", "料号PN", "订单号", "日期", "时间", "数量", "操作员ID", "仓库", "库位", "用途", "库位库存"}

    ''' <summary>
    ''' 原料库存和原料出库的表的权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared AccessRight As Int32 = 0

    ''' <summary>
    ''' 添加一条原料入库或出库记录
    ''' </summary>
    ''' <param name="入库出库">入库或出库标志，true为入库，false为出库</param>
    ''' <param name="料号PN">料号</param>
    ''' <param name="订单号">订单号</param>
    ''' <param name="日期">操作的日期字符串</param>
    ''' <param name="时间">操作的时间字符串</param>
    ''' <param name="数量">操作数量，入库操作为正值，出库操作为负值</param>
    ''' <param name="操作员ID">操作的员工ID</param>
    ''' <param name="仓库">操作所在的仓库名称</param>
    ''' <param name="库位">操作所在的库位名称</param>
    ''' <param name="用途">出库时的原料用途</param>
    ''' <param name="库位库存">此时库位中的库存数量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddItem(ByVal 入库出库 As Boolean, ByVal 料号PN As String, ByVal 订单号 As String, ByVal 日期 As String, ByVal 时间 As String, ByVal 数量 As Int32, ByVal 操作员ID As String, _
                                   ByVal 仓库 As String, ByVal 库位 As String, ByVal 用途 As String, ByVal 库位库存 As Int32) As ERROR_CODE

        If (Not ((AccessRight And 2) <> 0)) Then
            Return ERROR_CODE.NORIGHT
        End If

        ' The table name is a Shared field rather than a constant, so a change to it applies to
        ' every instance.
        Dim cmd As String = "INSERT INTO `" + cst_TABLE_NAME + "` ("

        Dim firstCol As Boolean = True
        ' Index 0 (序号) is skipped, so the eleven listed columns must match the eleven values
        ' appended below, in order.
        For i As Int32 = 1 To m_COLS_NAME.Length - 1
            If (firstCol) Then
                firstCol = False
            Else
                cmd += ","
            End If
            cmd += "`" + m_COLS_NAME(i) + "`"
        Next

        cmd += ") VALUES ("

        ' The in/out flag is written as '1' for True and '0' for False.
        cmd &= "'" & IIf(入库出库, 1, 0) & "',"
        cmd += "'" + MySqlHelper.EscapeString(If(料号PN, "")) + "',"
        cmd += "'" + MySqlHelper.EscapeString(If(订单号, "")) + "',"
        cmd += "'" + MySqlHelper.EscapeString(If(日期, "")) + "',"
        cmd += "'" + MySqlHelper.EscapeString(If(时间, "")) + "',"
        ' Numbers are converted with CStr and quoted like the text fields. The text fields are
        ' escaped, with Nothing replaced by an empty string.
        cmd += "'" + CStr(数量) + "',"
        cmd += "'" + MySqlHelper.EscapeString(If(操作员ID, "")) + "',"
        cmd += "'" + MySqlHelper.EscapeString(If(仓库, "")) + "',"
        cmd += "'" + MySqlHelper.EscapeString(If(库位, "")) + "',"
        cmd += "'" + MySqlHelper.EscapeString(If(用途, "")) + "',"
        cmd += "'" + CStr(库位库存) + "'"

        cmd += ")"

        If (SQL_ExeCommand(RIGHTS.MANAGE, cmd)) Then
            Return ERROR_CODE.SUCCESS
        End If

        Return ERROR_CODE.ACCESS
    End Function

    ''' <summary>
    ''' 查询原料库存表的信息
    ''' </summary>
    ''' <param name="Count"></param>
    ''' <param name="minIndex"></param>
    ''' <param name="maxIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function QueryInformation(ByRef Count As Int32, ByRef minIndex As Int32, ByRef maxIndex As Int32) As ERROR_CODE

        If (Not ((AccessRight And 1) <> 0)) Then
            Return ERROR_CODE.NORIGHT
        End If

        ' Returns one row with three values. For example, rows whose 序号 are 3, 4 and 7 give Count
        ' 3, minIndex 3 and maxIndex 7.
        Dim cmd As String = "SELECT COUNT(`" + m_COLS_NAME(COLS.序号) + "`), MIN(`" + m_COLS_NAME(COLS.序号) + "`), MAX(`" + m_COLS_NAME(COLS.序号) + "`)  FROM `" + cst_TABLE_NAME + "`"

        Dim result(0) As Object
        If (SQL_DataReader(RIGHTS.MANAGE, cmd, result)) Then

            Try
                ' On an empty table, Count becomes 0 and SUCCESS is returned without reading the
                ' NULL MIN and MAX.
                Count = result(0)
                ' In this case minIndex and maxIndex keep whatever values the caller passed in.
                If (Count = 0) Then
                    Return ERROR_CODE.SUCCESS
                End If
                minIndex = result(1)
                maxIndex = result(2)

                Return ERROR_CODE.SUCCESS

            Catch ex As Exception

            End Try

        End If

        ' Reached when the query fails or any value cannot be converted, since the Catch above
        ' swallows the exception.
        Return ERROR_CODE.ACCESS

    End Function

End Class
