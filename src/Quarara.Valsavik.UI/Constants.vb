''' <summary>
''' Named values the processing steps compare and fill with.
''' </summary>
Public NotInheritable Class Constants

    Public Const ZERO As Integer = 0

End Class
