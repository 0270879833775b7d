''' <summary>
''' A contract for a calculation that takes no arguments, unlike ICalculate, which takes
''' merchantability rules.
''' </summary>
Public Interface ICalculateBio
    Sub Calculate()
End Interface
