' Loads a project's species regression equations from the database and picks the one that applies
' to one measurement. SpeciesRegressions runs one query per species. It builds a SpeciesRegression
' from each row through the shared factory, then locks itself against changes. Before a lookup, a
' caller sets the plot, tree and period year on the list. The lookup copies them onto each
' candidate, which copies them onto its strata items and checks the items for the current period.
' The first candidate that passes is returned; if none passes, a new empty regression is returned.
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Core.UI

#Region "Species Regression Implementation"

''' <summary>
''' Holds one regression row: equation name, four coefficients, a default value, the kind of
''' quantity it predicts, and the strata items that limit where it applies. The measured plot, tree
''' and year are writable, so one instance can be tested against different measurements; each lookup
''' overwrites them.
''' </summary>
Public Class SpeciesRegression
    Implements ISpeciesRegression

#Region "Private Variables"

    ''' <summary>
    ''' Used only to pass on to the strata loader and to reach the project's periods in
    ''' MeetsSelectionStrata; it stays Nothing on an empty instance.
    ''' </summary>
    Private RegressionController As IVALSAVIKController = Nothing
    Private RegressionId As Guid
    ''' <summary>
    ''' An empty instance reports this name because Fetch never runs for it; a row whose description
    ''' is DBNull also keeps it.
    ''' </summary>
    Private RegressionEquationName As String = "Empty"
    Private RegressionCoefficientA As Double
    Private RegressionCoefficientB As Double
    Private RegressionCoefficientC As Double
    Private RegressionCoefficientD As Double
    Private RegressionDefaultValue As Single
    Private RegressionCoefficientType As RegressionType
    ''' <summary>
    ''' Stays Nothing for an empty instance and for a row with no id, and MeetsSelectionStrata
    ''' treats Nothing as passing.
    ''' </summary>
    Private RegressionStrata As SpeciesRegressionStrataItems = Nothing
    Private RegressionMeasuredPlot As IPlot
    Private RegressionMeasuredTree As ITree
    Private RegressionMeasuredPeriodYear As Integer
#End Region

#Region "Properties"

    Public ReadOnly Property Id As Guid Implements ISpeciesRegression.Id
        Get
            Return RegressionId
        End Get
    End Property

    Public ReadOnly Property EquationName As String Implements ISpeciesRegression.EquationName
        Get
            Return RegressionEquationName
        End Get
    End Property

    Public ReadOnly Property CoefficientA As Double Implements ISpeciesRegression.CoefficientA
        Get
            Return RegressionCoefficientA
        End Get
    End Property

    Public ReadOnly Property CoefficientB As Double Implements ISpeciesRegression.CoefficientB
        Get
            Return RegressionCoefficientB
        End Get
    End Property

    Public ReadOnly Property CoefficientC As Double Implements ISpeciesRegression.CoefficientC
        Get
            Return RegressionCoefficientC
        End Get
    End Property

    Public ReadOnly Property CoefficientD As Double Implements ISpeciesRegression.CoefficientD
        Get
            Return RegressionCoefficientD
        End Get
    End Property

    Public ReadOnly Property DefaultValue As Single Implements ISpeciesRegression.DefaultValue
        Get
            Return RegressionDefaultValue
        End Get
    End Property

    Public ReadOnly Property CoefficientType As RegressionType Implements ISpeciesRegression.CoefficientType
        Get
            Return RegressionCoefficientType
        End Get
    End Property

    Public Property MeasuredPlot As IPlot Implements ISpeciesRegression.MeasuredPlot
        Set(value As IPlot)
            RegressionMeasuredPlot = value
        End Set
        Get
            Return RegressionMeasuredPlot
        End Get
    End Property

    Public Property MeasuredTree As ITree Implements ISpeciesRegression.MeasuredTree
        Set(value As ITree)
            RegressionMeasuredTree = value
        End Set
        Get
            Return RegressionMeasuredTree
        End Get
    End Property

    Public Property MeasuredPeriodYear As Integer Implements ISpeciesRegression.MeasuredPeriodYear
        Set(value As Integer)
            RegressionMeasuredPeriodYear = value
        End Set
        Get
            Return RegressionMeasuredPeriodYear
        End Get
    End Property

