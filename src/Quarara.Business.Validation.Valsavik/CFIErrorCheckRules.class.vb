' Ties error checks to one object at a time, resetting recorded failures whenever that object
' changes.
Imports Quarara.Business.Validation.Valsavik.Rules
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Core.Rules

Public Class CFIErrorCheckRules
    Inherits ErrorCheckRules

    Public Sub New(ByVal objectToCheck As Object)
        MyBase.New(objectToCheck)
    End Sub

    Public Overrides Sub SetTarget(ByVal objectToCheck As Object)
        MyBase.SetTarget(objectToCheck)
        ' Cleared before the check methods are retargeted, so failures found on the previous
        ' object don't carry over.
        MyBase.ClearBrokenRules()
        MyBase.SetErrorCheckMethodTargets(MyBase.Target)
    End Sub

End Class
