' Turns one row of an OleDb data reader into a regeneration measurement item that is read-only
' once loaded, and optionally runs validation rules over it. The constructor stores the controller
' and, when error checking is on, registers checks with the controller's validation service. Load
' calls Fetch, which copies the key columns, looks up the period year through the controller, and
' splits every column into two string dictionaries: calculation elements from the first four
' columns and log elements from the rest. After Fetch, Load runs the rules against those
' dictionaries. Every setter and every mutating method throws NotImplementedException.
Option Strict On
Option Explicit On

Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

Namespace Inventory

    Partial Public Class RegenProcessListItem

        Implements Core.IProcessListItem
        Implements Inventory.IRegen

#Region " Factory "

        ''' <summary>
        ''' The controller must be stored before AddErrorChecks runs, because ErrorCheckRules reads
        ''' _Controller to create the rule set.
        ''' </summary>
        Friend Sub New(ByVal controller As LibraryController, ByVal includeErrorChecking As Boolean)
            _Controller = controller
            Me.UseErrorChecking = includeErrorChecking
            If Me.UseErrorChecking Then
                Me.AddErrorChecks()
            End If
        End Sub

#End Region

#Region " DataReader "

        ''' <summary>
        ''' The rules are checked after Fetch so that they see the filled element dictionaries. The
        ''' caller must already have positioned the reader on a row.
        ''' </summary>
        Friend Function Load(ByVal dr As OleDb.OleDbDataReader) As Boolean
            Dim result As Boolean = Fetch(dr)
            If UseErrorChecking Then Me.ErrorCheckRules.CheckRules()
            Return result
        End Function

#End Region

#Region " Validation "

        Private Sub AddErrorChecks()
            _Controller.ValidationService.AddErrorChecks(ErrorCheckRules)
        End Sub

        ''' <summary>
        ''' The rule set is created lazily, once per item. AddErrorChecks, Load and
        ''' BrokenErrorChecks then all share that single instance.
        ''' </summary>
        Private ReadOnly Property ErrorCheckRules() As Validation.Core.IErrorCheckRules
            Get
                If _ErrorChecks Is Nothing Then
                    _ErrorChecks = _Controller.ValidationService.NewErrorCheckRules(Me)
                End If
                Return _ErrorChecks
            End Get
        End Property

#End Region

#Region " Data Access "

        Private Function Fetch(ByVal dr As OleDb.OleDbDataReader) As Boolean

            Dim result As Boolean = False

            'Load regen fields
            If Not dr.IsDBNull(dr.GetOrdinal("MeasurementID")) Then _RegenID = dr.GetGuid(dr.GetOrdinal("MeasurementID"))
            ' When a column is DBNull, its field keeps whatever value it already held. For
            ' example, a null Created leaves _CreatedDate at Date.Today.
            If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _PlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
            If Not dr.IsDBNull(dr.GetOrdinal("ProjectPeriodID")) Then _PeriodID = dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
            If Not dr.IsDBNull(dr.GetOrdinal("Created")) Then _CreatedDate = dr.GetDateTime(dr.GetOrdinal("Created"))
            If Not dr.IsDBNull(dr.GetOrdinal("Updated")) Then _UpdDate = dr.GetDateTime(dr.GetOrdinal("Updated"))
            If Not dr.IsDBNull(dr.GetOrdinal("UpdUser")) Then _UpdUser = dr.GetString(dr.GetOrdinal("UpdUser"))

            ' This lookup uses _PeriodID even when ProjectPeriodID was null, in which case
            ' _PeriodID still holds its prior value. It also requires a controller to be set.
            _PeriodYear = Valsavik.ProjectManagement.Period.GetPeriod(_Controller, _PeriodID).PeriodYear

            ' Both loaders read the same current row. Column positions decide which dictionary a
            ' value lands in.
            LoadLogElements(dr)
            LoadCalcElements(dr)

            ' Loading from the database counts as a clean state, so the field assignments above do
            ' not leave the item marked dirty.
            _isDirty = False
            _isNew = False  'We are coming from the database, which cannot be a new object.

            Return result

        End Function

