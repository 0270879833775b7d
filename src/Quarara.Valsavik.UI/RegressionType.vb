''' <summary>
''' Regression kinds start at one, so the default zero matches no member.
''' </summary>
Public Enum RegressionType
    TotalHeight = 1
    BDFTMerchantableHeight = 2
    CUFTMerchantableHeight = 3
    FormClass = 4
End Enum