#End Region

#Region "Static Methods"

    ''' <summary>
    ''' Returns an instance with zero coefficients, Guid.Empty id, the name "Empty" and no strata.
    ''' The lookups return this rather than Nothing when nothing matches, so callers can tell a miss
    ''' by its Id or EquationName.
    ''' </summary>
    Public Shared Shadows Function GetEmptySpeciesCoefficients() As ISpeciesRegression
        Return New SpeciesRegression()
    End Function

    ''' <summary>
    ''' The reader must already be on a row and carry the aliased columns from
    ''' SpeciesRegressions.Fetch; the connection must stay open because the strata query reuses it.
    ''' </summary>
    Public Shared Shadows Function GetSpeciesCoefficients(controller As IModuleController,
                                                          cn As OleDb.OleDbConnection,
                                                          dr As OleDb.OleDbDataReader) As ISpeciesRegression
        Return New SpeciesRegression(controller, cn, dr)
    End Function

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The controller is stored before Fetch because Fetch hands it to the strata loader.
    ''' </summary>
    Private Sub New(controller As IModuleController, cn As OleDb.OleDbConnection, dr As OleDb.OleDbDataReader)
        RegressionController = controller
        Fetch(cn, dr)
    End Sub

    Private Sub New()
    End Sub

#End Region

#Region "Data Methods"

    ''' <summary>
    ''' Each column is read only when it is not DBNull, so a null leaves the field at its initial
    ''' value; for example, a null Regression_CoeffC leaves CoefficientC at 0. GetOrdinal throws
    ''' when a column is absent, so these names must match the aliases in the SELECT.
    ''' </summary>
    Private Sub Fetch(cn As OleDb.OleDbConnection, dr As OleDb.OleDbDataReader)
        If Not dr.IsDBNull(dr.GetOrdinal("RegressionID")) Then RegressionId = dr.GetGuid(dr.GetOrdinal("RegressionID"))
        If Not dr.IsDBNull(dr.GetOrdinal("Eqn_Description")) Then RegressionEquationName = dr.GetString(dr.GetOrdinal("Eqn_Description"))
        If Not dr.IsDBNull(dr.GetOrdinal("Regression_CoeffA")) Then RegressionCoefficientA = dr.GetDouble(dr.GetOrdinal("Regression_CoeffA"))
        If Not dr.IsDBNull(dr.GetOrdinal("Regression_CoeffB")) Then RegressionCoefficientB = dr.GetDouble(dr.GetOrdinal("Regression_CoeffB"))
        If Not dr.IsDBNull(dr.GetOrdinal("Regression_CoeffC")) Then RegressionCoefficientC = dr.GetDouble(dr.GetOrdinal("Regression_CoeffC"))
        If Not dr.IsDBNull(dr.GetOrdinal("Regression_CoeffD")) Then RegressionCoefficientD = dr.GetDouble(dr.GetOrdinal("Regression_CoeffD"))
        If Not dr.IsDBNull(dr.GetOrdinal("Default_Value")) Then RegressionDefaultValue = dr.GetFloat(dr.GetOrdinal("Default_Value"))
        If Not dr.IsDBNull(dr.GetOrdinal("Data_Item")) Then RegressionCoefficientType = GetRegressionTypeForString(dr.GetString(dr.GetOrdinal("Data_Item")))
        ' The strata query runs on the same open connection while this reader is still open. It
        ' gets Me so the items are tied to this regression; a row with an empty id gets no strata.
        If Not RegressionId.Equals(Guid.Empty) Then RegressionStrata = SpeciesRegressionStrataItems.GetRegressionSelectorsForRegression(RegressionController, cn, Me)
    End Sub

    ''' <summary>
    ''' The match ignores case through UCase, so "FormClass" and "FORMCLASS" both give
    ''' RegressionType.FormClass.
    ''' </summary>
    Private Function GetRegressionTypeForString(regressionTypeName As String) As RegressionType
        Select Case UCase(regressionTypeName)
            Case "TOTALHEIGHT"
                Return RegressionType.TotalHeight
            Case "BDFTMERCHHEIGHT"
                Return RegressionType.BDFTMerchantableHeight
            Case "CUFTMERCHHEIGHT"
                Return RegressionType.CUFTMerchantableHeight
            Case "FORMCLASS"
                Return RegressionType.FormClass
        End Select
    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns True when there are no strata or no item is stored for the measured year's period.
    ''' Otherwise it returns True only if every item of that period reports IsMet, and the first
    ''' failing item ends the check with False.
    ''' </summary>
    Public Function MeetsSelectionStrata() As Boolean Implements ISpeciesRegression.MeetsSelectionStrata
        If RegressionStrata Is Nothing Then Return True
        ' The strata items are shared objects, so the measured context is copied onto each one
        ' before it is read. The year goes onto every item first, because the period filter
        ' reads it for an item stored without a period.
        For Each StrataItem In RegressionStrata
            StrataItem.MeasuredPeriodYear = MeasuredPeriodYear
        Next
        ' The period number is looked up through the controller's project inside the filter. For
        ' example, if the year 2015 maps to period 3, only items with PeriodNumber 3 are tested
        ' and the rest are skipped.
        For Each StrataItem In RegressionStrata.Where(Function(s) s.PeriodNumber = RegressionController.CFIProject.Periods.GetPeriodForYear(MeasuredPeriodYear).Number).Select(Function(s) s)
            StrataItem.MeasuredPlot = MeasuredPlot
            StrataItem.MeasuredTree = MeasuredTree
            ' Plot and tree are set just before IsMet because only items of the current period
            ' read them.
            If Not StrataItem.IsMet Then Return False
        Next
        Return True
    End Function

