Namespace StatusLogging
    ''' <summary>
    ''' One entry about a data file or one of its lines.
    ''' </summary>
    Public Class DataFileStatusLogItem
        Implements Quarara.Core.UI.StatusLogging.IStatusLogItem

#Region " Properties "
        ''' <summary>
        ''' Auto-implemented, and each one is also the IStatusLogItem member of the same name, so
        ''' callers through the interface see the same values.
        ''' </summary>
        Public Property Name As String Implements Core.UI.StatusLogging.IStatusLogItem.Name
        Public Property LogText As String Implements Core.UI.StatusLogging.IStatusLogItem.LogText
        Public Property Status As Core.UI.StatusLogging.StatusLogItemStatusType Implements Core.UI.StatusLogging.IStatusLogItem.Status
#End Region

#Region " Constructors and Initialization "
        ''' <summary>
        ''' Copies the arguments unchecked; a null name or text is kept as given.
        ''' </summary>
        Public Sub New(name As String, logtext As String, status As Core.UI.StatusLogging.StatusLogItemStatusType)
            Me.Name = name
            Me.LogText = logtext
            Me.Status = status
        End Sub
#End Region

    End Class
End Namespace
