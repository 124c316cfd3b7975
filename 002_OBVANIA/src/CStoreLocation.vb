' Inserts and reads rows of a store-location table whose name is set at runtime through
' TABLE_NAME. Both AddItem and QueryAll return NONE while that name is empty, then check the
' shared AccessRight bit mask before building SQL text for SQL_ExeCommand or SQL_Query, mapping a
' false result to ACCESS.
Imports MySql.Data.MySqlClient

Public Class CStoreLocation
    Private m_SQL As New CSQLInterface
    Public TABLE_NAME As String = ""

    Public Enum COLS
        序号 = 0
        库位 = 1
        ''' <summary>
        ''' max (2) is the column count and bounds the AddItem loop, so it must stay last and match
        ''' the length of m_COLS_NAME.
        ''' </summary>
        max
    End Enum
    Public Shared m_COLS_NAME() As String = { _
        "序号", _
        "库位" _
    }
    Public Shared AccessRight As Integer = 0

    Private Shared Function EscapeSQLValue(ByVal Value As String) As String
        ' Nothing becomes an empty string, so AddItem(Nothing) inserts '' rather than NULL.
        If Value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(Value)
    End Function

    Public Function AddItem(ByVal 库位 As String) As ERROR_CODE
        If TABLE_NAME.Length = 0 Then Return ERROR_CODE.NONE
        '->检查权限
        If (AccessRight And RIGHTS.Append) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If
        '->构建数据库语句
        Dim strSQL As String = "INSERT INTO `" & TABLE_NAME & "` ("
        Dim First As Boolean = True
        ' Starts at 1 to skip 序号, so AddItem("A-01") builds INSERT INTO `t` (`库位`) VALUES
        ' ('A-01').
        For I As Integer = 1 To COLS.max - 1 Step 1
            If First Then
                First = False
            Else
                strSQL &= ","
            End If
            strSQL &= "`" & m_COLS_NAME(I) & "`"
        Next
        strSQL &= ") VALUES ("
        '井号|库位|
        strSQL &= "'" & EscapeSQLValue(库位) & "'"
        strSQL &= ")"
        '->执行命令
        If SQL_ExeCommand(RIGHTS.CStoreLocation, strSQL) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
    Public Function QueryAll(ByRef rTable As DataTable) As ERROR_CODE
        If TABLE_NAME.Length = 0 Then Return ERROR_CODE.NONE
        '检查权限
        If (AccessRight And RIGHTS.QUERY) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim strSQL As String = "SELECT * FROM " & TABLE_NAME
        If SQL_Query(RIGHTS.CStoreLocation, strSQL, rTable) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
End Class
