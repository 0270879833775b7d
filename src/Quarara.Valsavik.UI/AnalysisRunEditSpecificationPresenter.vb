Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Core.UI

''' <summary>
''' When called by the presenter of the run this presenter calls for a view with the specifications for that run.
''' </summary>
''' <remarks>
''' It then recieves the instructions from the view are passed to the model; The 
''' The model is updated via Views
''' The Views gets the its data from the model via the controller.
''' The presenter observes the model for changes and makes those changes available to the views.
''' </remarks>
Friend Class AnalysisRunEditSpecificationPresenter
	Inherits PresenterBase

	''' <summary>
	''' Binding happens here, so the view shows the specification as soon as it is constructed.
	''' </summary>
	Public Sub New(controller As IModuleController, analysisRunEditSpecificationView As AnalysisRunEditSpecificationView, aSpecification As IAnalysisRunSpecification)

		MyBase.New(controller)
		_View = analysisRunEditSpecificationView
		_Specification = aSpecification

		setupForm()

	End Sub


	Private WithEvents _View As AnalysisRunEditSpecificationView
	Private WithEvents _Specification As IAnalysisRunSpecification

	Private Sub setupForm()

		_View.IAnalysisRunSpecificationBindingSource.DataSource = _Specification

	End Sub

	Public ReadOnly Property Specification As Business.Valsavik.Analysis.IAnalysisRunSpecification
		Get
			Return _Specification
		End Get
	End Property

	Private ReadOnly Property Controller As VALSAVIKController
		Get
			Return DirectCast(ModuleController, VALSAVIKController)
		End Get
	End Property
	Friend ReadOnly Property IsDirty As Boolean
		Get
			Return _Specification.IsDirty
		End Get
	End Property

	Public Overrides Function GetIdValue() As Object
		Return _Specification.ID
	End Function

	Private Sub OnPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _Specification.PropertyChanged

		' Any property change enables OK, whether or not the value actually differs from the
		' saved one.
		_View.EnableOkButton()

	End Sub

	Friend Sub OnComparatorTypeComboBox_SelectedValueChanged(type As ComparatorType)

		'Now modify the specification to set the ComparisonTypeID; clear the values if the kind of comparison changes
		Select Case type
			' Comparisons fall into three kinds: single value, range (Between) and list
			' (Includes). ValueSet is cleared only when the kind changes. For example,
			' GreaterTHAN to LessThan keeps the values, but GreaterTHAN to Between clears
			' them.
			Case ComparatorType.GreaterTHAN, ComparatorType.GreaterThanOrEqualTo, ComparatorType.LessThan, ComparatorType.LessThanOrEqualTo, ComparatorType.EqualTo, ComparatorType.NotEqualTo

				If _Specification.ComparisonTypeID.Equals(ComparatorType.GreaterTHAN) Or _Specification.ComparisonTypeID.Equals(ComparatorType.LessThanOrEqualTo) Or _Specification.ComparisonTypeID.Equals(ComparatorType.NotEqualTo) Or _Specification.ComparisonTypeID.Equals(ComparatorType.LessThan) Or _Specification.ComparisonTypeID.Equals(ComparatorType.EqualTo) Or _Specification.ComparisonTypeID.Equals(ComparatorType.GreaterThanOrEqualTo) Then
				Else
					_Specification.ValueSet = String.Empty
				End If
			Case ComparatorType.InRange, ComparatorType.NotInRange
				If _Specification.ComparisonTypeID.Equals(ComparatorType.InRange) Or _Specification.ComparisonTypeID.Equals(ComparatorType.NotInRange) Then
				Else
					_Specification.ValueSet = String.Empty
				End If
			Case ComparatorType.InList, ComparatorType.NotInList
				If _Specification.ComparisonTypeID.Equals(ComparatorType.InList) Or _Specification.ComparisonTypeID.Equals(ComparatorType.NotInList) Then
				Else
					_Specification.ValueSet = String.Empty
				End If
		End Select

		' This must come after the Select Case, because the checks above compare against the
		' previous comparison type.
		_Specification.ComparisonTypeID = type

	End Sub

	Friend Sub OnMeasurementPeriodComboBox_SelectedValueChanged(year As IPeriod)

		' The period ID and the year are taken from the same period, so they stay consistent.
		_Specification.ProjectPeriodID = year.PeriodID

		'Make changes to MeasurementYear
		_Specification.MeasurementYear = year.PeriodYear

	End Sub
	Friend Sub OnFieldNameSelected(id As IAppColumn)
		_Specification.FieldNameID = id.AppColumnID

		' A new field clears the values only for list comparisons. Single and range values are
		' kept.
		If _Specification.ComparisonTypeID = ComparatorType.InList Or _Specification.ComparisonTypeID = ComparatorType.NotInList Then
			_Specification.ValueSet = String.Empty
		End If
	End Sub


	Friend Function SpecificationIsValid() As Boolean

		' Valid here means only that ValueSet is not empty. Its content is not parsed.
		If _Specification.ValueSet = String.Empty Then
			Return False
		Else
			Return True
		End If

	End Function

	Friend Function HasCodeList() As Boolean
		' The column is looked up by the current FieldNameID. An empty code list returns
		' False.
		If Specification.ACollection.ItemByKey(Specification.FieldNameID).CodeList.Count > 0 Then
			Return True
		Else
			Return False
		End If
	End Function
	Public Sub SaveSpecification()
	End Sub

End Class
