''' <summary>
''' Shared enumerations for rights, quit reasons and result codes, and a lookup that turns a result
''' code into a message.
''' </summary>
Public Module mdl_Defs
    ''' <summary>
    ''' These are tested as bit flags: READ_WRITE (3) holds both READ (1) and WRITE (2), while
    ''' MANAGE (4) holds neither.
    ''' </summary>
    Public Enum RIGHTS
        NONE
        READ
        WRITE
        READ_WRITE
        MANAGE
    End Enum
    Public Enum QUIT_RESON
        close = 0
        logout
    End Enum
    Public Enum ERROR_CODE
        NONE
        SUCCESS
        NORIGHT
        ACCESS
    End Enum
    Public Function GetErrorCodeString(ByVal errorcode As ERROR_CODE) As String
        Select Case errorcode
            Case ERROR_CODE.SUCCESS
                Return ""
            Case ERROR_CODE.NORIGHT
                Return "无访问权限!"
            Case ERROR_CODE.ACCESS
                Return "访问数据库失败，请检查网络连接或联系管理员!"
            Case Else
                Return "未知错误"
        End Select
    End Function


End Module
