Namespace Inventory
    ''' <summary>
    ''' A plot's ID and number.
    ''' </summary>
    Public Class PlotNumberListItem
        Implements IPlotNumberListItem

        Private _PlotID As Guid = Guid.Empty
        Private _PlotNumber As Integer = 0

        ''' <summary>
        ''' The only constructor sets both fields, so their initial defaults are always replaced.
        ''' </summary>
        Public Sub New(ByVal plotID As Guid, ByVal plotNumber As Integer)
            _PlotID = plotID
            _PlotNumber = plotNumber
        End Sub

        ''' <summary>
        ''' The setter keeps whatever it is given, including Guid.Empty, and raises no change
        ''' notification.
        ''' </summary>
        Public Property PlotID As Guid Implements IPlotNumberListItem.PlotID
            Get
                Return _PlotID
            End Get
            Set(ByVal value As Guid)
                _PlotID = value
            End Set
        End Property

        ''' <summary>
        ''' There is no range check, so zero or negative plot numbers are kept as given.
        ''' </summary>
        Public Property PlotNumber As Integer Implements IPlotNumberListItem.PlotNumber
            Get
                Return _PlotNumber
            End Get
            Set(ByVal value As Integer)
                _PlotNumber = value
            End Set
        End Property

    End Class
End Namespace
