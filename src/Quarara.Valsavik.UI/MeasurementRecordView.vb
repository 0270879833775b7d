' Hosts the measurement grid as a titled panel and hands its layout and editing work to a
' MeasurementRecordPresenter created in the constructor. Its ID, starting field, principal-change
' events and value-panel moves all pass straight through to that presenter.
Imports Quarara.Business.Valsavik
Imports Quarara.Core.UI

Public Class MeasurementRecordView

#Region "Private variables"
    Private Const _PanelLabel As String = "Measurement Record Panel"
    Private _Presenter As MeasurementRecordPresenter = Nothing
#End Region

    Public Overrides ReadOnly Property ViewTitle() As String
        Get
            Return _PanelLabel
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        ' The view's identity is the measurement record's ID, supplied by the presenter.
        Return _Presenter.GetIdValue
    End Function

#Region "Properites"
    ''' <summary>
    ''' 
    ''' </summary>
    Public ReadOnly Property FirstFieldOfCurrentMeasurement As Control
        Get
            Return _Presenter.FirstFieldOfCurrentMeasurement
        End Get
    End Property
#End Region

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="controller"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal controller As IModuleController, ByVal measurementrecord As IMeasurementRecord)
        MyBase.New()
        Me.InitializeComponent()
        ' The presenter is created after InitializeComponent because its constructor immediately
        ' fills this view's panels, which must already exist.
        Me._Presenter = New MeasurementRecordPresenter(controller, Me, measurementrecord)
    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CloseView()
        ' Closing only raises the view-closed notification through the base class.
        OnViewClosed(Me, EventArgs.Empty)
    End Sub

#Region "Event handlers for form and dynamic fields..."
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MeasurementRecordView_CurrentPrincipalChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentPrincipalChanged
        Me._Presenter.OnCurrentPrincipalChanged(sender, e)
    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PeriodValueContainerPanel_Move(ByVal sender As Object, ByVal e As EventArgs) Handles PeriodValueContainerPanel.Move
        ' Re-aligns the header and row-label panels each time the value panel moves.
        Me._Presenter.UpdateMeasurementItemContainerPanelView()
    End Sub
#End Region

End Class
