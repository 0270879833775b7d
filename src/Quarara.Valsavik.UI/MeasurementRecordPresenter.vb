' Builds an editable grid for one measurement record, with one column for each displayed period
' year and one row for each measurement name, and keeps that grid and the record in step. The
' constructor subscribes to the record's property-change notifications and then lays out period
' labels, row labels and masked text boxes in the view's three panels. Each box's name encodes its
' year and measurement name. The leave handler and the model-change handler parse that name back,
' sending edits to the record and record changes back to the matching boxes. Moving the value
' panel drags the header and row-label panels with it so they stay aligned.
Option Explicit On
Option Strict On

Imports Quarara.Business.Valsavik
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Core.UI
Imports Quarara.Controls.OptionsWindow

Public Class MeasurementRecordPresenter
    Inherits PresenterBase

    Private Const LabelNameSuffix As String = "Label"
    Private Const ItemValueNameSuffix As String = "MaskedTextBox"
    ''' <summary>
    ''' A box name is a 4-digit year, the measurement name and the 13-character value suffix, so
    ''' length minus 17 is the length of the measurement name. For example,
    ''' "2021DiameterMaskedTextBox" has length 25, and 25 - 17 = 8 gives "Diameter".
    ''' </summary>
    Private Const PrefixAndSuffixLength As Integer = 17

#Region "Private variables"
    Private WithEvents _View As MeasurementRecordView = Nothing
    Private WithEvents _MeasuredItem As IMeasurementRecord
    Private _BusObjectService As IValsavikBusinessFacade = Nothing
    Private FormIsLoading As Boolean = False
    ''' <summary>
    ''' Holds measurement names that get no label or box, checked through InExcludeList.
    ''' </summary>
    Private _FieldExludeList As New ArrayList
    ''' <summary>
    ''' Set during layout to the first non-excluded box of the current period, so the view can
    ''' expose it as the starting input field.
    ''' </summary>
    Private _FirstFieldOfCurrentMeasurement As Control = Nothing
#End Region

    Public Overrides Function GetIdValue() As Object
        Return _MeasuredItem.RecordID
    End Function

#Region "Properites"
    ''' <summary>
    ''' 
    ''' </summary>
    Friend ReadOnly Property FirstFieldOfCurrentMeasurement As Control
        Get
            Return _FirstFieldOfCurrentMeasurement
        End Get
    End Property

#End Region

#Region "Constructor..."
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="controller"></param>
    ''' <param name="view"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal controller As IModuleController, ByVal view As MeasurementRecordView, ByVal measurementrecord As IMeasurementRecord)
        MyBase.New(controller)
        _View = view
        ' The controller must be a VALSAVIKController, or this CType throws
        ' InvalidCastException.
        _BusObjectService = CType(ModuleController, VALSAVIKController).BusinessFacade
        _MeasuredItem = measurementrecord
        AddHandler CType(_MeasuredItem, System.ComponentModel.INotifyPropertyChanged).PropertyChanged, AddressOf MeasurementItemValueChanged
        FillExcludeList()
        FormIsLoading = True
        CreateDetailSection()
        FormIsLoading = False
    End Sub
#End Region

