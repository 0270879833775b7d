Imports Quarara.Business.Valsavik.ProjectManagement

''' <summary>
''' Commands of the inventory tab. Those built with the plot list view hand the IDs of the plots
''' selected there to the presenter method named CommandName; the others call it with no argument.
''' </summary>
Public MustInherit Class PlotListCommandBase
  Inherits Core.UI.CommandBase

  Private _PlotListView As ListView = Nothing

  Protected Sub New(ByVal receiver As Object, ByVal commandname As String, ByVal plotlistview As ListView)
    MyBase.New(receiver, commandname)
    _PlotListView = plotlistview
  End Sub

  ''' <summary>
  ''' The list view rows carry their IProjectPlot in Tag, as CFIInventoryView.FillPlotList sets it.
  ''' </summary>
  Public Overrides Function Execute() As Object
    Dim plotIDList As New List(Of Guid)
    For Each item As ListViewItem In _PlotListView.SelectedItems
      plotIDList.Add(CType(item.Tag, IProjectPlot).PlotID)
    Next
    Return CallByName(Receiver, CommandName, CallType.Method, plotIDList)
  End Function

End Class

Public Class GeneratePlotListingCommand
  Inherits PlotListCommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String, ByVal plotlistview As ListView)
    MyBase.New(receiver, commandname, plotlistview)
  End Sub

End Class

Public Class GeneratePlotErrorListingCommand
  Inherits PlotListCommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String, ByVal plotlistview As ListView)
    MyBase.New(receiver, commandname, plotlistview)
  End Sub

End Class

Public Class GeneratePlotTallyCommand
  Inherits PlotListCommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String, ByVal plotlistview As ListView)
    MyBase.New(receiver, commandname, plotlistview)
  End Sub

End Class

Public Class ExecuteFDRDownloadCommand
  Inherits PlotListCommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String, ByVal plotlistview As ListView)
    MyBase.New(receiver, commandname, plotlistview)
  End Sub

End Class

Public Class GenerateBlankTallyCommand
  Inherits Core.UI.CommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

End Class

Public Class ExecuteFDRUploadCommand
  Inherits Core.UI.CommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

End Class

Public Class GenerateFDRParameterFileCommand
  Inherits Core.UI.CommandBase
  Public Sub New(ByVal receiver As Object, ByVal commandname As String)
    MyBase.New(receiver, commandname)
  End Sub

End Class
