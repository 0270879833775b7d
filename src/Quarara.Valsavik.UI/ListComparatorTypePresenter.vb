' Converts between the specification's ValueSet string and the pick list in the list comparator
' view. The view stores its joined selection through OnSourceListChanged, and MakeValueSetList
' parses that string back into pairs so a saved selection can be restored.
Imports Quarara.Business.Valsavik.Analysis

Public Class ListComparatorTypePresenter
    Private WithEvents _View As ListComparatorTypeView
    Private WithEvents _Specification As IAnalysisRunSpecification

    Public Sub New(ByVal listComparatorTypeView As ListComparatorTypeView, ByVal aspec As IAnalysisRunSpecification)

        _View = listComparatorTypeView
        _Specification = aspec

    End Sub

    Friend Sub OnSourceListChanged(ByVal values As String)
        _Specification.ValueSet = values
    End Sub

    Friend Function MakeValueSetList() As IList(Of KeyValuePair(Of String, String))
        Dim valueSetList As IList(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
        ' An empty or Nothing ValueSet yields an empty list.
        If String.IsNullOrEmpty(_Specification.ValueSet) Then
        Else
            ' Entries are separated by "|", so "A,Alpha|B,Beta" gives ("A","A,Alpha") and
            ' ("B","B,Beta"), the same form FillLists builds.
            Dim pieces() As String = _Specification.ValueSet.Split(New Char() {"|"c})
            For Each piece As String In pieces
                Dim fields() As String = piece.Split(New Char() {","c}, 2)
                ' The piece is split at the first comma only, so the rebuilt display text keeps
                ' any commas in the description.
                Dim pkvp As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(fields(0), fields(0) & "," & fields(1))
                valueSetList.Add(pkvp)
            Next
        End If

        Return valueSetList

    End Function

End Class
