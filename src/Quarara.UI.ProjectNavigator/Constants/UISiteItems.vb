' UI site item names that take everything from the core set and add none.
Namespace Constants

  Public Class UISiteItems
    Inherits Core.Constants.UISiteItems

  End Class

End Namespace
