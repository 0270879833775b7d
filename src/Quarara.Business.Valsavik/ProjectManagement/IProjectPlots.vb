' Declares a read-only plot projection with number and type, and a bindable collection filled from
' a plot key or an existing IPlot.
Imports System.ComponentModel

Namespace ProjectManagement
    Public Interface IProjectPlot
        ReadOnly Property PlotID As Guid
        ReadOnly Property PlotNumber As Integer
        ReadOnly Property PlotTypeID As Short
        ReadOnly Property PlotTypeDescription As String
    End Interface

    Public Interface IProjectPlots
        Inherits IBindingList

        Sub AddProjectPlot(ByVal plotkey As Guid)
        Sub AddProjectPlot(ByVal aplot As Inventory.IPlot)
    End Interface
End Namespace
