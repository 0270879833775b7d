''' <summary>
''' Hosts the single-value editor. Data binding and trimming ValueSet to one value both happen in
''' the presenter that the constructor creates.
''' </summary>
Public Class ValueComparatorTypeView
    Inherits Core.UI.WinForms.ViewBase
    Private _Presenter As ValueComparatorTypePresenter = Nothing

    Public Sub New(ByVal aspec As Business.Valsavik.Analysis.IAnalysisRunSpecification)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _Presenter = New ValueComparatorTypePresenter(Me, aspec)


    End Sub

    Protected Overrides Function GetIdValue() As Object
        Return New System.Guid("1331A9D0-9DBF-40C5-BC1D-A9F03095581F")
    End Function

End Class
