''' <summary>
''' Wraps one shared database interface so that each query, update and command first checks the
''' signed-in user's rights. Current_Rights and Current_UserName are module state that every rights
''' check and log entry reads. Reads need the READ bit and writes need the WRITE bit at the given
''' index. Successful writes are logged with the matching AccessTableName entry and the user name,
''' and denied or failed calls return False.
''' </summary>
Public Module mdl_SQLAccessManage
    Public m_SQL As New CMSQL_Interface
    Private m_Log As New CLogManage

    Public Enum COL_RIGHTS
        登录 = 0
        系统记录
        用户管理
        料号管理
        原料库存管理
        成品库存管理
        BOM管理
        供应商管理
        ECN管理
        公司管理
        部门管理
        仓库管理
        库位管理
        财务管理
        max
    End Enum
    ''' <summary>
    ''' There is one entry for each COL_RIGHTS member before max, in the same order, so the index
    ''' used on Current_Rights also picks the table name written to the change log.
    ''' </summary>
    Public AccessTableName() As String = {"", "系统记录表", "帐号表", "料号表", "原料库存表", "成品库存表", "BOM表", "供应商信息表", "", "公司信息表", "部门信息表", "仓库表", "库位表", "收支明细表"}

    ''' <summary>
    ''' The upper bound of max - 1 gives indices 0 to 13, which is one slot for each COL_RIGHTS
    ''' member.
    ''' </summary>
    Public Current_Rights(COL_RIGHTS.max - 1) As RIGHTS
    Public Current_UserName As String

    Public Function SQL_ConnectionSetting(strHostIp As String, DataBaseName As String, user As String, password As String) As Boolean
        Return m_SQL.ConnectionSetting(strHostIp, DataBaseName, user, password)
    End Function

    Public Function SQL_Query(RightID As RIGHTS, strQuery As String, ByRef r_Table As DataTable) As Boolean
        If (Current_Rights(RightID) And RIGHTS.READ) Then
            Return m_SQL.Query(strQuery, r_Table)
        Else
            Return False
        End If

    End Function


''' <summary>
''' Flattens a table for the log by joining cells with commas and rows with semicolons, so rows
''' (1,a) and (2,b) give "1,a;2,b". A cell whose assignment to String throws is written as empty
''' instead.
''' </summary>
Private Function GetUpdateLogString(ByRef tbl As DataTable) As String
    Dim retString As String = ""
    For i As Integer = 0 To tbl.Rows.Count - 1
        Dim RowString As String = ""
        Dim ColString As String = ""
        For j As Integer = 0 To tbl.Columns.Count - 1
            Try
                ColString = tbl.Rows(i)(j)
            Catch ex As Exception
                ColString = ""
            End Try
            If RowString.Length > 0 Then RowString += ","
            RowString += ColString
        Next
        If retString.Length > 0 Then retString += ";"
        retString += RowString
    Next

    Return retString
End Function

Public Function SQL_Update(RightID As RIGHTS, ByRef upTable As DataTable) As Boolean
    If (Current_Rights(RightID) And RIGHTS.WRITE) Then
        If m_SQL.Update(upTable) Then
            ' The log entry is written only after the update succeeds, so a denied or failed write
            ' leaves no trace.
            m_Log.AddItem(AccessTableName(RightID), "UPDATE: " + GetUpdateLogString(upTable), Current_UserName)
            Return True
        Else
            Return False
        End If
    Else
        Return False
    End If
End Function

Public Function SQL_ExeCommand(RightID As RIGHTS, strExe As String) As Boolean
    If (Current_Rights(RightID) And RIGHTS.WRITE) Then
        If m_SQL.ExeCommand(strExe) Then
            m_Log.AddItem(AccessTableName(RightID), "EXECUTE:" + strExe, Current_UserName)
            Return True
        Else
            Return False
        End If
    Else
        Return False
    End If
End Function

Public Function SQL_ExeCommandWithParamters(RightID As RIGHTS, strExe As String, ByRef ParamName() As String, ByRef ParamValue() As Object) As Boolean
    If (Current_Rights(RightID) And RIGHTS.WRITE) Then
        If m_SQL.ExeCommandWithParamters(strExe, ParamName, ParamValue) Then
            m_Log.AddItem(AccessTableName(RightID), "EXECUTE:" + strExe, Current_UserName)
            Return True
        Else
            Return False
        End If
    Else
        Return False
    End If
End Function


Public Function SQL_DataReader(RightID As RIGHTS, strSelect As String, ByRef valueTable() As Object) As Boolean
    If (Current_Rights(RightID) And RIGHTS.READ) Then
        Return m_SQL.DataReader(strSelect, valueTable)
    Else
        Return False
    End If
End Function

End Module
