' Shell-level event topic names that inherit every core topic and add none of their own.
Namespace Constants

Public Class EventTopicNames
    Inherits Quarara.UI.Core.Constants.EventTopicNames

End Class

End Namespace
