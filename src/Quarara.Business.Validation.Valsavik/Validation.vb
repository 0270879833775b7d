' Represents one validation rule that can be loaded from an OleDb data reader, edited through
' change-notifying properties, saved, deleted and written out as an XML "Rule" element. Every
' public property setter goes through OnPropertyChanged, which sets the dirty flag. Insert uses
' that flag to decide whether to write at all, while Update always writes. The data-reader
' constructor fills the fields, loads the child condition collection, clears the new flag and
' snapshots all values, so that Reset can later restore them. Saving and deleting also save the
' child condition collection on the same connection.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Xml

Public Class Validation
    Implements INotifyPropertyChanged, ICFIValidation

#Region "Private Fields"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Fetch never reads a category column, so loaded rules keep Plot unless a caller sets
    ''' Category.
    ''' </summary>
    Private _Category As SubjectType = SubjectType.Plot
    ''' <summary>
    ''' Every instance starts with a fresh identifier. The data-reader constructor overwrites it
    ''' with the stored ID when that column is not null.
    ''' </summary>
    Private _ValidationID As Guid = Guid.NewGuid
    Private _ProjectID As Guid = Guid.Empty
    Private _TypeID As Core.ValidationType
    Private _ParentRuleID As Guid = Guid.Empty
    Private _ColumnID As Guid = Guid.Empty
    Private _ColumnName As String = String.Empty
    ''' <summary>
    ''' Assigning Nothing to an Integer gives 0, so a rule without a table starts with TableID 0.
    ''' </summary>
    Private _TableID As Integer = Nothing
    Private _ApplicablePeriods As String = String.Empty
    Private _Enabled As Boolean = True
    Private _Negate As Boolean = False
    Private _CheckValue As String = String.Empty
    Private _ValidationNumber As String = String.Empty
    Private _ValidationSequenceNumber As Integer
    Private _TableName As String
    Private _ValidationDescription As String = String.Empty
    Private _CustomValidationMessage As String = String.Empty

    ' Tracking Properties
    Private _isDeleted As Boolean = False
    ''' <summary>
    ''' Set to True by every change made through a public property setter. Cleared only by Insert,
    ''' Update, Reset or the IsDirty setter.
    ''' </summary>
    Private _isDirty As Boolean = False
    ''' <summary>
    ''' Stays True until the data-reader constructor or a successful Insert clears it. DeleteSelf
    ''' does nothing while this is True.
    ''' </summary>
    Private _isNew As Boolean = True
    ''' <summary>
    ''' Assigned only by the data-reader constructor and by Reset. Rules built from a project ID
    ''' keep Nothing here.
    ''' </summary>
    Private _DbConnection As OleDbConnection = Nothing
    ''' <summary>
    ''' The project-only constructor leaves this Nothing. The project-and-parent constructor gives
    ''' it an empty collection. The data-reader constructor loads the stored children.
    ''' </summary>
    Private _ConditionCollection As ICFIValidationCollection = Nothing

    'Originals
    Private ID_orig As Guid = Me.ValidationID
    ''' <summary>
    ''' Field initializers run in declaration order, so these snapshots read the backing fields
    ''' already initialised above, including the freshly generated ValidationID. The data-reader
    ''' constructor replaces them after Fetch by calling SetOriginals.
    ''' </summary>
    Private ProjectID_orig As Guid = Me.ProjectID
    Private TypeID_orig As Core.ValidationType = Me.TypeID
    Private ParentRuleID_orig As Guid = Me.ParentRuleID
    Private ColumnID_orig As Guid = Me.ColumnID
    Private ColumnName_orig As String = Me.ColumnName
    Private TableID_orig As Integer = Me.TableID
    Private ApplicablePeriods_orig As String = Me.ApplicablePeriods
    Private Enabled_orig As Boolean = Me.Enabled
    Private Negate_orig As Boolean = Me.Negate
    Private CheckValue_orig As String = Me.CheckValue
    Private ValidationNumber_orig As String = Me.ValidationNumber
    Private ValidationSequenceNumber_orig As Integer = Me.ValidationSequenceNumber
    Private ValidationDescription_orig As String = Me.ValidationDescription
    Private CustomValidationMessage_orig As String = Me.CustomValidationMessage
    Private ConditionCollection_orig As ICFIValidationCollection = Me.ConditionCollection
    Private DbConnection_orig As OleDb.OleDbConnection = Me.DbConnection
    Private isDeleted_orig As Boolean = Me.IsDeleted
    Private isDirty_orig As Boolean = Me.IsDirty
    Private isNew_orig As Boolean = Me.IsNew
