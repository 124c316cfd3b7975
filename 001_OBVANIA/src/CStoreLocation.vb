' Manages storage locations in a table whose name the caller must set in TABLE_NAME before use.
' While TABLE_NAME is empty, both methods return ERROR_CODE.NONE before the rights check. AddItem
' inserts one 库位 value and QueryAll reads the whole table, both passing COL_RIGHTS.库位管理 to the
' helpers.
Imports MySql.Data.MySqlClient

Public Class CStoreLocation
    Public Enum COLS
        序号 = 0
        库位
        max
    End Enum

    Private m_SQL As New CSQLInterface
    ''' <summary>
    ''' Held per instance, unlike AccessRight, so each object can point at a different location
    ''' table.
    ''' </summary>
    Public TABLE_NAME As String = ""
    Public Shared m_COLS_NAME As String() = {"序号", "库位"}
    Public Shared AccessRight As Integer = 0
    Public Function AddItem(ByVal 库位 As String) As ERROR_CODE
        If TABLE_NAME.Length = 0 Then
            Return ERROR_CODE.NONE
        End If
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim Query As String

        Query = "INSERT INTO `" & TABLE_NAME & "` ("
        Dim bFirstCol As Boolean = True
        ' COLS.max - 1 is 1, so only 库位 is named and a single value follows.
        For n = 1 To COLS.max - 1
            If bFirstCol Then
                bFirstCol = False
            Else
                Query = Query + ","
            End If
            Query = Query + "`" + m_COLS_NAME(n) + "`"
        Next
        Query = Query + ") VALUES ("
        Query = Query + "'" + MySqlHelper.EscapeString(If(库位, "")) + "'"
        Query = Query + ")"

        If SQL_ExeCommand(COL_RIGHTS.库位管理, Query) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function

    Public Function QueryAll(ByRef rTable As DataTable) As ERROR_CODE
        If TABLE_NAME.Length = 0 Then
            Return ERROR_CODE.NONE
        End If
        If (AccessRight And RIGHTS.READ) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim Query As String

        ' The table name is not wrapped in backticks here, unlike the INSERT above.
        Query = "SELECT * FROM " + TABLE_NAME
        If SQL_Query(COL_RIGHTS.库位管理, Query, rTable) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
End Class
