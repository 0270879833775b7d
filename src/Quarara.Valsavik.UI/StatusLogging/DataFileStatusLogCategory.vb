Namespace StatusLogging
    ''' <summary>
    ''' Top category of an upload log: one per data file, named and keyed by the file's path.
    ''' </summary>
    Public Class DataFileStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(filename As String)
            MyBase.New(filename)
            Me.Name = filename
        End Sub

        Public Sub New(filename As String, log As Core.UI.StatusLogging.StatusLog)
            Me.New(filename)
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
