' Checks one field of a target against the CFIValidationRule carried in the error-check arguments,
' picking by reflection among three object shapes: a property named by the rule, a Measurements
' map of periods, or LogElements plus PeriodYear. Failure text collects in a StringBuilder and is
' copied to e.Description, and the Boolean result reports success.
Imports Quarara.Business.Validation.Valsavik.Rules
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Core.Rules
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text

Public Module QUARARAValidator
    ''' <summary>
    ''' A delegate implementation for validating the target
    ''' </summary>
    ''' <param name="target">The target object to validate</param>
    ''' <param name="e">The error check arguments</param>
    Public Function Validate(ByVal target As Object,
                             ByVal e As IErrorCheckArgs) As Boolean
        Dim Failed As Boolean = False
        Dim FirstError As Boolean = True
        Dim Description As StringBuilder = New StringBuilder()
        ' The cast requires e to be a ValidationRuleArgs; any other IErrorCheckArgs throws here.
        Dim Rule As CFIValidationRule = CType(e, ValidationRuleArgs).Rule
        Dim fieldValue As String

        ' A property matching Rule.FieldName wins over the other branches, while those branches
        ' look the field up by e.FieldName instead.
        If target.GetType().GetProperty(Rule.FieldName) IsNot Nothing Then
            fieldValue = CType(CallByName(target, Rule.FieldName, CallType.Get), String)
            If Not Rule.Validate(target, fieldValue) Then
                Description.Append(Rule.ResultDescription)
                Failed = True
            End If
        ElseIf target.GetType().GetProperty("Measurements") IsNot Nothing Then 'Performance Measure
            Dim TestMeasurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CType(CallByName(target, "Measurements", CallType.Get), SortedDictionary(Of Integer, Dictionary(Of String, String)))
            ' SortedDictionary keys enumerate in ascending order, so messages list periods from
            ' earliest to latest, and periods lacking the field are skipped.
            For Each Period As Integer In TestMeasurements.Keys
                If TestMeasurements(Period).ContainsKey(e.FieldName) Then
                    'Do Validation
                    fieldValue = TestMeasurements(Period).Item(e.FieldName)
                    If Not Rule.Validate(target, Period, fieldValue) Then
                        ' FirstError adds a newline only between messages, so failures in periods
                        ' 2019 and 2021 give "2019 desc", a newline, then "2021 desc".
                        If FirstError Then
                            FirstError = False
                        Else
                            Description.Append(Environment.NewLine)
                        End If
                        Description.Append(String.Format("{0} {1}", Period, Rule.ResultDescription))
                        Failed = True
                    End If
                End If
            Next
        ElseIf target.GetType().GetProperty("LogElements") IsNot Nothing Then 'Log
            Dim LogElements As Dictionary(Of String, String) = CType(CallByName(target, "LogElements", CallType.Get), Dictionary(Of String, String))
            Dim Period As Integer = CInt(CallByName(target, "PeriodYear", CallType.Get))
            ' Direct indexing means a missing field key raises KeyNotFoundException rather than
            ' being skipped.
            fieldValue = LogElements(e.FieldName)
            If Not Rule.Validate(target, Period, fieldValue) Then
                If FirstError Then
                    FirstError = False
                Else
                    Description.Append(Environment.NewLine)
                End If
                Description.Append(String.Format("{0} {1}", Period, Rule.ResultDescription))
                Failed = True
            End If
        End If
        ' e.Description is written only on failure and is left untouched on success.
        If Failed Then
            e.Description = Description.ToString
            Return False
        Else
            Return True
        End If
    End Function
End Module
