''' <summary>
''' A contract for types that run a calculation under the given merchantability rules.
''' </summary>
Public Interface ICalculate
    Sub Calculate(ByVal rules As MerchantabilityRules)
End Interface
