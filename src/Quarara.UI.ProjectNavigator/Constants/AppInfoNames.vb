' Adds the label for the tree's root node to the inherited application-info constants.
Namespace Constants

  Public Class AppInfoNames
    Inherits Core.Constants.AppInfoNames

    ' Root Node Label
    ' =================================================================
    Public Const RootNodeLabel = "QUARARA"

  End Class

End Namespace
