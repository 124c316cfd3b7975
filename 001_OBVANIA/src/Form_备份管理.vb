''' <summary>
''' Backs up the database by copying each table into a twin named with the prefix "bak_". A fixed
''' list of tables is copied first, then one BOM table per customer part number that currently
''' exists. Any previous backup table is dropped before its copy is made. Only when every copy
''' succeeds is the start time of the run stored through CBackupManage and shown in the label in
''' readable form.
''' </summary>
Public Class Form_备份管理
    ''' <summary>
    ''' Scratch result buffer that CheckTableExist clears and refills on every call.
    ''' </summary>
    Private m_Table As New DataTable
    Private m_InitOver As Boolean = False
    Public Const cst_TABLE_NAME As String = "备份记录表"
    '帐号表 仓库表 原料库存表 员工信息表 库位表_大岭山 库位表_松山湖
    Private m_BackupManage As New CBackupManage
    ''' <summary>
    ''' Copied first and in this order; the first failure stops the whole backup before any BOM
    ''' table is touched.
    ''' </summary>
    Private m_FixTableNames() As String = {"帐号表", "仓库表", "原料库存表", "员工信息表", "库位表_大岭山", _
                                           "库位表_松山湖", "料号表"}
    Private Function CopyTable(ByVal srcTable As String, ByVal aimTable As String) As Boolean
        ' Doubling backticks keeps a name inside its quoted identifier. LIKE copies the table's
        ' structure, and the INSERT then fills it. If the create succeeds but the insert fails, an
        ' empty copy is left behind.
        Dim create As String = "CREATE TABLE `" & Replace(aimTable, "`", "``") & "` LIKE `" & Replace(srcTable, "`", "``") & "`"
        Dim insert As String = "INSERT INTO `" & Replace(aimTable, "`", "``") & "` SELECT * FROM `" & Replace(srcTable, "`", "``") & "`"
        Dim flag As Boolean = False

        If SQL_ExeCommand(RIGHTS.帐号, create) Then
            '创建表
            If SQL_ExeCommand(RIGHTS.帐号, insert) Then
                '拷贝内容
                flag = True
            End If
        End If

        Return flag
    End Function

    Private Function CheckTableExist(ByVal table As String, ByRef isExist As Boolean) As Boolean
        ' The query succeeding only means the check ran, so the return value and isExist are
        ' reported separately.
        Dim command As String = "CHECK TABLE `" & Replace(table, "`", "``") & "`"
        Dim flag As Boolean = False

        m_Table.Rows.Clear()
        m_Table.Columns.Clear()

        isExist = False
        If SQL_Query(RIGHTS.帐号, command, m_Table) Then
            If m_Table.Rows.Count > 0 Then
                ' Index 3 of the CHECK TABLE result row is its message column, and "OK" there is
                ' taken to mean the table exists.
                If m_Table.Rows(0).Item(3) = "OK" Then
                    '存在
                    isExist = True
                End If
            End If

            flag = True
        End If

        Return flag
    End Function


    Private Function DropTable(ByVal tableName As String) As Boolean
        ' IF EXISTS makes a missing backup harmless, which is why callers ignore the result.
        Dim command As String = "DROP TABLE IF EXISTS `" & Replace(tableName, "`", "``") & "`"
        Dim flag As Boolean = False

        If SQL_ExeCommand(RIGHTS.帐号, command) Then
            flag = True
        End If

        Return flag
    End Function

    Private Function GetAllBomTableNames(ByRef nameList As ArrayList) As Boolean
        Dim table As New DataTable
        Dim command As String = ""
        ' Each value in the customer part number column names a BOM table, which is built later as
        ' "bom_" plus the trimmed value.
        command = "SELECT `" & CPartNumber.m_COLS_NAME(CPartNumber.COL_ENUM.c客户料号) & "` FROM `" & CPartNumber.cst_TABLE_NAME & "`"
        If SQL_Query(RIGHTS.帐号, command, table) = False Then
            Return False
        Else
            Dim flag As Boolean = True
            'clean old data
            nameList.Clear()
            For i As Integer = 0 To table.Rows.Count - 1
                Try
                    ' A cell that cannot convert to String throws here. The loop still collects
                    ' the remaining names, but the whole call then reports failure.
                    Dim name As String = table.Rows(i).Item(0)
                    nameList.Add(name)
                Catch ex As Exception
                    flag = False

                End Try
            Next


            Return flag
        End If
    End Function

    Private Sub bt_BackupNow_Click(sender As Object, e As EventArgs) Handles bt_BackupNow.Click
        Dim flag As Boolean = True
        Dim time As DateTime = Now
        Dim prefix As String = "bak_"
        For Each table As String In m_FixTableNames
            Dim backupName As String = prefix & table
            DropTable(backupName)

            If Not CopyTable(table, backupName) Then
                MsgBox("备份失败,文件:" & table)
                flag = False
                Exit For
            End If
        Next

        If flag Then
            Dim bomName As New ArrayList
            If GetAllBomTableNames(bomName) Then
                Dim total As Integer = bomName.Count
                ProgressBar1.Visible = True
                ' Dropping Maximum to 0 first pulls any leftover Value from an earlier run down to
                ' 0 before the new range is set.
                ProgressBar1.Maximum = 0
                ProgressBar1.Maximum = total
                Dim i As Integer = 0

                Dim isExist As Boolean = False
                For Each bomNo As String In bomName
                    bomNo = Trim(bomNo)
                    Dim table As String = "bom_" & bomNo
                    '检查当前是否存在
                    If Not CheckTableExist(table, isExist) Then
                        MsgBox("备份失败,文件:" & table)
                        flag = False
                        Exit For
                    End If

                    ' A part number with no BOM table is skipped but still advances the progress
                    ' bar, so the bar always ends at total.
                    If isExist Then
                        Dim backupName As String = prefix & table
                        DropTable(backupName)

                        If Not CopyTable(table, backupName) Then
                            MsgBox("备份失败,文件:" & table)
                            flag = False
                            Exit For
                        End If
                    End If

                    i += 1
                    ProgressBar1.Value = i
                    ProgressBar1.Refresh()
                    ' Lets the form repaint while the copy loop runs on the UI thread.
                    Application.DoEvents()
                Next

                ProgressBar1.Visible = False
            Else
                flag = False
            End If

            bomName.Clear()
        End If

        If flag Then
            '更新备份时间
            Dim strTime As String = time.ToString("yyyyMMddHHmmss")
            m_BackupManage.SetBackupTime(strTime)
            RefreshUpdateTime()
            MsgBox("备份完成")
        Else
            MsgBox("备份失败")
        End If
    End Sub

    Private Sub RefreshUpdateTime()

        Dim strTime As String = ""

        If m_BackupManage.GetBackupTime(strTime) Then
            ' Slices the 14-character stamp by fixed positions: characters 1–4 year, 5–6 month,
            ' 7–8 day, and 9–14 the time.
            lbl_LatestTime.Text = Strings.Left(strTime, 4) & "年" & Mid(strTime, 5, 2) & "月" & Mid(strTime, 7, 2) & "日" & Mid(strTime, 9, 2) & ":" & Mid(strTime, 11, 2) & ":" & Mid(strTime, 13, 2)
        Else
            lbl_LatestTime.Text = "----"
        End If
    End Sub

    Private Sub Form_备份管理_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshUpdateTime()
    End Sub

    ''' <summary>
    ''' Stores the current time as the backup time without copying any table.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim time As DateTime = Now

        Dim strTime As String = time.ToString("yyyyMMddHHmmss")
        m_BackupManage.SetBackupTime(strTime)

        RefreshUpdateTime()
    End Sub
End Class
