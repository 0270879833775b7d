Imports Quarara.Core.UI
Namespace Constants
''' <summary>
''' Names for different sites (usually different workspaces).
'''  These names identify the workspaces in the default 
'''  RibbonMainFrameController.
''' </summary>
''' <remarks></remarks>
Public Class UISiteItems
    Inherits Core.UI.Constants.UISiteItems
End Class
End Namespace