#End Region

End Class

#End Region

#Region "Species Regressions Implementation"

''' <summary>
''' A read-only list of one species' regressions for the current project, with lookups that return
''' the first regression whose strata fit the measurement set on the list.
''' </summary>
Public Class SpeciesRegressions
    Implements IList(Of ISpeciesRegression), ISpeciesRegressions

#Region "Private Variables"

    ''' <summary>
    ''' It is False only while Fetch fills the list. Afterwards Add, Clear, Insert, Remove and
    ''' RemoveAt throw NotSupportedException.
    ''' </summary>
    Private ListIsReadOnly As Boolean = True
    Private ListController As IVALSAVIKController = Nothing
    Private RegressionList As IList(Of ISpeciesRegression) = New List(Of ISpeciesRegression)
    ''' <summary>
    ''' The lookups copy this context onto each candidate regression, so it must be set before
    ''' calling them.
    ''' </summary>
    Private ListMeasuredPlot As IPlot
    Private ListMeasuredTree As ITree
    Private ListMeasuredPeriodYear As Integer

#End Region

#Region "Properties"

    Public ReadOnly Property Count As Integer Implements ICollection(Of ISpeciesRegression).Count
        Get
            Return RegressionList.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of ISpeciesRegression).IsReadOnly
        Get
            Return ListIsReadOnly
        End Get
    End Property

    Default Public Property Item(index As Integer) As ISpeciesRegression Implements IList(Of ISpeciesRegression).Item
        Set(value As ISpeciesRegression)
            RegressionList.Item(index) = value
        End Set
        Get
            Return RegressionList.Item(index)
        End Get
    End Property

    Public Property MeasuredPlot As IPlot Implements ISpeciesRegressions.MeasuredPlot
        Set(value As IPlot)
            ListMeasuredPlot = value
        End Set
        Get
            Return ListMeasuredPlot
        End Get
    End Property

    Public Property MeasuredTree As ITree Implements ISpeciesRegressions.MeasuredTree
        Set(value As ITree)
            ListMeasuredTree = value
        End Set
        Get
            Return ListMeasuredTree
        End Get
    End Property

    Public Property MeasuredPeriodYear As Integer Implements ISpeciesRegressions.MeasuredPeriodYear
        Set(value As Integer)
            ListMeasuredPeriodYear = value
        End Set
        Get
            Return ListMeasuredPeriodYear
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Private, so instances come only from the shared factories, and each new instance runs a
    ''' fresh database query.
    ''' </summary>
    Private Sub New(controller As IModuleController, species As Short)
        ListController = controller
        Fetch(species)
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' The column aliases are the names SpeciesRegression.Fetch reads by GetOrdinal. Rows are
    ''' limited to one species code and the controller's project. There is no ORDER BY, so list
    ''' order, and therefore which regression a lookup tries first, is the order the rows come back
    ''' in.
    ''' </summary>
    Private Sub Fetch(species As Short)
        Dim sql As New Text.StringBuilder

        sql.Append("SELECT SpeciesRegressions.RegressionID, ")
        sql.Append("SpeciesRegressions.SpeciesCode as SpeciesCode, ")
        sql.Append("SpeciesRegressions.DataItem as Data_Item, ")
        sql.Append("SpeciesRegressions.EqnDescription as Eqn_Description, ")
        sql.Append("SpeciesRegressions.CoefficientA as Regression_CoeffA, ")
        sql.Append("SpeciesRegressions.CoefficientB as Regression_CoeffB, ")
        sql.Append("SpeciesRegressions.CoefficientC as Regression_CoeffC, ")
        sql.Append("SpeciesRegressions.CoefficientD as Regression_CoeffD, ")
        sql.Append("SpeciesRegressions.DefaultValue as Default_Value ")
        sql.Append("FROM SpeciesRegressions ")
        ' The species code goes in as a bare number, while the project id is quoted as text.
        sql.AppendFormat("WHERE SpeciesRegressions.SpeciesCode = {0}", species.ToString)
        sql.AppendFormat(" AND SpeciesRegressions.ProjectID = '{0}';", ListController.ProjectID.ToString)

        ' Lifts the lock so the Add calls below succeed. If the query throws, the exception leaves
        ' the constructor, so no half-filled list is returned.
        ListIsReadOnly = False
        ' The connection stays open across all rows because each regression's strata load reuses
        ' it.
        Using cn As New OleDb.OleDbConnection(ListController.DBConnectionString)
            cn.Open()
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = sql.ToString
                Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                    If dr.HasRows Then
                        While dr.Read
                            Dim Regression As ISpeciesRegression = SpeciesRegression.GetSpeciesCoefficients(ListController, cn, dr)
                            Me.Add(Regression)
                        End While
                    End If
                End Using
            End Using
        End Using
        ' Locks the list again once every row has been added.
        ListIsReadOnly = True
    End Sub