#End Region

#Region "Public Properties"
    Public Property Category As SubjectType Implements ICFIValidation.Category
        Get
            Return _Category
        End Get
        Set(ByVal value As SubjectType)
            ' The pattern used by every setter below is to compare, assign only on a real change,
            ' then notify. Assigning an equal value therefore neither raises PropertyChanged nor
            ' marks the rule dirty.
            If Not Me._Category.Equals(value) Then
                Me._Category = value
                Me.OnPropertyChanged("Category")
            End If
        End Set
    End Property

    Public Property ValidationID() As Guid Implements ICFIValidation.ValidationID
        Get
            Return _ValidationID
        End Get
        Set(ByVal Value As Guid)
            If Not Me._ValidationID.Equals(Value) Then
                Me._ValidationID = Value
                Me.OnPropertyChanged("ValidationID")
            End If
        End Set
    End Property
    Public Property ProjectID() As Guid Implements ICFIValidation.ProjectID
        Get
            Return _ProjectID
        End Get
        Set(ByVal Value As Guid)
            If Not Me._ProjectID.Equals(Value) Then
                Me._ProjectID = Value
                Me.OnPropertyChanged("ProjectID")
            End If
        End Set
    End Property
    Public Property TypeID() As Core.ValidationType Implements ICFIValidation.TypeID
        Get
            Return _TypeID
        End Get
        Set(ByVal Value As Core.ValidationType)
            If Not Me.TypeID.Equals(Value) Then
                Me._TypeID = Value
                Me.OnPropertyChanged("TypeID")
            End If
        End Set
    End Property
    Public Property ParentRuleID() As Guid Implements ICFIValidation.ParentRuleID
        Get
            Return _ParentRuleID
        End Get
        Set(ByVal Value As Guid)
            If Not Me.ParentRuleID.Equals(Value) Then
                Me._ParentRuleID = Value
                Me.OnPropertyChanged("ParentRuleID")
            End If
        End Set
    End Property
    Public Property ColumnID() As Guid Implements ICFIValidation.ColumnID
        Get
            Return _ColumnID
        End Get
        Set(ByVal Value As Guid)
            If Not Me.ColumnID.Equals(Value) Then
                Me._ColumnID = Value
                Me.OnPropertyChanged("ColumnID")
            End If
        End Set
    End Property
    Public Property ColumnName() As String Implements ICFIValidation.ColumnName
        Get
            Return _ColumnName
        End Get
        Set(ByVal Value As String)
            ' String.Equals(String) compares ordinally and is case-sensitive, so changing "abc" to
            ' "ABC" counts as a change and marks the rule dirty.
            If Not Me.ColumnName.Equals(Value) Then
                Me._ColumnName = Value
                Me.OnPropertyChanged("ColumnName")
            End If
        End Set
    End Property
    Public Property TableID() As Integer Implements ICFIValidation.TableID
        Get
            Return _TableID
        End Get
        Set(ByVal Value As Integer)
            If Not Me.TableID.Equals(Value) Then
                Me._TableID = Value
                Me.OnPropertyChanged("TableID")
            End If
        End Set
    End Property
    Public Property ApplicablePeriods() As String Implements ICFIValidation.ApplicablePeriods
        Get
            Return _ApplicablePeriods
        End Get
        Set(ByVal Value As String)
            If Not Me.ApplicablePeriods.Equals(Value) Then
                Me._ApplicablePeriods = Value
                Me.OnPropertyChanged("ApplicablePeriods")
            End If
        End Set
    End Property

    Public Property Enabled() As Boolean Implements ICFIValidation.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            If Not Me.Enabled.Equals(Value) Then
                Me._Enabled = Value
                Me.OnPropertyChanged("Enabled")
            End If
        End Set
    End Property
    Public Property Negate() As Boolean Implements ICFIValidation.Negate
        Get
            Return _Negate
        End Get
        Set(ByVal Value As Boolean)
            If Not Me.Negate.Equals(Value) Then
                Me._Negate = Value
                Me.OnPropertyChanged("Negate")
            End If
        End Set
    End Property
    Public Property CheckValue() As String Implements ICFIValidation.CheckValue
        Get
            Return _CheckValue
        End Get
        Set(ByVal Value As String)
            If Not Me.CheckValue.Equals(Value) Then
                Me._CheckValue = Value
                Me.OnPropertyChanged("CheckValue")
            End If
        End Set
    End Property
    Public Property ValidationNumber() As String Implements ICFIValidation.ValidationNumber
        Get
            Return _ValidationNumber
        End Get
        Set(ByVal Value As String)
            If Not Me.ValidationNumber.Equals(Value) Then
                Me._ValidationNumber = Value
                Me.OnPropertyChanged("ValidationNumber")
            End If
        End Set
    End Property
    Public Property ValidationSequenceNumber() As Integer Implements ICFIValidation.ValidationSequenceNumber
        Get
            Return _ValidationSequenceNumber
        End Get
        Set(ByVal Value As Integer)
            If Not Me.ValidationSequenceNumber.Equals(Value) Then
                Me._ValidationSequenceNumber = Value
                Me.OnPropertyChanged("ValidationSequenceNumber")
            End If
        End Set
    End Property
    Public ReadOnly Property TableName() As String
        Get
            Return _TableName
        End Get
    End Property
    Public Property ValidationDescription() As String Implements ICFIValidation.ValidationDescription
        Get
            Return _ValidationDescription
        End Get
        Set(ByVal Value As String)
            If Not Me.ValidationDescription.Equals(Value) Then
                Me._ValidationDescription = Value
                Me.OnPropertyChanged("ValidationDescription")
            End If
        End Set
    End Property
    Public Property CustomValidationMessage() As String Implements ICFIValidation.CustomValidationMessage
        Get
            Return _CustomValidationMessage
        End Get
        Set(ByVal Value As String)
            If Not Me.CustomValidationMessage.Equals(Value) Then
                Me._CustomValidationMessage = Value
                Me.OnPropertyChanged("CustomValidationMessage")
            End If
        End Set
    End Property
