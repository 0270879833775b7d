Imports Quarara.Business.Validation.Core.Rules

Namespace Rules
Public Class IncreasingTrendStrategy
    Inherits ValidationStrategy

    Const THIS_NAME As String = "IncreasingTrend"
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
        Set(ByVal value As Integer)
            StrategyPeriod = value
        End Set
    End Property
    Dim StrategyPeriod As Integer
    ''' <summary>
    ''' Increasing Trend validation method.
    ''' </summary>
    ''' <param name="target">The object to be validated.</param>
    ''' <param name="value">The value of the field to validate.</param>
    Public Overrides Function Validate(target As Object, ByVal value As String) As Boolean
        'IncreasingTrend(*,Unknown): Entire; previous-y's valid value, if not dash(-), but current-y missing (­99) or previous-y less than current-y; Previous-year, if current-y valid or missing (-99) but previous-y greater than current-y; Previous-year if previous-y valid but current year greater that previous-y's x% predefined limit (ex: +10%)
        'IncreasingTrend([x%],Unknown): Error correctable in previous reporting year, if current-y missing (-99) or previous-y less than current-y; Error correctable in previous reporting year, if current year greater than previous-y's x% predefined limit, even if [x%] & previous-y valid (ex: +10%) [Uses Excel's CEILING Function [1.1, x%] threshold to round up to nearest integer]
        Dim rule As CFIValidationRule = Me.Context
        ' Both PeriodYear and the preceding measurement year must exist and contain this field, or
        ' the indexers below throw.
        Dim Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) = rule.GetMeasurementPeriods(target)
        Dim previousYear As Integer = rule.GetPreviousMeasurementYear(Measurements, Me.PeriodYear)
        Dim currentValue As Integer = -1
        Dim displayCurrentValue As String = Me.NullMessage
        ' An empty or NoValue current value leaves currentValue at -1 and shows NullMessage.
        ' Otherwise the text must parse as an integer or CType throws.
        If Not String.IsNullOrEmpty(Measurements(Me.PeriodYear).Item(rule.FieldName)) AndAlso Not Measurements(Me.PeriodYear).Item(rule.FieldName).Equals(rule.NoValue) Then

            displayCurrentValue = Measurements(Me.PeriodYear).Item(rule.FieldName)
            currentValue = CType(displayCurrentValue, Integer)
        End If
        Dim previousValue As Integer = -1
        Dim displayPreviousValue As String = Me.NullMessage
        If Not String.IsNullOrEmpty(Measurements(previousYear).Item(rule.FieldName)) Then
            If Not Measurements(previousYear).Item(rule.FieldName).Equals(rule.NoValue.ToString) Then
                displayPreviousValue = Measurements(previousYear).Item(rule.FieldName)
                previousValue = CType(displayPreviousValue, Integer)
            End If
        End If
        Dim isFailed As Boolean = False
        Dim resultMessage As String = String.Empty
        ' All three messages are built up front; only one becomes the result description.
        Dim messageForIsLessThanPreviousYear As String = String.Format("{0} of {1} is less than previous {0} of {2}. {3}", rule.FieldName, displayCurrentValue, displayPreviousValue, rule.CustomValidationMessage)
        Dim messageForIsGreaterThanPreviousYear As String = String.Format("{0} of {1} is greater than previous {0} of {2}. {3}", rule.FieldName, displayCurrentValue, displayPreviousValue, rule.CustomValidationMessage)
        Dim messageForExceedsAllowance As String = String.Format("{0} of {1} exceeds allowable increase of {2}. {3}", rule.FieldName, displayCurrentValue, rule.CheckValue, rule.CustomValidationMessage)
        ' When both values are known, a decrease fails. An equal value passes. An increase fails
        ' only when the absolute difference exceeds CheckValue, which is a count and not a
        ' percentage. Example: previous 100, current 115, CheckValue 10 gives a difference of 15,
        ' which is above 10, so the check fails.
        If currentValue > rule.NoValue AndAlso previousValue > rule.NoValue Then
            If currentValue < previousValue Then
                resultMessage = messageForIsLessThanPreviousYear
                isFailed = True
            Else
                If Not String.IsNullOrEmpty(rule.CheckValue) Then
                    ' CInt throws if CheckValue is not numeric.
                    If (currentValue - previousValue) > CInt(rule.CheckValue) Then
                        resultMessage = messageForExceedsAllowance
                        isFailed = True
                    Else
                        resultMessage = messageForIsGreaterThanPreviousYear
                    End If
                Else
                    resultMessage = messageForIsGreaterThanPreviousYear
                End If
            End If

        ElseIf currentValue = rule.NoValue AndAlso previousValue > rule.NoValue Then
            resultMessage = messageForIsLessThanPreviousYear
            isFailed = True
        Else
            resultMessage = messageForIsGreaterThanPreviousYear
        End If
        rule.SetResultDescription(resultMessage)
        If isFailed Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
End Namespace
