' Stand-in for the FlexCell grid control, written from this project's callers.
' The model: sparse cell storage, columns, selection, binding to a DataTable, export.
' Drawing and user interaction are in GridView.vb.
Namespace FlexCell

    Partial Public Class Grid
        Inherits Control

#Region "Event arguments and events"
        Public Class ColWidthChangeEventArgs
            Inherits EventArgs
            Public ReadOnly Property Col As Integer
            Friend Sub New(col As Integer)
                Me.Col = col
            End Sub
        End Class

        Public Class CellChangeEventArgs
            Inherits EventArgs
            Public ReadOnly Property Row As Integer
            Public ReadOnly Property Col As Integer
            Friend Sub New(row As Integer, col As Integer)
                Me.Row = row : Me.Col = col
            End Sub
        End Class

        Public Class RowColChangeEventArgs
            Inherits EventArgs
            Public ReadOnly Property Row As Integer
            Public ReadOnly Property Col As Integer
            Friend Sub New(row As Integer, col As Integer)
                Me.Row = row : Me.Col = col
            End Sub
        End Class

        Public Class LeaveCellEventArgs
            Inherits EventArgs
            Public ReadOnly Property Row As Integer
            Public ReadOnly Property Col As Integer
            Friend Sub New(row As Integer, col As Integer)
                Me.Row = row : Me.Col = col
            End Sub
        End Class

        Public Class SelChangeEventArgs
            Inherits EventArgs
            Public ReadOnly Property FirstRow As Integer
            Friend Sub New(firstRow As Integer)
                Me.FirstRow = firstRow
            End Sub
        End Class

        Public Class BeforeUserDeleteRowEventArgs
            Inherits EventArgs
            Public Property Cancel As Boolean
        End Class

        Public Event CellChange(Sender As Object, e As CellChangeEventArgs)
        Public Event RowColChange(Sender As Object, e As RowColChangeEventArgs)
        Public Event LeaveCell(Sender As Object, e As LeaveCellEventArgs)
        Public Event SelChange(Sender As Object, e As SelChangeEventArgs)
        Public Event BeforeUserDeleteRow(Sender As Object, e As BeforeUserDeleteRowEventArgs)
        Public Event ColWidthChange(Sender As Object, e As ColWidthChangeEventArgs)
        Public Shadows Event Load(sender As Object, e As EventArgs)
#End Region

#Region "Storage"
        Friend Class RowData
            Public Cells As CellData()
            Public Bound As DataRow
        End Class

        ' One entry per row (Nothing while a row holds nothing), one per column.
        Private ReadOnly mData As New List(Of RowData)
        Private ReadOnly mCols As New List(Of ColumnData)
        Private ReadOnly mMerges As New List(Of Integer()) ' {row1, col1, row2, col2}
        Private ReadOnly mCombos As New Dictionary(Of Integer, ComboBox)
        Private mFixedRows As Integer = 1
        Private mFixedCols As Integer = 1
        Private mRowHeight As Integer = 20
        Private mTable As DataTable
        Private mBoundDefault As Boolean

        Friend Function GetData(r As Integer, c As Integer, create As Boolean) As CellData
            If r < 0 OrElse c < 0 OrElse r >= mData.Count OrElse c >= mCols.Count Then Return Nothing
            Dim rd = mData(r)
            If rd Is Nothing Then
                If Not create Then Return Nothing
                rd = New RowData()
                mData(r) = rd
            End If
            If rd.Cells Is Nothing OrElse rd.Cells.Length <= c Then
                If Not create Then Return Nothing
                ReDim Preserve rd.Cells(mCols.Count - 1)
            End If
            Dim cd = rd.Cells(c)
            If cd Is Nothing AndAlso create Then
                cd = New CellData()
                rd.Cells(c) = cd
            End If
            Return cd
        End Function

        Friend Function GetColumn(c As Integer) As ColumnData
            If c < 0 OrElse c >= mCols.Count Then Return Nothing
            Return mCols(c)
        End Function

        Private Function NewColumn(index As Integer) As ColumnData
            Return New ColumnData With {.Width = If(index = 0, 40, 75)}
        End Function

        Friend Function CellText(r As Integer, c As Integer) As String
            Dim d = GetData(r, c, False)
            Return If(d Is Nothing, "", d.Text)
        End Function

        Private Function BoundRow(r As Integer) As DataRow
            If r < 0 OrElse r >= mData.Count OrElse mData(r) Is Nothing Then Return Nothing
            Dim dr = mData(r).Bound
            If dr Is Nothing OrElse dr.RowState = DataRowState.Deleted OrElse dr.RowState = DataRowState.Detached Then Return Nothing
            Return dr
        End Function