#End Region

#Region "Shared Methods"

    Public Shared Shadows Function GetAllRegressionsForSpecies(controller As IModuleController, species As Short) As SpeciesRegressions
        Return New SpeciesRegressions(controller, species)
    End Function

    ''' <summary>
    ''' Reads only the tree's SpeciesCode and does not store the tree, so the caller still sets
    ''' MeasuredTree before a lookup.
    ''' </summary>
    Public Shared Shadows Function GetAllRegressionsForTree(controller As IModuleController, tree As ITree) As SpeciesRegressions
        Return New SpeciesRegressions(controller, tree.SpeciesCode)
    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Tries TotalHeight regressions whose name matches regardless of case, in list order. For
    ''' example, with two "Standard" rows where the first fails its strata for the period and the
    ''' second passes, the second is returned; if neither passes, a new empty regression comes back.
    ''' </summary>
    Public Function GetTotalHeightRegressionForEquation(equationName As String) As ISpeciesRegression Implements ISpeciesRegressions.GetTotalHeightRegressionForEquation
        For Each Regression In RegressionList.Where(Function(r) r.CoefficientType = RegressionType.TotalHeight AndAlso (UCase(r.EquationName) = UCase(equationName))).Select(Function(r) r)
            ' These assignments overwrite the context on the stored regression object itself, so a
            ' later lookup with another measurement changes what an earlier returned regression
            ' holds.
            Regression.MeasuredPlot = MeasuredPlot
            Regression.MeasuredTree = MeasuredTree
            Regression.MeasuredPeriodYear = MeasuredPeriodYear
            If Regression.MeetsSelectionStrata Then Return Regression
        Next
        Return SpeciesRegression.GetEmptySpeciesCoefficients
    End Function

    Public Function GetFormClassRegressionForEquation(equationName As String) As ISpeciesRegression Implements ISpeciesRegressions.GetFormClassRegressionForEquation
        ' Works like the total height lookup but for FormClass rows, and here the name must match
        ' exactly, case included.
        For Each Regression In RegressionList.Where(Function(r) r.CoefficientType = RegressionType.FormClass AndAlso (r.EquationName = equationName)).Select(Function(r) r)
            Regression.MeasuredPlot = MeasuredPlot
            Regression.MeasuredTree = MeasuredTree
            Regression.MeasuredPeriodYear = MeasuredPeriodYear
            If Regression.MeetsSelectionStrata Then Return Regression
        Next
        Return SpeciesRegression.GetEmptySpeciesCoefficients
    End Function

#Region "ICollection Methods"

    Public Sub Add(item As ISpeciesRegression) Implements ICollection(Of ISpeciesRegression).Add
        ' The message uses item.ToString, so the item must not be Nothing for the intended
        ' exception to be raised.
        If IsReadOnly Then Throw New NotSupportedException(String.Format("Unable to add {0}. List is readonly.", item.ToString))
        RegressionList.Add(item)
    End Sub

    Public Sub Clear() Implements ICollection(Of ISpeciesRegression).Clear
        If IsReadOnly Then Throw New NotSupportedException("Unable to clear list. List is readonly.")
        RegressionList.Clear()
    End Sub

    Public Sub CopyTo(array() As ISpeciesRegression, arrayIndex As Integer) Implements ICollection(Of ISpeciesRegression).CopyTo
        RegressionList.CopyTo(array, arrayIndex)
    End Sub

#End Region

#Region "IList Methods"

    Public Sub Insert(index As Integer, item As ISpeciesRegression) Implements IList(Of ISpeciesRegression).Insert
        If IsReadOnly Then Throw New NotSupportedException(String.Format("Unable to insert {0}. List is readonly.", item.ToString))
        RegressionList.Insert(index, item)
    End Sub

    Public Sub RemoveAt(index As Integer) Implements IList(Of ISpeciesRegression).RemoveAt
        If IsReadOnly Then Throw New NotSupportedException(String.Format("Unable to remove item at {0}. List is readonly.", index.ToString))
        RegressionList.RemoveAt(index)
    End Sub

#End Region

#Region "IEnumerable methods"

    Public Function Contains(item As ISpeciesRegression) As Boolean Implements ICollection(Of ISpeciesRegression).Contains
        Return RegressionList.Contains(item)
    End Function

    ''' <summary>
    ''' Enumerates the inner list directly; changing the list during enumeration is only possible
    ''' before the lock is set again.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator(Of ISpeciesRegression) Implements IEnumerable(Of ISpeciesRegression).GetEnumerator
        Return RegressionList.GetEnumerator
    End Function

    Public Function IndexOf(item As ISpeciesRegression) As Integer Implements IList(Of ISpeciesRegression).IndexOf
        Return RegressionList.IndexOf(item)
    End Function

#End Region

#Region "IEnumerator Methods"

    Public Function Remove(item As ISpeciesRegression) As Boolean Implements ICollection(Of ISpeciesRegression).Remove
        If IsReadOnly Then Throw New NotSupportedException(String.Format("Unable to remove {0}. List is readonly.", item.ToString))
        Return RegressionList.Remove(item)
    End Function

    ''' <summary>
    ''' The non-generic enumerator comes from the same inner list, so both forms yield the same
    ''' items in the same order.
    ''' </summary>
    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return RegressionList.GetEnumerator
    End Function

#End Region

#End Region

End Class

#End Region
