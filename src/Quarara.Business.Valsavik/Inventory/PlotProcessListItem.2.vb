' Builds one plot record from an OleDb reader whose rows hold plot columns followed by per-period
' measurement columns from ordinal 30 onward, and exposes it through IPlot and the error-checking
' interface. A factory constructs it with a controller and then calls Load. Load runs Fetch, which
' copies the plot columns and calls LoadPeriods to walk the consecutive rows of the same plot into
' a map keyed by period year. Fetch then loads the tree and regeneration lists, and Load checks
' error rules afterwards when they are enabled. The controller is shared state: it supplies
' measurement periods, the validation service and child-list loading, so it must be set before
' Load.
Imports System.ComponentModel
Imports System.Data.OleDb

Namespace Inventory

    ''' <summary>
    ''' Fields start at -1, Guid.Empty, String.Empty, "N/A" or Today. Fetch overwrites a field only
    ''' when its column is not NULL, so these defaults stand for a NULL or never-loaded value.
    ''' </summary>
    Public Class PlotProcessListItem
        Implements Core.IProcessListItem, IPlot

#Region "Events"
        ' <summary>
        ' Custom event for notifying the grid that data 
        ' has changed via code or to the database
        ' and can be refreshed in the display.
        ' </summary>
        ' <remarks></remarks>

        Public Event DataChanged(obj As IMeasurementRecord) _
           Implements IMeasurementRecord.DataChanged

        ' <summary>
        ' Standard event that support two way data binding in the
        ' display grid object.
        ' </summary>
        ' <remarks></remarks>
        Public Event PropertyChanged(obj As Object, e As System.ComponentModel.PropertyChangedEventArgs) _
            Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region

#Region " Shared methods"
#End Region