#Region " LogElements "

        Private Sub LoadLogElements(ByVal dr As OleDb.OleDbDataReader)
            Dim fieldname As String = String.Empty
            Dim value As String = String.Empty

            ' The loop starts at index 4 because indices 0 to 3 belong to LoadCalcElements. For a
            ' 10-column reader, columns 4 to 9 become six log elements.
            For i As Integer = 4 To dr.FieldCount - 1
                fieldname = dr.GetName(i)
                ' A null column, or a reader with no rows, is stored as NO_VALUE. This way every
                ' column still gets a key.
                If dr.HasRows Then
                    If Not dr.IsDBNull(i) Then
                        ' ToString formats dates and numbers with the current culture, so the
                        ' stored strings can differ between machines.
                        value = dr.GetValue(i).ToString
                    Else
                        value = NO_VALUE
                    End If
                Else
                    value = NO_VALUE
                End If
                ' Dictionary.Add throws ArgumentException on a duplicate key. Two columns with the
                ' same name, or a second Load on the same item, would therefore throw, because the
                ' dictionaries are never cleared here.
                _RegenLogElements.Add(fieldname, value)
            Next
        End Sub

#End Region

#Region " CalcElements "

        Private Sub LoadCalcElements(ByVal dr As OleDb.OleDbDataReader)
            Dim fieldname As String = String.Empty
            Dim value As String = String.Empty

            ' The first four columns of the reader are always treated as calculation elements,
            ' whatever they are named.
            For i As Integer = 0 To 3
                fieldname = dr.GetName(i)
                If dr.HasRows Then
                    If Not dr.IsDBNull(i) Then
                        value = dr.GetValue(i).ToString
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

#End Region

#Region " Implements Core.IProcessListItem "

        Public Event DataChanged(ByVal item As Core.IInventoryItem) Implements Core.IInventoryItem.DataChanged
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Public ReadOnly Property IsDeleted() As Boolean Implements Core.IInventoryItem.IsDeleted
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsDirty() As Boolean Implements Core.IInventoryItem.IsDirty
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew() As Boolean Implements Core.IInventoryItem.IsNew
            Get
                Return _isNew
            End Get
        End Property

        ''' <summary>
        ''' The key is the text form of the measurement Guid, so it stays unique as long as
        ''' MeasurementID is.
        ''' </summary>
        Public ReadOnly Property ItemKey() As String Implements Core.IInventoryItem.ItemKey
            Get
                Return Me.RegenKey.ToString
            End Get
        End Property

        Public Property PlotNumber() As Integer Implements Core.IInventoryItem.PlotNumber
            Get
                Return _PlotNumber
            End Get
            Set(ByVal value As Integer)
                ' Plot data can be read here but not changed. Assigning this property always
                ' throws.
                Throw New NotImplementedException("PlotNumber property setter not implemented.")
            End Set
        End Property

        Public ReadOnly Property RecordType() As Core.InventoryItemType Implements Core.IInventoryItem.RecordType
            Get
                Return _recordType
            End Get
        End Property

#End Region

#Region " IRegen "

#Region "Private Properties"

        ''' <summary>
        ''' Both dates default to today, which is what remains when the Created or Updated column is
        ''' null.
        ''' </summary>
        Private _CreatedDate As DateTime = Date.Today
        Private _UpdDate As DateTime = Date.Today

#End Region

        Public ReadOnly Property CreatedDate() As Date Implements Inventory.IRegen.CreatedDate
            Get
                Return _CreatedDate
            End Get
        End Property

        Public ReadOnly Property UpdatedDate() As Date Implements Inventory.IRegen.UpdatedDate
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser() As String Implements Inventory.IRegen.LastUpdateUser
            Get
                Return _UpdUser
            End Get
        End Property

        Public ReadOnly Property PeriodYear() As Integer Implements Inventory.IRegen.PeriodYear
            Get
                Return _PeriodYear
            End Get
        End Property