#End Region

#Region "Tracking Properties"
    ''' <summary>
    ''' The tracking properties assign directly. They raise no PropertyChanged event and do not
    ''' touch the dirty flag.
    ''' </summary>
    Property IsDeleted() As Boolean Implements ICFIValidation.IsDeleted
        Get
            Return Me._isDeleted
        End Get
        Set(ByVal Value As Boolean)
            Me._isDeleted = Value
        End Set
    End Property
    Property IsDirty() As Boolean Implements ICFIValidation.IsDirty
        Get
            Return Me._isDirty
        End Get
        Set(ByVal Value As Boolean)
            Me._isDirty = Value
        End Set
    End Property
    Property IsNew() As Boolean Implements ICFIValidation.IsNew
        Get
            Return Me._isNew
        End Get
        Set(ByVal Value As Boolean)
            Me._isNew = Value
        End Set
    End Property
    ''' <summary>
    ''' The stored OleDbConnection is exposed through its Common.DbConnection base type, so callers
    ''' outside OleDb code can use it.
    ''' </summary>
    ReadOnly Property DbConnection() As Common.DbConnection Implements ICFIValidation.DbConnection
        Get
            Return Me._DbConnection
        End Get
    End Property
#End Region

#Region "Child References"

    Property ConditionCollection() As ICFIValidationCollection Implements ICFIValidation.ConditionCollection
        Get
            Return _ConditionCollection
        End Get
        Set(ByVal Value As ICFIValidationCollection)
            ' The shared Object.Equals accepts Nothing on either side, so switching between
            ' Nothing and a collection is detected without a null check.
            If Not Object.Equals(Me.ConditionCollection, Value) Then
                Me._ConditionCollection = Value
                Me.OnPropertyChanged("ConditionCollection")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forwards the Core.IValidation member to the ICFIValidationCollection property, so both
    ''' interfaces share one backing field and one change notification.
    ''' </summary>
    Property ConditionCollection1 As Core.IValidationCollection Implements Core.IValidation.ConditionCollection
        Get
            Return Me.ConditionCollection
        End Get
        Set(value As Core.IValidationCollection)
            ' CType throws InvalidCastException if the given collection does not implement
            ' ICFIValidationCollection.
            Me.ConditionCollection = CType(value, ICFIValidationCollection)
        End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Builds a detached "Rule" element. The rule ID goes in an "id" attribute, and the fields
    ''' follow as child elements in a fixed order. Category, ColumnName, TableID, ApplicablePeriods
    ''' and the condition collection are not written.
    ''' </summary>
    Public Function ToXMLNode(doc As XmlDocument, prefix As String, ns As String) As XmlNode Implements ICFIValidation.ToXMLNode
        Dim _d As XmlDocument = Nothing
        ' A caller may pass Nothing, in which case the nodes belong to a new private document. To
        ' place them in another document, the caller must import them first.
        If doc Is Nothing Then
            _d = New XmlDocument()
        Else
            _d = doc
        End If

        Dim _idAttr As XmlAttribute = _d.CreateAttribute(prefix, "id", ns)
        Dim _projectidEl As XmlElement = _d.CreateElement(prefix, "ProjectID", ns)
        Dim _typeidEl As XmlElement = _d.CreateElement(prefix, "TypeID", ns)
        Dim _parentruleidEl As XmlElement = _d.CreateElement(prefix, "ParentRuleID", ns)
        Dim _columnidEl As XmlElement = _d.CreateElement(prefix, "ColumnID", ns)
        Dim _tablenameEl As XmlElement = _d.CreateElement(prefix, "TableName", ns)
        Dim _enabledEl As XmlElement = _d.CreateElement(prefix, "RuleEnabled", ns)
        Dim _negateEl As XmlElement = _d.CreateElement(prefix, "RuleNegated", ns)
        Dim _checkvalueEl As XmlElement = _d.CreateElement(prefix, "CheckValue", ns)
        Dim _validationnumberEl As XmlElement = _d.CreateElement(prefix, "ValidationNumber", ns)
        Dim _validationsequence As XmlElement = _d.CreateElement(prefix, "SequenceNumber", ns)
        Dim _description As XmlElement = _d.CreateElement(prefix, "Description", ns)
        Dim _message As XmlElement = _d.CreateElement(prefix, "Message", ns)

        ' Guids are written in their default hyphenated ToString form.
        _idAttr.Value = Me.ValidationID.ToString
        _projectidEl.InnerText = Me.ProjectID.ToString
        ' An enum's ToString gives the member name when the value is defined, and otherwise the
        ' plain number.
        _typeidEl.InnerText = Me.TypeID.ToString
        _parentruleidEl.InnerText = Me.ParentRuleID.ToString
        _columnidEl.InnerText = Me.ColumnID.ToString
        _tablenameEl.InnerText = Me.TableName
        ' Boolean.ToString writes "True" or "False", under the element names RuleEnabled and
        ' RuleNegated rather than the property names.
        _enabledEl.InnerText = Me.Enabled.ToString
        _negateEl.InnerText = Me.Negate.ToString
        _checkvalueEl.InnerText = Me.CheckValue
        _validationnumberEl.InnerText = Me.ValidationNumber
        _validationsequence.InnerText = Me.ValidationSequenceNumber.ToString
        _description.InnerText = Me.ValidationDescription
        _message.InnerText = Me.CustomValidationMessage

        ' The element is created but never appended to the document. Attaching it is left to the
        ' caller.
        Dim _node As XmlNode = _d.CreateNode(XmlNodeType.Element, prefix, "Rule", ns)
        _node.Attributes.Append(_idAttr)
        _node.AppendChild(_projectidEl)
        _node.AppendChild(_typeidEl)
        _node.AppendChild(_parentruleidEl)
        _node.AppendChild(_columnidEl)
        _node.AppendChild(_tablenameEl)
        _node.AppendChild(_enabledEl)
        _node.AppendChild(_negateEl)
        _node.AppendChild(_checkvalueEl)
        _node.AppendChild(_validationnumberEl)
        _node.AppendChild(_validationsequence)
        _node.AppendChild(_description)
        _node.AppendChild(_message)

        Return _node
    End Function
#End Region

#Region "Constructors"
    ''' <summary>
    ''' A rule cannot be created from outside without a project, because the parameterless
    ''' constructor is private.
    ''' </summary>
    Private Sub New()

    End Sub
    ''' <summary>
    ''' ProjectID is assigned through its setter, so any non-empty projID marks the new rule dirty.
    ''' Insert will then write it even if nothing else changes.
    ''' </summary>
    Friend Sub New(ByVal projID As Guid)
        Me.ProjectID = projID
    End Sub
    ''' <summary>
    ''' Unlike the project-only constructor, this one gives the rule an empty condition collection,
    ''' so DoInsertUpdate has a collection to save.
    ''' </summary>
    Friend Sub New(ByVal projID As Guid, ByVal parentID As Guid)
        Me.ProjectID = projID
        Me.ParentRuleID = parentID

        Me._ConditionCollection = ValidationCollection.GetEmptyCollection
    End Sub
    ''' <summary>
    ''' Loads a stored rule. Fetch must run first, because the child query and SetOriginals both
    ''' depend on the fetched ValidationID and ProjectID.
    ''' </summary>
    Friend Sub New(ByVal dr As OleDbDataReader, ByVal cn As OleDbConnection)

        ' Fetch Data
        Fetch(dr)

        ' Save Properties
        Me._DbConnection = cn

        ' Children are looked up by this rule's project and ID on the same connection the row came
        ' from.
        Me._ConditionCollection = ValidationCollection.GetChildValidationCollection(Me.ProjectID, Me.ValidationID, Me.DbConnection)

        Me._isNew = False

        ' Snapshots the loaded state as the baseline for Reset, with IsNew False and IsDirty
        ' False, because Fetch writes fields directly without notifying.
        Me.SetOriginals()
    End Sub
#End Region

#Region "DataAccess"

    ''' <summary>
    ''' Copies each column into its backing field only when the column is not DBNull, so null
    ''' columns keep the field defaults. GetOrdinal throws if a named column is absent from the
    ''' reader.
    ''' </summary>
    Private Sub Fetch(ByVal dr As OleDbDataReader)
        ' The qualified names "ValidationRules.ID" and "AppTables.ID" mean the reader must come
        ' from a query that joins both tables and keeps those column names.
        If Not dr.IsDBNull(dr.GetOrdinal("ValidationRules.ID")) Then
            Me._ValidationID = dr.GetGuid(dr.GetOrdinal("ValidationRules.ID"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then
            Me._ProjectID = dr.GetGuid(dr.GetOrdinal("ProjectID"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("TypeID")) Then
            ' The stored integer is cast straight to the enum. For example, 3 becomes
            ' ValidationType value 3 whether or not a member is defined for it.
            Me._TypeID = CType(dr.GetInt32(dr.GetOrdinal("TypeID")), Core.ValidationType)
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("ParentRuleID")) Then
            Me._ParentRuleID = dr.GetGuid(dr.GetOrdinal("ParentRuleID"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("ColumnID")) Then
            Me._ColumnID = dr.GetGuid(dr.GetOrdinal("ColumnID"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("ColumnName")) Then
            Me._ColumnName = dr.GetString(dr.GetOrdinal("ColumnName"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("AppTables.ID")) Then
            Me._TableID = dr.GetInt32(dr.GetOrdinal("AppTables.ID"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("ApplicablePeriods")) Then
            Me._ApplicablePeriods = dr.GetString(dr.GetOrdinal("ApplicablePeriods"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("RuleEnabled")) Then
            Me._Enabled = dr.GetBoolean(dr.GetOrdinal("RuleEnabled"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("Negate")) Then
            Me._Negate = dr.GetBoolean(dr.GetOrdinal("Negate"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("CheckValue")) Then
            Me._CheckValue = dr.GetString(dr.GetOrdinal("CheckValue"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("ValidationNumber")) Then
            Me._ValidationNumber = dr.GetString(dr.GetOrdinal("ValidationNumber"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("ValidationSequenceNumber")) Then
            ' The column is read as a 16-bit integer and widened to Integer, so a column of any
            ' other type makes GetInt16 throw.
            Me._ValidationSequenceNumber = dr.GetInt16(dr.GetOrdinal("ValidationSequenceNumber"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("ValidationDescription")) Then
            Me._ValidationDescription = dr.GetString(dr.GetOrdinal("ValidationDescription"))
        End If
        If Not dr.IsDBNull(dr.GetOrdinal("CustomValidationMessage")) Then
            Me._CustomValidationMessage = dr.GetString(dr.GetOrdinal("CustomValidationMessage"))
        End If
    End Sub

    ''' <summary>
    ''' Writes a new row only when the rule is dirty. A rule created with an empty projID and never
    ''' edited is skipped entirely and stays IsNew True.
    ''' </summary>
    Friend Sub Insert(ByVal cn As OleDb.OleDbConnection)
        If Me._isDirty = True Then
            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                Dim SQL As New Infrastructure.CFIQueryBuilder
                cm.CommandText = SQL.QueryDefinitionFactory(Me).CreateText
                DoInsertUpdate(cm)
            End Using
            ' The flags are cleared only after DoInsertUpdate returns. If the command throws, the
            ' rule stays dirty and new, so a later retry is still possible.
            Me._isDirty = False
            Me._isNew = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike Insert, this runs the update even when nothing changed, then clears the dirty flag.
    ''' IsNew is left as it is.
    ''' </summary>
    Friend Sub Update(ByVal cn As OleDb.OleDbConnection)
        Using cm As OleDb.OleDbCommand = cn.CreateCommand
            Dim SQL As New Infrastructure.CFIQueryBuilder
            cm.CommandText = SQL.QueryDefinitionFactory(Me).UpdateText
            DoInsertUpdate(cm)
        End Using
        Me._isDirty = False
    End Sub

    ''' <summary>
    ''' Shared by Insert and Update. Both query texts must therefore expect the same thirteen values
    ''' in the same order.
    ''' </summary>
    Private Sub DoInsertUpdate(ByVal cm As OleDb.OleDbCommand)
        cm.CommandType = CommandType.Text

        With cm
            ' OleDb text commands bind parameters by position, not by name. This sequence must
            ' match the placeholder order in the CreateText and UpdateText queries. ColumnName and
            ' TableID are not sent.
            .Parameters.AddWithValue("ID", Me.ValidationID)
            .Parameters.AddWithValue("ProjectID", Me.ProjectID)
            .Parameters.AddWithValue("TypeID", Me.TypeID)
            .Parameters.AddWithValue("ParentRuleID", Me.ParentRuleID)
            .Parameters.AddWithValue("ColumnID", Me.ColumnID)
            .Parameters.AddWithValue("ApplicablePeriods", Me.ApplicablePeriods)
            .Parameters.AddWithValue("RuleEnabled", Me.Enabled)
            .Parameters.AddWithValue("Negate", Me.Negate)
            .Parameters.AddWithValue("CheckValue", Me.CheckValue)
            .Parameters.AddWithValue("ValidationNumber", Me.ValidationNumber)
            .Parameters.AddWithValue("ValidationSequenceNumber", Me.ValidationSequenceNumber)
            .Parameters.AddWithValue("ValidationDescription", Me.ValidationDescription)
            .Parameters.AddWithValue("CustomValidationMessage", Me.CustomValidationMessage)
            .ExecuteNonQuery()

            ' Children are saved after the parent row, on the command's connection.
            ' ConditionCollection must hold a ValidationCollection here, or the Update call fails.
            CType(Me.ConditionCollection, ValidationCollection).Update(cm.Connection)
        End With
    End Sub

    ''' <summary>
    ''' Rules that were never stored are skipped, because they have no row or stored children to
    ''' remove.
    ''' </summary>
    Friend Sub DeleteSelf(ByVal cn As OleDbConnection)
        'If rule is not newly created children still need to check if they need to be deleted
        If Not Me.IsNew Then
            ' Find Children 
            Me.ConditionCollection = CType(ValidationCollection.GetChildValidationCollection(Me.ProjectID, Me.ValidationID, cn), ValidationCollection)
            ' The children are reloaded from the database and saved before the parent row is
            ' deleted, so each stored condition gets its own delete or update check first.
            ' Assigning through the property also marks this rule dirty.
            CType(Me.ConditionCollection, ValidationCollection).Update(cn)

            Using cm As OleDb.OleDbCommand = cn.CreateCommand
                Dim SQL As New Infrastructure.CFIQueryBuilder
                cm.CommandType = CommandType.Text
                cm.CommandText = SQL.QueryDefinitionFactory(Me).DeleteText
                ' Only the rule ID is bound, so DeleteText must take exactly one placeholder.
                cm.Parameters.AddWithValue("ValidationID", Me.ValidationID)
                cm.ExecuteNonQuery()
            End Using
        End If
    End Sub

#End Region

#Region "EventHandlers"

    ''' <summary>
    ''' The dirty flag is set before the event is raised, so handlers already see IsDirty as True.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal fieldname As String) Implements ICFIValidation.OnPropertyChanged
        Me._isDirty = True

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
    End Sub

#End Region

#Region "ReplacementInterface"

    ''' <summary>
    ''' Values are restored through the property setters, so each field that differs raises
    ''' PropertyChanged and sets the dirty flag. The flag is then overwritten by the IsDirty
    ''' assignment at the end.
    ''' </summary>
    Public Sub Reset() Implements ICFIValidation.Reset
        Me.ValidationID = Me.ID_orig
        Me.ProjectID = Me.ProjectID_orig
        Me.TypeID = Me.TypeID_orig
        Me.ParentRuleID = Me.ParentRuleID_orig
        Me.ColumnID = Me.ColumnID_orig
        Me.ColumnName = Me.ColumnName_orig
        Me.TableID = Me.TableID_orig
        Me.ApplicablePeriods = Me.ApplicablePeriods_orig
        Me.Enabled = Me.Enabled_orig
        Me.Negate = Me.Negate_orig
        Me.CheckValue = Me.CheckValue_orig
        Me.ValidationNumber = Me.ValidationNumber_orig
        Me.ValidationSequenceNumber = Me.ValidationSequenceNumber_orig
        Me.ValidationDescription = Me.ValidationDescription_orig
        Me.CustomValidationMessage = Me.CustomValidationMessage_orig
        Me.ConditionCollection = Me.ConditionCollection_orig
        ' Set on the field directly, because DbConnection has no setter.
        Me._DbConnection = Me.DbConnection_orig
        ' The tracking flags are restored last, so the dirty state set by the setters above does
        ' not survive. For example, a loaded rule whose CheckValue was edited ends with IsDirty
        ' False again.
        Me.IsDeleted = Me.isDeleted_orig
        Me.IsDirty = Me.isDirty_orig
        Me.IsNew = Me.isNew_orig
    End Sub

    ''' <summary>
    ''' Sets the orginial values to the current values.
    ''' </summary>
    Public Sub SetOriginals() Implements ICFIValidation.SetOriginal, ICFIValidation.SetOriginals
        ' Serves both the SetOriginal and SetOriginals interface members.
        Me.ID_orig = Me.ValidationID
        Me.ProjectID_orig = Me.ProjectID
        Me.TypeID_orig = Me.TypeID
        Me.ParentRuleID_orig = Me.ParentRuleID
        Me.ColumnID_orig = Me.ColumnID
        Me.ColumnName_orig = Me.ColumnName
        Me.TableID_orig = Me.TableID
        Me.ApplicablePeriods_orig = Me.ApplicablePeriods
        Me.Enabled_orig = Me.Enabled
        Me.Negate_orig = Me.Negate
        Me.CheckValue_orig = Me.CheckValue
        Me.ValidationNumber_orig = Me.ValidationNumber
        Me.ValidationSequenceNumber_orig = Me.ValidationSequenceNumber
        Me.ValidationDescription_orig = Me.ValidationDescription
        Me.CustomValidationMessage_orig = Me.CustomValidationMessage
        ' Only the collection reference is saved, not its contents. Reset brings back the same
        ' collection object, including any changes made to its items since.
        Me.ConditionCollection_orig = Me.ConditionCollection
        Me.DbConnection_orig = Me.DbConnection
        Me.isDeleted_orig = Me.IsDeleted
        Me.isDirty_orig = Me.IsDirty
        Me.isNew_orig = Me.IsNew
    End Sub

#End Region

End Class
