Namespace Constants

''' <summary>
''' This class defines the Command Topic name that
''' can be published
''' </summary>
''' <remarks></remarks>
Public Class CommandTopicNames
    Inherits Core.UI.Constants.CommandTopicNames
End Class

End Namespace
