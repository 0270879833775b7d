' Defines comparator rules that test one field of an IPlot against a configured value string and
' return True or False for a given measurement year. Each Evaluate first looks for a public
' property named FieldName on the plot's runtime type and reads it by late binding. Failing that,
' it reads the plot's Measurements dictionary, keyed by year and then by field name. The value
' string passed to each constructor comes back as ValueSet from ComparatorRulesBase, and the list
' and range rules parse it once at construction into fields that Evaluate later reads. Numeric
' rules convert both sides to Integer, while equality and list rules compare the raw strings.
Imports System.Data.OleDb
Imports Quarara.Business.Valsavik.Inventory

Namespace Analysis
    ''' <summary>
    ''' Passes when the plot value, read as an Integer, is strictly greater than ValueSet read as an
    ''' Integer.
    ''' </summary>
    Public Class GreaterThanCompRules
        Inherits ComparatorRulesBase

        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
        End Sub
        ''' <summary>
        ''' Joins ToString() with the field name and the raw value string. Two rules of one class on
        ''' the same field and value string therefore give equal ids, as long as their ToString()
        ''' results match.
        ''' </summary>
        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function
        ''' <summary>
        ''' A direct property wins over a Measurements entry of the same name, so measurementYear is
        ''' only consulted when the plot type has no such property.
        ''' </summary>
        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                ' CallByName reads the property by name at run time, so FieldName must match the
                ' property name exactly as reflection finds it.
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                ' The outer key is the measurement year and the inner key is the field name. Rules
                ' pick one year's values with measurementYear.
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                ' A missing year or field fails the rule.
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            ' Both sides are compared as numbers, not text. For example, plot value "12" against
            ' ValueSet "9" gives 12 > 9, so the rule is True, although "12" sorts before "9" as a
            ' string.
            If CType(thePlotValue, Integer) > CType(ValueSet, Integer) Then
                Return True
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Passes on a numeric greater-than, or when the plot value and ValueSet are the same string.
    ''' </summary>
    Public Class GreaterThanEqualToCompRules
        Inherits ComparatorRulesBase
        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
        End Sub

        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function

        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            ' For plot "8" and ValueSet "5" this returns True here. For "5" and "5" the numeric
            ' test fails and the string test below decides.
            If CType(thePlotValue, Integer) > CType(ValueSet, Integer) Then
                Return True
            ElseIf String.Equals(thePlotValue, ValueSet) Then
                Return True
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Passes when the plot value equals the key of any pair parsed from ValueSet.
    ''' </summary>
    Public Class InListCompRules
        Inherits ComparatorRulesBase
        ''' <summary>
        ''' Holds key/description pairs. Only the keys are used by Evaluate.
        ''' </summary>
        Private _ValueList As New List(Of KeyValuePair(Of String, String))

        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
            'parse out list
            MakeValueSetList(ValueSet)
        End Sub
        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function
        ''' <summary>
        ''' Expects pairs separated by "|", each written as key and description joined by ",". For
        ''' example, "1,Pine|2,Oak" yields keys "1" and "2".
        ''' </summary>
        Private Sub MakeValueSetList(theValue As String)
            Dim theList As IList(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
            'split all items by | marker
            Dim theValues() As String = theValue.Split("|")
            For Each value In theValues
                'split item by , marker
                Dim temp() As String = value.Split(",")
                ' Only the first two comma parts are kept, so any text after a second comma in an
                ' item is dropped.
                Dim kv As New KeyValuePair(Of String, String)(temp(0), temp(1))
                theList.Add(kv)
            Next
            ' The cast succeeds because theList was created as a List just above.
            _ValueList = CType(theList, List(Of KeyValuePair(Of String, String)))
        End Sub
        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            ' Keys are compared by ordinal, case-sensitive string equality with the raw plot
            ' value. For example, with keys "1" and "2", plot value "2" passes and " 2" does not.
            For Each item In _ValueList
                If item.Key.Equals(thePlotValue) Then
                    Return True
                End If
            Next
            'otherwise return false
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Passes when the plot value, as an Integer, lies between Min and Max with both ends included.
    ''' </summary>
    Public Class InRangeCompRules
        Inherits ComparatorRulesBase

        ''' <summary>
        ''' Filled from ValueSet in the constructor and fixed for the life of the rule.
        ''' </summary>
        Private _Max As Integer = 0
        Private _Min As Integer = 0
        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
            'parse out range
            _Min = Range(ValueSet)(0)
            _Max = Range(ValueSet)(1)
        End Sub

        Public ReadOnly Property Max As Integer
            Get
                Return _Max
            End Get
        End Property

        Public ReadOnly Property Min As Integer
            Get
                Return _Min
            End Get
        End Property

        ''' <summary>
        ''' Splits on commas only. Spaces around the numbers are left for the Integer conversion to
        ''' handle.
        ''' </summary>
        Private Function Range(theValues As String) As String()
            Return theValues.Split(",")
        End Function

        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function
        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            ' With Min 10 and Max 20: 9 fails here, 21 fails on the next test, and 10, 15 and 20
            ' all pass.
            If CType(thePlotValue, Integer) < Min Then
                Return False
            ElseIf CType(thePlotValue, Integer) > Max Then
                Return False
            Else
                Return True
            End If
        End Function
    End Class

    ''' <summary>
    ''' Passes when the plot value, as an Integer, is strictly less than ValueSet as an Integer.
    ''' </summary>
    Public Class LessThanCompRules
        Inherits ComparatorRulesBase
        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
        End Sub

        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function

        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            ' For example, plot "3" against ValueSet "10" gives 3 < 10 and True. Plot "10" gives
            ' False, because equality is not accepted here.
            If CType(thePlotValue, Integer) < CType(ValueSet, Integer) Then
                Return True
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Passes on a numeric less-than, or when the plot value and ValueSet are the same string.
    ''' </summary>
    Public Class LessThanEqualToCompRules
        Inherits ComparatorRulesBase
        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
        End Sub

        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function

        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            If CType(thePlotValue, Integer) < CType(ValueSet, Integer) Then
                Return True
            ElseIf String.Equals(thePlotValue, ValueSet) Then
                Return True
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Passes when the plot value differs from ValueSet as a string. No numeric conversion is done.
    ''' </summary>
    Public Class NotEqualToCompRules
        Inherits ComparatorRulesBase
        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
        End Sub

        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function
        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                ' A missing year or field returns False even for this negated rule, so absent data
                ' never satisfies it.
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            ' The comparison is ordinal and case-sensitive on the raw strings.
            If Not String.Equals(thePlotValue, ValueSet) Then
                Return True
            End If
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The inverse of the in-list rule. It passes when no parsed key equals the plot value.
    ''' </summary>
    Public Class NotInListCompRules
        Inherits ComparatorRulesBase
        Private _ValueList As New List(Of KeyValuePair(Of String, String))

        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
            'parse out list
            MakeValueSetList(ValueSet)
        End Sub
        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function
        ''' <summary>
        ''' Uses the same "key,description|key,description" format as the in-list rule, and only
        ''' keys take part in matching.
        ''' </summary>
        Private Sub MakeValueSetList(theValue As String)
            Dim theList As IList(Of KeyValuePair(Of String, String)) = New List(Of KeyValuePair(Of String, String))
            'split all items by | marker
            Dim theValues() As String = theValue.Split("|")
            For Each value In theValues
                'split item by , marker
                Dim temp() As String = value.Split(",")
                Dim kv As New KeyValuePair(Of String, String)(temp(0), temp(1))
                theList.Add(kv)
            Next
            _ValueList = CType(theList, List(Of KeyValuePair(Of String, String)))
        End Sub
        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                ' As with the other rules, missing data returns False rather than True, even
                ' though no key could match it.
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            ' The first matching key ends the search with False. Only after every key has failed
            ' to match does the method return True.
            For Each item In _ValueList
                If item.Key.Equals(thePlotValue) Then
                    Return False
                End If
            Next
            'otherwise return true
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The inverse of the in-range rule. It passes when the plot value falls below Min or above
    ''' Max.
    ''' </summary>
    Public Class NotInRangeCompRules
        Inherits ComparatorRulesBase

        Private _Max As Integer = 0
        Private _Min As Integer = 0
        Public Sub New(name As String, value As String)
            MyBase.New(name, value)
            'parse out range
            _Min = Range(ValueSet)(0)
            _Max = Range(ValueSet)(1)
        End Sub

        Public ReadOnly Property Max As Integer
            Get
                Return _Max
            End Get
        End Property

        Public ReadOnly Property Min As Integer
            Get
                Return _Min
            End Get
        End Property
        Private Function Range(theValues As String) As String()
            Return theValues.Split(",")
        End Function

        Protected Overrides Function GetIdValue() As Object
            Return ToString() & FieldName & ValueSet
        End Function
        Public Overrides Function Evaluate(ByVal plot As IPlot, ByVal measurementYear As Integer) As Boolean
            Dim thePlotValue As String = String.Empty
            'Check if item exist in plot
            If plot.GetType().GetProperty(FieldName) IsNot Nothing Then
                thePlotValue = CallByName(plot, FieldName, CallType.Get)

                'else check to see if item exists in Plot's measurement dictionary
            ElseIf plot.GetType().GetProperty("Measurements") IsNot Nothing Then
                Dim data As SortedDictionary(Of Integer, Dictionary(Of String, String)) = CallByName(plot, "Measurements", CallType.Get)
                ' A missing year or field returns False, the same result as a value inside the
                ' range.
                If Not data.ContainsKey(measurementYear) OrElse Not data(measurementYear).ContainsKey(FieldName) Then Return False
                thePlotValue = data(measurementYear)(FieldName)
            End If

            ' With Min 10 and Max 20: 9 and 21 return True, while 10, 15 and 20 return False,
            ' since both bounds count as inside.
            If CType(thePlotValue, Integer) < Min Then
                Return True
            ElseIf CType(thePlotValue, Integer) > Max Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

End Namespace
