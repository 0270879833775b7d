' Holds one stored criterion that decides whether a species regression applies to a given plot and
' tree, and evaluates it. A row from the criteria query supplies the table name, field name,
' optional period, comparator and value list, and the comparator text is mapped once to a
' ComparatorType. IsMet reads the measured value according to the table name, either as a plot or
' tree property read by name or as a period-specific measurement or calculation for
' MeasuredPeriodYear, and compares it with ValueList. The caller sets the measured plot, tree and
' year before each evaluation, so one instance can be reused across trees and periods.
Imports System.Data.OleDb
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI
Public Class SpeciesRegressionStrataItem
    Implements ISpeciesRegressionStrataItem
#Region " Model Properties "
    Private StrataController As IVALSAVIKController
    Private StrataId As Guid
    Public ReadOnly Property Id As Guid Implements ISpeciesRegressionStrataItem.Id
        Get
            Return StrataId
        End Get
    End Property
    Private StrataTableName As String
    Public ReadOnly Property TableName As String Implements ISpeciesRegressionStrataItem.TableName
        Get
            Return StrataTableName
        End Get
    End Property
    Private StrataFieldName As String
    Public ReadOnly Property FieldName As String Implements ISpeciesRegressionStrataItem.FieldName
        Get
            Return StrataFieldName
        End Get
    End Property
    Private StrataPeriodNumber As Int16
    Public ReadOnly Property PeriodNumber As Short Implements ISpeciesRegressionStrataItem.PeriodNumber
        Get
            ' When no positive period was stored and a year has been set, this falls back to the
            ' period that contains MeasuredPeriodYear. Otherwise it returns the stored number.
            If StrataPeriodNumber <= 0 AndAlso MeasuredPeriodYear > 0 Then
                Return StrataController.CFIProject.Periods.GetPeriodForYear(MeasuredPeriodYear).Number
            End If
            Return StrataPeriodNumber
        End Get
    End Property
    Private StrataComparator As String
    Public ReadOnly Property Comparator As String Implements ISpeciesRegressionStrataItem.Comparator
        Get
            Return StrataComparator
        End Get
    End Property
    Private StrataValueList As String
    Public ReadOnly Property ValueList As String Implements ISpeciesRegressionStrataItem.ValueList
        Get
            Return StrataValueList
        End Get
    End Property
