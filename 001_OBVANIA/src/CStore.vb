' Stores warehouses in 仓库表: AddItem inserts a name and a location, and QueryAll reads every row
' into the caller's DataTable. Both check the shared AccessRight mask first, READ_WRITE for adding
' and READ for reading. They pass RIGHTS.Store to the helpers and map the Boolean result to
' SUCCESS or ACCESS.
Imports MySql.Data.MySqlClient

Public Class CStore
    Public Enum COLS
        仓库序号 = 0
        仓库名称
        仓库地点
        仓库库位表
        max
    End Enum
    Private m_SQL As New CSQLInterface
    Private cst_TABLE_NAME As String = "仓库表"
    Public Shared m_COLS_NAME As String() = {"仓库序号", "仓库名称", "仓库地点", "仓库库位表"}
    Public Shared AccessRight As Integer = 0

    Public Function AddItem(ByVal 仓库名称 As String, ByVal 仓库地点 As String) As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If

        Dim Query As String

        Query = "INSERT INTO `" & cst_TABLE_NAME & "` ("
        Dim bFirstCol As Boolean = True
        ' Looping to COLS.仓库地点 (2) names only 仓库名称 and 仓库地点, so this insert supplies no value for
        ' 序号 or 仓库库位表.
        For n = 1 To COLS.仓库地点
            If bFirstCol Then
                bFirstCol = False
            Else
                Query = Query + ","
            End If
            Query = Query + "`" + m_COLS_NAME(n) + "`"
        Next
        Query = Query + ") VALUES ("
        Query = Query + "'" + MySqlHelper.EscapeString(If(仓库名称, "")) + "',"
        Query = Query + "'" + MySqlHelper.EscapeString(If(仓库地点, "")) + "'"
        Query = Query + ")"
        If SQL_ExeCommand(RIGHTS.Store, Query) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
    ''' <summary>
    ''' rTable is passed straight to SQL_Query; the rights check happens first, so on NORIGHT the
    ''' table is untouched.
    ''' </summary>
    Public Function QueryAll(ByRef rTable As DataTable) As ERROR_CODE
        If (AccessRight And RIGHTS.READ) = 0 Then
            Return ERROR_CODE.NORIGHT
        End If
        Dim Query As String

        Query = "SELECT * FROM " + cst_TABLE_NAME
        If SQL_Query(RIGHTS.Store, Query, rTable) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function
End Class
