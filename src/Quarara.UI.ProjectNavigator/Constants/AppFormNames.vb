' Form-name constants that take every name from the core set and add none.
Namespace Constants

  Public Class AppFormNames
    Inherits Core.Constants.AppFormNames

  End Class

End Namespace
