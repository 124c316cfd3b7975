' Creates a separate table for each BOM, named BOM_ followed by the given ID, with columns in the
' same order as the COLS enum and m_COLS_NAME. Creation requires bit value 2 of the shared
' AccessRight, and the statement runs through SQL_ExeCommand with the BOM管理 column right.
Imports OBVANIA.mdl_Defs
Imports OBVANIA.mdl_SQLAccessManage

''' <summary>
''' BOM表相关的数据库操作
''' </summary>
''' <remarks></remarks>
Public Class CBOM

    Private m_SQL As New CSQLInterface()
    Private Const cst_TABLE_NAME As String = "BOM"
    Private m_COLS_NAME() As String = {"序号", "BOM阶层", "料号PN", "单位", "用量", "使用位置", "使用备注"}


    ''' <summary>
    ''' BOM表权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared AccessRight As Int32 = 0
    ''' <summary>
    ''' BOM表的列定义
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum COLS
        序号 = 0
        ''' <summary>
        ''' The members after BOM阶层 number on from it, so 料号PN is 2 and 使用备注 is 6, matching the
        ''' positions in m_COLS_NAME.
        ''' </summary>
        BOM阶层 = 1
        料号PN
        单位
        用量
        使用位置
        使用备注
    End Enum

    ''' <summary>
    ''' 创建一件BOM
    ''' </summary>
    ''' <param name="BOM_ID">BOM的ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateNew(ByVal BOM_ID As String) As ERROR_CODE

        If (Not ((AccessRight And 2) <> 0)) Then
            Return ERROR_CODE.NORIGHT
        End If

        ' Backticks in the ID are doubled so it stays inside the quoted identifier; for example,
        ' ID A`1 yields table `BOM_A``1`.
        Dim cmd As String = "CREATE TABLE `BOM_" + If(BOM_ID, "").Replace("`", "``") + "` (序号 int(11) NOT NULL UNIQUE PRIMARY KEY AUTO_INCREMENT,"
        cmd += "BOM阶层 int(11) NOT NULL,"
        cmd += "料号PN varchar(16) NOT NULL,"
        cmd += "单位 varchar(20),"
        cmd += "用量 double NOT NULL DEFAULT 0,"
        cmd += "使用位置 text,"
        cmd += "使用备注 text"
        cmd += ") DEFAULT CHARACTER SET gbk;"

        If (SQL_ExeCommand(COL_RIGHTS.BOM管理, cmd)) Then
            Return ERROR_CODE.SUCCESS
        End If

        Return ERROR_CODE.ACCESS

    End Function

End Class
