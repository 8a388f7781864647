''' <summary>
''' How a Criteria compares its property with its value.
''' </summary>
Public Enum CriteriaOperator
    BeginsWith
    Equals
End Enum
