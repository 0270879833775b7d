' Supplies the validation service, falling back to the CFIValidationService type when no assembly
' name is given.
Imports Quarara.Business.Validation.Core

Public Class CFIValidationServiceInitializer
    Inherits ServiceInitializerBase
    Public Overrides Function GetService(Optional serviceAssemblyName As String = "") As IValidationService
        ' An empty string, which is the default, is treated the same as Nothing here.
        If String.IsNullOrEmpty(serviceAssemblyName) Then
            Return MyBase.GetService(GetType(CFIValidationService).AssemblyQualifiedName)
        Else
            Return MyBase.GetService(serviceAssemblyName)
        End If
    End Function
End Class
