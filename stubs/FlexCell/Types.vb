' Stand-in for the FlexCell grid control, written from this project's callers.
' Enums, the per-column combo box settings, and the handles Grid hands out.
Namespace FlexCell

    Public Enum CellTypeEnum
        TextBox = 0 : GeneralCell = 0 : [String] = 0
        ComboBox = 1 : ComboBoxCell = 1
        CheckBox = 2 : CheckBoxCell = 2
        Calendar = 3 : CalendarCell = 3 : [DateTime] = 3
    End Enum

    Public Enum SelectionModeEnum
        CellSelect = 0 : Cell = 0
        ByRow = 1 : SelectByRow = 1
    End Enum

    Public Enum AlignmentEnum
        CenterCenter = 10 : MiddleCenter = 10 : CenterMiddle = 10
    End Enum

    Public Enum SortIndicatorStyleEnum
        Arrow = 0 : Light = 1 : Triangle = 2 : UpTriangle = 3 : Advanced = 4 : Picture = 5 : Image = 6
        SortDoubleArrow = 7 : SortIndicatorStyleHeader = 8 : CenterRightAlignment = 9 : sisGrid = 10 : sisLinedMarks = 11
    End Enum

    Public Enum BorderStyleEnum
        None = 0 : FixedThin = 1
    End Enum

    Public Enum MaskEnum
        None = 0
    End Enum

    Public Enum GridDataBindingEnum
        gdBindColName = 1
    End Enum

    ''' <summary>Drop-down settings of one column; the list is read each time the editor opens.</summary>
    Public Class ComboBox
        Public Property DataSource As Object
        Public Property Locked As Boolean
        Public Property AutoComplete As Boolean

        Friend Function Items() As List(Of String)
            Dim l As New List(Of String)
            If TypeOf DataSource Is IEnumerable AndAlso Not TypeOf DataSource Is String Then
                For Each o In CType(DataSource, IEnumerable)
                    If o IsNot Nothing Then l.Add(o.ToString())
                Next
            End If
            Return l
        End Function
    End Class

    ''' <summary>A live handle on one cell.</summary>
    Public Class GridCell
        Private ReadOnly g As Grid
        Private ReadOnly r, c As Integer
        Friend Sub New(grid As Grid, row As Integer, col As Integer)
            g = grid : r = row : c = col
        End Sub
        Public ReadOnly Property Row As Integer
            Get
                Return r
            End Get
        End Property
        Private Function D() As CellData
            Return g.GetData(r, c, False)
        End Function
        Private Function W() As CellData
            Return g.GetData(r, c, True)
        End Function
        Public Property Text As String
            Get
                Dim x = D()
                Return If(x Is Nothing, "", x.Text)
            End Get
            Set(value As String)
                Dim x = W()
                If x IsNot Nothing Then x.Text = If(value, "") : g.Changed()
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Dim x = D()
                If x IsNot Nothing AndAlso Not x.BackColor.IsEmpty Then Return x.BackColor
                Return If(r < g.FixedRows OrElse c < g.FixedCols, g.BackColorFixed, g.BackColor1)
            End Get
            Set(value As Color)
                Dim x = W()
                If x IsNot Nothing Then x.BackColor = value : g.Changed()
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Dim x = D()
                If x IsNot Nothing AndAlso Not x.ForeColor.IsEmpty Then Return x.ForeColor
                Return g.ForeColor
            End Get
            Set(value As Color)
                Dim x = W()
                If x IsNot Nothing Then x.ForeColor = value : g.Changed()
            End Set
        End Property
        Public ReadOnly Property BooleanValue As Boolean
            Get
                Dim t = Text.Trim()
                Return t = "1" OrElse String.Equals(t, "True", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public ReadOnly Property DoubleValue As Double
            Get
                Dim v As Double
                If Double.TryParse(Text.Trim(), v) Then Return v
                Return 0
            End Get
        End Property
        Public ReadOnly Property IntegerValue As Integer
            Get
                Dim v = DoubleValue
                If v > Integer.MaxValue OrElse v < Integer.MinValue Then Return 0
                Return CInt(Math.Truncate(v))
            End Get
        End Property
        Public Property Locked As Boolean
            Get
                Dim x = D()
                Return x IsNot Nothing AndAlso x.Locked
            End Get
            Set(value As Boolean)
                Dim x = W()
                If x IsNot Nothing Then x.Locked = value
            End Set
        End Property
        Public Property Alignment As AlignmentEnum
            Get
                Dim x = D()
                Return If(x Is Nothing, CType(0, AlignmentEnum), x.Alignment)
            End Get
            Set(value As AlignmentEnum)
                Dim x = W()
                If x IsNot Nothing Then x.Alignment = value : g.Changed()
            End Set
        End Property
        Public Property FontBold As Boolean
            Get
                Dim x = D()
                Return x IsNot Nothing AndAlso x.FontBold
            End Get
            Set(value As Boolean)
                Dim x = W()
                If x IsNot Nothing Then x.FontBold = value : g.Changed()
            End Set
        End Property
        Public Property FontSize As Single
            Get
                Dim x = D()
                If x IsNot Nothing AndAlso x.FontSize > 0 Then Return x.FontSize
                Return Font.Size
            End Get
            Set(value As Single)
                Dim x = W()
                If x IsNot Nothing Then x.FontSize = value : g.Changed()
            End Set
        End Property
        Public Property Font As Font
            Get
                Dim x = D()
                If x IsNot Nothing AndAlso x.Font IsNot Nothing Then Return x.Font
                Return g.Font
            End Get
            Set(value As Font)
                Dim x = W()
                If x IsNot Nothing Then x.Font = value : g.Changed()
            End Set
        End Property
        Public ReadOnly Property ImageKey As String
            Get
                Dim x = D()
                Return If(x Is Nothing, "", x.ImageKey)
            End Get
        End Property
        Public Sub SetImage(key As String)
            Dim x = W()
            If x IsNot Nothing Then x.ImageKey = If(key, "") : g.Changed()
        End Sub
        Public Sub SetFocus()
            g.GoToCell(r, c, False)
        End Sub
    End Class

    ''' <summary>A live handle on one column.</summary>
    Public Class GridColumn
        Private ReadOnly g As Grid
        Private ReadOnly c As Integer
        Friend Sub New(grid As Grid, col As Integer)
            g = grid : c = col
        End Sub
        Private Function D() As ColumnData
            Return g.GetColumn(c)
        End Function
        Public Property Width As Integer
            Get
                Dim x = D()
                Return If(x Is Nothing, 0, x.Width)
            End Get
            Set(value As Integer)
                Dim x = D()
                If x IsNot Nothing Then x.Width = Math.Max(0, value) : g.Changed(True)
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Dim x = D()
                Return x IsNot Nothing AndAlso x.Locked
            End Get
            Set(value As Boolean)
                Dim x = D()
                If x IsNot Nothing Then x.Locked = value
            End Set
        End Property
        Public Property CellType As CellTypeEnum
            Get
                Dim x = D()
                Return If(x Is Nothing, CellTypeEnum.TextBox, x.CellType)
            End Get
            Set(value As CellTypeEnum)
                Dim x = D()
                If x IsNot Nothing Then x.CellType = value : g.Changed()
            End Set
        End Property
        Public Property Alignment As AlignmentEnum
            Get
                Dim x = D()
                Return If(x Is Nothing, CType(0, AlignmentEnum), x.Alignment)
            End Get
            Set(value As AlignmentEnum)
                Dim x = D()
                If x IsNot Nothing Then x.Alignment = value : g.Changed()
            End Set
        End Property
        Public Property Mask As MaskEnum
            Get
                Dim x = D()
                Return If(x Is Nothing, MaskEnum.None, x.Mask)
            End Get
            Set(value As MaskEnum)
                Dim x = D()
                If x IsNot Nothing Then x.Mask = value
            End Set
        End Property
    End Class

    ''' <summary>A handle on one row; all rows share one height.</summary>
    Public Class GridRow
        Private ReadOnly g As Grid
        Private ReadOnly r As Integer
        Friend Sub New(grid As Grid, row As Integer)
            g = grid : r = row
        End Sub
        Public Property Height As Integer
            Get
                Return g.DefaultRowHeight
            End Get
            Set(value As Integer)
                g.DefaultRowHeight = value
            End Set
        End Property
        Public Sub Delete()
            g.RemoveItem(r)
        End Sub
    End Class

    ''' <summary>An inclusive block of cells.</summary>
    Public Class GridRange
        Private ReadOnly g As Grid
        Private ReadOnly r1, c1, r2, c2 As Integer
        Friend Sub New(grid As Grid, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            g = grid
            r1 = Math.Min(row1, row2) : r2 = Math.Max(row1, row2)
            c1 = Math.Min(col1, col2) : c2 = Math.Max(col1, col2)
        End Sub
        Public Sub Merge()
            g.AddMerge(r1, c1, r2, c2)
        End Sub
        Public WriteOnly Property BackColor As Color
            Set(value As Color)
                For r = r1 To r2
                    For c = c1 To c2
                        g.Cell(r, c).BackColor = value
                    Next
                Next
            End Set
        End Property
        Public WriteOnly Property Locked As Boolean
            Set(value As Boolean)
                For r = r1 To r2
                    For c = c1 To c2
                        g.Cell(r, c).Locked = value
                    Next
                Next
            End Set
        End Property
    End Class

    ''' <summary>The selected block; FirstRow/FirstCol is the current cell.</summary>
    Public Class GridSelection
        Private ReadOnly g As Grid
        Friend Sub New(grid As Grid)
            g = grid
        End Sub
        Public ReadOnly Property FirstRow As Integer
            Get
                Return g.SelTop
            End Get
        End Property
        Public ReadOnly Property FirstCol As Integer
            Get
                Return g.SelLeft
            End Get
        End Property
        Public Sub InsertRows()
            If g.SelTop < g.FixedRows OrElse g.SelTop >= g.Rows Then Return
            g.InsertRow(g.SelTop, g.SelBottom - g.SelTop + 1)
        End Sub
        Public Sub DeleteByRow()
            g.DeleteRows(g.SelTop, g.SelBottom)
        End Sub
        Public Sub ClearAll()
            g.HideSelection()
        End Sub
    End Class

    ''' <summary>One keyed picture of Grid.Images.</summary>
    Public Class GridImageItem
        Public Property Picture As System.Drawing.Image
    End Class

    ''' <summary>The keyed pictures that cells show through SetImage.</summary>
    Public Class GridImageCollection
        Private ReadOnly g As Grid
        Private ReadOnly items As New Dictionary(Of String, GridImageItem)
        Friend Sub New(grid As Grid)
            g = grid
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
        Public Sub Add(img As System.Drawing.Image, key As String)
            items(If(key, "")) = New GridImageItem With {.Picture = img}
            g.Changed()
        End Sub
        Public Sub Remove(key As String)
            If key IsNot Nothing AndAlso items.Remove(key) Then g.Changed()
        End Sub
        Public Sub Clear()
            items.Clear()
            g.Changed()
        End Sub
        Default Public ReadOnly Property Item(key As String) As GridImageItem
            Get
                Dim it As GridImageItem = Nothing
                If key IsNot Nothing AndAlso items.TryGetValue(key, it) Then Return it
                Return New GridImageItem()
            End Get
        End Property
    End Class

    Friend Class CellData
        Public Text As String = ""
        Public BackColor As Color = Color.Empty
        Public ForeColor As Color = Color.Empty
        Public Alignment As AlignmentEnum
        Public FontBold As Boolean
        Public FontSize As Single
        Public Font As Font
        Public Locked As Boolean
        Public ImageKey As String = ""
    End Class

    Friend Class ColumnData
        Public Width As Integer = 75
        Public Locked As Boolean
        Public CellType As CellTypeEnum
        Public Alignment As AlignmentEnum
        Public Mask As MaskEnum
    End Class

End Namespace
