Option Explicit On

Public Module mdl_SQLAccessManage
    'Private Variables
    Private m_Log As New CLogManage

    Public Current_UserName As String
    Public m_SQL As New CMSQL_Interface

    Public AccessTableName() As String = {"", _
        "系统记录表", _
        "帐号表", _
        "料号表", _
        "原料库存表", _
        "成品库存表", _
        "BOM表", _
        "供应商信息表", _
        "", _
        "公司信息表", _
        "部门信息表", _
        "仓库表", _
        "库位表", _
        "收支明细表"}

    Public Current_Rights((COL_RIGHTS.max) - 1) As RIGHTS

    Enum COL_RIGHTS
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

    'Public Function: SQL_ConnectionSetting ***
    '<----Arguments---->
    'strHostIP: String.
    'DataBaseName: String.
    'user: String.
    'password: String.
    '<----Return----->
    'None
    '<----Importance->
    'None
    '<----Examples---->
    'cMsql.ConnectingSetting("203.0.113.10", "DMS_DB", "<user>", "<password>")
    '<----------------
    Public Function SQL_ConnectionSetting(ByVal strHostIp As String, _
                                          ByVal DataBaseName As String, _
                                          ByVal user As String, _
                                          ByVal password As String) As Boolean
        SQL_ConnectionSetting = m_SQL.ConnectionSetting(strHostIp, DataBaseName, user, password)
    End Function


    '************************************************************************************Query
    'Public Function: SQL_Query ***
    '<----Arguments---->
    'strQuery: String.
    'tbl: dataTable.
    '<----Return----->
    'True/False
    'dataTable:charge the value of the query.
    '<----Importance->
    'None
    '<----Examples---->
    'dim tbl as datatable
    'cMsql.Query("Select * from users", tbl)
    '<----------------
    Public Function SQL_Query(ByVal RightID As RIGHTS, ByVal strQuery As String, ByRef r_Table As DataTable) As Boolean
        If Current_Rights(RightID) And RIGHTS.READ Then
            SQL_Query = m_SQL.Query(strQuery, r_Table)
        Else
            SQL_Query = False
        End If
    End Function

    Private Function GetUpdateLogString(ByRef tbl As DataTable) As String
        GetUpdateLogString = ""
        For TC As Integer = 0 To ((tbl.Rows.Count) - 1)
            Dim tmpStr1 As String
            Dim tmpStr2 As String
            tmpStr1 = ""
            tmpStr2 = ""
            For TR As Integer = 0 To ((tbl.Columns.Count) - 1)
                Try
                    tmpStr2 = CStr(tbl.Rows(TC).Item(TR))
                Catch ex As Exception
                    tmpStr2 = ""
                End Try
                If (tmpStr1.Length > 0) Then tmpStr1 = tmpStr1 & ","
                tmpStr1 = tmpStr1 & tmpStr2
            Next
            If (GetUpdateLogString.Length > 0) Then GetUpdateLogString = GetUpdateLogString & ";"
            GetUpdateLogString = GetUpdateLogString & tmpStr1
        Next
    End Function

    'Public Function: SQL_Update ***
    '<----Arguments---->
    'upTable: DataTable.
    '<----Return----->
    'False/True
    '<----Importance->
    'None
    '<----Examples---->
    'cMSQL.SQL_Update(tbl)
    '<----------------
    Public Function SQL_Update(ByVal RightID As RIGHTS, ByRef upTable As DataTable) As Boolean
        If Current_Rights(RightID) And RIGHTS.WRITE Then
            If m_SQL.Update(upTable) Then
                m_Log.AddItem(AccessTableName(RightID), _
                              "UPDATE: " & GetUpdateLogString(upTable), _
                              Current_UserName)
                Return True
            End If
        End If
        Return False
    End Function

    'Public Function: SQL_ExeCommand ***
    '<----Arguments---->
    'strExe: String.
    '<----Return----->
    'False/True
    '<----Importance->
    'None
    '<----Examples---->
    'cMMsql.SQL_ExeCommand("INSERT Users (Usr_ID, Usr_Name, Usr_Password, Dept_Name, Usr_Rights) VALUES('8,'XXX','','Rights')")
    '<----------------
    Public Function SQL_ExeCommand(ByVal RightID As RIGHTS, ByVal strExe As String) As Boolean
        If Current_Rights(RightID) And RIGHTS.WRITE Then
            If m_SQL.ExeCommand(strExe) Then
                m_Log.AddItem(AccessTableName(RightID), _
                              "EXECUTE:" & strExe, _
                              Current_UserName)
                Return True
            End If
        End If
        Return False
    End Function

    'Public Function: SQL_ExeCommandWithParamters ***
    '<----Arguments---->
    'strExe: String.
    'ParamName: String().
    'ParamValue: Object().
    '<----Return----->
    'False/True
    '<----Importance->
    'None
    '<----Examples---->
    'Dim tmpStrParamName() As String = {"ID", "Name", "PassWord", "DeptName", "RightID"}
    'Dim tmpStrParamValue() As Object = {8, "XXX", "", "Dpt", "Rights") }
    'cMsql.SQL_ExeCommandWithParamters("INSERT Users (Usr_ID, Usr_Name, Usr_Password, Dept_Name, Usr_Rights) VALUES (@ID, @Name, @Password, @DeptName, RightID)",tmpStrParamName, tmpStrParamValue)
    '<----------------
    Public Function SQL_ExeCommandWithParamters(ByVal RightID As RIGHTS, ByVal strExe As String, ByRef ParamName() As String, ByRef ParamValue() As Object) As Boolean
        If Current_Rights(RightID) And RIGHTS.WRITE Then
            If m_SQL.ExeCommandWithParamters(strExe, ParamName, ParamValue) Then
                m_Log.AddItem(AccessTableName(RightID), _
                              "EXECUTE:" & strExe, _
                              Current_UserName)
                Return True
            End If
        End If
        Return False
    End Function

    '***************************************************************************************DataReader
    'Public Function: SQL_DataReader ***
    '<----Arguments---->
    'strSelect: String.
    'valueTable: object().
    '<----Return----->
    'False/True
    '<----Importance->
    'None
    '<----Examples---->
    'Dim tmpTable() as object
    'cMsql.SQL_DataReader("Select Name form Users", tmpTable)
    '<----------------
    Public Function SQL_DataReader(ByVal RightID As RIGHTS, ByVal strSelect As String, ByRef valueTable() As Object) As Boolean
        If Current_Rights(RightID) And RIGHTS.READ Then
            SQL_DataReader = m_SQL.DataReader(strSelect, valueTable)
        Else
            SQL_DataReader = False
        End If

    End Function

End Module