#Region " IRegen FK "

        Public ReadOnly Property RegenKey() As Guid Implements Inventory.IRegen.RegenKey
            Get
                Return _RegenID
            End Get
        End Property

        Public Property RegenPeriodID() As Guid Implements Inventory.IRegen.RegenPeriodID
            Get
                Return _PeriodID
            End Get
            Set(ByVal value As Guid)
                Throw New NotImplementedException("RegenPeriodID property setter not implemented.")
            End Set
        End Property

        Public Property RegenPlotID() As Guid Implements Inventory.IRegen.RegenPlotID
            Get
                Return _PlotID
            End Get
            Set(ByVal value As Guid)
                Throw New NotImplementedException("RegenPlotID property setter not implemented.")
            End Set
        End Property

#End Region

#End Region

#Region " Error Checking "

        ''' <summary>
        ''' This placeholder text stands in for missing values, so validation rules can tell a
        ''' missing value apart from an empty string.
        ''' </summary>
        Private Const NO_VALUE As String = "No Value <NULL>"

        Private _errorCheckedRecordType As Validation.Valsavik.ErrorCheckedRecordType = Validation.Valsavik.ErrorCheckedRecordType.Regen
        ''' <summary>
        ''' The property is private and renamed because IInventoryItem also declares a RecordType.
        ''' This member answers only through the IErrorCheckedObject interface.
        ''' </summary>
        Private ReadOnly Property RecordType1() As Validation.Valsavik.ErrorCheckedRecordType Implements Validation.Valsavik.IErrorCheckedObject.RecordType
            Get
                Return _errorCheckedRecordType
            End Get
        End Property

        ''' <summary>
        ''' The same dictionary instance is returned, so any caller that edits it changes what the
        ''' validation rules see.
        ''' </summary>
        Public ReadOnly Property LogElements() As System.Collections.Generic.Dictionary(Of String, String) Implements Validation.Valsavik.IErrorCheckedObject.LogElements
            Get
                Return _RegenLogElements
            End Get
        End Property

        Public ReadOnly Property CalcElements() As Dictionary(Of String, String) Implements Validation.Valsavik.IErrorCheckedObject.CalcElements
            Get
                Return _RegenCalcElements
            End Get
        End Property

        Public ReadOnly Property BrokenErrorChecks() As Validation.Core.IBrokenErrorCheckRulesCollection Implements Validation.Valsavik.IErrorCheckedObject.BrokenErrorChecks
            Get
                ' Reading this property creates the rule set if none exists, even when error
                ' checking was turned off in the constructor.
                Return ErrorCheckRules.GetBrokenErrorCheckRules
            End Get
        End Property

        ''' <summary>
        ''' Element values can only be set by Load. Changing them through this method always throws.
        ''' </summary>
        Public Sub ChangeElement(ByVal fieldname As String, ByVal value As String)
            Throw New NotImplementedException("ChangeElement method not implemented.")
        End Sub

        Public Sub ChangeCalcElement(ByVal fieldname As String, ByVal value As String)
            Throw New NotImplementedException("ChangeCalcElement method not implemented.")
        End Sub
#End Region

#Region " IProcessListItem "

        ''' <summary>
        ''' Removing an item is not supported and always throws.
        ''' </summary>
        Public Sub Remove()
            Throw New NotImplementedException("Remove method not implemented.")
        End Sub

        ''' <summary>
        ''' Saving is not supported either and always throws.
        ''' </summary>
        Public Sub Save()
            Throw New NotImplementedException("Save method not implemented.")
        End Sub

        Public Sub SetController(controller As ILibraryController) Implements IProcessListItem.SetController
            ' CType throws InvalidCastException unless the controller is a LibraryController. A
            ' rule set created earlier keeps the controller it was built with.
            _Controller = CType(controller, LibraryController)
        End Sub

#End Region

    End Class

End Namespace
