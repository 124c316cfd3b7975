Public Class CPartNumber
    ''' <summary>
    ''' Order must match m_COLS_NAME and the table's column order. max equals the column count, 8,
    ''' and serves as a loop bound.
    ''' </summary>
    Public Enum COLS
        序号
        料号PN
        物料名称
        规格描述
        单位
        单重
        图片
        供应商ID
        max
    End Enum
    ''' <summary>
    ''' Public and shared, so a change here retargets every instance.
    ''' </summary>
    Public Shared cst_TABLE_NAME As String = "料号表"
    Public Shared m_COLS_NAME() As String = {"序号",
                                               "料号PN",
                                               "物料名称",
                                               "规格描述",
                                               "单位",
                                               "单重",
                                               "图片",
                                               "供应商ID"}
    ''' <summary>
    ''' Shared by all instances. 0 fails every check; each function tests it with And against a
    ''' RIGHTS flag, so any shared bit passes.
    ''' </summary>
    Public Shared AccessRight As Integer = 0

    Private m_SQL As CSQLInterface = New CSQLInterface

    Public Sub New()

    End Sub

    Public Function AddItem(ByVal 料号PN As String, _
                            ByVal 物料名称 As String, _
                            ByVal 规格描述 As String, _
                            ByVal 单位 As String, _
                            ByVal 单重 As Double, _
                            ByVal 供应商ID As String) As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qcmd As String = "INSERT INTO `" + cst_TABLE_NAME + "` ("
        Dim bFirst As Boolean = True

        ' Starts at 1 to leave out 序号 and skips 图片. That yields the six columns 料号PN through
        ' 供应商ID, matching the six values below.
        For i As Integer = 1 To COLS.max - 1
            If i <> COLS.图片 Then
                ' bFirst puts a comma before every column name except the first.
                If bFirst Then
                    bFirst = False
                Else
                    qcmd += ","
                End If
                qcmd += "`" + m_COLS_NAME(i) + "`"
            End If
        Next

        qcmd += ") VALUES ("

        qcmd += "'" & SqlText(料号PN) & "',"
        qcmd += "'" & SqlText(物料名称) & "',"
        qcmd += "'" & SqlText(规格描述) & "',"
        qcmd += "'" & SqlText(单位) & "',"
        qcmd += "'" & CStr(单重) & "',"
        qcmd += "'" & SqlText(供应商ID) & "'"

        qcmd += ")"
        ' A False from the call becomes ACCESS, not NORIGHT.
        If SQL_ExeCommand(RIGHTS.READ_WRITE, qcmd) Then
            Return ERROR_CODE.SUCCESS
        End If
        Return ERROR_CODE.ACCESS
    End Function


    Public Function AddItem(ByVal 料号PN As String, _
                            ByVal 物料名称 As String, _
                            ByVal 规格描述 As String, _
                            ByVal 单位 As String, _
                            ByVal 单重 As Double, _
                            ByVal 图片 As Byte(), _
                            ByVal 供应商ID As String) As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qcmd As String = "INSERT INTO `" + cst_TABLE_NAME + "` ("
        Dim bFirst As Boolean = True

        ' Unlike the overload above, 图片 is included, giving seven columns. @pic sits sixth to
        ' match.
        For i As Integer = 1 To COLS.max - 1
            If bFirst Then
                bFirst = False
            Else
                qcmd += ","
            End If
            qcmd += "`" + m_COLS_NAME(i) + "`"
        Next

        qcmd += ") VALUES ("

        qcmd += "'" & SqlText(料号PN) & "',"
        qcmd += "'" & SqlText(物料名称) & "',"
        qcmd += "'" & SqlText(规格描述) & "',"
        qcmd += "'" & SqlText(单位) & "',"
        qcmd += "'" & CStr(单重) & "',"
        ' The byte array is bound as a parameter, so no binary data passes through SqlText.
        qcmd += "@pic,"
        qcmd += "'" & SqlText(供应商ID) & "'"
        qcmd += ")"

        Dim paramName() As String = {"@pic"}
        Dim paramValue() As Object = {图片}
        If SQL_ExeCommandWithParamters(RIGHTS.READ_WRITE, qcmd, paramName, paramValue) Then
            Return ERROR_CODE.SUCCESS
        End If
        Return ERROR_CODE.ACCESS
    End Function

    Public Function UpdateItem(ByVal 料号PN As String, _
                               ByVal 物料名称 As String, _
                               ByVal 规格描述 As String, _
                               ByVal 单位 As String, _
                               ByVal 单重 As Double, _
                               ByVal 图片 As Byte(), _
                               ByVal 供应商ID As String) As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then Return ERROR_CODE.NORIGHT
        ' 料号PN is only used in WHERE and is never changed.
        Dim qcmd As String = "UPDATE `" + cst_TABLE_NAME + "` SET "

        qcmd += "`" + m_COLS_NAME(COLS.物料名称) + "` = '" & SqlText(物料名称) & "', "
        qcmd += "`" + m_COLS_NAME(COLS.规格描述) + "` = '" & SqlText(规格描述) & "', "
        qcmd += "`" + m_COLS_NAME(COLS.单位) + "` = '" & SqlText(单位) & "', "
        qcmd += "`" + m_COLS_NAME(COLS.单重) + "` = '" & CStr(单重) & "', "
        ' When 图片 is Nothing, the column is left out, so the stored picture stays as it is, and
        ' the plain command path below runs.
        If Not IsNothing(图片) Then
            qcmd += "`" + m_COLS_NAME(COLS.图片) + "` = @pic, "
        End If

        ' 供应商ID comes last with no trailing comma, so the optional 图片 clause before it still
        ' leaves valid commas.
        qcmd += "`" + m_COLS_NAME(COLS.供应商ID) + "` = '" & SqlText(供应商ID) & "' "

        qcmd += " WHERE `" + m_COLS_NAME(COLS.料号PN) + "` = '" & SqlText(料号PN) & "' "



        If Not IsNothing(图片) Then
            Dim paramName() As String = {"@pic"}
            Dim paramValue() As Object = {图片}
            If SQL_ExeCommandWithParamters(RIGHTS.READ_WRITE, qcmd, paramName, paramValue) Then
                Return ERROR_CODE.SUCCESS
            End If
        Else
            If SQL_ExeCommand(RIGHTS.READ_WRITE, qcmd) Then
                Return ERROR_CODE.SUCCESS
            End If
        End If
        Return ERROR_CODE.ACCESS
    End Function

    Public Function QueryItem(ByVal 料号PN As String, _
                              ByRef 物料名称 As String, _
                              ByRef 规格描述 As String, _
                              ByRef 单位 As String, _
                              ByRef 单重 As Double, _
                              ByRef 图片 As Byte(), _
                              ByRef 供应商ID As String) As ERROR_CODE
        If (AccessRight And RIGHTS.READ) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qcmd As String = "SELECT * FROM " + cst_TABLE_NAME + " WHERE "
        qcmd += m_COLS_NAME(COLS.料号PN) + " = '" & SqlText(料号PN) & "'"
        ' One element is only a start value. The code after success reads up to index COLS.供应商ID,
        ' so it relies on datas coming back with one entry per column in COLS order.
        Dim datas(0) As Object
        ' A NULL in any copied column other than 图片 fails the conversion below, and that exception is not caught
        ' here.
        If SQL_DataReader(RIGHTS.READ_WRITE, qcmd, datas) Then
            物料名称 = datas(COLS.物料名称)
            规格描述 = datas(COLS.规格描述)
            单位 = datas(COLS.单位)
            单重 = datas(COLS.单重)
            ' A NULL picture becomes Nothing, so callers can test the result with IsNothing.
            If IsDBNull(datas(COLS.图片)) Then 图片 = Nothing Else 图片 = datas(COLS.图片)
            供应商ID = datas(COLS.供应商ID)
            Return ERROR_CODE.SUCCESS
        End If
        Return ERROR_CODE.ACCESS
    End Function

    ''' <summary>
    ''' 切勿 空 图片 因为字节数太长
    ''' 所以不要取 图片 列
    ''' </summary>
    ''' <param name="料号PN"></param>
    ''' <param name="物料名称"></param>
    ''' <param name="规格描述"></param>
    ''' <param name="单位"></param>
    ''' <param name="单重"></param>
    ''' <param name="供应商ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function QueryItem(ByVal 料号PN As String, _
                               ByRef 物料名称 As String, _
                               ByRef 规格描述 As String, _
                               ByRef 单位 As String, _
                               ByRef 单重 As Double, _
                               ByRef 供应商ID As String) As ERROR_CODE
        ' Same lookup as the overload above, but 图片 is not handed back.
        If (AccessRight And RIGHTS.READ) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qcmd As String = "SELECT * FROM " + cst_TABLE_NAME + " WHERE "
        qcmd += m_COLS_NAME(COLS.料号PN) + " = '" & SqlText(料号PN) & "'"
        Dim datas(0) As Object
        If SQL_DataReader(RIGHTS.READ_WRITE, qcmd, datas) Then
            物料名称 = datas(COLS.物料名称)
            规格描述 = datas(COLS.规格描述)
            单位 = datas(COLS.单位)
            单重 = datas(COLS.单重)
            供应商ID = datas(COLS.供应商ID)
            Return ERROR_CODE.SUCCESS
        End If
        Return ERROR_CODE.ACCESS
    End Function

    Public Function QueryItemIndex(ByVal 料号PN As String, _
                                   ByRef 序号 As Integer) As ERROR_CODE
        If (AccessRight And RIGHTS.READ) = 0 Then Return ERROR_CODE.NORIGHT
        ' Only 序号 is selected, so datas has one entry, and COLS.序号, which is 0, indexes it.
        Dim qcmd As String = "SELECT `" + m_COLS_NAME(COLS.序号) + "` " & _
                             " FROM " + cst_TABLE_NAME + " WHERE "
        qcmd += m_COLS_NAME(COLS.料号PN) + " = '" & SqlText(料号PN) & "'"
        Dim datas(0) As Object
        If SQL_DataReader(RIGHTS.READ_WRITE, qcmd, datas) Then
            ' A NULL or non-numeric 序号 makes CInt throw, and the function falls through to ACCESS.
            Try
                序号 = CInt(datas(COLS.序号))
                Return ERROR_CODE.SUCCESS
            Catch ex As Exception

            End Try
        End If
        Return ERROR_CODE.ACCESS
    End Function

    Public Function QueryInformation(ByRef Count As Integer, _
                                   ByRef minIndex As Integer, _
                                   ByRef maxIndex As Integer) As ERROR_CODE
        If (AccessRight And RIGHTS.READ) = 0 Then Return ERROR_CODE.NORIGHT
        ' Returns one row with three aggregates. On an empty table COUNT is 0 but MIN and MAX are
        ' NULL, so CInt throws and the result is ACCESS.
        Dim qcmd As String = "SELECT COUNT(`" + m_COLS_NAME(COLS.序号) + "`), " + _
                             "MIN(`" + m_COLS_NAME(COLS.序号) + "`), " + _
                             "MAX(`" + m_COLS_NAME(COLS.序号) + "`) " + _
                             " FROM `" + cst_TABLE_NAME + "`"
        Dim datas(0) As Object
        If SQL_DataReader(RIGHTS.READ_WRITE, qcmd, datas) Then
            Try
                Count = CInt(datas(0))
                minIndex = CInt(datas(1))
                maxIndex = CInt(datas(2))
                Return ERROR_CODE.SUCCESS
            Catch ex As Exception

            End Try
        End If
        Return ERROR_CODE.ACCESS
    End Function


    Public Function CheckPartNumber(ByVal 料号PN As String, _
                                   ByRef isExist As Boolean) As ERROR_CODE
        If (AccessRight And RIGHTS.READ) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qCmd As String = "SELECT `" & m_COLS_NAME(COLS.料号PN) & "` FROM `" & cst_TABLE_NAME & "` WHERE "
        ' gbk_chinese_ci makes the match case-insensitive, so "ab-1" finds a stored "AB-1".
        qCmd += "`" & m_COLS_NAME(COLS.料号PN) & "` COLLATE gbk_chinese_ci ='" + SqlText(料号PN) + "'"
        Dim tbl As DataTable = New DataTable
        If SQL_Query(RIGHTS.READ_WRITE, qCmd, tbl) Then
            ' isExist is set only when the query ran; on ACCESS it keeps the caller's value.
            isExist = False
            If tbl.Rows.Count > 0 Then
                isExist = True
            End If
            Return ERROR_CODE.SUCCESS
        End If
        Return ERROR_CODE.ACCESS
    End Function

    Public Function GetStockSum(ByVal 仓库 As String, ByVal 库位 As String, ByRef isExist As Boolean) As Integer
        If (AccessRight And RIGHTS.READ) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qCmd As String = "SELECT `库位库存` FROM `原料库存表` WHERE "
        qCmd += "`仓库` COLLATE gbk_chinese_ci ='" + SqlText(仓库) + "' AND `库位` COLLATE gbk_chinese_ci ='" + SqlText(库位) + "'"
        Dim tbl As DataTable = New DataTable
        If SQL_Query(RIGHTS.MANAGE, qCmd, tbl) Then
            isExist = False
            If tbl.Rows.Count > 0 Then
                isExist = True
                ' When several rows match 仓库 and 库位, the last row's 库位库存 is used. CInt of its text
                ' rounds "12.6" to 13, and an empty or non-numeric value throws here.
                Return CInt(tbl.Rows.Item(tbl.Rows.Count - 1).Item(0).ToString())
            End If
        End If
        ' 0 is returned both when no row matches and when the query fails. isExist tells the two
        ' apart only in the first case.
        Return 0
    End Function
End Class
