''' <summary>
''' FlexCell Grid表单信息
''' </summary>
''' <remarks></remarks>
Public Class CGirdInfo

    ''' <summary>
    ''' 加载表单中
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared LoadBusy As Boolean = False

    ''' <summary>
    ''' 保存表单信息
    ''' </summary>
    ''' <param name="gridName">表单名称</param>
    ''' <param name="grid">表单</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SaveGirdInfo(ByVal gridName As String, ByRef grid As FlexCell.Grid) As Boolean

        ' While LoadGridInfo runs, LoadBusy is True and any save returns False without writing.
        ' This keeps a save requested during a load from rewriting the file being read or storing
        ' widths that are only partly applied.
        If (LoadBusy) Then
            Return False
        End If

        ' Widths go to GRID\<gridName>.ini under the application folder. The recent-list methods
        ' use the same folder and extension, so a grid and a recent list must not share a name.
        Dim fileName As String = Application.StartupPath + "\GRID"

        If (System.IO.Directory.Exists(fileName) = False) Then
            System.IO.Directory.CreateDirectory(fileName)
        End If

        ' The folder is checked again after being created. If it still does not exist nothing is
        ' written, yet True is still returned.
        If (System.IO.Directory.Exists(fileName)) Then
            fileName += "\" + gridName + ".ini"
            ' The file is overwritten on each call and written in the system default ANSI
            ' encoding.
            Dim writer As New System.IO.StreamWriter(fileName, False, System.Text.Encoding.Default)

            Dim i As Int32 = 0
            For i = 0 To grid.Cols - 1
                ' Writes one line per column in the form C<index>=<width>; for example, widths 40,
                ' 80 and 120 give C0=40, C1=80 and C2=120. LoadGridInfo parses exactly this form.
                writer.WriteLine("C" + CStr(i) + "=" + CStr(grid.Column(i).Width))
            Next
            writer.Close()

        End If

        Return True

    End Function

    ''' <summary>
    ''' 加载表单信息
    ''' </summary>
    ''' <param name="gridName">表单名称</param>
    ''' <param name="grid">表单</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadGridInfo(ByVal gridName As String, ByRef grid As FlexCell.Grid) As Boolean

        LoadBusy = True

        Dim fileName As String = Application.StartupPath + "\GRID\" + gridName + ".ini"

        If (System.IO.File.Exists(fileName)) Then
            Dim reader As New System.IO.StreamReader(fileName, System.Text.Encoding.Default)
            Dim colDef As String = ""
            Dim colIndex As Int32 = 0
            Dim tmpInt As Int32 = 0

            While (Not reader.EndOfStream)

                colDef = reader.ReadLine

                If (Not (colDef Is Nothing) AndAlso colDef.Length > 0) Then
                    ' Each non-empty line is split at =, and lines without an = are ignored.
                    Dim colParm() As String = Split(colDef, "=")

                    If (colParm.Length >= 2) Then

                        Try

                            ' Mid from position 2 drops the leading C, so C1=80 sets column 1 to
                            ' width 80. A non-numeric index or width, an index the grid lacks, or
                            ' a width outside the Short range throws, and only that line is
                            ' skipped.
                            colIndex = Mid(colParm(0), 2)
                            tmpInt = colParm(1)
                            grid.Column(colIndex).Width = CShort(tmpInt)
                        Catch ex As Exception

                        End Try

                    End If
                End If

            End While

            reader.Close()

        End If

        ' Cleared only after every line has been applied, so saves stay blocked for the whole
        ' load.
        LoadBusy = False

        Return True

    End Function

    ''' <summary>
    ''' 保存表单最新列表
    ''' </summary>
    ''' <param name="saveName">表单名称</param>
    ''' <param name="RecentList">表单最新列表</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SaveRecentList(ByVal saveName As String, ByRef RecentList As AutoCompleteStringCollection) As Boolean

        Dim fileName As String = Application.StartupPath + "\GRID"

        If (System.IO.Directory.Exists(fileName) = False) Then
            System.IO.Directory.CreateDirectory(fileName)
        End If

        If (System.IO.Directory.Exists(fileName)) Then
            fileName += "\" + saveName + ".ini"
            Dim writer As New System.IO.StreamWriter(fileName, False, System.Text.Encoding.Default)

            For Each s As String In RecentList
                writer.WriteLine(s)
            Next

            writer.Close()

        End If

        Return True

    End Function

    ''' <summary>
    ''' 加载表单最新列表
    ''' </summary>
    ''' <param name="saveName">表单名称</param>
    ''' <param name="RecentList">表单最新列表</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadRecentList(ByVal saveName As String, ByRef RecentList As AutoCompleteStringCollection) As Boolean

        ' The list is cleared first, so when the file is missing it ends up empty and True is
        ' still returned.
        RecentList.Clear()
        Dim fileName As String = Application.StartupPath + "\GRID\" + saveName + ".ini"

        If (System.IO.File.Exists(fileName)) Then
            Dim reader As New System.IO.StreamReader(fileName, System.Text.Encoding.Default)
            Dim s As String = ""

            While (Not reader.EndOfStream)

                s = reader.ReadLine

                ' Blank lines are skipped.
                If (Not (s Is Nothing) AndAlso s.Length > 0) Then
                    RecentList.Add(s)
                End If

            End While

            reader.Close()

        End If

        Return True

    End Function

    ''' <summary>
    ''' 添加一个表单最新信息
    ''' </summary>
    ''' <param name="newItem">表单最新信息</param>
    ''' <param name="RecentList">最新列表</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddToRecentList(ByVal newItem As String, ByRef RecentList As AutoCompleteStringCollection) As Boolean

        If (newItem Is Nothing OrElse newItem.Length = 0) Then
            Return False
        End If

        ' Duplicates are found case-insensitively. With the list {abc}, adding ABC returns False
        ' and changes nothing, while adding xyz puts it at the front, giving {xyz, abc}.
        Dim comString As String = newItem.ToLower

        Dim exist As Boolean = False
        For Each s As String In RecentList
            If (comString = s.ToLower) Then
                exist = True
                Exit For
            End If
        Next

        If (exist = False) Then
            ' New items go to index 0 so the newest comes first, and the list has no size limit.
            RecentList.Insert(0, newItem)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' 加载子表单最新列表信息
    ''' </summary>
    ''' <param name="parentName">对应的父表单名称</param>
    ''' <param name="subList">子表单最新列表信息</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadRecentSubList(ByVal parentName As String, ByRef subList As ArrayList) As Boolean

        Dim mainListInfo As New AutoCompleteStringCollection

        ' The parent list file holds the sub-list names; for example, an entry PN under parent
        ' Order leads to loading Order_PN.ini. Entries are appended to subList without clearing
        ' it, so loading twice repeats them.
        If (LoadRecentList(parentName, mainListInfo)) Then

            For Each tempName As String In mainListInfo
                Dim subName As New SUB_LIST_INFO()
                subName.name = parentName + "_" + tempName
                LoadRecentList(subName.name, subName.list)
                subList.Add(subName)
            Next

        End If

        Return True

    End Function

    ''' <summary>
    ''' 保存子表单最新列表信息
    ''' </summary>
    ''' <param name="subList">子表单最新列表信息</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SaveRecentSubList(ByRef subList As ArrayList) As Boolean

        ' Only the sub lists are written; the parent's name list has to be saved separately
        ' through SaveRecentList.
        For Each subName As SUB_LIST_INFO In subList
            SaveRecentList(subName.name, subName.list)
        Next

        Return True

    End Function

    ''' <summary>
    ''' 添加一个最新子表单信息
    ''' </summary>
    ''' <param name="parentName">父表单名称</param>
    ''' <param name="subName">子表单名称</param>
    ''' <param name="addItem">添加信息</param>
    ''' <param name="subList">子表单信息列表</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AddToRecentSubList(ByVal parentName As String, ByVal subName As String, ByVal addItem As String, ByRef subList As ArrayList) As Boolean

        ' The key is built the same way as in LoadRecentSubList: parent and sub name joined by an
        ' underscore.
        Dim tempName As String = parentName + "_" + subName

        For Each subInfo As SUB_LIST_INFO In subList
            If (subInfo.name = tempName) Then
                ' Every entry with a matching name receives the item. With no match nothing is
                ' added, because no new entry is created here, and True is still returned.
                AddToRecentList(addItem, subInfo.list)
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' 获取一个子表单的最新信息
    ''' </summary>
    ''' <param name="parentName">父表单名称</param>
    ''' <param name="subName">子表单名称</param>
    ''' <param name="subList">子表单信息</param>
    ''' <param name="RecentList">最新信息</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRecentSubList(ByVal parentName As String, ByVal subName As String, ByRef subList As ArrayList, ByRef RecentList As AutoCompleteStringCollection) As Boolean

        Dim tempName As String = parentName + "_" + subName

        ' RecentList is reset first so the caller gets Nothing when no entry matches; with several
        ' matches the last one wins.
        RecentList = Nothing

        For Each subInfo As SUB_LIST_INFO In subList
            If (subInfo.name = tempName) Then
                ' The stored collection itself is handed out, so items added to RecentList
                ' afterwards also change the entry inside subList.
                RecentList = subInfo.list
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' 子表单信息
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SUB_LIST_INFO
        ''' <summary>
        ''' 子表单名称
        ''' </summary>
        ''' <remarks></remarks>
        Public name As String = ""
        ''' <summary>
        ''' 子表单最新列表
        ''' </summary>
        ''' <remarks></remarks>
        Public list As New AutoCompleteStringCollection()

    End Class

End Class
