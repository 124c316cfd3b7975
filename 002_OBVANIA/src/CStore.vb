''' <summary>
''' Manages the 仓库表 rows. After the shared AccessRight check, AddItem inserts a name and location,
''' and QueryAll loads every row into the caller's DataTable. Both pass COL_RIGHTS.仓库管理 to the SQL_
''' helpers.
''' </summary>
Public Class CStore
    Public Enum COLS
        仓库序号
        仓库名称
        仓库地点
        仓库库位表
        max
    End Enum
    ''' <summary>
    ''' Same order as COLS; indexes 0 to 3.
    ''' </summary>
    Public Shared m_COLS_NAME() As String = {"仓库序号",
                                             "仓库名称",
                                             "仓库地点",
                                             "仓库库位表"}
    Public Shared AccessRight As Integer = 0

    Private m_SQL As CSQLInterface = New CSQLInterface
    Private cst_TABLE_NAME As String = "仓库表" ' -> Table Name

    Public Sub New()

    End Sub

    ''' <summary>
    ''' 添加 仓库
    ''' </summary>
    ''' <param name="仓库名称"></param>
    ''' <param name="仓库地点"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddItem(ByVal 仓库名称 As String, ByVal 仓库地点 As String) As ERROR_CODE
        If (AccessRight And RIGHTS.READ_WRITE) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qcmd As String = "INSERT INTO `" + cst_TABLE_NAME + "` ("
        Dim bFirst As Boolean = True

        ' Runs 1 to 2, so only 仓库名称 and 仓库地点 are inserted; 仓库序号 and 仓库库位表 are left out.
        For i As Integer = 1 To COLS.仓库地点
            If bFirst Then
                bFirst = False
            Else
                qcmd += ","
            End If
            qcmd += "`" + m_COLS_NAME(i) + "`"
        Next

        qcmd += ") VALUES ("

        qcmd += "'" & SqlText(仓库名称) & "',"
        qcmd += "'" & SqlText(仓库地点) & "'"

        qcmd += ")"
        If SQL_ExeCommand(COL_RIGHTS.仓库管理, qcmd) Then
            Return ERROR_CODE.SUCCESS
        End If
        Return ERROR_CODE.ACCESS
    End Function

    Public Function QueryAll(ByRef rTable As DataTable) As ERROR_CODE
        If (AccessRight And RIGHTS.READ) = 0 Then Return ERROR_CODE.NORIGHT
        Dim qcmd As String = "SELECT * FROM " + cst_TABLE_NAME
        ' Rows are loaded into rTable. A False from the call becomes ACCESS.
        If SQL_Query(COL_RIGHTS.仓库管理, qcmd, rTable) Then
            Return ERROR_CODE.SUCCESS
        End If
        Return ERROR_CODE.ACCESS
    End Function
End Class
