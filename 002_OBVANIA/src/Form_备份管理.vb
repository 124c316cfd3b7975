''' <summary>
''' Backs up a fixed list of tables and every per-part BOM table by copying each into a
''' "bak_"-prefixed table in the same database, then records when the backup ran. The backup button
''' drives the whole flow: fixed tables first, then part numbers read from the part-number table
''' become "bom_" table names, which are checked for existence and copied one by one while a
''' progress bar advances. CopyTable, DropTable and CheckTableExist build backtick-quoted SQL and
''' run it through the shared SQL helpers under the user-management right. The stored backup time is
''' shown on load and after each successful backup.
''' </summary>
Public Class Form_备份管理

    ''' <summary>
    ''' Only CheckTableExist fills this, and it clears both rows and columns first because each
    ''' CHECK TABLE result brings its own column set.
    ''' </summary>
    Private m_Table As New DataTable    '用于查询的table
    Private m_InitOver As Boolean = False

    '备份、还原记录表
    Public Const cst_TABLE_NAME As String = "备份记录表"
    ''' <summary>
    ''' Stores and returns the last backup time as a yyyyMMddHHmmss string through SetBackupTime and
    ''' GetBackupTime.
    ''' </summary>
    Private m_BackupManage As New CBackupManage

    '固定表的表名
    Private m_FixTableNames() As String = {"帐号表", "仓库表", "原料库存表", "员工信息表", "库位表_大岭山", "库位表_松山湖", "料号表"}
    '--------------------------------------------------------------------------
    '功能：复制表
    '输入：srcTable  源表 
    '输出：aimTable  目标表
    '返回：成功/失败
    '备注：
    '--------------------------------------------------------------------------
    Private Function CopyTable(ByVal srcTable As String, ByVal aimTable As String) As Boolean
        Dim strSQL_Create As String
        Dim strSQL_Insert As String
        Dim bReturn As Boolean

        ' Backticks inside a name are doubled so the name stays one quoted identifier; CREATE
        ' TABLE ... LIKE copies only the structure, and the INSERT ... SELECT * then copies the
        ' rows.
        strSQL_Create = "CREATE TABLE `" & Replace(aimTable, "`", "``") & "` LIKE `" & Replace(srcTable, "`", "``") & "`"
        strSQL_Insert = "INSERT INTO `" & Replace(aimTable, "`", "``") & "` SELECT * FROM `" & Replace(srcTable, "`", "``") & "`"

        bReturn = False

        ' AndAlso skips the insert when the create fails; if only the insert fails, the new empty
        ' table is left in place and False is returned.
        If SQL_ExeCommand(COL_RIGHTS.用户管理, strSQL_Create) AndAlso SQL_ExeCommand(COL_RIGHTS.用户管理, strSQL_Insert) Then
            bReturn = True
        End If

        Return bReturn
    End Function

    '--------------------------------------------------------------------------
    '功能：检查一个表是否存在
    '输入: 表名
    '输出：检查结果
    '返回：成功/失败
    '备注：
    '--------------------------------------------------------------------------
    Private Function CheckTableExist(ByVal table As String, ByRef isExist As Boolean) As Boolean
        Dim strSQL As String
        Dim bReturn As Boolean

        ' CHECK TABLE returns one result row, and its fourth column (message text) reads "OK" for
        ' an existing table; any other text leaves isExist False.
        strSQL = "CHECK TABLE `" & Replace(table, "`", "``") & "`"

        bReturn = False

        m_Table.Rows.Clear()    '清空记录
        m_Table.Columns.Clear() '清空列
        isExist = False

        If SQL_Query(COL_RIGHTS.用户管理, strSQL, m_Table) = True Then
            If m_Table.Rows.Count > 0 Then
                If m_Table.Rows(0).Item(3) = "OK" Then
                    isExist = True
                End If
            End If
            ' True here only means the query ran; whether the table exists is reported separately
            ' through isExist.
            bReturn = True
        End If

        Return bReturn
    End Function

    '--------------------------------------------------------------------------
    '功能：删除一个表
    '输入: 表名
    '输出：
    '返回：成功/失败
    '备注：
    '--------------------------------------------------------------------------
    Private Function DropTable(ByVal tableName As String) As Boolean
        Dim strSQL As String
        Dim bReturn As Boolean

        ' IF EXISTS lets this succeed even when no earlier backup table was ever made.
        strSQL = "DROP TABLE IF EXISTS `" & Replace(tableName, "`", "``") & "`"

        bReturn = False

        If SQL_ExeCommand(COL_RIGHTS.用户管理, strSQL) = True Then
            bReturn = True
        End If

        Return bReturn
    End Function

    '--------------------------------------------------------------------------
    '功能：获取所有bom表名
    '输入: 
    '输出：表名列表
    '返回：成功/失败
    '备注：
    '--------------------------------------------------------------------------
    Private Function GetAllBomTableNames(ByRef nameList As ArrayList) As Boolean
        Dim strSQL As String
        Dim bReturn As Boolean
        Dim tbRetult As New DataTable
        Dim i As Integer
        Dim tableName As String

        ' Reads the second column of the part-number table; each value is a part number that the
        ' caller turns into a "bom_" table name.
        strSQL = "SELECT `" & CPartNumber.m_COLS_NAME(1) & "`" _
                 & " FROM `" & CPartNumber.cst_TABLE_NAME & "`"

        bReturn = False

        If SQL_Query(COL_RIGHTS.用户管理, strSQL, tbRetult) = True Then
            bReturn = True
            nameList.Clear()
            For i = 0 To tbRetult.Rows.Count - 1
                ' A value that cannot convert to String is skipped and the result becomes False,
                ' but the remaining rows are still collected; the caller treats False as a failed
                ' backup.
                Try
                    tableName = tbRetult.Rows(i).Item(0)
                    nameList.Add(tableName)
                Catch ex As Exception
                    bReturn = False
                End Try
            Next
        End If

        Return bReturn
    End Function

    '备份指定的表
    Private Sub bt_BackupNow_Click(sender As Object, e As EventArgs) Handles bt_BackupNow.Click
        Dim i As Integer
        Dim bReturn As Boolean = True
        Dim backupTime As DateTime = Now

        Dim sourceTable As String
        Dim bakTable As String
        Dim bakPrefix As String = "bak_"
        Dim bakTime As String
        '--------------------------------------------------------
        'bom_bak
        Dim m_BomBaseTable As String
        Dim m_BomBakTable As String

        Dim tableList As ArrayList
        Dim tableCount As Integer
        Dim isExist As Boolean

        ' Each old backup is dropped first so CREATE TABLE does not fail on an existing name; the
        ' first copy failure stops the loop and skips the BOM stage.
        For Each sourceTable In m_FixTableNames
            bakTable = bakPrefix & sourceTable
            DropTable(bakTable)
            If CopyTable(sourceTable, bakTable) = False Then
                MsgBox("备份失败,文件:" & sourceTable)
                bReturn = False
                Exit For
            End If
        Next

        '不同的bom表要单独处理
        If bReturn = True Then
            tableList = New ArrayList
            If GetAllBomTableNames(tableList) = True Then
                tableCount = tableList.Count

                ProgressBar1.Visible = True
                ' Lowering Maximum to 0 first pulls Value back to 0, resetting the bar left over
                ' from a previous run before the new maximum is set.
                ProgressBar1.Maximum = 0
                ProgressBar1.Maximum = tableCount

                i = 0
                isExist = False
                For Each sourceTable In tableList
                    ' Trimming turns a padded value such as " A01 " into the table name "bom_A01".
                    sourceTable = Trim(sourceTable)
                    m_BomBaseTable = "bom_" & sourceTable
                    If CheckTableExist(m_BomBaseTable, isExist) = False Then
                        MsgBox("备份失败,文件:" & m_BomBaseTable)
                        bReturn = False
                        Exit For
                    End If

                    ' Parts with no BOM table are skipped without error but still advance the
                    ' progress bar.
                    If isExist = True Then
                        m_BomBakTable = bakPrefix & m_BomBaseTable
                        DropTable(m_BomBakTable)
                        If CopyTable(m_BomBaseTable, m_BomBakTable) = False Then
                            MsgBox("备份失败,文件:" & m_BomBaseTable)
                            bReturn = False
                            Exit For
                        End If
                    End If

                    i += 1
                    ProgressBar1.Value = i
                    ProgressBar1.Refresh()
                    ' Lets the form repaint and handle input between copies, which can take a
                    ' while on large tables.
                    Application.DoEvents()

                Next

                ProgressBar1.Visible = False
            Else
                bReturn = False
            End If
            tableList.Clear()
        End If

        If bReturn = True Then
            ' The time saved is the moment the button was clicked, captured before any copying
            ' started.
            bakTime = backupTime.ToString("yyyyMMddHHmmss")
            m_BackupManage.SetBackupTime(bakTime)
            RefreshUpdateTime()
            MsgBox("备份完成")
        Else
            MsgBox("备份失败")
        End If
    End Sub

    '更新最后一次备份时间
    Private Sub RefreshUpdateTime()
        Dim timeString As String = ""
        If m_BackupManage.GetBackupTime(timeString) = True Then
            ' Slices the 14-character stamp by position: characters 1–4 are the year, 5–6 the
            ' month, 7–8 the day, and 9–14 are hours, minutes and seconds.
            lbl_LatestTime.Text = Strings.Left(timeString, 4) & "年" & Mid(timeString, 5, 2) & "月" & Mid(timeString, 7, 2) & "日" _
                                & Mid(timeString, 9, 2) & ":" & Mid(timeString, 11, 2) & ":" & Mid(timeString, 13, 2)
        Else
            lbl_LatestTime.Text = "----"
        End If
    End Sub

    Private Sub Form_备份管理_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshUpdateTime()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim curTime As DateTime = Now
        Dim timeString As String = curTime.ToString("yyyyMMddHHmmss")

        ' Records the current time as the backup time without copying any tables.
        m_BackupManage.SetBackupTime(timeString)
        RefreshUpdateTime()
    End Sub
End Class
