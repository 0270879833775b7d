Namespace Constants
''' <summary>
''' This class defines names for module names used in Solutions or by Authorization rules
''' </summary>
''' <remarks></remarks>
Public Class AppModuleNames
    Inherits Core.UI.Constants.AppModuleNames
    ''' <summary>
    ''' Adds this module's name to the inherited core module names.
    ''' </summary>
    Public Const TaskPanelViewerModule As String = "TaskPanelViewerModule"

End Class
End Namespace
