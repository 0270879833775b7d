' Binds the single-value view to the specification. A comma-separated ValueSet is cut to its first
' part, so "10,20" becomes "10".
Imports Quarara.Business.Valsavik.Analysis

Friend Class ValueComparatorTypePresenter
    Private WithEvents _View As ValueComparatorTypeView
    Private WithEvents _Specification As IAnalysisRunSpecification

    Public Sub New(ByVal valueComparatorTypeView As ValueComparatorTypeView, ByVal aspec As IAnalysisRunSpecification)

        _View = valueComparatorTypeView
        _Specification = aspec

        setupForm()

        If _Specification.ValueSet.Contains(",") Then
            Dim valueSet() As String = _Specification.ValueSet.Split(","c)
            _Specification.ValueSet = valueSet.ElementAt(0)
        End If

    End Sub

    Private Sub setupForm()
        ' The view's bound controls then read and edit the specification directly.
        _View.IAnalysisRunSpecificationBindingSource.DataSource = _Specification
    End Sub

End Class
