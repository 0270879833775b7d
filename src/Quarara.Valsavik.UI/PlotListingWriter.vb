' Writes plot reports to a file or stream through the TextReportWriter base class. Every
' constructor leaves Controller and PlotIDNumberList as Nothing, so callers set both before
' calling GenerateReport. For each plot, GenerateReport fetches it through the controller's
' business facade, builds an element tree holding a title line and a detail section, and writes
' that tree's text in one call.
Imports Quarara.Core.UI.TextReports
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports System.IO
Imports System.Text

Public Class PlotListingWriter
    Inherits TextReportWriter

    Public Event ItemWritten As EventHandler

    Private WriterController As VALSAVIKController
    Private ReportPlotIDNumberList As List(Of Guid)

    Public Property Controller As VALSAVIKController
        Get
            Return WriterController
        End Get
        Set(value As VALSAVIKController)
            WriterController = value
        End Set
    End Property
    Public Property PlotIDNumberList As List(Of Guid)
        Get
            Return ReportPlotIDNumberList
        End Get
        Set(value As List(Of Guid))
            ReportPlotIDNumberList = value
        End Set
    End Property

#Region "PRIMARY - Report"

    ''' <summary>
    ''' The constructors mirror the base writer's path and stream overloads and differ only in what
    ''' they pass on.
    ''' </summary>
    Public Sub New(path As String)
        MyBase.New(path)

        WriterController = Nothing
        ReportPlotIDNumberList = Nothing
    End Sub
    Public Sub New(path As String, append As Boolean)
        MyBase.New(path, append)

        WriterController = Nothing
        ReportPlotIDNumberList = Nothing
    End Sub
    Public Sub New(path As String, append As Boolean, encoding As Encoding)
        MyBase.New(path, append, encoding)

        WriterController = Nothing
        ReportPlotIDNumberList = Nothing
    End Sub
    Public Sub New(path As String, append As Boolean, encoding As Encoding, bufferSize As Integer)
        MyBase.New(path, append, encoding, bufferSize)

        WriterController = Nothing
        ReportPlotIDNumberList = Nothing
    End Sub
    Public Sub New(stream As Stream)
        MyBase.New(stream)

        WriterController = Nothing
        ReportPlotIDNumberList = Nothing
    End Sub
    Public Sub New(stream As Stream, encoding As Encoding)
        MyBase.New(stream, encoding)

        WriterController = Nothing
        ReportPlotIDNumberList = Nothing
    End Sub
    Public Sub New(stream As Stream, encoding As Encoding, bufferSize As Integer)
        MyBase.New(stream, encoding, bufferSize)

        WriterController = Nothing
        ReportPlotIDNumberList = Nothing
    End Sub

    ''' <summary>
    ''' Builds one element tree per plot, in the order of PlotIDNumberList, and writes each.
    ''' </summary>
    Public Overrides Sub GenerateReport()

        Dim ParentNode As TextReportElement = Nothing
        Dim Page As PlotListingTitleElement = Nothing
        Dim DataSection As PlotListingElement = Nothing
        Dim ChildNode As TextReportElement = Nothing
        ' The report type is fixed to the plot listing, so titles always read as a listing.
        Dim typeofreport As ReportType = ReportType.PlotListing

        'Assemble Page
        If Not (PlotIDNumberList Is Nothing) Then
            ' A list left as Nothing writes nothing. When a list is set, Controller must also be
            ' set, because each ID is resolved through it, and plots are written in list order.
            For Each plotID As Guid In PlotIDNumberList
                Dim currentplot As IPlot = Controller.BusinessFacade.GetPlot(plotID)
                ParentNode = New TextReportElement
                ' The title takes the base writer's PageCount at this moment as its page number,
                ' and its total stays the placeholder because InsertPageTotal is not called here.
                Page = New PlotListingTitleElement(Controller, typeofreport, currentplot.PlotNumber, Me.PageCount)
                ParentNode.AddChildElement(Page) 'Title Element
                ParentNode.AddChildElement(AssemblePlotDetailSection(currentplot))
                If (currentplot.PlotTrees.Count > 0) Then
                    For Each pctc As IPlotTreesItem In currentplot.PlotTrees
                        Dim curTree As ITree = Controller.BusinessFacade.GetTree(pctc.TreeKey)
                    Next
                Else
                    For i As Integer = 1 To 11
                    Next
                End If
                If (currentplot.PlotRegen.Count > 0) Then
                    For Each pre As IPlotRegenListItem In currentplot.PlotRegen
                        Dim curRegen As IRegen = Controller.BusinessFacade.GetRegen(pre.RegenKey)
                    Next
                End If
                ' The whole tree for one plot is rendered with ToString and written at once, and
                ' this loop adds no separator between plots.
                Write(ParentNode.ToString)
            Next
        End If

    End Sub

    Private Function AssemblePlotDetailSection(aplot As IPlot) As TextReportElement
        Dim DataSection As PlotListingElement = Nothing

        Return DataSection
    End Function

#End Region

End Class
