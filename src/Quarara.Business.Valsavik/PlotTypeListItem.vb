''' <summary>
''' One row of PlotTypeCodes, for the plot type list.
''' </summary>
Public Class PlotTypeListItem

    Private _PlotTypeID As Integer
    Private _Description As String

    Public Sub New(ByVal plotTypeID As Integer, ByVal description As String)
        _PlotTypeID = plotTypeID
        _Description = description
    End Sub

    Public ReadOnly Property PlotTypeID As Integer
        Get
            Return _PlotTypeID
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return _Description
        End Get
    End Property

End Class
