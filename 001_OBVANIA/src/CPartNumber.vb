' Builds MySQL statements for the 料号表 table from the shared column-name list. It runs them through
' SQL_ExeCommand, SQL_ExeCommandWithParamters, SQL_DataReader or SQL_Query, and turns each Boolean
' result into an ERROR_CODE. Every public method first tests the shared AccessRight bit mask:
' writes need the RIGHTS.READ_WRITE bit, reads and lookups need RIGHTS.READ, and a missing bit
' returns before any query is built. Text values are escaped with MySqlHelper.EscapeString and
' quoted inline, with Nothing treated as an empty string. Only the 图片 byte array travels as the
' @pic parameter. COLS and m_COLS_NAME must stay in the same order, because enum values index both
' the name array and the row values read back.
Imports MySql.Data.MySqlClient

Public Class CPartNumber
    ''' <summary>
    ''' COLS values double as indexes into m_COLS_NAME and into the row array filled by
    ''' SQL_DataReader, so inserting a member shifts both. max is one past the last column (8) and
    ''' bounds the insert loops.
    ''' </summary>
    Public Enum COLS As Integer
        序号 = 0
        料号PN
        物料名称
        规格描述
        单位
        单重
        图片
        供应商ID
        max
    End Enum
    Private m_SQL As New CSQLInterface
    ''' <summary>
    ''' Shared, so every instance and every method targets the same table name.
    ''' </summary>
    Public Shared cst_TABLE_NAME As String = "料号表"
    ''' <summary>
    ''' Must line up with COLS, so that m_COLS_NAME(COLS.单重) yields "单重".
    ''' </summary>
    Public Shared m_COLS_NAME As String() = {"序号", "料号PN", "物料名称", "规格描述", "单位", "单重", "图片", "供应商ID"}
    ''' <summary>
    ''' Bit mask shared by all instances. It starts at 0, so every method returns NORIGHT until a
    ''' caller sets the READ or READ_WRITE bits.
    ''' </summary>
    Public Shared AccessRight As Integer = 0

    ''' <summary>
    ''' Inserts a part without a picture. The loop walks columns 1..7 (COLS.max - 1), skipping 序号 at
    ''' index 0 and 图片. That leaves six column names, which match the six values appended below in
    ''' the same order.
    ''' </summary>
    Public Function AddItem(ByVal 料号PN As String, ByVal 物料名称 As String, ByVal 规格描述 As String, ByVal 单位 As String, ByVal 单重 As Double, ByVal 供应商ID As String) As ERROR_CODE
        Dim Ret As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "INSERT INTO `" & cst_TABLE_NAME & "` ("
            Dim bFirstCol As Boolean = True
            ' Example: n runs 1..7, and skipping 6 (图片) leaves 料号PN, 物料名称, 规格描述, 单位, 单重, 供应商ID.
            For n = 1 To COLS.max - 1
                If n = COLS.图片 Then
                    Continue For
                End If
                ' bFirstCol puts a comma before every name except the first, so the list has no
                ' leading or trailing comma.
                If bFirstCol Then
                    bFirstCol = False
                Else
                    Query = Query + ","
                End If
                Query = Query + "`" + m_COLS_NAME(n) + "`"
            Next
            Query = Query + ") VALUES ("
            Query = Query + "'" + MySqlHelper.EscapeString(If(料号PN, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(物料名称, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(规格描述, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(单位, "")) + "',"
            ' 单重 is a Double joined with Visual Basic's default string conversion, which follows
            ' the current culture. It is quoted and left to MySQL to convert.
            Query = Query + "'" & 单重 & "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(供应商ID, "")) + "'"
            Query = Query + ")"

            ' A False result from the helper is reported as ACCESS; no finer error is available at
            ' this level.
            If SQL_ExeCommand(RIGHTS.READ_WRITE, Query) Then
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If
        Return Ret
    End Function
    Public Function AddItem(ByVal 料号PN As String, ByVal 物料名称 As String, ByVal 规格描述 As String, ByVal 单位 As String, ByVal 单重 As Double, ByVal 图片() As Byte, ByVal 供应商ID As String) As ERROR_CODE
        Dim Ret As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "INSERT INTO `" & cst_TABLE_NAME & "` ("
            Dim bFirstCol As Boolean = True
            For n = 1 To COLS.max - 1
                If bFirstCol Then
                    bFirstCol = False
                Else
                    Query = Query + ","
                End If
                Query = Query + "`" + m_COLS_NAME(n) + "`"
            Next
            Query = Query + ") VALUES ("
            Query = Query + "'" + MySqlHelper.EscapeString(If(料号PN, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(物料名称, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(规格描述, "")) + "',"
            Query = Query + "'" + MySqlHelper.EscapeString(If(单位, "")) + "',"
            Query = Query + "'" & 单重 & "',"
            ' @pic takes the sixth value slot, matching 图片's position between 单重 and 供应商ID in the
            ' column list.
            Query = Query + "@pic,"
            Query = Query + "'" + MySqlHelper.EscapeString(If(供应商ID, "")) + "'"
            Query = Query + ")"
            ' Parameters and Objects are parallel arrays: the name at index i is bound to the
            ' object at index i.
            Dim Parameters() As String = {"@pic"}
            Dim Objects() As Object = {图片}

            If SQL_ExeCommandWithParamters(RIGHTS.READ_WRITE, Query, Parameters, Objects) Then
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If
        Return Ret
    End Function
    ''' <summary>
    ''' Updates the row whose 料号PN matches; the part number appears only in the WHERE clause and is
    ''' never changed. When 图片 is Nothing, the picture column is left out of SET, so the stored
    ''' picture stays as it was and the plain command path is used.
    ''' </summary>
    Public Function UpdateItem(ByVal 料号PN As String, ByVal 物料名称 As String, ByVal 规格描述 As String, ByVal 单位 As String, ByVal 单重 As Double, ByVal 图片() As Byte, ByVal 供应商ID As String) As ERROR_CODE
        Dim Ret As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "UPDATE `" & cst_TABLE_NAME & "` SET "
            Query = Query + "`" + m_COLS_NAME(COLS.物料名称) + "` = '" & MySqlHelper.EscapeString(If(物料名称, "")) & "', "
            Query = Query + "`" + m_COLS_NAME(COLS.规格描述) + "` = '" & MySqlHelper.EscapeString(If(规格描述, "")) & "', "
            Query = Query + "`" + m_COLS_NAME(COLS.单位) + "` = '" & MySqlHelper.EscapeString(If(单位, "")) & "', "
            Query = Query + "`" + m_COLS_NAME(COLS.单重) + "` = '" & 单重 & "', "
            ' This test and the one below must agree: whenever @pic appears in the text, the
            ' parameterised call has to supply it.
            If 图片 IsNot Nothing Then
                Query = Query + "`" + m_COLS_NAME(COLS.图片) + "` = @pic, "
            End If
            ' This assignment carries no trailing comma, so it must remain the last SET item, with
            ' the optional picture clause placed before it.
            Query = Query + "`" + m_COLS_NAME(COLS.供应商ID) + "` = '" & MySqlHelper.EscapeString(If(供应商ID, "")) & "' "
            Query = Query + " WHERE `" + m_COLS_NAME(COLS.料号PN) + "` = '" & MySqlHelper.EscapeString(If(料号PN, "")) & "' "
            If 图片 IsNot Nothing Then
                Dim Parameters() As String = {"@pic"}
                Dim Objects() As Object = {图片}
                If SQL_ExeCommandWithParamters(RIGHTS.READ_WRITE, Query, Parameters, Objects) Then
                    Ret = ERROR_CODE.SUCCESS
                Else
                    Ret = ERROR_CODE.ACCESS
                End If
            Else
                If SQL_ExeCommand(RIGHTS.READ_WRITE, Query) Then
                    Ret = ERROR_CODE.SUCCESS
                Else
                    Ret = ERROR_CODE.ACCESS
                End If
            End If
        End If
        Return Ret
    End Function


    ''' <summary>
    ''' Reads one part by number and copies the row into the ByRef outputs by COLS index. This
    ''' relies on SELECT * returning the columns in COLS order.
    ''' </summary>
    Public Function QueryItem(ByVal 料号PN As String, ByRef 物料名称 As String, ByRef 规格描述 As String, ByRef 单位 As String, ByRef 单重 As Double, ByRef 图片() As Byte, ByRef 供应商ID As String) As ERROR_CODE
        Dim Ret As ERROR_CODE

        If (AccessRight And RIGHTS.READ) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "SELECT * FROM " & cst_TABLE_NAME & " WHERE "
            Query = Query + m_COLS_NAME(COLS.料号PN) + " = '" & MySqlHelper.EscapeString(If(料号PN, "")) & "'"

            ' Declared with one element; the reads below go up to index COLS.供应商ID (7), so the
            ' call must leave at least eight values in it.
            Dim DataArray(0) As Object

            ' There is no Try around the copies that follow, so a failed implicit conversion, such
            ' as a DBNull into 单重, propagates to the caller instead of becoming ACCESS.
            If SQL_DataReader(RIGHTS.READ_WRITE, Query, DataArray) Then

                物料名称 = DataArray(COLS.物料名称)
                规格描述 = DataArray(COLS.规格描述)

                单位 = DataArray(COLS.单位)
                单重 = DataArray(COLS.单重)
                供应商ID = DataArray(COLS.供应商ID)
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If

        Return Ret
    End Function


    ''' <summary>
    ''' Same lookup without the picture output; the query and the column mapping are identical to
    ''' the overload above.
    ''' </summary>
    Public Function QueryItem(ByVal 料号PN As String, ByRef 物料名称 As String, ByRef 规格描述 As String, ByRef 单位 As String, ByRef 单重 As Double, ByRef 供应商ID As String) As ERROR_CODE
        Dim Ret As ERROR_CODE

        If (AccessRight And RIGHTS.READ) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "SELECT * FROM " & cst_TABLE_NAME & " WHERE "
            Query = Query + m_COLS_NAME(COLS.料号PN) + " = '" & MySqlHelper.EscapeString(If(料号PN, "")) & "'"

            Dim DataArray(0) As Object

            If SQL_DataReader(RIGHTS.READ_WRITE, Query, DataArray) Then

                物料名称 = DataArray(COLS.物料名称)
                规格描述 = DataArray(COLS.规格描述)

                单位 = DataArray(COLS.单位)
                单重 = DataArray(COLS.单重)
                供应商ID = DataArray(COLS.供应商ID)
                Ret = ERROR_CODE.SUCCESS
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Fetches only the 序号 of a part. Because the SELECT returns a single column, COLS.序号 (0) is
    ''' also the first index of the result. Any exception raised while converting the value is
    ''' caught and reported as ACCESS.
    ''' </summary>
    Public Function QueryItemIndex(ByVal 料号PN As String, ByRef 序号 As Integer) As ERROR_CODE
        Dim Ret As ERROR_CODE

        If (AccessRight And RIGHTS.READ) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "SELECT `" & m_COLS_NAME(COLS.序号) & "`  FROM " & cst_TABLE_NAME & " WHERE "
            Query = Query + m_COLS_NAME(COLS.料号PN) + " = '" & MySqlHelper.EscapeString(If(料号PN, "")) & "'"

            Dim DataArray(0) As Object

            If SQL_DataReader(RIGHTS.READ_WRITE, Query, DataArray) Then
                Try
                    序号 = DataArray(COLS.序号)
                    Ret = ERROR_CODE.SUCCESS
                Catch ex As Exception
                    Ret = ERROR_CODE.ACCESS
                End Try
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Returns the row count and the lowest and highest 序号 in one aggregate query, with the three
    ''' values at positions 0, 1 and 2 in SELECT order. On an empty table MIN and MAX are NULL, so
    ''' Count is set to 0, the next assignment throws, and the Catch returns ACCESS.
    ''' </summary>
    Public Function QueryInformation(ByRef Count As Integer, ByRef minIndex As Integer, ByRef maxIndex As Integer) As ERROR_CODE
        Dim Ret As ERROR_CODE

        If (AccessRight And RIGHTS.READ) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String

            Query = "SELECT COUNT(`" & m_COLS_NAME(COLS.序号) & "`), MIN(`" & m_COLS_NAME(COLS.序号) & "`), MAX(`" & m_COLS_NAME(COLS.序号) & "`)  FROM `" & cst_TABLE_NAME & "`"

            Dim DataArray(0) As Object

            If SQL_DataReader(RIGHTS.READ_WRITE, Query, DataArray) Then
                Try
                    Count = DataArray(0)
                    minIndex = DataArray(1)
                    maxIndex = DataArray(2)
                    Ret = ERROR_CODE.SUCCESS
                Catch ex As Exception
                    Ret = ERROR_CODE.ACCESS
                End Try
            Else
                Ret = ERROR_CODE.ACCESS
            End If
        End If

        Return Ret
    End Function


    ''' <summary>
    ''' Success means the query ran; isExist then tells whether any row matched. COLLATE
    ''' gbk_chinese_ci compares under that case-insensitive collation. On NORIGHT or ACCESS, isExist
    ''' keeps the caller's value.
    ''' </summary>
    Public Function CheckPartNumber(ByVal 料号PN As String, ByRef isExist As Boolean) As ERROR_CODE
        Dim Ret As ERROR_CODE
        If (AccessRight And RIGHTS.READ) = 0 Then
            Ret = ERROR_CODE.NORIGHT
        Else
            Dim Query As String
            Dim tables As New DataTable

            Query = "SELECT `" + m_COLS_NAME(COLS.料号PN) + "` FROM `" + cst_TABLE_NAME + "` WHERE "
            Query = Query + "`" + m_COLS_NAME(COLS.料号PN) + "` COLLATE gbk_chinese_ci ='" + MySqlHelper.EscapeString(If(料号PN, "")) & "'"
            If SQL_Query(RIGHTS.READ_WRITE, Query, tables) Then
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
    ''' Reads 库位库存 from 原料库存表 for one 仓库 and 库位 pair, returning an Integer rather than an
    ''' ERROR_CODE. It returns 2 when the READ bit is missing and 0 when the query fails or finds
    ''' nothing.
    ''' </summary>
    Public Function GetStockSum(ByVal 仓库 As String, ByVal 库位 As String, ByRef isExist As Boolean) As Integer

        If (AccessRight And RIGHTS.READ) = 0 Then
            Return 2
        Else
            Dim Query As String
            Dim tables As New DataTable

            Query = "SELECT `库位库存` FROM `原料库存表` WHERE "
            Query = Query + "`仓库` COLLATE gbk_chinese_ci ='" + MySqlHelper.EscapeString(If(仓库, "")) & "' AND "
            Query = Query + "`库位` COLLATE gbk_chinese_ci ='" + MySqlHelper.EscapeString(If(库位, "")) & "'"
            ' isExist is written only when the query succeeds; after a failed query it keeps the
            ' caller's value.
            If SQL_Query(RIGHTS.MANAGE, Query, tables) Then
                isExist = False
                If tables.Rows.Count > 0 Then
                    isExist = True
                    ' When several rows match, the last row's value is taken. Its text form is
                    ' converted back to Integer by the implicit conversion on return.
                    Return tables.Rows(tables.Rows.Count - 1)(0).ToString
                End If
            End If
        End If

        Return 0
    End Function

End Class
