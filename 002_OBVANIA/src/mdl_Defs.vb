''' <summary>
''' Shared enums for the main form's quit reason, operation results and access rights, plus a lookup
''' that turns a result code into a user message.
''' </summary>
Public Module mdl_Defs
    Public Enum QUIT_RESON
        close
        logout
    End Enum

    Public Enum ERROR_CODE
        NONE = &H0
        SUCCESS
        NORIGHT
        ACCESS
    End Enum

    ''' <summary>
    ''' READ_WRITE (3) equals READ Or WRITE (1 Or 2), and MANAGE is 4, so the values combine as bit
    ''' flags.
    ''' </summary>
    Public Enum RIGHTS
        NONE
        READ
        WRITE
        READ_WRITE
        MANAGE
    End Enum

    ''' <summary>
    ''' SUCCESS gives "". NONE and any unlisted value give the unknown-error text.
    ''' </summary>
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
