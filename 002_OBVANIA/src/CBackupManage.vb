' Keeps a single backup timestamp in row 序号=1 of the backup record table. SetBackupTime overwrites
' it and GetBackupTime reads it back as a string. Neither method consults AccessRight; both pass
' the BOM管理 column right to the shared SQL helpers.
Imports OBVANIA.mdl_Defs
Imports OBVANIA.mdl_SQLAccessManage
Imports MySql.Data.MySqlClient

''' <summary>
''' 操作备份时间表
''' </summary>
''' <remarks></remarks>
Public Class CBackupManage

    Public Const cst_TABLE_NAME As String = "备份记录表"

    ''' <summary>
    ''' 备份记录表的列定义
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum COLS
        序号 = 0
        备份时间 = 1
    End Enum

    Public Shared m_COLS_NAME() As String = {"序号", "备份时间"}

    ''' <summary>
    ''' 备份记录表权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared AccessRight As Int32 = 0

    ''' <summary>
    ''' 设置备份时间
    ''' </summary>
    ''' <param name="timeString">时间字符串</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetBackupTime(ByVal timeString As String) As Boolean
        ' UPDATE only changes the existing row 1 and never inserts, so that row has to be present
        ' already for a time to be stored.
        Dim cmd As String = "UPDATE " & cst_TABLE_NAME & " SET " + m_COLS_NAME(COLS.备份时间) + "='" + MySqlHelper.EscapeString(If(timeString, "")) + "' WHERE " + m_COLS_NAME(COLS.序号) + "=1"

        Return SQL_ExeCommand(COL_RIGHTS.BOM管理, cmd)
    End Function

    ''' <summary>
    ''' 读取备份时间
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBackupTime(ByRef timeString As String) As Boolean

        Dim cmd As String = "SELECT " + m_COLS_NAME(COLS.备份时间) + " FROM 备份记录表 WHERE " + m_COLS_NAME(COLS.序号) + "=1"

        Dim resultTable As New DataTable

        If (SQL_Query(COL_RIGHTS.BOM管理, cmd, resultTable)) Then

            ' The first column of the first row is the timestamp, because only 备份时间 is selected.
            timeString = resultTable.Rows(0).Item(0)
            Return True
        End If
        Return False
    End Function

End Class
