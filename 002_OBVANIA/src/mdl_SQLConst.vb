Option Explicit On

''' <summary>
''' Shared lookup tables for building SQL condition text from user-facing labels.
''' </summary>
Public Module mdl_SQLConst
    Enum SEC_LENGTH
        料号PN = 32
        供应商ID = 16
        单位 = 20
    End Enum

    ''' <summary>
    ''' Each row pairs a displayed connective in column 0 with the SQL keyword in column 1.
    ''' </summary>
    Public rel_Conditions(,) As String = {{"并且", "AND"}, _
                                          {"或者", "OR"}, _
                                          {"非", "NOT"}}

    ''' <summary>
    ''' Columns are label, text before the value, text after it, and a flag that is "1" exactly on
    ''' rows adding a % wildcard; for example, 开始于 with value ab yields LIKE 'ab%'.
    ''' </summary>
    Public rel_Operator(,) As String = {{"包含", "LIKE '%", "%'", "1"}, _
                                        {"等于", "= '", "'", "0"}, _
                                        {"不等于", "!= '", "'", "0"}, _
                                        {"大于等于", ">= '", "'", "0"}, _
                                        {"大于", "> '", "'", "0"}, _
                                        {"小于等于", "<= '", "'", "0"}, _
                                        {"小于", "< '", "'", "0"}, _
                                        {"类似", "LIKE '", "'", "0"}, _
                                        {"开始于", "LIKE '", "%'", "1"}, _
                                        {"结束于", "LIKE '%", "'", "1"}}

End Module
