' Stand-in for the FlexCell grid control, written from this project's callers.
' Drawing, scrolling, mouse and keyboard, and the cell editors.
Namespace FlexCell

    Partial Public Class Grid

        Private WithEvents VBar As New VScrollBar()
        Private WithEvents HBar As New HScrollBar()
        Private mTopRow As Integer = 1, mLeftCol As Integer = 1
        Private mUpdatingBars, mInvalidPending, mLoaded, mRowSel As Boolean
        Private mSortCol As Integer = -1, mSortAsc As Boolean
        Private mResizeCol As Integer = -1, mResizeX, mResizeW0 As Integer
        Private ReadOnly mFonts As New Dictionary(Of String, Font)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            TabStop = True
            BackColor = SystemColors.AppWorkspace
            VBar.Visible = False : HBar.Visible = False
            VBar.Cursor = Cursors.Default : HBar.Cursor = Cursors.Default
            Controls.Add(VBar) : Controls.Add(HBar)
            Rows = 10 : Cols = 5
        End Sub

#Region "Layout and scrolling"
        Private ReadOnly Property TotalRows As Integer
            Get
                Return Rows + NewRowCount()
            End Get
        End Property

        Private ReadOnly Property ViewWidth As Integer
            Get
                Return ClientSize.Width - If(VBar.Visible, VBar.Width, 0)
            End Get
        End Property

        Private ReadOnly Property ViewHeight As Integer
            Get
                Return ClientSize.Height - If(HBar.Visible, HBar.Height, 0)
            End Get
        End Property

        Private Function FixedWidth() As Integer
            Dim w = 0
            For c = 0 To Math.Min(FixedCols, Cols) - 1
                w += GetColumn(c).Width
            Next
            Return w
        End Function

        Private Function ColWidth(c As Integer) As Integer
            Dim w = GetColumn(c).Width
            If ExtendLastCol AndAlso c = Cols - 1 Then w = Math.Max(w, ViewWidth - ColLeft(c))
            Return w
        End Function

        Private Function ColLeft(c As Integer) As Integer
            If c < FixedCols Then
                Dim x = 0
                For i = 0 To c - 1
                    x += GetColumn(i).Width
                Next
                Return x
            End If
            Dim s = FixedWidth()
            For i = mLeftCol To c - 1
                s += GetColumn(i).Width
            Next
            For i = c To mLeftCol - 1
                s -= GetColumn(i).Width
            Next
            Return s
        End Function

        Private Function RowTop(r As Integer) As Integer
            Return If(r < FixedRows, r * DefaultRowHeight, (FixedRows + r - mTopRow) * DefaultRowHeight)
        End Function

        Private Function CellRect(r As Integer, c As Integer) As Rectangle
            Return New Rectangle(ColLeft(c), RowTop(r), ColWidth(c), DefaultRowHeight)
        End Function

        Private Function VisibleRowCount() As Integer
            Return Math.Max(1, (ViewHeight - FixedRows * DefaultRowHeight) \ DefaultRowHeight)
        End Function

        Friend Sub Changed(Optional layout As Boolean = False)
            If Not mAutoRedraw OrElse Not IsHandleCreated Then Return
            If layout Then UpdateScrollBars()
            If Not mInvalidPending Then mInvalidPending = True : Invalidate()
        End Sub

        Public Overrides Sub Refresh()
            UpdateScrollBars()
            MyBase.Refresh()
        End Sub

        Private Sub UpdateScrollBars()
            If mUpdatingBars Then Return
            mUpdatingBars = True
            Try
                Dim h = DefaultRowHeight
                Dim scrollRows = Math.Max(0, TotalRows - FixedRows)
                Dim contentW = 0
                For c = 0 To Cols - 1
                    contentW += GetColumn(c).Width
                Next
                Dim needV = False, needH = False
                For pass = 1 To 2
                    Dim availH = ClientSize.Height - If(needH, HBar.Height, 0)
                    Dim availW = ClientSize.Width - If(needV, VBar.Width, 0)
                    needV = TotalRows * h > availH
                    needH = contentW > availW
                Next
                VBar.Visible = needV : HBar.Visible = needH
                VBar.SetBounds(ClientSize.Width - VBar.Width, 0, VBar.Width, ClientSize.Height - If(needH, HBar.Height, 0))
                HBar.SetBounds(0, ClientSize.Height - HBar.Height, ClientSize.Width - If(needV, VBar.Width, 0), HBar.Height)
                ' Rows scroll by one, columns by one; the last page ends at the last row/column.
                Dim page = VisibleRowCount()
                Dim maxTop = Math.Max(0, scrollRows - page)
                mTopRow = Math.Max(FixedRows, Math.Min(mTopRow, FixedRows + maxTop))
                SetBar(VBar, Math.Max(0, scrollRows - 1), Math.Max(1, page), mTopRow - FixedRows)
                Dim maxLeft = Cols - 1, room = ViewWidth - FixedWidth()
                While maxLeft > FixedCols AndAlso room - GetColumn(maxLeft).Width - GetColumn(maxLeft - 1).Width >= 0
                    room -= GetColumn(maxLeft).Width
                    maxLeft -= 1
                End While
                If Not needH Then maxLeft = FixedCols
                mLeftCol = Math.Max(FixedCols, Math.Min(mLeftCol, Math.Max(FixedCols, maxLeft)))
                SetBar(HBar, Math.Max(0, maxLeft - FixedCols), 1, mLeftCol - FixedCols)
            Finally
                mUpdatingBars = False
            End Try
        End Sub

        Private Shared Sub SetBar(bar As ScrollBar, max As Integer, large As Integer, value As Integer)
            bar.Minimum = 0
            If bar.Value > max Then bar.Value = 0
            bar.Maximum = max
            bar.LargeChange = Math.Min(large, max + 1)
            bar.SmallChange = 1
            bar.Value = Math.Max(0, Math.Min(value, max))
        End Sub

        Private Sub Bar_ValueChanged(sender As Object, e As EventArgs) Handles VBar.ValueChanged, HBar.ValueChanged
            If mUpdatingBars Then Return
            CommitEdit()
            mTopRow = FixedRows + VBar.Value
            mLeftCol = FixedCols + HBar.Value
            Invalidate()
        End Sub

        Private Sub EnsureVisible(r As Integer, c As Integer)
            If r >= FixedRows Then
                If r < mTopRow Then mTopRow = r
                If r >= mTopRow + VisibleRowCount() Then mTopRow = r - VisibleRowCount() + 1
            End If
            If c >= FixedCols AndAlso c < Cols Then
                If c < mLeftCol Then mLeftCol = c
                While mLeftCol < c AndAlso ColLeft(c) + GetColumn(c).Width > ViewWidth
                    mLeftCol += 1
                End While
            End If
            UpdateScrollBars()
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            If IsHandleCreated Then UpdateScrollBars()
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            UpdateScrollBars()
            If Not mLoaded Then mLoaded = True : RaiseEvent Load(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not VBar.Visible Then Return
            Dim v = VBar.Value - Math.Sign(e.Delta) * Math.Max(1, MouseWheelSpeed)
            VBar.Value = Math.Max(0, Math.Min(v, VBar.Maximum - VBar.LargeChange + 1))
        End Sub
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            mInvalidPending = False
            Dim g = e.Graphics
            g.Clear(BackColor)
            Dim h = DefaultRowHeight
            Dim fixedH = Math.Min(FixedRows, Rows) * h, fixedW = FixedWidth()
            Dim vw = ViewWidth, vh = ViewHeight
            Dim lastRow = Math.Min(TotalRows - 1, mTopRow + (vh - fixedH) \ h)
            Dim lastCol = mLeftCol
            While lastCol < Cols - 1 AndAlso ColLeft(lastCol) + GetColumn(lastCol).Width < vw
                lastCol += 1
            End While
            lastCol = Math.Min(lastCol, Cols - 1)
            Dim fr = Math.Min(FixedRows, Rows) - 1, fc = Math.Min(FixedCols, Cols) - 1
            DrawZone(g, mTopRow, lastRow, mLeftCol, lastCol, New Rectangle(fixedW, fixedH, vw - fixedW, vh - fixedH))
            DrawZone(g, mTopRow, lastRow, 0, fc, New Rectangle(0, fixedH, fixedW, vh - fixedH))
            DrawZone(g, 0, fr, mLeftCol, lastCol, New Rectangle(fixedW, 0, vw - fixedW, fixedH))
            DrawZone(g, 0, fr, 0, fc, New Rectangle(0, 0, fixedW, fixedH))
            If BorderStyle = BorderStyleEnum.FixedThin Then
                g.DrawRectangle(SystemPens.ControlDark, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            End If
        End Sub

        Private Sub DrawZone(g As Graphics, r1 As Integer, r2 As Integer, c1 As Integer, c2 As Integer, clip As Rectangle)
            If r2 < r1 OrElse c2 < c1 OrElse clip.Width <= 0 OrElse clip.Height <= 0 Then Return
            g.SetClip(clip)
            For r = r1 To r2
                For c = c1 To c2
                    If MergeAt(r, c) Is Nothing Then DrawCell(g, r, c, CellRect(r, c))
                Next
            Next
            For Each m In mMerges
                If m(0) <= r2 AndAlso m(2) >= r1 AndAlso m(1) <= c2 AndAlso m(3) >= c1 Then
                    Dim a = CellRect(m(0), m(1)), b = CellRect(Math.Min(m(2), Rows - 1), Math.Min(m(3), Cols - 1))
                    DrawCell(g, m(0), m(1), Rectangle.FromLTRB(a.Left, a.Top, b.Right, b.Bottom))
                End If
            Next
            g.ResetClip()
        End Sub

        Private Function IsSelected(r As Integer, c As Integer) As Boolean
            If mSelHidden OrElse mCurRow < 0 OrElse r < SelTop OrElse r > SelBottom Then Return False
            Return mRowSel OrElse (c >= SelLeft AndAlso c <= SelRight)
        End Function

        Private Function GetFont(d As CellData, fixedCell As Boolean) As Font
            Dim f = If(d IsNot Nothing AndAlso d.Font IsNot Nothing, d.Font, Font)
            Dim bold = (d IsNot Nothing AndAlso d.FontBold) OrElse (fixedCell AndAlso BoldFixedCell)
            Dim size = If(d IsNot Nothing AndAlso d.FontSize > 0, d.FontSize, f.Size)
            If Not bold AndAlso size = f.Size Then Return f
            Dim key = f.Name & "|" & size & "|" & CInt(f.Style Or If(bold, FontStyle.Bold, FontStyle.Regular))
            Dim r As Font = Nothing
            If Not mFonts.TryGetValue(key, r) Then
                r = New Font(f.FontFamily, size, f.Style Or If(bold, FontStyle.Bold, FontStyle.Regular), f.Unit)
                mFonts(key) = r
            End If
            Return r
        End Function

        Private Sub DrawCell(g As Graphics, r As Integer, c As Integer, rc As Rectangle)
            Dim fixedCell = r < FixedRows OrElse c < FixedCols
            Dim d = GetData(r, c, False)
            Dim bg = If(d IsNot Nothing AndAlso Not d.BackColor.IsEmpty, d.BackColor, If(fixedCell, BackColorFixed, BackColor1))
            Using b As New SolidBrush(bg)
                g.FillRectangle(b, rc)
            End Using
            Dim current = (r = mCurRow AndAlso c = mCurCol AndAlso Not mSelHidden)
            If Not fixedCell AndAlso IsSelected(r, c) AndAlso (Not current OrElse mRowSel OrElse Not DisplayFocusRect) Then
                Using b As New SolidBrush(Color.FromArgb(80, SystemColors.Highlight))
                    g.FillRectangle(b, rc)
                End Using
            End If
            Dim text = If(d Is Nothing, "", d.Text)
            If c = 0 AndAlso r >= FixedRows Then
                If r >= Rows Then text = "*" Else If DisplayRowNumber Then text = (r - FixedRows + 1).ToString() : d = Nothing
                If DisplayRowArrow AndAlso r = mCurRow AndAlso Not mSelHidden Then
                    Dim cy = rc.Top + rc.Height \ 2
                    g.FillPolygon(Brushes.Black, {New Point(rc.Left + 3, cy - 4), New Point(rc.Left + 7, cy), New Point(rc.Left + 3, cy + 4)})
                End If
            End If
            Dim inner = Rectangle.Inflate(rc, -2, -1)
            Dim colData = GetColumn(c)
            If Not fixedCell AndAlso colData IsNot Nothing AndAlso colData.CellType = CellTypeEnum.CheckBox AndAlso r < Rows Then
                DrawCheck(g, rc, Cell(r, c).BooleanValue)
                text = ""
            ElseIf d IsNot Nothing AndAlso d.ImageKey <> "" Then
                Dim pic = Images.Item(d.ImageKey).Picture
                If pic IsNot Nothing AndAlso pic.Width > 0 AndAlso pic.Height > 0 Then
                    Dim s = Math.Min(inner.Width / pic.Width, inner.Height / pic.Height)
                    Dim w = CInt(pic.Width * s), ih = CInt(pic.Height * s)
                    g.DrawImage(pic, New Rectangle(inner.Left + (inner.Width - w) \ 2, inner.Top + (inner.Height - ih) \ 2, w, ih))
                End If
            End If
            If text <> "" Then
                Dim align = If(d IsNot Nothing AndAlso d.Alignment <> 0, d.Alignment, If(colData IsNot Nothing, colData.Alignment, 0))
                Using sf As New StringFormat(StringFormatFlags.NoWrap)
                    sf.LineAlignment = StringAlignment.Center
                    sf.Alignment = If(fixedCell OrElse align = AlignmentEnum.CenterCenter, StringAlignment.Center, StringAlignment.Near)
                    sf.Trimming = StringTrimming.EllipsisCharacter
                    Dim fc = If(d IsNot Nothing AndAlso Not d.ForeColor.IsEmpty, d.ForeColor, ForeColor)
                    Using b As New SolidBrush(fc)
                        g.DrawString(text, GetFont(d, fixedCell), b, inner, sf)
                    End Using
                End Using
            End If
            If r = FixedRows - 1 AndAlso c = mSortCol AndAlso rc.Width > 16 Then
                Dim x = rc.Right - 10, cy = rc.Top + rc.Height \ 2
                Dim pts = If(mSortAsc, {New Point(x - 4, cy + 2), New Point(x + 4, cy + 2), New Point(x, cy - 3)},
                                       {New Point(x - 4, cy - 2), New Point(x + 4, cy - 2), New Point(x, cy + 3)})
                g.FillPolygon(Brushes.DimGray, pts)
            End If
            Using p As New Pen(If(fixedCell, SystemColors.ControlDark, GridColor))
                g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
                g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
            End Using
            If current AndAlso DisplayFocusRect AndAlso Not mRowSel AndAlso Not fixedCell Then
                Using p As New Pen(Color.Black, 2)
                    g.DrawRectangle(p, rc.Left + 1, rc.Top + 1, rc.Width - 3, rc.Height - 3)
                End Using
            End If
        End Sub

        Private Sub DrawCheck(g As Graphics, rc As Rectangle, checked As Boolean)
            Dim img = If(checked, CheckedImage, UncheckedImage)
            If img IsNot Nothing Then
                g.DrawImage(img, rc.Left + (rc.Width - img.Width) \ 2, rc.Top + (rc.Height - img.Height) \ 2, img.Width, img.Height)
                Return
            End If
            Dim s = Math.Min(13, rc.Height - 4)
            Dim box As New Rectangle(rc.Left + (rc.Width - s) \ 2, rc.Top + (rc.Height - s) \ 2, s, s)
            g.FillRectangle(Brushes.White, box)
            g.DrawRectangle(Pens.DimGray, box)
            If checked Then
                Using p As New Pen(Color.Black, 2)
                    g.DrawLines(p, {New Point(box.Left + 3, box.Top + s \ 2), New Point(box.Left + s \ 2 - 1, box.Bottom - 3), New Point(box.Right - 3, box.Top + 3)})
                End Using
            End If
        End Sub
#End Region

#Region "Moving and selecting"
        ''' <summary>Makes (r, c) current; code calls raise no events, user moves raise LeaveCell, RowColChange, SelChange.</summary>
        Friend Sub GoToCell(r As Integer, c As Integer, user As Boolean, Optional extend As Boolean = False)
            If r < FixedRows OrElse r >= TotalRows OrElse c < 0 OrElse c >= Cols Then Return
            CommitEdit()
            Dim old = New Integer() {mCurRow, mCurCol, mEndRow, mEndCol}
            If extend AndAlso MultiSelect AndAlso mCurRow >= 0 Then
                mEndRow = r : mEndCol = c
            Else
                Dim moved = (r <> mCurRow OrElse c <> mCurCol)
                If user AndAlso moved AndAlso mCurRow >= 0 Then RaiseEvent LeaveCell(Me, New LeaveCellEventArgs(mCurRow, mCurCol))
                mCurRow = r : mCurCol = c : mEndRow = r : mEndCol = c
                If user AndAlso moved Then RaiseEvent RowColChange(Me, New RowColChangeEventArgs(r, c))
            End If
            mRowSel = (SelectionMode = SelectionModeEnum.ByRow)
            mSelHidden = False
            If user AndAlso (old(0) <> mCurRow OrElse old(1) <> mCurCol OrElse old(2) <> mEndRow OrElse old(3) <> mEndCol) Then
                RaiseEvent SelChange(Me, New SelChangeEventArgs(SelTop))
            End If
            EnsureVisible(r, c)
        End Sub

        Private Sub HitTest(x As Integer, y As Integer, ByRef r As Integer, ByRef c As Integer)
            r = -1 : c = -1
            If x < 0 OrElse y < 0 OrElse x >= ViewWidth OrElse y >= ViewHeight Then Return
            Dim h = DefaultRowHeight
            r = If(y < FixedRows * h, y \ h, mTopRow + (y - FixedRows * h) \ h)
            If r >= TotalRows Then r = -1
            For i = 0 To Cols - 1
                If i >= FixedCols AndAlso i < mLeftCol Then Continue For
                If x >= ColLeft(i) AndAlso x < ColLeft(i) + ColWidth(i) Then c = i : Exit For
            Next
        End Sub

        ''' <summary>The column whose right border is under x in a header row, or -1.</summary>
        Private Function BorderAt(x As Integer, y As Integer) As Integer
            If y >= FixedRows * DefaultRowHeight OrElse y < 0 Then Return -1
            For i = 0 To Cols - 1
                If i >= FixedCols AndAlso i < mLeftCol Then Continue For
                Dim right = ColLeft(i) + GetColumn(i).Width
                If Math.Abs(x - right) <= 3 Then Return i
            Next
            Return -1
        End Function

        Friend Function CanEdit(r As Integer, c As Integer) As Boolean
            If Locked OrElse r < FixedRows OrElse c < FixedCols OrElse r >= TotalRows OrElse c >= Cols Then Return False
            Return Not GetColumn(c).Locked AndAlso Not Cell(r, c).Locked
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If Not Focused AndAlso Not ContainsFocus Then Focus()
            Dim r, c As Integer
            HitTest(e.X, e.Y, r, c)
            mMouseRow = r : mMouseCol = c
            Dim border = BorderAt(e.X, e.Y)
            If e.Button = MouseButtons.Left AndAlso border >= 0 Then
                CommitEdit()
                mResizeCol = border : mResizeX = e.X : mResizeW0 = GetColumn(border).Width
            ElseIf r >= 0 AndAlso c >= 0 Then
                Dim shift = (ModifierKeys And Keys.Shift) = Keys.Shift
                If r < FixedRows Then
                    If e.Button = MouseButtons.Left AndAlso AllowUserSort AndAlso c >= FixedCols Then SortByUser(c)
                ElseIf c < FixedCols Then
                    GoToCell(r, If(mCurCol >= FixedCols, mCurCol, Math.Min(FixedCols, Cols - 1)), True, shift)
                    mRowSel = True
                    Invalidate()
                Else
                    Dim wasCurrent = (r = mCurRow AndAlso c = mCurCol)
                    GoToCell(r, c, True, shift)
                    If e.Button = MouseButtons.Left AndAlso Not shift AndAlso r = mCurRow AndAlso c = mCurCol Then
                        Dim t = GetColumn(c).CellType
                        If t = CellTypeEnum.CheckBox Then
                            ToggleCheck(r, c)
                        ElseIf t <> CellTypeEnum.TextBox OrElse wasCurrent Then
                            BeginEdit(r, c, Nothing)
                        End If
                    End If
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            Dim r, c As Integer
            HitTest(e.X, e.Y, r, c)
            mMouseRow = r : mMouseCol = c
            If mResizeCol >= 0 Then
                GetColumn(mResizeCol).Width = Math.Max(0, mResizeW0 + e.X - mResizeX)
                UpdateScrollBars()
                Invalidate()
            ElseIf e.Button = MouseButtons.Left AndAlso MultiSelect AndAlso mCurRow >= 0 AndAlso r >= FixedRows AndAlso c >= 0 AndAlso mEditor Is Nothing Then
                If r <> mEndRow OrElse (Math.Max(c, FixedCols) <> mEndCol AndAlso Not mRowSel) Then
                    Dim keepRows = mRowSel
                    GoToCell(r, If(keepRows, mEndCol, Math.Max(c, FixedCols)), True, True)
                    mRowSel = keepRows OrElse mRowSel
                End If
            Else
                Cursor = If(BorderAt(e.X, e.Y) >= 0, Cursors.VSplit, Cursors.Default)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If mResizeCol >= 0 Then
                Dim col = mResizeCol
                mResizeCol = -1
                If GetColumn(col) IsNot Nothing AndAlso GetColumn(col).Width <> mResizeW0 Then
                    RaiseEvent ColWidthChange(Me, New ColWidthChangeEventArgs(col))
                End If
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Enter, Keys.Delete
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ' A typed character opens the editor; it is not a mnemonic of the form's menus.
        Protected Overrides Function IsInputChar(charCode As Char) As Boolean
            Return Not Char.IsControl(charCode) OrElse MyBase.IsInputChar(charCode)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Dim r = Math.Max(If(e.Shift, mEndRow, mCurRow), FixedRows), c = Math.Max(If(e.Shift, mEndCol, mCurCol), FixedCols)
            Dim move = True
            Select Case e.KeyCode
                Case Keys.Up : r -= 1
                Case Keys.Down, Keys.Enter : r += 1
                Case Keys.Left : c -= 1
                Case Keys.Right : c += 1
                Case Keys.PageUp : r -= VisibleRowCount()
                Case Keys.PageDown : r += VisibleRowCount()
                Case Keys.Home : If e.Control Then r = FixedRows Else c = FixedCols
                Case Keys.End : If e.Control Then r = TotalRows - 1 Else c = Cols - 1
                Case Else : move = False
            End Select
            If move Then
                If mCurRow < 0 Then r = FixedRows : c = FixedCols
                GoToCell(Math.Max(FixedRows, Math.Min(r, TotalRows - 1)), Math.Max(FixedCols, Math.Min(c, Cols - 1)), True, e.Shift)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Delete AndAlso mCurRow >= 0 Then
                DeleteByUser()
                e.Handled = True
            ElseIf e.KeyCode = Keys.V AndAlso e.Control Then
                PasteByUser()
                e.Handled = True
            ElseIf e.KeyCode = Keys.F2 AndAlso mCurRow >= 0 Then
                BeginEdit(mCurRow, mCurCol, Nothing)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Space AndAlso mCurRow >= 0 AndAlso GetColumn(mCurCol).CellType = CellTypeEnum.CheckBox Then
                ToggleCheck(mCurRow, mCurCol)
                e.Handled = True
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse mCurRow < 0 OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = " "c AndAlso GetColumn(mCurCol).CellType = CellTypeEnum.CheckBox Then Return
            BeginEdit(mCurRow, mCurCol, e.KeyChar.ToString())
            e.Handled = True
        End Sub
#End Region

#Region "User changes"
        ''' <summary>Writes a value the user entered: into the bound DataRow first, then the cell, then CellChange.</summary>
        Private Sub SetCellByUser(r As Integer, c As Integer, text As String)
            If text = CellText(r, c) Then Return
            If Not WriteBound(r, c, text) Then Return ' not a value of the bound column: the cell keeps its value
            If r >= Rows Then Return ' a blank new-record row left blank
            Dim d = GetData(r, c, True)
            d.Text = text
            Changed(True)
            RaiseEvent CellChange(Me, New CellChangeEventArgs(r, c))
        End Sub

        Private Sub ToggleCheck(r As Integer, c As Integer)
            If Not CanEdit(r, c) Then Return
            SetCellByUser(r, c, If(Cell(r, c).BooleanValue, "0", "1"))
        End Sub

        Private Sub SortByUser(c As Integer)
            CommitEdit()
            mSortAsc = Not (mSortCol = c AndAlso mSortAsc)
            mSortCol = c
            SortRows(c, mSortAsc)
        End Sub

        Private Sub ResetSort()
            mSortCol = -1
            mTopRow = FixedRows : mLeftCol = FixedCols
        End Sub

        ''' <summary>Delete key: whole selected rows are deleted after BeforeUserDeleteRow; otherwise the selected cells are cleared.</summary>
        Private Sub DeleteByUser()
            CommitEdit()
            If Locked Then Return
            If mRowSel Then
                Dim r1 = SelTop, r2 = Math.Min(SelBottom, Rows - 1)
                If r2 < r1 Then Return
                Dim e As New BeforeUserDeleteRowEventArgs()
                RaiseEvent BeforeUserDeleteRow(Me, e)
                If Not e.Cancel Then DeleteRows(r1, r2)
            Else
                For r = SelTop To Math.Min(SelBottom, Rows - 1)
                    For c = SelLeft To SelRight
                        If CanEdit(r, c) Then SetCellByUser(r, c, "")
                    Next
                Next
            End If
        End Sub

        ''' <summary>Ctrl+V: tab-separated lines from the current cell on, one CellChange per changed cell.</summary>
        Private Sub PasteByUser()
            CommitEdit()
            If mCurRow < 0 OrElse Not Clipboard.ContainsText() Then Return
            Dim lines = Clipboard.GetText().Replace(vbCrLf, vbLf).Split(ControlChars.Lf).ToList()
            If lines.Count > 0 AndAlso lines(lines.Count - 1) = "" Then lines.RemoveAt(lines.Count - 1)
            For i = 0 To lines.Count - 1
                Dim parts = lines(i).Split(ControlChars.Tab)
                For j = 0 To parts.Length - 1
                    Dim r = SelTop + i, c = SelLeft + j
                    If r < Rows AndAlso c < Cols AndAlso CanEdit(r, c) Then SetCellByUser(r, c, parts(j).Trim(ControlChars.Cr))
                Next
            Next
        End Sub
#End Region

#Region "Editors"
        Private mText As TextBox
        Private mCombo As System.Windows.Forms.ComboBox
        Private mDate As DateTimePicker
        Private mEditor As Control
        Private mEditRow, mEditCol As Integer
        Private mDateTouched, mFillingEditor As Boolean

        Private Sub BeginEdit(r As Integer, c As Integer, typed As String)
            If mEditor IsNot Nothing OrElse Not CanEdit(r, c) Then Return
            Dim t = GetColumn(c).CellType
            If t = CellTypeEnum.CheckBox Then Return
            EnsureVisible(r, c)
            Dim old = CellText(r, c)
            mFillingEditor = True
            Select Case t
                Case CellTypeEnum.ComboBox
                    If mCombo Is Nothing Then
                        mCombo = New System.Windows.Forms.ComboBox()
                        AddEditor(mCombo)
                        AddHandler mCombo.SelectionChangeCommitted, Sub() If Not mFillingEditor AndAlso MouseButtons <> MouseButtons.None Then BeginInvoke(New MethodInvoker(AddressOf CommitEdit))
                        AddHandler mCombo.DropDownClosed, Sub() If mEditor Is mCombo AndAlso mCombo.SelectedIndex >= 0 AndAlso mCombo.Text <> CellText(mEditRow, mEditCol) Then CommitEdit()
                        AddHandler mCombo.KeyPress, AddressOf Combo_KeyPress
                    End If
                    Dim cb = ComboBox(c)
                    mCombo.Items.Clear()
                    mCombo.Items.AddRange(cb.Items().Cast(Of Object)().ToArray())
                    mCombo.DropDownStyle = If(cb.Locked, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
                    mCombo.Tag = cb
                    Dim idx = mCombo.FindStringExact(old)
                    mCombo.SelectedIndex = idx
                    If Not cb.Locked Then mCombo.Text = If(typed, old)
                    mEditor = mCombo
                Case CellTypeEnum.Calendar
                    If mDate Is Nothing Then
                        mDate = New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd"}
                        AddEditor(mDate)
                        ' A pick in the drop-down calendar commits (Mono raises no CloseUp); typed dates commit on Enter or leaving.
                        AddHandler mDate.ValueChanged, Sub()
                                                           If mFillingEditor Then Return
                                                           mDateTouched = True
                                                           If MouseButtons <> MouseButtons.None Then BeginInvoke(New MethodInvoker(AddressOf CommitEdit))
                                                       End Sub
                        AddHandler mDate.CloseUp, Sub() CommitEdit()
                    End If
                    Dim d As DateTime
                    mDate.Value = If(DateTime.TryParse(old, d), d, DateTime.Today)
                    mDateTouched = old <> ""
                    mEditor = mDate
                Case Else
                    If mText Is Nothing Then
                        mText = New TextBox With {.BorderStyle = System.Windows.Forms.BorderStyle.None, .AutoSize = False}
                        AddEditor(mText)
                    End If
                    mText.Text = If(typed, old)
                    mEditor = mText
            End Select
            mEditRow = r : mEditCol = c
            Dim rc = CellRect(r, c)
            If mEditor Is mText Then rc.Inflate(-2, -2)
            If mEditor IsNot mDate Then mEditor.Font = Font
            Dim w = If(mEditor Is mDate, Math.Max(rc.Width, 110), rc.Width)
            mEditor.SetBounds(rc.X, rc.Y, Math.Max(20, Math.Min(w, ViewWidth - rc.X)), If(mEditor Is mText, rc.Height, mEditor.Height))
            mEditor.Visible = True
            mEditor.BringToFront()
            mEditor.Focus()
            mFillingEditor = False
            If mEditor Is mText Then
                If typed Is Nothing Then mText.SelectAll() Else mText.SelectionStart = mText.Text.Length
            ElseIf mEditor Is mCombo AndAlso typed IsNot Nothing AndAlso Not ComboBox(c).Locked Then
                mCombo.SelectionStart = mCombo.Text.Length
                TypeAhead(typed.Length)
            End If
        End Sub

        Private Sub AddEditor(ed As Control)
            ed.Visible = False
            Controls.Add(ed)
            AddHandler ed.KeyDown, AddressOf Editor_KeyDown
            AddHandler ed.Leave, Sub() If Not (ed Is mCombo AndAlso mCombo.DroppedDown) Then CommitEdit()
        End Sub

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            If mEditor Is Nothing Then Return
            Select Case e.KeyCode
                Case Keys.Escape
                    CancelEdit() : e.Handled = True
                Case Keys.Enter, Keys.Tab
                    If sender Is mCombo AndAlso mCombo.DroppedDown Then mCombo.DroppedDown = False
                    If sender Is mDate Then mDateTouched = True ' Enter takes the date shown, today's in a blank cell
                    Dim r = mEditRow, c = mEditCol
                    CommitEdit()
                    If e.KeyCode = Keys.Tab Then GoToCell(r, Math.Min(c + 1, Cols - 1), True) Else GoToCell(Math.Min(r + 1, TotalRows - 1), c, True)
                    e.Handled = True
                Case Keys.Up, Keys.Down
                    If sender Is mText Then
                        Dim r = mEditRow + If(e.KeyCode = Keys.Up, -1, 1), c = mEditCol
                        CommitEdit()
                        GoToCell(Math.Max(FixedRows, Math.Min(r, TotalRows - 1)), c, True)
                        e.Handled = True
                    End If
            End Select
        End Sub

        ''' <summary>AutoComplete: completes the typed prefix from the list, selecting the added part.</summary>
        Private Sub Combo_KeyPress(sender As Object, e As KeyPressEventArgs)
            Dim cb = TryCast(mCombo.Tag, ComboBox)
            If cb Is Nothing OrElse Not cb.AutoComplete OrElse cb.Locked OrElse Char.IsControl(e.KeyChar) Then Return
            Dim typed = mCombo.Text.Substring(0, Math.Min(mCombo.SelectionStart, mCombo.Text.Length)) & e.KeyChar
            mCombo.Text = typed
            mCombo.SelectionStart = typed.Length
            TypeAhead(typed.Length)
            e.Handled = True
        End Sub

        Private Sub TypeAhead(prefixLength As Integer)
            Dim cb = TryCast(mCombo.Tag, ComboBox)
            If cb Is Nothing OrElse Not cb.AutoComplete Then Return
            Dim prefix = mCombo.Text.Substring(0, Math.Min(prefixLength, mCombo.Text.Length))
            If prefix = "" Then Return
            For Each it In mCombo.Items
                Dim s = it.ToString()
                If s.StartsWith(prefix, StringComparison.CurrentCultureIgnoreCase) Then
                    mCombo.Text = prefix & s.Substring(prefix.Length)
                    mCombo.SelectionStart = prefix.Length
                    mCombo.SelectionLength = s.Length - prefix.Length
                    Return
                End If
            Next
        End Sub

        Private Sub CommitEdit()
            If mEditor Is Nothing Then Return
            Dim ed = mEditor
            mEditor = Nothing
            Dim text As String
            If ed Is mDate Then
                text = If(mDateTouched, mDate.Value.ToString("yyyy-MM-dd"), CellText(mEditRow, mEditCol))
            ElseIf ed Is mCombo AndAlso TryCast(mCombo.Tag, ComboBox)?.Locked AndAlso mCombo.FindStringExact(mCombo.Text) < 0 Then
                text = CellText(mEditRow, mEditCol)
            Else
                text = ed.Text
            End If
            If ed.ContainsFocus Then Focus()
            ed.Visible = False
            SetCellByUser(mEditRow, mEditCol, text)
            Invalidate()
        End Sub

        Private Sub CancelEdit()
            If mEditor Is Nothing Then Return
            Dim ed = mEditor
            mEditor = Nothing
            If ed.ContainsFocus Then Focus()
            ed.Visible = False
        End Sub
#End Region

    End Class

End Namespace
