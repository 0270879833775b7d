Namespace Constants

''' <summary>
''' This class defines the Command Topic name that
''' can be published
''' </summary>
''' <remarks></remarks>
Public Class CommandTopicNames
    Inherits Core.Constants.CommandTopicNames
End Class

End Namespace
