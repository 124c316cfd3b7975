' Dialog for adding one supplier: on load it lists the supplier table's column names down a
' two-column grid, and OK sends each grid row's name and value to CSupplier.AddItem, closing only
' on success.
Imports FlexCell

Public Class dlg_AddSupplier
    Private m_Supplier As New CSupplier

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Save() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    '获取字段名称
    Private Function GetSectionNameList() As Boolean
        GetSectionNameList = True

        Dim rTable As New DataTable
        rTable.Columns.Clear()
        rTable.Rows.Clear()
        rTable.Clear()

        Grid1.Cols = 2
        Grid1.Rows = 1
        Grid1.Column(0).Width = 200
        Grid1.Column(1).Width = 200
        Grid1.Column(0).Alignment = AlignmentEnum.MiddleCenter
        Grid1.Column(1).Alignment = AlignmentEnum.MiddleCenter
        Grid1.Cell(0, 0).Text = "字段名称"
        Grid1.Cell(0, 1).Text = "值"
        ' WHERE 0 matches no row, so the result holds the table's columns without any data.
        If SQL_Query(COL_RIGHTS.供应商管理, "SELECT * FROM `" & CSupplier.cst_TABLE_NAME & "` WHERE 0", rTable) Then
            Dim iR As Integer = 1
            For I As Integer = 0 To rTable.Columns.Count - 1 Step 1
                Grid1.Rows += 1
                Grid1.Cell(iR, 0).Text = rTable.Columns(I).ColumnName
                iR += 1
            Next
            ' Blocks typing into the first field's value cell; Save still reads and sends that
            ' cell's text.
            If Grid1.Rows > 1 Then Grid1.Cell(1, 1).Locked = True
        Else
            GetSectionNameList = False
        End If
    End Function

    Private Sub dlg_AddSupplier_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '获取字段列表
        GetSectionNameList()
    End Sub

    Private Function Save() As Boolean
        ' Row 0 is the header and Dim X(n) makes n+1 elements, so 38 fields give Rows 39,
        ' NumOfParas 37 and arrays matching rows 1 to 38.
        Dim NumOfParas As Integer = Me.Grid1.Rows - 2
        Dim SectionName(NumOfParas) As String
        Dim Value(NumOfParas) As String
        Dim iR As Integer
        iR = 1
        For I As Integer = 0 To NumOfParas Step 1
            SectionName(I) = Grid1.Cell(iR, 0).Text
            Value(I) = Grid1.Cell(iR, 1).Text
            iR += 1
        Next


        Dim err As ERROR_CODE = m_Supplier.AddItem(SectionName, Value)
        If err = ERROR_CODE.SUCCESS Then
            Return True
        Else
            MsgBox(GetErrorCodeString(err))
            Return False
        End If
    End Function
End Class
