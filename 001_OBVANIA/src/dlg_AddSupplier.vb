' Lets the user enter a new supplier in a two-column FlexCell grid, with one row per column of the
' supplier table and an editable value beside each. On load, the grid is built from the table's
' schema. When OK is pressed, Save reads the grid back into matching name and value arrays and
' hands them to m_Supplier.AddItem. Save depends on the row layout that the load step builds, with
' field rows starting at row 1.
Imports FlexCell

Public Class dlg_AddSupplier

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' If Save fails it has already shown the error, so the dialog stays open for the user to
        ' correct values.
        If Save() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private m_Supplier As New CSupplier

    Private Function GetSectionNameList() As Boolean

        Dim dt As New DataTable
        Dim bRes As Boolean = True

        dt.Columns.Clear()
        dt.Rows.Clear()
        dt.Clear()

        Grid1.Cols = 2
        Grid1.Rows = 1
        Grid1.Column(0).Width = 200
        Grid1.Column(1).Width = 200
        Grid1.Column(0).Alignment = AlignmentEnum.CenterMiddle
        Grid1.Column(1).Alignment = AlignmentEnum.CenterMiddle
        Grid1.Cell(0, 0).Text = "字段名称"
        Grid1.Cell(0, 1).Text = "值"

        ' The WHERE 0 condition matches no rows, so the query only fills dt's columns, giving one
        ' grid row per table field.
        If SQL_Query(RIGHTS.RIGHT_READ, "SELECT * FROM `" & CSupplier.cst_TABLE_NAME & "` WHERE 0", dt) = True Then
            Dim row As Integer = 1


            For i As Integer = 0 To dt.Columns.Count - 1
                Grid1.Rows += 1

                Grid1.Cell(row, 0).Text = dt.Columns(i).ColumnName
                row += 1
            Next

            If Grid1.Rows > 1 Then
                ' Locks the value cell of the first field so it cannot be edited.
                Grid1.Cell(1, 1).Locked = True
            End If
        Else
            bRes = False
        End If

        Return bRes

    End Function


    Private Sub dlg_AddSupplier_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        GetSectionNameList()
    End Sub

    ' 保存供应商信息
    Private Function Save() As Boolean
        ' Row 0 is the header, so for 5 fields Rows is 6 and iFieldNum is 4, and arrays with upper
        ' bound 4 hold all 5 fields.
        Dim iFieldNum As Integer = Grid1.Rows - 2
        Dim FieldList(iFieldNum) As String
        Dim strValues(iFieldNum) As String
        Dim row As Integer = 1


        For i As Integer = 0 To iFieldNum
            FieldList(i) = Grid1.Cell(row, 0).Text
            strValues(i) = Grid1.Cell(row, 1).Text
            row += 1
        Next

        Dim err As ERROR_CODE
        err = m_Supplier.AddItem(FieldList, strValues)

        If err = ERROR_CODE.SUCCESS Then
            Return True
        Else
            ' Shows the text for the returned code and returns False so the dialog stays open.
            MsgBox(GetErrorCodeString(err))
            Return False
        End If


    End Function


End Class
