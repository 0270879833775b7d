' Event topic names that take everything from the core set and add none.
Namespace Constants

  Public Class EventTopicNames
    Inherits Core.Constants.EventTopicNames

  End Class

End Namespace
