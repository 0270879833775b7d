' Shell-level UI site item names that inherit every core item and add none of their own.
Namespace Constants

Public Class UISiteItems
    Inherits Quarara.UI.Core.Constants.UISiteItems

End Class

End Namespace
