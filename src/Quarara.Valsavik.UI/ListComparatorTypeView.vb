' Lets the user pick a subset of a field's coded values with a ListSelectorPanel and keeps the
' specification's ValueSet in step. The constructor creates the presenter, fills the source list
' from the field's code list, then restores a saved selection when the spec is not new or already
' has a field name. Each selection change is joined into one string and handed to the presenter.
Imports System.ComponentModel
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Core
Imports Quarara.Core.UI.WinForms
Imports Quarara.Controls.ListSelector

Public Class ListComparatorTypeView
    Inherits ViewBase
    Private _Presenter As ListComparatorTypePresenter = Nothing

    Public Sub New(ByVal aspec As IAnalysisRunSpecification)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _Presenter = New ListComparatorTypePresenter(Me, aspec)

        ' FillLists must run before FillOldSpec, because FillOldSpec moves items only while the
        ' source list has entries.
        FillLists(aspec)

        If Not aspec.IsNew Then
            FillOldSpec(aspec)
        Else
            If Not aspec.FieldName Is String.Empty Then
                FillOldSpec(aspec)
            End If
        End If

    End Sub

    Private Sub SourceListChanged(sender As Object, e As EventArgs) Handles ListSelectorPanel1.ListChanged
        Dim first As Boolean = True
        Dim values As String = Nothing
        ' Joins each selected pair's Value with "|", so two items give "A,Alpha|B,Beta". An empty
        ' selection passes Nothing.
        For Each item In ListSelectorPanel1.SelectedList
            Dim kvp As KeyValuePair(Of String, String) = CType(item, KeyValuePair(Of String, String))
            If first Then
                values = kvp.Value
            Else
                values = values & "|" & kvp.Value
            End If
            first = False
        Next
        _Presenter.OnSourceListChanged(values)
    End Sub

    Public Sub FillLists(ByVal aspec As IAnalysisRunSpecification)
        Dim valueArray As SortedDictionary(Of String, String) = aspec.ACollection.ItemByKey(aspec.FieldNameID).CodeList
        Dim valueArrayList As IList(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
        ' With no code list for the field the panel is left unconfigured.
        If valueArray IsNot Nothing Then
            For Each s As KeyValuePair(Of String, String) In valueArray
                ' The display text is the key, a comma and the trimmed description, which is the
                ' form MakeValueSetList rebuilds, so restored pairs equal the source entries.
                Dim pkvp As New KeyValuePair(Of String, String)(s.Key, s.Key.ToString & "," & s.Value.Trim)
                valueArrayList.Add(pkvp)
            Next
            ListSelectorPanel1.SourceListDataSource = valueArrayList
            ListSelectorPanel1.UseAutoComplete = True
            ListSelectorPanel1.ValueMember = "key"
            ListSelectorPanel1.DisplayMember = "value"
            ListSelectorPanel1.UpdatePanel()
        End If

    End Sub

    Public Sub FillOldSpec(ByVal aspec As IAnalysisRunSpecification)
        Dim valueSetList As IList(Of KeyValuePair(Of String, String)) = _Presenter.MakeValueSetList

        For Each skvp As KeyValuePair(Of String, String) In valueSetList
            ' Once the source list is empty, the remaining saved pairs are not moved.
            If ListSelectorPanel1.SourceList.Count > 0 Then
                ListSelectorPanel1.SelectedList.Add(skvp)
                ListSelectorPanel1.SourceList.Remove(skvp)
            End If
        Next
        ListSelectorPanel1.UpdatePanel()
    End Sub


    ''' <summary>
    ''' Returns a fixed Guid as this view's identity value.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return New System.Guid("3D014A9A-5396-4863-B6AB-B9BF979CBA2E")
    End Function
End Class
