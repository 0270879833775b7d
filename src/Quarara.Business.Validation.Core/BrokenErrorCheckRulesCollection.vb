Imports Quarara.Business.Validation.Core.Infrastructure
Imports System.Text

Namespace Quarara.Business.Validation.Core
  ''' <summary>
  ''' Collection that contains BrokenRules for an object.
  ''' </summary>
  ''' <remarks>
  ''' Implements a read-only IBindingList so it can be
  ''' data-bound to UI controls.
  ''' </remarks>
  Public Class BrokenErrorCheckRulesCollection
    Inherits ReadOnlyBindingList(Of IBrokenErrorCheck)
    Implements IBrokenErrorCheckRulesCollection

    ''' <summary>
    ''' Get's the first BrokenErrorCheck instance for a specific fieldname.
    ''' </summary>
    ''' <param name="fieldname">Fieldname of the property.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstBrokenCheck(ByVal fieldname As String) As IBrokenErrorCheck Implements IBrokenErrorCheckRulesCollection.GetFirstBrokenCheck

      For Each currentBrokenCheck As BrokenErrorCheck In Me
        If currentBrokenCheck.FieldName = fieldname Then
          Return currentBrokenCheck
        End If
      Next

      ' Nothing when no entry matches, including on an empty list.
      Return Nothing

    End Function


    ''' <summary>
    ''' Creates an instance of the object.
    ''' </summary>
    Friend Sub New()
      ' limit creation to this assembly
    End Sub

    ''' <summary>
    ''' Adds a broken rule for this object.
    ''' </summary>
    ''' <param name="rule">Rule description.</param>
    Friend Overloads Sub Add(ByVal rule As ErrorCheckMethod)

      ' Removes any entry with the same ErrorCheckName first, so each name appears once and a
      ' re-added check moves to the end.
      Remove(rule)
      ' Remove leaves the list read-only, so it has to be reopened before adding.
      IsReadOnly = False
      Me.Add(New BrokenErrorCheck(rule))
      IsReadOnly = True

    End Sub

    ''' <summary>
    ''' Remove a broken rule for this object.
    ''' </summary>
    ''' <param name="rule">Rule description.</param>
    Friend Sub Remove(ByVal rule As ErrorCheckMethod)

      Dim index As Integer
      IsReadOnly = False
      For index = 0 To Me.Count - 1
        If Me.Item(index).ErrorCheckName = rule.ErrorCheckName Then
          Me.RemoveAt(index)
          ' Stopping at the first match keeps the index valid after RemoveAt; Add keeps names
          ' unique, so one removal is enough.
          Exit For
        End If
      Next
      IsReadOnly = True

    End Sub

    ''' <summary>
    ''' Clears the broken rule collection.
    ''' </summary>
    Friend Overloads Sub ClearItems()

      IsReadOnly = False
      MyBase.ClearItems()
      IsReadOnly = True

    End Sub

    ''' <summary>
    ''' Gets a string representing the list of broken errorchecks.
    ''' </summary>
    Public Overrides Function ToString() As String

      Dim sb As New StringBuilder
      Dim first As Boolean = True
      For Each rule As BrokenErrorCheck In Me
        ' Newline goes only between entries: two rules give "A", NewLine, "B"; no rules give "".
        If first Then
          first = False
        Else
          sb.Append(Environment.NewLine)
        End If
        sb.Append(rule.Description)
      Next
      Return sb.ToString

    End Function

  End Class

End Namespace
