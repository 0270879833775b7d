''' <summary>
''' The three kinds of calculated height: total height, board foot and cubic foot.
''' </summary>
Public Enum CalculatedHeightType
    TotalHeight
    BoardFoot
    CubicFoot
End Enum
