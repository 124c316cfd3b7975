''' <summary>
''' Saves grid column widths and "recent" string lists as plain text files in a GRID folder beside
''' the executable, one "&lt;name&gt;.ini" file per grid or list. Column widths are written as lines
''' of the form "C&lt;index&gt;=&lt;width&gt;" and read back by dropping the key's first character.
''' The shared LoadBusy flag is raised while LoadGridInfo applies widths, so a SaveGirdInfo call
''' made during loading writes nothing. Sub-lists are stored under the composed name parent,
''' underscore, entry, and each sub-list method finds its file or entry by rebuilding that name.
''' </summary>
Public Class CGirdInfo
    ''' <summary>
    ''' Pairs a composed file name (parent, underscore, entry) with the entries loaded from that
    ''' file; instances are kept in the ArrayList that the sub-list methods share.
    ''' </summary>
    Public Class SUB_LIST_INFO
        Public name As String = ""
        Public list As New AutoCompleteStringCollection
    End Class
    ''' <summary>
    ''' True only while LoadGridInfo runs, so column widths are not written back while a file is
    ''' still being applied.
    ''' </summary>
    Public Shared LoadBusy As Boolean = False
    Public Shared Function SaveGirdInfo(ByVal gridName As String, ByRef grid As FlexCell.Grid) As Boolean
        ' Returns False and leaves the file untouched while a load is in progress.
        If LoadBusy Then Return False
        Dim path As String = Application.StartupPath & "\GRID"
        If Not IO.Directory.Exists(path) Then
            IO.Directory.CreateDirectory(path)
        End If
        ' Rechecked after creation; if the folder still does not exist, nothing is written but
        ' True is still returned.
        If IO.Directory.Exists(path) Then
            path &= "\" & gridName & ".ini"
            ' False overwrites any earlier file, so only the current columns remain;
            ' Encoding.Default matches the reader in LoadGridInfo.
            Dim fs As New System.IO.StreamWriter(path, False, System.Text.Encoding.Default)

            For iCol As Integer = 0 To grid.Cols - 1
                ' One line per column in index order, e.g. column 3 with width 80 is written as
                ' C3=80.
                fs.WriteLine("C" & iCol & "=" & CStr(CInt(grid.Column(iCol).Width())))
            Next
            fs.Close()
        End If
        Return True
    End Function
    Public Shared Function LoadGridInfo(ByVal gridName As String, ByRef grid As FlexCell.Grid) As Boolean
        LoadBusy = True
        ' A missing file leaves the grid unchanged and still returns True.
        Dim path As String = Application.StartupPath & "\GRID\" & gridName & ".ini"
        If IO.File.Exists(path) Then
            Dim fs As New System.IO.StreamReader(path, System.Text.Encoding.Default)
            Dim Record As String = ""
            Dim lists() As String
            Dim iCol As Integer = 0
            Dim iWidth As Integer = 0
            While Not fs.EndOfStream
                Record = fs.ReadLine()
                If Not Record Is Nothing AndAlso Record.Length > 0 Then
                    ' "C3=80" splits into {"C3","80"}; lines without "=" are skipped.
                    lists = Split(Record, "=")
                    If lists.Length >= 2 Then
                        Try
                            ' Mid(...,2) drops the leading "C", so "C3" gives column 3; a failed
                            ' conversion or width assignment skips only that line.
                            iCol = CInt(Mid(lists(0), 2))
                            iWidth = CInt(lists(1))
                            grid.Column(iCol).Width = iWidth
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End While
            fs.Close()
        End If
        LoadBusy = False
        Return True
    End Function
    ''' <summary>
    ''' Uses the same folder and naming as grid files, so a list name equal to a grid name shares
    ''' its file.
    ''' </summary>
    Public Shared Function SaveRecentList(ByVal saveName As String, ByRef RecentList As AutoCompleteStringCollection) As Boolean
        Dim path As String = Application.StartupPath & "\GRID"
        If Not IO.Directory.Exists(path) Then
            IO.Directory.CreateDirectory(path)
        End If
        If IO.Directory.Exists(path) Then
            path &= "\" & saveName & ".ini"
            Dim fs As New System.IO.StreamWriter(path, False, System.Text.Encoding.Default)
            ' Entries are written in collection order; because AddToRecentList inserts at index 0,
            ' newest-first order survives a save and reload.
            For Each name As String In RecentList
                fs.WriteLine(name)
            Next
            fs.Close()
        End If
        Return True
    End Function
    Public Shared Function LoadRecentList(ByVal saveName As String, ByRef RecentList As AutoCompleteStringCollection) As Boolean
        ' Cleared first, so a missing file yields an empty list rather than keeping old entries;
        ' blank lines are never added.
        RecentList.Clear()
        Dim path As String = Application.StartupPath & "\GRID\" & saveName & ".ini"
        If IO.File.Exists(path) Then
            Dim fs As New System.IO.StreamReader(path, System.Text.Encoding.Default)
            Dim Record As String = ""
            While Not fs.EndOfStream
                Record = fs.ReadLine()
                If Not Record Is Nothing AndAlso Record.Length > 0 Then
                    RecentList.Add(Record)
                End If
            End While
            fs.Close()
        End If
        Return True
    End Function

    Public Shared Function AddToRecentList(ByVal newItem As String, ByRef RecentList As AutoCompleteStringCollection) As Boolean
        ' Returns True only when the item was actually inserted.
        If newItem Is Nothing OrElse newItem.Length = 0 Then Return False
        ' The match ignores case: with "Abc" present, "ABC" is rejected and the stored spelling
        ' stays.
        Dim lowerItem As String = newItem.ToLower
        Dim bFind As Boolean = False
        For Each item As String In RecentList
            If lowerItem = item.ToLower Then
                bFind = True
                Exit For
            End If
        Next
        If Not bFind Then
            ' The newest item goes to the front; the list length is not limited here.
            RecentList.Insert(0, newItem)
            Return True
        End If
        Return False
    End Function
    Public Shared Function LoadRecentSubList(ByVal parentName As String, ByRef subList As ArrayList) As Boolean
        Dim mainList As New AutoCompleteStringCollection

        ' LoadRecentList always returns True, so this branch always runs; subList is appended to,
        ' not cleared.
        If LoadRecentList(parentName, mainList) Then
            For Each item As String In mainList
                Dim subInfo As New SUB_LIST_INFO
                ' E.g. parent "Part" and entry "A1" read the file Part_A1.ini.
                subInfo.name = parentName & "_" & item
                LoadRecentList(subInfo.name, subInfo.list)
                subList.Add(subInfo)
            Next
        End If
        Return True
    End Function
    Public Shared Function SaveRecentSubList(ByRef subList As ArrayList) As Boolean
        For Each item As SUB_LIST_INFO In subList
            ' Only the sub-lists are written; the parent list is saved separately with
            ' SaveRecentList.
            SaveRecentList(item.name, item.list)
        Next
        Return True
    End Function
    Public Shared Function AddToRecentSubList(ByVal parentName As String, ByVal subName As String, ByVal addItem As String, ByRef subList As ArrayList) As Boolean
        ' When no entry matches the composed name, nothing is added and True is still returned.
        Dim name As String = parentName & "_" & subName
        For Each subItem As SUB_LIST_INFO In subList
            If subItem.name = name Then
                AddToRecentList(addItem, subItem.list)
            End If
        Next
        Return True
    End Function
    Public Shared Function GetRecentSubList(ByVal parentName As String, ByVal subName As String, ByRef subList As ArrayList, ByRef RecentList As AutoCompleteStringCollection) As Boolean
        Dim name As String = parentName & "_" & subName
        ' Reset first, so the caller gets Nothing when no entry matches; when one does, the caller
        ' holds the stored collection itself, so later edits change the sub-list.
        RecentList = Nothing
        For Each item As SUB_LIST_INFO In subList
            If item.name = name Then RecentList = item.list
        Next
        Return True
    End Function
End Class
