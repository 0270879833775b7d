''' <summary>
''' Ten comparison operators, numbered 1 to 10, typing a specification's ComparisonTypeID.
''' </summary>
Public Enum ComparatorType

    EqualTo = 1
    NotEqualTo = 2
    LessThan = 3
    GreaterThan = 4
    LessThanOrEqualTo = 5
    GreaterThanOrEqualTo = 6
    InList = 7
    NotInList = 8
    InRange = 9
    NotInRange = 10

End Enum
