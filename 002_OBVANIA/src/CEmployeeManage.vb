Imports OBVANIA.mdl_Defs

''' <summary>
''' 员工管理表相关的数据库操作
''' </summary>
''' <remarks></remarks>
Public Class CEmployeeManage

End Class