#Region "Methods related to events in the view..."
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub OnCurrentPrincipalChanged(ByVal sender As Object,
                                    ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub OnMovePeriodValueContainerPanel(ByVal sender As Object, ByVal e As EventArgs)
        UpdateMeasurementItemContainerPanelView()
    End Sub
#End Region

#Region "Methods related to events taking place on the form's dynamic fields..."
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub OnLeaveMeasurementMaskedTextBox(ByVal sender As Object, ByVal e As EventArgs)
        ' Only masked text boxes are handled; the cast to Control still requires the sender to be
        ' a control.
        Dim senderControl As Control = CType(sender, Control)

        If TypeOf sender Is System.Windows.Forms.MaskedTextBox Then
            ' The first four characters of the name are the period year, as written by
            ' CreateDetailSection.
            Dim year As Integer = CInt(senderControl.Name.Substring(0, 4))
            Dim measurementName As String = senderControl.Name.Substring(4, senderControl.Name.Length - PrefixAndSuffixLength)
            ' After the change is pushed to the record, the box is reloaded from the record so it
            ' shows whatever value the record holds for that year and name.
            _MeasuredItem.ChangeMeasurement(year, measurementName, senderControl.Text)
            senderControl.Text = _MeasuredItem.Measurements(year)(measurementName)
        End If
    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub OnEnterMeasurementMaskedTextBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim senderControl As Control = CType(sender, Control)

        If TypeOf sender Is System.Windows.Forms.MaskedTextBox Then
            ' Selecting all text on entry lets typing replace the whole value.
            CType(senderControl, System.Windows.Forms.MaskedTextBox).SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub OnKeyPressInMeasurementMaskedTextBox(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Pressing Enter moves focus to the next control in tab order, and marking it handled
        ' keeps the key from reaching the box.
        If e.KeyChar = Chr(13) Then
            _View.GetNextControl(CType(sender, Control), True).Select()
            e.Handled = True
        End If
    End Sub
#End Region

#Region "Methods related to events coming from the model..."
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MeasurementItemValueChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        Dim senderControl As Control

        ' Every control in the value panel is assumed to follow the year, name, suffix pattern; a
        ' name shorter than 17 characters would make Substring throw.
        For Each senderControl In _View.PeriodValueContainerPanel.Controls
            Dim measurementName As String = senderControl.Name.Substring(4, senderControl.Name.Length - PrefixAndSuffixLength)

            ' A change updates the matching box in every displayed year, each filled from that
            ' year's value in the record.
            If measurementName.Equals(e.PropertyName) Then
                Dim year As Integer = CInt(senderControl.Name.Substring(0, 4))
                senderControl.Text = _MeasuredItem.GetMeasurementForPeriod(year, e.PropertyName)
            End If
        Next
    End Sub
#End Region

#Region "Private methods..."
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub UpdateMeasurementItemContainerPanelView()
        ' Keeps the period header panel aligned horizontally and the row-label panel aligned
        ' vertically with the value panel whenever it moves.
        _View.PeriodLabelContainerPanel.Left = _View.PeriodValueContainerPanel.Left
        _View.MeasurementItemContainerPanel.Top = _View.PeriodValueContainerPanel.Top
    End Sub

    ''' <summary>
    ''' This method builds the list of fields to be excluded in the detail section
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillExcludeList()
        _FieldExludeList.Clear()
        _FieldExludeList.Add("BIAProjectPlotMeasID")
    End Sub

    ''' <summary>
    ''' This function checks if a field is in the exclude list
    ''' </summary>
    ''' <remarks></remarks>
    Private Function InExcludeList(ByVal fieldname As String) As Boolean
        ' Names are compared case-sensitively through ArrayList.Contains.
        If _FieldExludeList.Contains(fieldname) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This function builds the controls for the detail section
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateDetailSection()
        ' The horizontal spacer reuses the constant 17 as a pixel margin.
        Dim hSpacer As Integer = PrefixAndSuffixLength
        Dim vSpacer As Integer = 3
        Dim componentHeight As Integer = 20
        Dim componentVSpace As Integer = componentHeight + vSpacer
        Dim componentWidth As Integer = _View.MeasurementItemContainerPanel.Width
        Dim componentHSpace As Integer = componentWidth - (2 * vSpacer)
        Dim periodComponentWidth As Integer = 100
        Dim periodComponentHSpace As Integer = periodComponentWidth + (2 * vSpacer)
        Dim containerHeight As Integer = 0
        Dim itemWidth As Integer = 0
        'Define the width of the two display sections
        itemWidth = (_MeasuredItem.Measurements.Keys.Count * periodComponentHSpace) + hSpacer
        _View.PeriodLabelContainerPanel.Width = itemWidth
        _View.PeriodValueContainerPanel.Width = itemWidth

        Dim itemCounter As Integer = 0
        'Loop thru the periods
        For Each year As Integer In CType(_MeasuredItem.Measurements.Keys, System.Collections.Generic.SortedDictionary(Of Integer, System.Collections.Generic.Dictionary(Of String, String)).KeyCollection)
            'Display this period only if it is the current, last or tertiary measurement
            If year.Equals(CType(ModuleController, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear) OrElse
                year.Equals(CType(ModuleController, VALSAVIKController).CFIProject.Periods.LastMeasurementPeriod.PeriodYear) OrElse
                year.Equals(CType(ModuleController, VALSAVIKController).CFIProject.Periods.TertiaryMeasurementPeriod.PeriodYear) Then
                Dim rowCounter As Integer = 0

                'Define label for the measurement period
                Dim periodLabel As New Label()
                periodLabel.Name = String.Concat(year.ToString(), LabelNameSuffix)
                periodLabel.Text = year.ToString()
                periodLabel.Top = (0 + vSpacer)
                ' Columns are placed 100 pixels apart by the count of displayed periods, so the
                ' 2nd displayed year starts at 103.
                periodLabel.Left = ((periodComponentWidth * itemCounter) + vSpacer)
                periodLabel.Height = 15
                periodLabel.Width = periodComponentWidth
                periodLabel.BorderStyle = BorderStyle.None
                periodLabel.TextAlign = ContentAlignment.TopCenter
                _View.PeriodLabelContainerPanel.Controls.Add(periodLabel)

                'Define the height of the two detail sections
                If containerHeight = 0 Then
                    containerHeight = (_MeasuredItem.Measurements(year).Keys.Count * componentVSpace) + (_MeasuredItem.Measurements(year).Keys.Count * vSpacer)
                End If
                _View.MeasurementItemContainerPanel.Height = containerHeight
                _View.PeriodValueContainerPanel.Height = containerHeight
                'Loop thru the measurement variables
                For Each measurement_name As String In CType(_MeasuredItem.Measurements(year).Keys, System.Collections.Generic.Dictionary(Of String, String).KeyCollection)
                    If Not InExcludeList(measurement_name) Then
                        'Define lable for the measurement item
                        Dim lbl_fieldlabel As New Label()
                        ' Row labels are laid out again for each displayed year, at the same left
                        ' edge and the same rows.
                        lbl_fieldlabel.Name = String.Concat(measurement_name, LabelNameSuffix) 'Name consists of Measurement name and a postfix
                        lbl_fieldlabel.Text = measurement_name.Replace("_", " ")
                        lbl_fieldlabel.Top = ((componentVSpace * rowCounter) + vSpacer)
                        lbl_fieldlabel.Left = (0 + vSpacer)
                        lbl_fieldlabel.Height = componentHeight
                        lbl_fieldlabel.Width = componentHSpace
                        lbl_fieldlabel.BorderStyle = BorderStyle.Fixed3D
                        _View.MeasurementItemContainerPanel.Controls.Add(lbl_fieldlabel)

                        'Define the control for the measurement item
                        Dim mtb_dynamicmaskedtextbox As New MaskedTextBox()
                        ' Only the first row of the current period is recorded as the starting
                        ' field.
                        If rowCounter = 0 AndAlso year.Equals(CType(ModuleController, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear) Then
                            _FirstFieldOfCurrentMeasurement = mtb_dynamicmaskedtextbox
                        End If
                        mtb_dynamicmaskedtextbox.Name = String.Concat(year.ToString(), measurement_name, ItemValueNameSuffix) 'Name consists of period year, Measurement name and a postfix
                        mtb_dynamicmaskedtextbox.Text = _MeasuredItem.Measurements(year)(measurement_name)
                        mtb_dynamicmaskedtextbox.Top = ((componentVSpace * rowCounter) + vSpacer)
                        mtb_dynamicmaskedtextbox.Left = ((periodComponentWidth * itemCounter) + vSpacer)
                        mtb_dynamicmaskedtextbox.Height = componentHeight
                        mtb_dynamicmaskedtextbox.Width = periodComponentWidth
                        mtb_dynamicmaskedtextbox.BorderStyle = BorderStyle.Fixed3D
                        ' Current-period boxes get tab indexes from 0, so they are tabbed first.
                        ' Other columns start at 100 per column position plus 100, so column 2,
                        ' row 3 gets 303.
                        If year.Equals(CType(ModuleController, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.PeriodYear) Then
                            mtb_dynamicmaskedtextbox.TabIndex = rowCounter
                        Else
                            mtb_dynamicmaskedtextbox.TabIndex = (100 * itemCounter) + 100 + rowCounter
                        End If
                        AddHandler mtb_dynamicmaskedtextbox.Leave, AddressOf OnLeaveMeasurementMaskedTextBox
                        AddHandler mtb_dynamicmaskedtextbox.Enter, AddressOf OnEnterMeasurementMaskedTextBox
                        AddHandler mtb_dynamicmaskedtextbox.KeyPress, AddressOf OnKeyPressInMeasurementMaskedTextBox
                        _View.PeriodValueContainerPanel.Controls.Add(mtb_dynamicmaskedtextbox)

                        ' The row advances only for names that are shown, so excluded names leave
                        ' no gap.
                        rowCounter = (rowCounter + 1)
                    End If
                Next
                ' The column counter advances only for displayed years, so hidden years take no
                ' horizontal position.
                itemCounter = (itemCounter + 1)
            End If
        Next
    End Sub
#End Region

End Class
