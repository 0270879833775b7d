''' <summary>
''' Edits a min/max text range through two text boxes, with a presenter that reads and writes
''' ValueSet as "min,max". The constructor clears both boxes for a new spec or a ValueSet without a
''' comma, and otherwise fills them from the stored ends. isLoading stays True during construction,
''' so the TextChanged events raised by that filling do not write back. After that, every edit in
''' either box rewrites ValueSet from both boxes.
''' </summary>
Public Class TextRangeValueComparatorTypeView
    Inherits Core.UI.WinForms.ViewBase


    Private _Presenter As TextRangeValueComparatorTypePresenter = Nothing

    Private isLoading As Boolean = True

    Public Sub New(ByVal aspec As Business.Valsavik.Analysis.IAnalysisRunSpecification)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _Presenter = New TextRangeValueComparatorTypePresenter(Me, aspec)

        If aspec.IsNew Or Not aspec.ValueSet.Contains(",") Then
            TextBoxMin.Text = ""
            TextBoxMax.Text = ""
        Else
            FillRangeValues()
        End If

        isLoading = False

    End Sub

    Private Sub FillRangeValues()
        TextBoxMin.Text = _Presenter.MinValue
        TextBoxMax.Text = _Presenter.MaxValue
    End Sub

    Private Sub MinValue_TextChanged(sender As Object, e As EventArgs) Handles TextBoxMin.TextChanged
        _Presenter.OnMinValue_TextChanged(CType(sender, TextBox))
        If isLoading Then
            '   don't update
        Else
            _Presenter.setValueSet(TextBoxMin, TextBoxMax)
        End If
    End Sub

    Private Sub MaxValue_TextChanged(sender As Object, e As EventArgs) Handles TextBoxMax.TextChanged
        _Presenter.OnMaxValue_TextChanged(TextBoxMax)
        If isLoading Then
            '   don't update
        Else
            _Presenter.setValueSet(TextBoxMin, TextBoxMax)
        End If
    End Sub

    Protected Overrides Function GetIdValue() As Object
        Return New System.Guid("8D4831A8-7352-41DB-AB97-EA0BE33E176F")
    End Function

End Class