#Region " Private Variables and support "

        ''' <summary>
        ''' Used by error-rule creation, by LoadPeriods for the period list, and by the tree and
        ''' regeneration loaders. ErrorCheckRules dereferences it, so it must not be Nothing when
        ''' rules are first touched.
        ''' </summary>
        Private _Controller As LibraryController = Nothing
        ''' <summary>
        ''' The parameter is the interface type but the field is the concrete LibraryController, so
        ''' the assignment is a run-time conversion that throws InvalidCastException for any other
        ''' implementation. A rules collection already built keeps the controller that created it.
        ''' </summary>
        Public Sub SetController(controller As Core.ILibraryController) Implements IMeasurementRecord.SetController

            _Controller = controller

        End Sub

        ''' <summary>
        ''' Fixed at Plot for every instance; nothing here changes it.
        ''' </summary>
        Private _recordType As MeasurementRecordType = MeasurementRecordType.Plot
        Public ReadOnly Property RecordType As MeasurementRecordType Implements IMeasurementRecord.RecordType
            Get
                Return _recordType
            End Get
        End Property

        ''' <summary>
        ''' -1 remains when the Aspect column is NULL; the other Int16 and Int32 codes below follow
        ''' the same rule.
        ''' </summary>
        Private _Aspect As Int16 = -1
        Public Property Aspect As Int16 Implements IPlot.Aspect
            Get
                Return _Aspect
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("Aspect property setter not implemented.")
            End Set
        End Property

        Private _Compartment As Int16 = -1
        Public Property Compartment As Int16 Implements IPlot.Compartment
            Get
                Return _Compartment
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("Compartment property setter not implemented.")
            End Set
        End Property

        Private _CountyCode As Int16 = -1
        Public Property CountyCode As Int16 Implements IPlot.CountyCode
            Get
                Return _CountyCode
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("CountyCode property setter not implemented.")
            End Set
        End Property

        ''' <summary>
        ''' Defaults to the date the object was constructed, so a NULL Created column reports that
        ''' day rather than a stored value.
        ''' </summary>
        Private _CreatedDate As DateTime = Today
        Public ReadOnly Property CreatedDate As DateTime Implements IPlot.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Private _Elevation As Int16 = -1
        Public Property Elevation As Int16 Implements IPlot.Elevation
            Get
                Return _Elevation
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("Elevation property setter not implemented.")
            End Set
        End Property

        Private _HabitatType As String = String.Empty
        Public Property HabitatType As String Implements IPlot.HabitatType
            Get
                Return _HabitatType
            End Get
            Set(ByVal value As String)
                Throw New NotImplementedException("HabitatType property setter not implemented.")
            End Set
        End Property

        Private _Landform As Int16 = -1
        Public Property Landform As Int16 Implements IPlot.Landform
            Get
                Return _Landform
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("Landform property setter not implemented.")
            End Set
        End Property

        ''' <summary>
        ''' "N/A" is reported when the UpdUser column is NULL.
        ''' </summary>
        Private _UpdUser As String = "N/A"
        Public ReadOnly Property LastUpdateUser As String Implements IPlot.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        Private _ManagementUnit As Int16 = -1
        Public Property ManagementUnit As Int16 Implements IPlot.ManagementUnit
            Get
                Return _ManagementUnit
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("ManagementUnit property setter not implemented.")
            End Set
        End Property

        Private _PerAcreExpansion As Int16 = -1
        Public Property PerAcreExpansion As Int16 Implements IPlot.PerAcreExpansion
            Get
                Return _PerAcreExpansion
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("PerAcreExpansion property setter not implemented.")
            End Set
        End Property

        ''' <summary>
        ''' LoadPeriods compares every reader row against this value, so Fetch must set it before
        ''' calling LoadPeriods; the regeneration list is also looked up by it.
        ''' </summary>
        Private _PlotID As Guid = Guid.Empty
        Public ReadOnly Property PlotID As Guid Implements IPlot.PlotID
            Get
                Return _PlotID
            End Get
        End Property

        ''' <summary>
        ''' The tree list is looked up by this key rather than by PlotID.
        ''' </summary>
        Private _PlotKey As String = String.Empty
        Public ReadOnly Property PlotKey As String Implements IPlot.PlotKey
            Get
                Return _PlotKey
            End Get
        End Property

        Private _PlotNumber As Int32 = -1
        Public Property PlotNumber As Int32 Implements IPlot.PlotNumber
            Get
                Return _PlotNumber
            End Get
            Set(ByVal value As Int32)
                Throw New NotImplementedException("PlotNumber property setter not implemented.")
            End Set
        End Property

        Private _PlotTypeID As Int16 = -1
        Public Property PlotTypeID As Int16 Implements IPlot.PlotTypeID
            Get
                Return _PlotTypeID
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("PlotTypeID property setter not implemented.")
            End Set
        End Property

        Private _ProjectID As Guid = Guid.Empty
        Public Property ProjectID As Guid Implements IPlot.ProjectID
            Get
                Return _ProjectID
            End Get
            Set(ByVal value As Guid)
                Throw New NotImplementedException("ProjectID property setter not implemented.")
            End Set
        End Property

        Private _QuadSheet As Int16 = -1
        Public Property QuadSheet As Int16 Implements IPlot.QuadSheet
            Get
                Return _QuadSheet
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("QuadSheet property setter not implemented.")
            End Set
        End Property

        Private _SlopePercent As Int16 = -1
        Public Property SlopePercent As Int16 Implements IPlot.SlopePercent
            Get
                Return _SlopePercent
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("SlopePercent property setter not implemented.")
            End Set
        End Property

        Private _SlopePosition As Int16 = -1
        Public Property SlopePosition As Int16 Implements IPlot.SlopePosition
            Get
                Return _SlopePosition
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("SlopePosition property setter not implemented.")
            End Set
        End Property

        Private _SoilCode As Int16 = -1
        Public Property SoilCode As Int16 Implements IPlot.SoilCode
            Get
                Return _SoilCode
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("SoilCode property setter not implemented.")
            End Set
        End Property

        Private _StateCode As Int16 = -1
        Public Property StateCode As Int16 Implements IPlot.StateCode
            Get
                Return _StateCode
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("StateCode property setter not implemented.")
            End Set
        End Property

        Private _UpdDate As DateTime = Today
        Public ReadOnly Property UpdatedDate As DateTime Implements IPlot.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Private _UTMEastingCoordinate As Int32 = -1
        Public Property UTMEastingCoordinate As Int32 Implements IPlot.UTMEastingCoordinate
            Get
                Return _UTMEastingCoordinate
            End Get
            Set(ByVal value As Int32)
                Throw New NotImplementedException("UTMEastingCoordinate property setter not implemented.")
            End Set
        End Property

        Private _UTMNorthingCoordinate As Int32 = -1
        Public Property UTMNorthingCoordinate As Int32 Implements IPlot.UTMNorthingCoordinate
            Get
                Return _UTMNorthingCoordinate
            End Get
            Set(ByVal value As Int32)
                Throw New NotImplementedException("UTMNorthingCoordinate property setter not implemented.")
            End Set
        End Property

        Private _UTMZone As Int16 = -1
        Public Property UTMZone As Int16 Implements IPlot.UTMZone
            Get
                Return _UTMZone
            End Get
            Set(ByVal value As Int16)
                Throw New NotImplementedException("UTMZone property setter not implemented.")
            End Set
        End Property

        Private _isDeleted As Boolean = False
        Public ReadOnly Property IsDeleted As Boolean Implements IMeasurementRecord.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Private _isDirty As Boolean = False
        Public ReadOnly Property IsDirty As Boolean Implements IMeasurementRecord.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        ''' <summary>
        ''' True for a constructed object until Fetch completes; Fetch clears it together with the
        ''' dirty flag.
        ''' </summary>
        Private _isNew As Boolean = True
        Public ReadOnly Property IsNew As Boolean Implements IMeasurementRecord.IsNew
            Get
                Return _isNew
            End Get
        End Property

        ''' <summary>
        ''' Nothing until Fetch loads the regeneration list.
        ''' </summary>
        Private _PlotRegen As IPlotRegenList = Nothing
        Public ReadOnly Property PlotRegen As IPlotRegenList Implements IPlot.PlotRegen
            Get
                Return _PlotRegen
            End Get
        End Property

        ''' <summary>
        ''' Nothing until Fetch loads the tree list.
        ''' </summary>
        Private _PlotTrees As IPlotTrees = Nothing
        Public ReadOnly Property PlotTrees As IPlotTrees Implements IPlot.PlotTrees
            Get
                Return _PlotTrees
            End Get
        End Property

        ''' <summary>
        ''' Outer key is the period year, kept in ascending order by the SortedDictionary, so
        ''' Keys.Last is the most recent year. Each inner dictionary maps column name to display
        ''' text. NULL values and periods with no rows both hold "-1".
        ''' </summary>
        Private _PlotMeasurements As New SortedDictionary(Of Integer, Dictionary(Of String, String))
        Public ReadOnly Property Measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)) Implements IPlot.Measurements
            Get
                Return _PlotMeasurements
            End Get
        End Property

        Public Sub ChangeMeasurement(periodyear As Integer, fieldname As String, value As String) Implements IPlot.ChangeMeasurement
            Throw New NotImplementedException("ChangeMeasurement method not implemented.")
        End Sub

        ''' <summary>
        ''' An absent period and an absent field both give String.Empty, while a field that was NULL
        ''' in the database gives "-1". For example, a year key not in the map returns "", and a
        ''' present year whose column was NULL returns "-1".
        ''' </summary>
        Public Function GetMeasurementForPeriod(ByVal period As Integer, ByVal fieldName As String) As String Implements IPlot.GetMeasurementForPeriod

            If Not _PlotMeasurements.Keys.Contains(period) Then
                Return String.Empty
            End If

            If Not _PlotMeasurements(period).Keys.Contains(fieldName) Then
                Return String.Empty
            End If

            Return _PlotMeasurements(period)(fieldName)

        End Function

        ''' <summary>
        ''' After Load, every year in the controller's MeasurementPeriods is present, because
        ''' LoadPeriods fills missing years with defaults.
        ''' </summary>
        Public Function HasMeasurementPeriod(ByVal period As Integer) As Boolean Implements IPlot.HasMeasurementPeriod

            If _PlotMeasurements.Keys.Contains(period) Then
                Return True
            End If

            Return False

        End Function

        Public Function HasMeasurementField(ByVal fieldName As String) As Boolean Implements IPlot.HasMeasurementField

            ' Only the latest period's fields are checked, on the premise that every period holds
            ' the same column names. Last throws InvalidOperationException when the map is empty,
            ' so this must not be called before a successful Load that added at least one period.
            Dim latestPeriod As Integer = _PlotMeasurements.Keys.Last
            If _PlotMeasurements(latestPeriod).Keys.Contains(fieldName) Then
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' This error-check record type is separate from RecordType and stays Undefined.
        ''' </summary>
        Private _errorCheckedRecordType As Validation.Valsavik.ErrorCheckedRecordType = Validation.Valsavik.ErrorCheckedRecordType.Undefined
        ReadOnly Property RecordType1 As Validation.Valsavik.ErrorCheckedRecordType Implements Validation.Valsavik.IErrorCheckedObject.RecordType
            Get
                Return _errorCheckedRecordType
            End Get
        End Property

        Public ReadOnly Property BrokenErrorChecks As Validation.Core.IBrokenErrorCheckRulesCollection _
            Implements Validation.Valsavik.IErrorCheckedObject.BrokenErrorChecks
            Get
                ' Reading this goes through ErrorCheckRules, so it creates the rules collection
                ' even when error checking was switched off, and that needs a controller.
                Return ErrorCheckRules.GetBrokenErrorCheckRules
            End Get
        End Property

        ''' <summary>
        ''' Set once in the constructor; it gates AddErrorChecks there and CheckRules in Load.
        ''' </summary>
        Private UseErrorChecking As Boolean

        ' <summary>
        ' Adds custom business rules for this object to the internal
        ' collection. 
        ' </summary>
        ' <remarks></remarks>
        Private Sub AddErrorChecks()

            ' Touching ErrorCheckRules here creates the collection first, bound to this object,
            ' and the validation service then fills it with rules.
            CType(_Controller.ValidationService, Business.Validation.Core.IValidationService).AddErrorChecks(ErrorCheckRules)

        End Sub

        ' <summary>
        ' Property used to carry any customized business rules
        ' added via the AddCustomBusinessRules routines. 
        ' </summary>
        ' <remarks></remarks>
        Private _ErrorChecks As Validation.Core.IErrorCheckRules
        Private ReadOnly Property ErrorCheckRules As Validation.Core.IErrorCheckRules
            Get
                ' Created lazily once per object and reused afterwards; every later call returns
                ' the same collection.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = CType(_Controller.ValidationService, Validation.Core.IValidationService).NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property
#End Region

#Region " Constructors "


        ' <summary>
        ' No Public creation is allowed except through well
        ' defined factory routines...
        ' </summary>
        ' <remarks></remarks>
        Friend Sub New(ByVal controller As LibraryController, includeErrorChecking As Boolean)

            ' The controller is assigned before the flag is tested because AddErrorChecks reaches
            ' the validation service through it.
            _Controller = controller
            UseErrorChecking = includeErrorChecking

            If UseErrorChecking Then

                '  Add custom business rules collection
                AddErrorChecks()

            End If

        End Sub

        ''' <summary>
        ''' The reader must already be positioned on the first row of this plot. True means the
        ''' reader was left on the first row of a different plot for the caller to load next. False
        ''' means the reader ran out of rows. Rules are checked only after all fields, periods and
        ''' child lists are in place.
        ''' </summary>
        Friend Function Load(ByVal cn As OleDbConnection, dr As OleDbDataReader) As Boolean

            Dim result As Boolean = Fetch(cn, dr)

            If UseErrorChecking Then

                '   Check all business rules for this object
                ErrorCheckRules.CheckRules()

            End If

            Return result

        End Function

        Public Sub Remove() Implements Core.IProcessListItem.Remove

            Throw New NotImplementedException("Remove method not implemented.")

        End Sub

        Public Sub Save() Implements Core.IProcessListItem.Save

            Throw New NotImplementedException("Save method not implemented.")

        End Sub

#End Region

#Region " Data I/O "

        ' <summary>
        ' Fetch an existing plot record and its period measurements
        ' </summary>
        ' <param name="cn">An open connection</param>
        ' <param name="dr">A reader containing the existing data</param>
        ' <remarks></remarks>
        Private Function Fetch(ByVal cn As OleDbConnection, ByVal dr As OleDbDataReader) As Boolean

            ' Each column is found by name. A missing name makes GetOrdinal throw
            ' IndexOutOfRangeException, and a column whose type differs from the getter, such as
            ' GetInt16 on a 32-bit column, throws InvalidCastException.
            If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _PlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))

            If Not dr.IsDBNull(dr.GetOrdinal("PlotKey")) Then _PlotKey = dr.GetString(dr.GetOrdinal("PlotKey"))

            If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then _ProjectID = dr.GetGuid(dr.GetOrdinal("ProjectID"))

            If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))

            If Not dr.IsDBNull(dr.GetOrdinal("PlotTypeID")) Then _PlotTypeID = dr.GetInt16(dr.GetOrdinal("PlotTypeID"))

            If Not dr.IsDBNull(dr.GetOrdinal("StateCode")) Then _StateCode = dr.GetInt16(dr.GetOrdinal("StateCode"))

            If Not dr.IsDBNull(dr.GetOrdinal("CountyCode")) Then _CountyCode = dr.GetInt16(dr.GetOrdinal("CountyCode"))

            If Not dr.IsDBNull(dr.GetOrdinal("ManagementUnit")) Then _ManagementUnit = dr.GetInt16(dr.GetOrdinal("ManagementUnit"))

            If Not dr.IsDBNull(dr.GetOrdinal("Compartment")) Then _Compartment = dr.GetInt16(dr.GetOrdinal("Compartment"))

            If Not dr.IsDBNull(dr.GetOrdinal("QuadSheet")) Then _QuadSheet = dr.GetInt16(dr.GetOrdinal("QuadSheet"))

            If Not dr.IsDBNull(dr.GetOrdinal("Elevation")) Then _Elevation = dr.GetInt16(dr.GetOrdinal("Elevation"))

            If Not dr.IsDBNull(dr.GetOrdinal("Aspect")) Then _Aspect = dr.GetInt16(dr.GetOrdinal("Aspect"))

            If Not dr.IsDBNull(dr.GetOrdinal("SlopePercent")) Then _SlopePercent = dr.GetInt16(dr.GetOrdinal("SlopePercent"))

            If Not dr.IsDBNull(dr.GetOrdinal("SlopePosition")) Then _SlopePosition = dr.GetInt16(dr.GetOrdinal("SlopePosition"))

            If Not dr.IsDBNull(dr.GetOrdinal("HabitatType")) Then _HabitatType = dr.GetString(dr.GetOrdinal("HabitatType"))

            If Not dr.IsDBNull(dr.GetOrdinal("Landform")) Then _Landform = dr.GetInt16(dr.GetOrdinal("Landform"))

            If Not dr.IsDBNull(dr.GetOrdinal("SoilCode")) Then _SoilCode = dr.GetInt16(dr.GetOrdinal("SoilCode"))

            If Not dr.IsDBNull(dr.GetOrdinal("UTMNorthingCoordinate")) Then _UTMNorthingCoordinate = dr.GetInt32(dr.GetOrdinal("UTMNorthingCoordinate"))

            If Not dr.IsDBNull(dr.GetOrdinal("UTMEastingCoordinate")) Then _UTMEastingCoordinate = dr.GetInt32(dr.GetOrdinal("UTMEastingCoordinate"))

            If Not dr.IsDBNull(dr.GetOrdinal("UTMZone")) Then _UTMZone = dr.GetInt16(dr.GetOrdinal("UTMZone"))

            If Not dr.IsDBNull(dr.GetOrdinal("PerAcreExpansion")) Then _PerAcreExpansion = dr.GetInt16(dr.GetOrdinal("PerAcreExpansion"))

            ' <summary>
            ' Creation and Update critical dates
            ' </summary>
            ' <remarks></remarks>
            If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))

            ' Like the created date, this keeps the construction day when the Updated column is
            ' NULL.
            If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))

            ' <summary>
            ' Update user information
            ' </summary>
            ' <remarks></remarks>
            If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))

            ' All scalar columns must be read before this call, because LoadPeriods advances the
            ' reader past this plot's first row. Its flag becomes Fetch's result.
            Dim endOfCurrentPlot As Boolean = LoadPeriods(dr)

            ' <summary>
            ' Plot Trees
            ' </summary>
            ' <remarks></remarks>
            _PlotTrees = Inventory.PlotTrees.GetPlotTrees(_Controller, _PlotKey, cn)

            ' <summary>
            ' Plot regen info
            ' </summary>
            ' <remarks></remarks>
            _PlotRegen = PlotRegenList.GetPlotRegenList(_Controller, _PlotID)

            '   set logical properties
            _isDirty = False
            ' These flags are cleared only after the periods and child lists have loaded, so an
            ' exception earlier leaves IsNew True.
            _isNew = False

            ' This passes LoadPeriods' flag to Load unchanged.
            Return endOfCurrentPlot

        End Function

        Private Function LoadPeriods(ByVal dr As OleDbDataReader) As Boolean

            ' Stays False when the loop ends because dr.Read returned False.
            Dim endOfCurrentPlot As Boolean = False

            Dim periodyear As Integer

            ' Do…Loop While runs the body once on the current row before any Read, so the row the
            ' caller positioned is consumed first.
            Do

                ' The first row always matches, since Fetch took _PlotID from it. Rows of one plot
                ' must be contiguous, because the first row of another plot ends the walk.
                If PlotID.Equals(dr.GetGuid(dr.GetOrdinal("PlotID"))) Then

                    Dim periodFound As Boolean = False

                    ' <summary>
                    ' Find the period year matching the current row's period
                    ' </summary>
                    ' <remarks></remarks>
                    For Each tmpperiod As ProjectManagement.ProjectPeriod In _Controller.MeasurementPeriods

                        ' The row's ProjectPeriodID must match one of the controller's
                        ' MeasurementPeriods. When nothing matches, the row is skipped.
                        If tmpperiod.PeriodID.Equals(dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))) Then

                            ' <summary>
                            ' Set local data fields for current period
                            ' </summary>
                            ' <remarks></remarks>
                            periodyear = tmpperiod.PeriodYear
                            ' Once a match is found the year is kept, and the search stops at the
                            ' first period whose ID matches. An unmatched row reaches Continue Do,
                            ' which jumps to Loop While dr.Read, so the row is read past without
                            ' being stored.
                            periodFound = True

                            Exit For

                        End If

                    Next

                    ' <summary>
                    ' Create new period object 
                    ' </summary>
                    ' <remarks></remarks>
                    If Not periodFound Then Continue Do

                    ' The new dictionary goes into the map before it is filled.
                    ' SortedDictionary.Add throws ArgumentException if two rows of this plot
                    ' resolve to the same period year.
                    Dim tmpmeasurements As New Dictionary(Of String, String)

                    ' <summary>
                    ' Add the dataset to the period
                    ' </summary>
                    ' <remarks></remarks>
                    _PlotMeasurements.Add(periodyear, tmpmeasurements)

                    ' <summary>
                    ' Load all period data for the current period
                    ' </summary>
                    ' <remarks></remarks>
                    LoadPeriodMeasurements(dr, tmpmeasurements)

                Else

                    ' <summary>
                    ' We are at the end of rows for the current plot in the reader
                    ' </summary>
                    ' <remarks></remarks>
                    endOfCurrentPlot = True

                    ' Exits without calling Read, so the other plot's row stays current for the
                    ' caller.
                    Exit Do

                End If

            Loop While dr.Read

            ' Any controller period without a matching row gets a default entry. For example, with
            ' three periods where rows matched two, the third year gets a dictionary with the same
            ' column names, all "-1". GetName and FieldCount read the reader's schema, so this
            ' works even after the reader is exhausted.
            For Each tmpPeriod As ProjectManagement.ProjectPeriod In _Controller.MeasurementPeriods
                If Not _PlotMeasurements.ContainsKey(tmpPeriod.PeriodYear) Then
                    Dim tmpDictionary As New Dictionary(Of String, String)
                    ' Default field names are taken from column ordinal 30 onward, the same range
                    ' that LoadPeriodMeasurements reads for real rows.
                    For index = 30 To dr.FieldCount - 1
                        ' "-1" matches the NULL placeholder used by LoadPeriodMeasurements, so
                        ' callers cannot tell a NULL value from a period that had no row.
                        tmpDictionary.Add(dr.GetName(index), "-1")
                    Next
                    _PlotMeasurements.Add(tmpPeriod.PeriodYear, tmpDictionary)
                End If
            Next

            ' True only when the loop stopped on another plot's row.
            Return endOfCurrentPlot

        End Function

        ''' <summary>
        ''' Reads the current row from ordinal 30 to the last column; lower ordinals are the plot
        ''' columns read by Fetch. Two columns with the same name would make measurements.Add throw
        ''' ArgumentException.
        ''' </summary>
        Private Sub LoadPeriodMeasurements(ByVal dr As OleDbDataReader, ByVal measurements As Dictionary(Of String, String))

            Dim tmpName As String = String.Empty
            Dim tmpValue As String = String.Empty

            For index = 30 To dr.FieldCount - 1

                tmpName = dr.GetName(index)

                ' HasRows reports whether the reader returned any rows at all, not whether the
                ' current row holds data.
                If dr.HasRows Then

                    If Not dr.IsDBNull(index) Then

                        ' Values that IsDate accepts are turned to text, parsed back, and shown as
                        ' a short date in the current culture, dropping any time part.
                        If IsDate(dr.GetValue(index)) Then

                            tmpValue = DateTime.Parse(dr.GetValue(index).ToString).ToShortDateString

                        Else

                            ' Other values use their own ToString; for example an Int16 of 12
                            ' becomes "12".
                            tmpValue = dr.GetValue(index).ToString

                        End If

                    Else

                        '   Determine the proper value to present when the database has NULL
                        tmpValue = "-1"

                    End If

                Else

                    '   Determine the proper value to present when the database file has not
                    '   yet been loaded with any measurement value overwriting the default field
                    '   values
                    tmpValue = "-1"

                End If

                '   Load constructed items into collection
                measurements.Add(tmpName, tmpValue)

            Next

        End Sub

#End Region

    End Class

End Namespace
