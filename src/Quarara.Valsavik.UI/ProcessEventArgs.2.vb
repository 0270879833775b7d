' Event arguments whose StepComplete flag tells handlers whether a processing step has finished.
Partial Public Class ProcessEventArgs
    Inherits EventArgs

    Public Property StepComplete As Boolean
End Class