#End Region

#Region "Size and handles"
        Public Property Rows As Integer
            Get
                Return mData.Count
            End Get
            Set(value As Integer)
                value = Math.Max(1, value)
                If value > mData.Count Then
                    mData.AddRange(New RowData(value - mData.Count - 1) {})
                ElseIf value < mData.Count Then
                    mData.RemoveRange(value, mData.Count - value)
                    mMerges.RemoveAll(Function(m) m(0) >= value)
                    ClampSelection()
                End If
                Changed(True)
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return mCols.Count
            End Get
            Set(value As Integer)
                value = Math.Max(1, value)
                While mCols.Count < value
                    mCols.Add(NewColumn(mCols.Count))
                End While
                If value < mCols.Count Then
                    mCols.RemoveRange(value, mCols.Count - value)
                    For Each rd In mData
                        If rd IsNot Nothing AndAlso rd.Cells IsNot Nothing AndAlso rd.Cells.Length > value Then ReDim Preserve rd.Cells(value - 1)
                    Next
                    mMerges.RemoveAll(Function(m) m(1) >= value)
                    For Each k In mCombos.Keys.Where(Function(i) i >= value).ToList()
                        mCombos.Remove(k)
                    Next
                    ClampSelection()
                End If
                Changed(True)
            End Set
        End Property

        Public Property FixedRows As Integer
            Get
                Return mFixedRows
            End Get
            Set(value As Integer)
                mFixedRows = Math.Max(0, value) : Changed(True)
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return mFixedCols
            End Get
            Set(value As Integer)
                mFixedCols = Math.Max(0, value) : Changed(True)
            End Set
        End Property

        Public Property DefaultRowHeight As Integer
            Get
                Return mRowHeight
            End Get
            Set(value As Integer)
                mRowHeight = Math.Max(4, value) : Changed(True)
            End Set
        End Property

        Public Function Cell(row As Integer, col As Integer) As GridCell
            Return New GridCell(Me, row, col)
        End Function

        Public Function Column(col As Integer) As GridColumn
            Return New GridColumn(Me, col)
        End Function

        Public Function Row(index As Integer) As GridRow
            Return New GridRow(Me, index)
        End Function

        Public Function Range(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer) As GridRange
            Return New GridRange(Me, row1, col1, row2, col2)
        End Function

        Public Function ComboBox(col As Integer) As ComboBox
            Dim cb As ComboBox = Nothing
            If Not mCombos.TryGetValue(col, cb) Then
                cb = New ComboBox()
                mCombos(col) = cb
            End If
            Return cb
        End Function

        Public ReadOnly Property Images As New GridImageCollection(Me)

        Friend Sub AddMerge(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            mMerges.RemoveAll(Function(m) m(0) <= r2 AndAlso r1 <= m(2) AndAlso m(1) <= c2 AndAlso c1 <= m(3))
            If r1 <> r2 OrElse c1 <> c2 Then mMerges.Add({r1, c1, r2, c2})
            Changed()
        End Sub

        ''' <summary>The merged block holding a cell, or Nothing.</summary>
        Friend Function MergeAt(r As Integer, c As Integer) As Integer()
            For Each m In mMerges
                If r >= m(0) AndAlso r <= m(2) AndAlso c >= m(1) AndAlso c <= m(3) Then Return m
            Next
            Return Nothing
        End Function
#End Region

#Region "Settings that hold their value"
        Private mLocked As Boolean
        Public Property Locked As Boolean
            Get
                Return mLocked
            End Get
            Set(value As Boolean)
                If value Then CommitEdit()
                mLocked = value : Changed(True)
            End Set
        End Property

        Public Property AllowUserSort As Boolean
        Public Property DisplayFocusRect As Boolean = True
        Public Property ExtendLastCol As Boolean
        Public Property DisplayRowArrow As Boolean
        Public Property BoldFixedCell As Boolean = True
        Public Property SortIndicatorStyle As SortIndicatorStyleEnum
        Public Property MouseWheelSpeed As Integer = 3
        Public Property CheckedImage As Bitmap
        Public Property UncheckedImage As Bitmap
        Public Property MultiSelect As Boolean = True
        Public Property SelectionMode As SelectionModeEnum

        Private mDisplayRowNumber As Boolean
        Public Property DisplayRowNumber As Boolean
            Get
                Return mDisplayRowNumber
            End Get
            Set(value As Boolean)
                mDisplayRowNumber = value : Changed()
            End Set
        End Property

        Private mAutoRedraw As Boolean = True
        Public Property AutoRedraw As Boolean
            Get
                Return mAutoRedraw
            End Get
            Set(value As Boolean)
                mAutoRedraw = value : Changed(True)
            End Set
        End Property

        ''' <summary>The normal cell background.</summary>
        Public ReadOnly Property BackColor1 As Color = Color.White

        Private mBackColorFixed As Color = SystemColors.Control
        Public Property BackColorFixed As Color
            Get
                Return mBackColorFixed
            End Get
            Set(value As Color)
                mBackColorFixed = value : Changed()
            End Set
        End Property

        Private mGridColor As Color = Color.FromArgb(192, 192, 192)
        Public Property GridColor As Color
            Get
                Return mGridColor
            End Get
            Set(value As Color)
                mGridColor = value : Changed()
            End Set
        End Property

        Private mDefaultFont As Font
        Public Shadows Property DefaultFont As Font
            Get
                Return If(mDefaultFont, Me.Font)
            End Get
            Set(value As Font)
                mDefaultFont = value
                If value IsNot Nothing Then Me.Font = value
            End Set
        End Property

        Private mBorderStyle As BorderStyleEnum = BorderStyleEnum.FixedThin
        Public Shadows Property BorderStyle As BorderStyleEnum
            Get
                Return mBorderStyle
            End Get
            Set(value As BorderStyleEnum)
                mBorderStyle = value : Changed(True)
            End Set
        End Property
#End Region

#Region "Selection"
        ' Current cell (the anchor) and the far corner of the selected block; -1 while none.
        Private mCurRow As Integer = -1, mCurCol As Integer = -1
        Private mEndRow As Integer = -1, mEndCol As Integer = -1
        Private mSelHidden As Boolean
        Private mMouseRow As Integer = -1, mMouseCol As Integer = -1

        Public ReadOnly Property Selection As New GridSelection(Me)

        Friend ReadOnly Property SelTop As Integer
            Get
                Return Math.Min(mCurRow, mEndRow)
            End Get
        End Property
        Friend ReadOnly Property SelBottom As Integer
            Get
                Return Math.Max(mCurRow, mEndRow)
            End Get
        End Property
        Friend ReadOnly Property SelLeft As Integer
            Get
                Return Math.Min(mCurCol, mEndCol)
            End Get
        End Property
        Friend ReadOnly Property SelRight As Integer
            Get
                Return Math.Max(mCurCol, mEndCol)
            End Get
        End Property

        Public ReadOnly Property ActiveCell As GridCell
            Get
                If mCurRow < 0 OrElse mCurCol < 0 Then Return Nothing
                Return Cell(mCurRow, mCurCol)
            End Get
        End Property

        Public ReadOnly Property MouseRow As Integer
            Get
                Return mMouseRow
            End Get
        End Property

        Public ReadOnly Property MouseCol As Integer
            Get
                Return mMouseCol
            End Get
        End Property

        Friend Sub HideSelection()
            mSelHidden = True
            Changed()
        End Sub

        Private Sub ClampSelection()
            If mCurRow >= Rows + NewRowCount() Then mCurRow = Rows - 1
            If mEndRow >= Rows + NewRowCount() Then mEndRow = Rows - 1
            If mCurCol >= Cols Then mCurCol = Cols - 1
            If mEndCol >= Cols Then mEndCol = Cols - 1
            If mCurRow < mFixedRows OrElse mCurCol < 0 Then mCurRow = -1 : mCurCol = -1 : mEndRow = -1 : mEndCol = -1
        End Sub
#End Region

#Region "Rows: add, insert, remove, sort"
        Public Sub AddItem(text As String, redraw As Boolean)
            mData.Add(Nothing)
            Dim parts = If(text, "").Split(ControlChars.Tab)
            For i = 0 To parts.Length - 1
                If parts(i) <> "" Then Cell(mData.Count - 1, mFixedCols + i).Text = parts(i)
            Next
            If redraw Then Changed(True)
        End Sub

        Public Sub InsertRow(row As Integer, count As Integer)
            If row < 0 OrElse row > mData.Count OrElse count <= 0 Then Return
            mData.InsertRange(row, New RowData(count - 1) {})
            Changed(True)
        End Sub

        Public Sub RemoveItem(row As Integer)
            DeleteRows(row, row)
        End Sub

        ''' <summary>Removes data rows r1..r2 (fixed rows never), deleting their bound DataRows.</summary>
        Friend Sub DeleteRows(r1 As Integer, r2 As Integer)
            r1 = Math.Max(r1, mFixedRows) : r2 = Math.Min(r2, mData.Count - 1)
            If r2 < r1 Then Return
            For r = r1 To r2
                Dim dr = BoundRow(r)
                If dr IsNot Nothing Then dr.Delete()
            Next
            mData.RemoveRange(r1, r2 - r1 + 1)
            If mCurRow > r2 Then mCurRow -= r2 - r1 + 1
            mEndRow = mCurRow
            ClampSelection()
            Changed(True)
        End Sub

        ''' <summary>Sorts the data rows by one column; blank cells stay at the bottom.</summary>
        Friend Sub SortRows(col As Integer, ascending As Boolean)
            If mData.Count <= mFixedRows + 1 Then Return
            Dim body = mData.GetRange(mFixedRows, mData.Count - mFixedRows)
            Dim key = Function(rd As RowData) As String
                          If rd Is Nothing OrElse rd.Cells Is Nothing OrElse rd.Cells.Length <= col OrElse rd.Cells(col) Is Nothing Then Return ""
                          Return rd.Cells(col).Text
                      End Function
            Dim cmp = Function(a As RowData, b As RowData) As Integer
                          Dim x = key(a), y = key(b), dx, dy As Double
                          If x = "" OrElse y = "" Then Return If(x = "", 1, 0) - If(y = "", 1, 0)
                          Dim res As Integer
                          If Double.TryParse(x, dx) AndAlso Double.TryParse(y, dy) Then
                              res = dx.CompareTo(dy)
                          Else
                              res = String.Compare(x, y, StringComparison.CurrentCulture)
                          End If
                          Return If(ascending, res, -res)
                      End Function
            ' A stable merge of the rows by the key.
            Dim sorted = body.Select(Function(rd, i) New KeyValuePair(Of Integer, RowData)(i, rd)).ToList()
            sorted.Sort(Function(a, b)
                            Dim c = cmp(a.Value, b.Value)
                            Return If(c <> 0, c, a.Key.CompareTo(b.Key))
                        End Function)
            For i = 0 To sorted.Count - 1
                mData(mFixedRows + i) = sorted(i).Value
            Next
            Changed()
        End Sub
#End Region

#Region "NewFile and data binding"
        Public Sub NewFile()
            CancelEdit()
            mData.Clear()
            mCols.Clear()
            mMerges.Clear()
            mCombos.Clear()
            mTable = Nothing
            mFixedRows = 1 : mFixedCols = 1
            mCurRow = -1 : mCurCol = -1 : mEndRow = -1 : mEndCol = -1
            ResetSort()
            Rows = 1
            Cols = 1
        End Sub

        Public Sub SetDataBinding(source As Object, member As String, flag As Boolean, Optional mode As Integer = 0)
            Dim table As DataTable = Nothing
            If TypeOf source Is DataTable Then
                table = CType(source, DataTable)
            ElseIf TypeOf source Is DataView Then
                table = CType(source, DataView).Table
            ElseIf TypeOf source Is DataSet Then
                Dim ds = CType(source, DataSet)
                table = If(String.IsNullOrEmpty(member), If(ds.Tables.Count > 0, ds.Tables(0), Nothing), ds.Tables(member))
            End If
            Dim redraw = mAutoRedraw
            mAutoRedraw = False
            NewFile()
            If table Is Nothing Then
                mAutoRedraw = redraw : Changed(True)
                Return
            End If
            Dim headers = If(mode = GridDataBindingEnum.gdBindColName, 1, 2)
            mFixedRows = headers
            Cols = table.Columns.Count + 1
            Rows = headers
            For h = 0 To headers - 1
                For i = 0 To table.Columns.Count - 1
                    Cell(h, i + 1).Text = table.Columns(i).ColumnName
                Next
            Next
            For Each dr As DataRow In table.Rows
                If dr.RowState = DataRowState.Deleted Then Continue For
                AppendBoundRow(dr)
            Next
            mTable = table
            mAutoRedraw = redraw
            Changed(True)
        End Sub

        Private Sub AppendBoundRow(dr As DataRow)
            Dim rd As New RowData With {.Bound = dr}
            ReDim rd.Cells(mCols.Count - 1)
            For i = 0 To dr.Table.Columns.Count - 1
                Dim t = FormatValue(dr(i))
                If t <> "" Then rd.Cells(i + 1) = New CellData With {.Text = t}
            Next
            mData.Add(rd)
        End Sub

        Private Shared Function FormatValue(o As Object) As String
            If o Is Nothing OrElse TypeOf o Is DBNull OrElse TypeOf o Is Byte() Then Return ""
            If TypeOf o Is DateTime Then
                Dim d = CDate(o)
                Return d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"))
            End If
            Return o.ToString()
        End Function

        ''' <summary>The blank new-record row below the last row (a bound grid the user may edit).</summary>
        Friend Function NewRowCount() As Integer
            Return If(mTable IsNot Nothing AndAlso Not Locked, 1, 0)
        End Function

        ''' <summary>Writes a user's edit of (r, c) into the bound DataRow; False if the value does not fit the column.</summary>
        Private Function WriteBound(r As Integer, c As Integer, text As String) As Boolean
            If mTable Is Nothing OrElse c < 1 OrElse c > mTable.Columns.Count Then Return True
            Dim dc = mTable.Columns(c - 1)
            If dc.ReadOnly OrElse dc.AutoIncrement AndAlso text = "" Then Return True
            Dim value As Object
            Try
                If text = "" Then
                    value = If(dc.DataType Is GetType(String), CObj(""), DBNull.Value)
                ElseIf dc.DataType Is GetType(Boolean) Then
                    value = (text = "1" OrElse text.Equals("True", StringComparison.OrdinalIgnoreCase))
                ElseIf dc.DataType Is GetType(TimeSpan) Then
                    value = TimeSpan.Parse(text)
                Else
                    value = Convert.ChangeType(text, dc.DataType)
                End If
            Catch ex As Exception
                Return False
            End Try
            Dim dr = BoundRow(r)
            Try
                If dr Is Nothing Then
                    If r < mData.Count Then Return True ' a row the caller added, not bound
                    dr = mTable.NewRow()
                    dr(dc) = value
                    mTable.Rows.Add(dr)
                    AppendBoundRow(dr)
                Else
                    dr(dc) = value
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>Commits the open editor, into the bound DataTable too.</summary>
        Public Sub EndCurrentEdit()
            CommitEdit()
        End Sub
#End Region

#Region "Export"
        Public Function ExportToExcel(fileName As String, exportFixedRows As Boolean, exportFixedCols As Boolean) As Boolean
            Try
                CommitEdit()
                Dim r0 = If(exportFixedRows, 0, mFixedRows), c0 = If(exportFixedCols, 0, mFixedCols)
                Dim number As New System.Text.RegularExpressions.Regex("^-?(0|[1-9][0-9]{0,14})(\.[0-9]+)?$")
                Dim sb As New StringBuilder()
                sb.AppendLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                sb.AppendLine("<?mso-application progid=""Excel.Sheet""?>")
                sb.AppendLine("<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:o=""urn:schemas-microsoft-com:office:office"" xmlns:x=""urn:schemas-microsoft-com:office:excel"" xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet"">")
                sb.AppendLine(" <Worksheet ss:Name=""Sheet1"">")
                sb.AppendLine("  <Table>")
                For c = c0 To Cols - 1
                    sb.AppendFormat("   <Column ss:Width=""{0}""/>", Math.Round(mCols(c).Width * 0.75, 1).ToString(Globalization.CultureInfo.InvariantCulture)).AppendLine()
                Next
                For r = r0 To Rows - 1
                    sb.Append("   <Row>")
                    Dim written = c0 - 1
                    For c = c0 To Cols - 1
                        Dim m = MergeAt(r, c)
                        Dim tr = r, tc = c, across = 0, down = 0
                        If m IsNot Nothing Then
                            If r <> Math.Max(m(0), r0) OrElse c <> Math.Max(m(1), c0) Then Continue For
                            tr = m(0) : tc = m(1)
                            across = Math.Min(m(3), Cols - 1) - c : down = Math.Min(m(2), Rows - 1) - r
                        End If
                        Dim text = CellText(tr, tc)
                        If text = "" AndAlso across = 0 AndAlso down = 0 Then Continue For
                        sb.Append("<Cell")
                        If c <> written + 1 Then sb.AppendFormat(" ss:Index=""{0}""", c - c0 + 1)
                        If across > 0 Then sb.AppendFormat(" ss:MergeAcross=""{0}""", across)
                        If down > 0 Then sb.AppendFormat(" ss:MergeDown=""{0}""", down)
                        sb.AppendFormat("><Data ss:Type=""{0}"">{1}</Data></Cell>", If(number.IsMatch(text), "Number", "String"), XmlText(text))
                        written = c + across
                    Next
                    sb.AppendLine("</Row>")
                Next
                sb.AppendLine("  </Table>")
                sb.AppendLine(" </Worksheet>")
                sb.AppendLine("</Workbook>")
                File.WriteAllText(fileName, sb.ToString(), New UTF8Encoding(False))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function ExportToXML(fileName As String) As Boolean
            Try
                CommitEdit()
                Dim sb As New StringBuilder()
                sb.AppendLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                sb.AppendFormat("<Grid Rows=""{0}"" Cols=""{1}"" FixedRows=""{2}"" FixedCols=""{3}"">", Rows, Cols, mFixedRows, mFixedCols).AppendLine()
                For c = 0 To Cols - 1
                    sb.AppendFormat(" <Column Index=""{0}"" Width=""{1}"" CellType=""{2}"" Locked=""{3}""/>", c, mCols(c).Width, CInt(mCols(c).CellType), mCols(c).Locked).AppendLine()
                Next
                For r = 0 To Rows - 1
                    Dim rd = mData(r)
                    If rd Is Nothing OrElse rd.Cells Is Nothing Then Continue For
                    sb.AppendFormat(" <Row Index=""{0}"">", r)
                    For c = 0 To rd.Cells.Length - 1
                        Dim cd = rd.Cells(c)
                        If cd Is Nothing Then Continue For
                        sb.AppendFormat("<Cell Col=""{0}""", c)
                        If Not cd.BackColor.IsEmpty Then sb.AppendFormat(" BackColor=""#{0:X8}""", cd.BackColor.ToArgb())
                        If Not cd.ForeColor.IsEmpty Then sb.AppendFormat(" ForeColor=""#{0:X8}""", cd.ForeColor.ToArgb())
                        If cd.ImageKey <> "" Then sb.AppendFormat(" ImageKey=""{0}""", XmlText(cd.ImageKey))
                        sb.AppendFormat(">{0}</Cell>", XmlText(cd.Text))
                    Next
                    sb.AppendLine("</Row>")
                Next
                sb.AppendLine("</Grid>")
                File.WriteAllText(fileName, sb.ToString(), New UTF8Encoding(False))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Shared Function XmlText(s As String) As String
            Dim sb As New StringBuilder(s.Length)
            For Each ch In s
                Select Case ch
                    Case "&"c : sb.Append("&amp;")
                    Case "<"c : sb.Append("&lt;")
                    Case ">"c : sb.Append("&gt;")
                    Case """"c : sb.Append("&quot;")
                    Case ControlChars.Cr : sb.Append("&#13;")
                    Case ControlChars.Lf : sb.Append("&#10;")
                    Case ControlChars.Tab : sb.Append("&#9;")
                    Case Else
                        If AscW(ch) >= 32 Then sb.Append(ch)
                End Select
            Next
            Return sb.ToString()
        End Function
#End Region

    End Class

End Namespace