#End Region
#Region " Additional Properties "
    ''' <summary>
    ''' This is set only when a comparator string is present; otherwise it keeps the enum's default
    ''' value.
    ''' </summary>
    Private StratComparatorType As ComparatorType
    ''' <summary>
    ''' MeasuredPlot, MeasuredTree and MeasuredPeriodYear are not loaded from the database. The
    ''' caller must set them before calling IsMet, and MeasuredPeriodYear also before reading
    ''' PeriodNumber, which for a criterion stored without a period is the period of that year.
    ''' </summary>
    Private StrataMeasurementPlot As IPlot
    Public Property MeasuredPlot As IPlot Implements ISpeciesRegressionStrataItem.MeasuredPlot
        Get
            Return StrataMeasurementPlot
        End Get
        Set(value As IPlot)
            StrataMeasurementPlot = value
        End Set
    End Property
    Private StrataMeasurmentTree As ITree
    Public Property MeasuredTree As ITree Implements ISpeciesRegressionStrataItem.MeasuredTree
        Get
            Return StrataMeasurmentTree
        End Get
        Set(value As ITree)
            StrataMeasurmentTree = value
        End Set
    End Property
    Private StrataMeasuredPeriodYear As Integer
    Public Property MeasuredPeriodYear As Integer Implements ISpeciesRegressionStrataItem.MeasuredPeriodYear
        Get
            Return StrataMeasuredPeriodYear
        End Get
        Set(value As Integer)
            StrataMeasuredPeriodYear = value
        End Set
    End Property
#End Region
#Region " Factory Methods "
    Private Sub New(controller As IModuleController, dr As OleDbDataReader)

        StrataController = CType(controller, IVALSAVIKController)
        Fetch(dr)

    End Sub
    ''' <summary>
    ''' The controller is cast to IVALSAVIKController so that period lookups can reach the project's
    ''' periods.
    ''' </summary>
    Public Shared Function GetSpeciesRegressionSelector(controller As IModuleController, dr As OleDbDataReader) As ISpeciesRegressionStrataItem
        Return New SpeciesRegressionStrataItem(controller, dr)
    End Function
#End Region
#Region " Synced Fetch Method "
    Private Sub Fetch(dr As OleDbDataReader)

        ' Each column is read only when it is not null, so a null column leaves its field at
        ' Nothing, Guid.Empty or 0.
        If Not dr.IsDBNull(dr.GetOrdinal("RegressionID")) Then
            StrataId = dr.GetGuid(dr.GetOrdinal("RegressionID"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("CheckTableName")) Then
            StrataTableName = dr.GetString(dr.GetOrdinal("CheckTableName"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("CheckFieldName")) Then
            StrataFieldName = dr.GetString(dr.GetOrdinal("CheckFieldName"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("CheckPeriodNumber")) Then
            StrataPeriodNumber = dr.GetInt16(dr.GetOrdinal("CheckPeriodNumber"))
        End If
        ' This runs after the period column is read and before any caller can set
        ' MeasuredPeriodYear, which is still 0 here. As a result, during Fetch it only clamps the
        ' period.
        AdjustStrataPeriodNumber()
        If Not dr.IsDBNull(dr.GetOrdinal("CheckComparator")) Then
            StrataComparator = dr.GetString(dr.GetOrdinal("CheckComparator"))
        End If
        If Not String.IsNullOrEmpty(StrataComparator) Then
            StratComparatorType = GetComparatorTypeForString(StrataComparator)
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("CheckValueList")) Then
            StrataValueList = dr.GetString(dr.GetOrdinal("CheckValueList"))
        End If

    End Sub
    Private Sub AdjustStrataPeriodNumber()

        ' A stored period beyond the current measurement period is clamped: for example, a stored
        ' 5 with a current period of 3 becomes 3.
        If PeriodNumber > StrataController.CFIProject.Periods.CurrentMeasurementPeriod.Number Then
            StrataPeriodNumber = StrataController.CFIProject.Periods.CurrentMeasurementPeriod.Number
        End If
        ' A non-positive period is replaced with the period of MeasuredPeriodYear once that year
        ' is positive.
        If PeriodNumber <= 0 AndAlso MeasuredPeriodYear > 0 Then
            StrataPeriodNumber = StrataController.CFIProject.Periods.GetPeriodForYear(MeasuredPeriodYear).Number
        End If

    End Sub
    Private Function GetComparatorTypeForString(comparatorString As String) As ComparatorType

        ' Matching ignores case. The six scalar comparators accept either a full name or a
        ' two-letter code, while the list and range comparators accept only their full names.
        Select Case UCase(comparatorString)
            Case "EQUALTO", "EQ"
                Return ComparatorType.EqualTo
            Case "NOTEQUALTO", "NE"
                Return ComparatorType.NotEqualTo
            Case "GREATERTHAN", "GT"
                Return ComparatorType.GreaterThan
            Case "LESSTHAN", "LT"
                Return ComparatorType.LessThan
            Case "GREATERTHANOREQUALTO", "GE"
                Return ComparatorType.GreaterThanOrEqualTo
            Case "LESSTHANOREQUALTO", "LE"
                Return ComparatorType.LessThanOrEqualTo
            Case "INLIST"
                Return ComparatorType.InList
            Case "NOTINLIST"
                Return ComparatorType.NotInList
            Case "INRANGE"
                Return ComparatorType.InRange
            Case "NOTINRANGE"
                Return ComparatorType.NotInRange
            Case Else
                ' Nothing converts here to the enum's default value.
                Return Nothing
        End Select

    End Function
#End Region
#Region " Tree Criteria Item Processing "
    Public Function IsMet() As Boolean Implements ISpeciesRegressionStrataItem.IsMet

        Dim measuredValue As String = GetMeasuredValue()

        ' The equality and list checks compare strings exactly and case-sensitively. The four
        ' ordering checks convert both sides with CDbl, so non-numeric text raises an exception.
        Select Case StratComparatorType
            Case ComparatorType.EqualTo
                Return String.Equals(measuredValue, ValueList)
            Case ComparatorType.NotEqualTo
                Return Not String.Equals(measuredValue, ValueList)
            Case ComparatorType.GreaterThan
                Return CDbl(measuredValue) > CDbl(ValueList)
            Case ComparatorType.LessThan
                Return CDbl(measuredValue) < CDbl(ValueList)
            Case ComparatorType.GreaterThanOrEqualTo
                Return CDbl(measuredValue) >= CDbl(ValueList)
            Case ComparatorType.LessThanOrEqualTo
                Return CDbl(measuredValue) <= CDbl(ValueList)
            Case ComparatorType.InList
                ' List items are split on commas without trimming. With a ValueList of "RM,SM", a
                ' measured "SM" matches, but with "RM, SM" it does not.
                Return ValueList.Split(","c).Contains(measuredValue)
            Case ComparatorType.NotInList
                Return Not ValueList.Split(","c).Contains(measuredValue)
            ' InRange and NotInRange have no body and fall through to True, as does any comparator
            ' type not listed above.
            Case ComparatorType.InRange
            Case ComparatorType.NotInRange
        End Select

        Return True

    End Function
    Private Function GetMeasuredValue() As String

        ' For PLOTS and TREES, a property named FieldName is read through late binding. For the
        ' measurement and calculation tables, the field is looked up for MeasuredPeriodYear.
        Select Case UCase(TableName)
            Case "PLOTS"
                Return CStr(CallByName(MeasuredPlot, FieldName, CallType.Get))
            Case "PLOTMEASUREMENTS", "PLOTCUSTOMMEASUREMENTS"
                Return MeasuredPlot.GetMeasurementForPeriod(MeasuredPeriodYear, FieldName)
            Case "TREES"
                Return CStr(CallByName(MeasuredTree, FieldName, CallType.Get))
            Case "TREEMEASUREMENTS", "TREECUSTOMMEASUREMENTS"
                Return MeasuredTree.GetMeasurementForPeriod(MeasuredPeriodYear, FieldName)
            Case "TREECALCULATIONS"
                Return MeasuredTree.GetCalculationForPeriod(MeasuredPeriodYear, FieldName)
        End Select

        ' An unrecognized table name yields Nothing as the measured value.
        Return Nothing

    End Function
#End Region
End Class
