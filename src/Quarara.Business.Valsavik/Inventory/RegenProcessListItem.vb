Imports System.ComponentModel
Imports Quarara.Business.Validation.Valsavik
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Valsavik.Containers

Namespace Inventory
    ''' <summary>
    ''' RegenProcessListItem is a FastLoad object containing all regeneration elements
    ''' needed to populate Process Regeneration list
    ''' </summary>
    Public Class RegenProcessListItem
        Implements IProcessListItem, IRegen, INotifyPropertyChanged
#Region "Constructor And Initial Data Load"
        Friend Sub New(controller As LibraryController, includeErrorChecking As Boolean)
            _Controller = controller
            UseErrorChecking = includeErrorChecking
            ' The controller must be assigned first, because ErrorCheckRules gets its validation
            ' service from it.
            If UseErrorChecking Then AddErrorChecks()
        End Sub

        Friend Function Load(dr As OleDb.OleDbDataReader) As Boolean
            Dim retVal As Boolean
            retVal = Fetch(dr)
            ' Rules are checked only after Fetch, so they see the loaded values rather than the
            ' field defaults.
            If UseErrorChecking Then ErrorCheckRules.CheckRules()
            Return retVal
        End Function
#End Region
#Region "Private Properties And Methods"
        Private UseErrorChecking As Boolean
        Private _Controller As LibraryController = Nothing
        Private _ErrorChecks As IErrorCheckRules
        Private Sub AddErrorChecks()
            _Controller.ValidationService.AddErrorChecks(ErrorCheckRules)
        End Sub
        Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
            Get
                ' Rules are created on first use and then reused, so AddErrorChecks and CheckRules
                ' work on the same rule set.
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property

        ''' <summary>
        ''' the following private variables are the variables to contain
        ''' values for the public counterpart values; these become values
        ''' in logging
        ''' </summary>
        Private _SpeciesCode As Short = 0
        Private _SpeciesName As String = "N/A"
        Private _isDeleted As Boolean = False
        Private _isDirty As Boolean = False
        Private _isNew As Boolean = True
        Private _PlotNumber As Integer = 0
        Private _recordType As InventoryItemType = InventoryItemType.Regen


        ''' <summary>
        ''' the following private variables are the variables to contain
        ''' the core values for the public counterpart; those properties 
        ''' that only have get blocks.
        ''' </summary>
        Private _CreatedDate As DateTime = Today
        Private _UpdDate As DateTime = Today
        Private _UpdUser As String = "N/A"
        Private _PeriodYear As Integer = 0
        Private _RegenID As Guid = Guid.Empty
        Private _PeriodID As Guid = Guid.Empty
        Private _PlotID As Guid = Guid.Empty

        Private _errorCheckedRecordType As ErrorCheckedRecordType =
            ErrorCheckedRecordType.Regen
        ''' <summary>
        ''' this method completes the load of a RegenProcessListItem from
        ''' the FastLoad query result
        ''' </summary>
        ''' <param name="dr">Data to be read in from DB</param>
        ''' <returns>Boolean to indicate success of load</returns>
        Private Function Fetch(dr As OleDb.OleDbDataReader) As Boolean
            Dim success As Boolean = False
            ' GetOrdinal throws if a named column is missing from the result set, so every column
            ' read here must be selected even when its value is null. A null column leaves the
            ' field default in place.
            If Not dr.IsDBNull(dr.GetOrdinal("MeasurementID")) Then
                _RegenID = dr.GetGuid(dr.GetOrdinal("MeasurementID"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then
                _PlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("ProjectPeriodID")) Then
                _PeriodID = dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then
                _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("SpeciesCode")) Then
                ' GetInt16 does not convert types, so SpeciesCode must come back as a 16-bit
                ' integer or the read throws.
                _SpeciesCode = dr.GetInt16(dr.GetOrdinal("SpeciesCode"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("SpeciesName")) Then
                _SpeciesName = dr.GetString(dr.GetOrdinal("SpeciesName"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then
                _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then
                _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then
                _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))
            End If
            ' This runs after the period ID is read, so the lookup uses the loaded value. If
            ' ProjectPeriodID was null, it is called with Guid.Empty.
            _PeriodYear = Period.GetPeriod(_Controller, _PeriodID).PeriodYear

            LoadLogElements(dr)
            LoadCalcElements(dr)
            ' Fetch clears the defaults of dirty and new, so every loaded item reports itself as
            ' clean and existing.
            _isDirty = False
            _isNew = False
            success = True
            Return success
        End Function

        ''' <summary>
        ''' sets the log elements dictionary values
        ''' </summary>
        ''' <param name="dr">The OLEDB data reader provided from the Load() method</param>
        Private Sub LoadLogElements(dr As OleDb.OleDbDataReader)

            'these are the variables that form the LogElements dictionary
            Dim fieldname As String = String.Empty
            Dim value As String = String.Empty

            'capture the logging values from the fastload resultset
            For x As Integer = 4 To dr.FieldCount - 1
                fieldname = dr.GetName(x)

                ' HasRows reports on the whole result set, so for a reader positioned on a row
                ' this branch is always taken.
                If dr.HasRows Then
                    If Not dr.IsDBNull(x) Then
                        ' Values are stored as text, so dates and numbers are formatted with the
                        ' current culture.
                        value = dr.GetValue(x).ToString
                    Else
                        ' A null column is still recorded, as NO_VALUE, so every column has an
                        ' entry.
                        value = NO_VALUE
                    End If
                Else
                    value = NO_VALUE
                End If
                ' Dictionary.Add throws if the query returns two columns with the same name, or if
                ' Load runs twice on one item, because the dictionaries are never cleared.
                _RegenLogElements.Add(fieldname, value)
            Next
        End Sub

        ''' <summary>
        ''' sets fetched calc ProcessListElements dictionary values, which are used for change tracking and logging
        ''' This set represents values that effect calc level change logging.
        ''' </summary>
        ''' <param name="dr">The OLEDB data reader provided from the Load() method</param>
        Private Sub LoadCalcElements(dr As OleDb.OleDbDataReader)

            'these are the variables that form the CalcElements dictionary
            Dim fieldname As String = String.Empty
            Dim value As String = String.Empty

            ' The first four columns of the FastLoad result are taken as calc elements by
            ' position, not by name, so the query must keep its calculation fields in ordinals 0
            ' to 3.
            For x As Integer = 0 To 3
                fieldname = dr.GetName(x)

                If dr.HasRows Then
                    If Not dr.IsDBNull(x) Then
                        value = dr.GetValue(x).ToString
                    Else
                        value = NO_VALUE
                    End If
                Else
                    value = NO_VALUE
                End If
                _RegenCalcElements.Add(fieldname, value)
            Next

        End Sub

#End Region
#Region "RegenProcessListItem Public Properties"
        ''' <summary>
        ''' _RegenLogElements contains a collection of base and calculated ProcessListElements
        ''' along with their values from when they were loaded.
        ''' </summary>
        Dim _RegenLogElements As New Dictionary(Of String, String)

        ''' <summary>
        ''' _RegenCalcElements is the collection of elements that deal with
        ''' the data needed for calculations on a regen record
        ''' </summary>
        Dim _RegenCalcElements As New Dictionary(Of String, String)


        Public Event DataChanged As IInventoryItem.DataChangedEventHandler Implements IInventoryItem.DataChanged
        Public Shadows Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Public Property SpeciesCode As Short Implements IRegen.SpeciesCode
            Get
                Return _SpeciesCode
            End Get
            Set(value As Short)
                ' Loaded items are read-only, so a write fails loudly instead of changing the
                ' logged values.
                Throw New NotImplementedException("SpeciesCode property setter not implemented.")
            End Set
        End Property

        Public Property SpeciesName As String Implements IRegen.SpeciesName
            Get
                Return _SpeciesName
            End Get
            Set(value As String)
            End Set
        End Property

        Public ReadOnly Property IsDeleted As Boolean Implements IInventoryItem.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean Implements IInventoryItem.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean Implements IInventoryItem.IsNew
            Get
                Return _isNew
            End Get
        End Property

        Public ReadOnly Property ItemKey As String Implements IInventoryItem.ItemKey
            Get
                ' Items whose MeasurementID was null share the same key.
                Return RegenKey.ToString
            End Get
        End Property

        Public Property PlotNumber As Integer Implements IInventoryItem.PlotNumber
            Get
                Return _PlotNumber
            End Get
            Set(value As Integer)
                Throw New NotImplementedException("PlotNumber property setter not implemented.")
            End Set
        End Property

        Public ReadOnly Property RecordType As InventoryItemType Implements IInventoryItem.RecordType
            Get
                Return _recordType
            End Get
        End Property

        Public ReadOnly Property CreatedDate As Date Implements IRegen.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Public ReadOnly Property UpdatedDate As Date Implements IRegen.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser As String Implements IRegen.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        ''' <summary>
        ''' this is the Regen's Period Year
        ''' </summary>
        Public ReadOnly Property PeriodYear As Integer Implements IRegen.PeriodYear
            Get
                Return _PeriodYear
            End Get
        End Property

        Public ReadOnly Property RegenKey As Guid Implements IRegen.RegenKey, IErrorCheckedObject.RecordID
            Get
                Return _RegenID
            End Get
        End Property

        Public Property RegenPeriodID As Guid Implements IRegen.RegenPeriodID
            Get
                Return _PeriodID
            End Get
            Set(value As Guid)
                Throw New NotImplementedException("RegenPeriodID property setter not implemented.")
            End Set
        End Property

        Public Property RegenPlotID As Guid Implements IRegen.RegenPlotID
            Get
                Return _PlotID
            End Get
            Set(value As Guid)
                Throw New NotImplementedException("RegenPlotID property setter not implemented.")
            End Set
        End Property

        ''' <summary>
        ''' This is private, so the error-check record type is reachable only through the interface
        ''' and does not clash with the public RecordType.
        ''' </summary>
        Private ReadOnly Property RecordTypeForErrors As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
            Get
                Return _errorCheckedRecordType
            End Get
        End Property

#Region "Functions needed for Log Processing and Error Checking"

        ''' <summary>
        ''' returns a collection of name/value pairs representing the
        ''' raw values for the base ProcessListElements of this object
        ''' </summary>
        Public ReadOnly Property LogElements As Dictionary(Of String, String) Implements IInventoryItem.LogElements
            Get
                ' This returns the live dictionary, so changes made by callers change this item's
                ' log values.
                Return _RegenLogElements
            End Get
        End Property

        ''' <summary>
        ''' returns a collection of name/value pairs representing the
        ''' raw values for the calculated ProcessListElements of this object
        ''' </summary>
        Public ReadOnly Property CalcElements As Dictionary(Of String, String) Implements IRegen.CalcElements
            Get
                Return _RegenCalcElements
            End Get
        End Property

        Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IRegen.BrokenErrorChecks, IErrorCheckedObject.BrokenErrorChecks
            Get
                Return ErrorCheckRules.GetBrokenErrorCheckRules()
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean Implements IErrorCheckedObject.IsValid
            Get
                Return BrokenErrorChecks.Count = 0
            End Get
        End Property
#End Region
#End Region
#Region "RegenProcessListItem Public Methods"

        Public Sub ChangeElement(fieldname As String, value As String) Implements IInventoryItem.ChangeElement
            Throw New NotImplementedException("ChangeElement method not implemented.")
        End Sub

        Public Sub ChangeCalcElement(fieldname As String, value As String) Implements IRegen.ChangeCalcElement
            Throw New NotImplementedException("ChangeCalcElement method not implemented.")
        End Sub

        Public Sub Remove() Implements IInventoryItem.Remove
            Throw New NotImplementedException("Remove method not implemented.")
        End Sub

        Public Sub Save() Implements IInventoryItem.Save
            Throw New NotImplementedException("Save method not implemented.")
        End Sub
        ''' <summary>
        ''' sets the shared library controller
        ''' </summary>
        ''' <param name="controller">ILibraryController</param>
        Public Sub SetController(controller As ILibraryController) Implements IRegen.SetController
            ' DirectCast throws if the controller is not a LibraryController. Nothing is accepted
            ' and stored as is.
            _Controller = DirectCast(controller, LibraryController)
        End Sub

#End Region
    End Class
End Namespace
