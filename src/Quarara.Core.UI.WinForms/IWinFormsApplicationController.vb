''' <summary>
''' Adds lookup of Forms registered by name to the base controller.
''' </summary>
Public Interface IWinFormsApplicationController
  Inherits Quarara.Core.UI.IApplicationController

  ''' <summary>
  ''' Gets a Windows Form from the controller
  ''' </summary>
  ''' <param name="name">The form Name</param>
  Function GetFormByName(name As String) As Form

End Interface
