' Keeps a text range on the specification as a ValueSet of the form "min,max" and reads its two
' ends back by splitting on commas. The MinValue and MaxValue setters discard their value, so only
' setValueSet changes the specification.
Imports Quarara.Business.Valsavik.Analysis

Friend Class TextRangeValueComparatorTypePresenter
    Private WithEvents _Specification As IAnalysisRunSpecification
    Private WithEvents _View As TextRangeValueComparatorTypeView

    Public Sub New(ByVal textRangeValueComparatorTypeView As TextRangeValueComparatorTypeView, ByVal aspec As IAnalysisRunSpecification)

        _View = textRangeValueComparatorTypeView
        _Specification = aspec

    End Sub

    Public Property MinValue As String
        Get
            ' For "10,20" MinValue is "10" and MaxValue is "20". Only the first two
            ' comma-separated fields are read.
            Dim valueSet() As String = _Specification.ValueSet.Split(","c)
            Return valueSet.ElementAt(0)
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property MaxValue As String
        Get
            Dim valueSet() As String = _Specification.ValueSet.Split(","c)
            Return valueSet.ElementAt(1)
        End Get
        Set(value As String)

        End Set
    End Property

    Public Sub OnMinValue_TextChanged(min As TextBox)
        MinValue = min.Text
    End Sub

    Public Sub OnMaxValue_TextChanged(max As TextBox)
        MaxValue = max.Text
    End Sub

    Public Sub setValueSet(min As TextBox, max As TextBox)
        ' "10" and "20" become "10,20".
        _Specification.ValueSet = min.Text & "," & max.Text
    End Sub

End Class
