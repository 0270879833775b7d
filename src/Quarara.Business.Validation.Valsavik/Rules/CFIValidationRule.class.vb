Imports Quarara.Business.Validation.Core.Rules

Namespace Rules
''' <summary>
''' A validation rule of this module. Measurements are checked one period at a time: a rule
''' with ApplicablePeriods set (a comma list of period years) is checked only in those years, and
''' the trend strategies compare a period with the measurement period before it.
''' </summary>
Public Class CFIValidationRule
    Inherits ValidationRule

    Private RuleApplicablePeriods As New List(Of Integer)

    Public Sub New(ByVal args As ValidationRuleConstructorArgs, ByVal customValidationMessage As String)
        Me.Data = New CFIValidationRuleData(args, customValidationMessage)
        If Not String.IsNullOrEmpty(args.ApplicablePeriods) Then
            For Each year As String In args.ApplicablePeriods.Split(","c)
                If IsNumeric(year) Then RuleApplicablePeriods.Add(CInt(year))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The value that stands for a missing measurement: null columns and periods without a row
    ''' are read as "-1".
    ''' </summary>
    Public ReadOnly Property NoValue As Integer
        Get
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Checks the value of one period. Passes in a period the rule does not apply to, and a trend
    ''' rule passes in a period with no earlier measurement period.
    ''' </summary>
    Public Overloads Function Validate(ByVal target As Object, ByVal periodYear As Integer, ByVal value As String) As Boolean
        If RuleApplicablePeriods.Count > 0 AndAlso Not RuleApplicablePeriods.Contains(periodYear) Then Return True
        If TypeOf ValidationStrategy Is IncreasingTrendStrategy OrElse TypeOf ValidationStrategy Is PastTrendStrategy Then
            If GetPreviousMeasurementYear(GetMeasurementPeriods(target), periodYear) = NoValue Then Return True
            If TypeOf ValidationStrategy Is IncreasingTrendStrategy Then
                DirectCast(ValidationStrategy, IncreasingTrendStrategy).PeriodYear = periodYear
            Else
                DirectCast(ValidationStrategy, PastTrendStrategy).PeriodYear = periodYear
            End If
        End If
        Return Validate(target, value)
    End Function

    ''' <summary>
    ''' The target's measurements keyed by period year.
    ''' </summary>
    Public Function GetMeasurementPeriods(ByVal target As Object) As SortedDictionary(Of Integer, Dictionary(Of String, String))
        Return CType(CallByName(target, "Measurements", CallType.Get), SortedDictionary(Of Integer, Dictionary(Of String, String)))
    End Function

    ''' <summary>
    ''' The latest period year before the given one, or NoValue when there is none.
    ''' </summary>
    Public Function GetPreviousMeasurementYear(ByVal measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)), ByVal year As Integer) As Integer
        Dim previousYear As Integer = NoValue
        For Each measurementYear As Integer In measurements.Keys
            If measurementYear < year Then previousYear = measurementYear
        Next
        Return previousYear
    End Function

    ''' <summary>
    ''' The rule's stored settings; empty text for a null column.
    ''' </summary>
    Private Class CFIValidationRuleData
        Inherits ValidationRuleData

        Public Sub New(ByVal args As ValidationRuleConstructorArgs, ByVal customValidationMessage As String)
            SetConnection(args.Connection)
            SetID(args.ID)
            SetFieldName(args.FieldName)
            SetCheckValue(If(args.CheckValue, String.Empty))
            SetValidationNumber(If(args.ValidationNumber, String.Empty))
            SetCustomValidationMessage(If(customValidationMessage, String.Empty))
        End Sub
    End Class

End Class
End Namespace
