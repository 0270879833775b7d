Namespace Constants
''' <summary>
''' This class defines the event topic names used to identify 
''' event topics published and subscribed by these modules
''' </summary>
''' <remarks></remarks>
Public Class EventTopicNames
    Inherits Core.UI.Constants.EventTopicNames
End Class
End Namespace
