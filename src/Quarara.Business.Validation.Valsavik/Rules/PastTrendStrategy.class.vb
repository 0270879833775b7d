Imports Quarara.Business.Validation.Core.Rules

Namespace Rules
Public Class PastTrendStrategy
    Inherits ValidationStrategy

    Const THIS_NAME As String = "PastValueList"

    Public Sub New()
        MyBase.New(THIS_NAME)
    End Sub
    ''' <summary>
    ''' Gets or sets the year to which the test will be limited.
    ''' </summary>
    ''' <value>An integer representing the year to be tested.</value>
    ''' <returns>An integer representing the test's year limit.</returns>
    Public Property PeriodYear() As Integer
        Get
            Return StrategyPeriod
        End Get
        Set(value As Integer)
            StrategyPeriod = value
        End Set
    End Property
    Dim StrategyPeriod As Integer

    ''' <param name="target">The object to be validated.</param>
    ''' <param name="value">The value of the field to validate.</param>
    Public Overrides Function Validate(target As Object, ByVal value As String) As Boolean
        'PastValueList([comma‐delimited-values-only],-99/Entire): Entire record error, if past-y equals missing (Null/-99) or any value other than those provided in list; Error correctable in previous reporting year, if past-y valid, but not equal in list.
        Dim rule As CFIValidationRule = Me.Context
        Dim Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) = rule.GetMeasurementPeriods(target)
        Dim resultText As String = String.Empty
        Dim pastValueList As New List(Of String)
        ' CheckValue must not be Nothing. Entries are split on commas without trimming, so " 2"
        ' does not match "2".
        pastValueList.AddRange(rule.CheckValue.Split(","c))
        Dim previousYear As Integer = rule.GetPreviousMeasurementYear(Measurements, Me.PeriodYear)
        ' An empty previous-year value is treated as NoValue, so it passes only when NoValue
        ' itself is in the list.
        Dim pastValue As String = rule.NoValue.ToString
        If Not String.IsNullOrEmpty(Measurements(previousYear).Item(rule.FieldName)) Then
            pastValue = Measurements(previousYear).Item(rule.FieldName)
        End If
        Dim hasMatch As Boolean = False
        ' A checkable value or NoValue passes only when it is listed. Any other value always
        ' fails, reported with NullMessage.
        If rule.Checkable(pastValue) Then
            hasMatch = pastValueList.Contains(pastValue)
            resultText = pastValue
        ElseIf pastValue.Equals(rule.NoValue.ToString) Then
            hasMatch = pastValueList.Contains(pastValue)
            resultText = Me.NullMessage
        Else
            resultText = Me.NullMessage
        End If
        If hasMatch Then
            rule.SetResultDescription(String.Format("{0} value {1} in PAST value list ({2}). {3}", rule.FieldName, resultText, rule.CheckValue, rule.CustomValidationMessage))
            Return True
        Else
            rule.SetResultDescription(String.Format("{0} value {1} not in PAST value list ({2}). {3}", rule.FieldName, resultText, rule.CheckValue, rule.CustomValidationMessage))
            Return False
        End If
    End Function
End Class
End Namespace
