' A bindable list of one project's validation rules that loads from and saves to an OLE DB source
' as a unit. A top-level collection is built with a connection string and opens its own connection
' for Fetch, Update and Delete. A child collection of a parent rule's conditions is filled through
' a caller's open connection and saved with the overloads that take one. Removing an item moves it
' to DeletedList, so the next save deletes it before inserting new items and updating the rest.
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Core.Infrastructure
Imports System.Xml
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Quarara.Business.Validation.Valsavik.Infrastructure

Public Class ValidationCollection
    Inherits BindingList(Of ICFIValidation)
    Implements ICFIValidationCollection

    ''' <summary>
    ''' Items removed through Remove wait here, outside the list itself, until the next save deletes
    ''' them from the database.
    ''' </summary>
    Private DeletedList As List(Of ICFIValidation) = New List(Of ICFIValidation)
    ''' <summary>
    ''' Set only by the top-level constructor and used to open a fresh connection in Fetch, the
    ''' parameterless Update and Delete.
    ''' </summary>
    Private DataBaseConnectionString As String = String.Empty

#Region " Business Methods "
#Region "Collection Management"
    Public ReadOnly Property isDirty() As Boolean Implements IValidationCollection.isDirty
        Get
            ' A pending deletion alone makes the collection dirty, even when every remaining item
            ' is clean.
            If Me.DeletedList.Count > 0 Then
                Return True
            End If
            ' Items are cast to the concrete Validation type to read IsDirty, and the first dirty
            ' item ends the scan.
            For Each Item As Validation In Me
                If Item.IsDirty Then Return True
            Next
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Linear search by ValidationID that returns False for an empty collection.
    ''' </summary>
    Public Function Contains(ByVal validationID As Guid) As Boolean Implements IValidationCollection.Contains
        Dim isfound As Boolean = False
        For Each arRule As Validation In Me
            If arRule.ValidationID.Equals(validationID) Then
                isfound = True
                Exit For
            End If
        Next
        Return isfound
    End Function
    ''' <summary>
    ''' Returns the first item whose ValidationID matches, or Nothing when none does.
    ''' </summary>
    Public Function ItemByKey(ByVal validationID As Guid) As ICFIValidation Implements ICFIValidationCollection.ItemByKey
        Dim foundItem As Validation = Nothing
        For Each Item As Validation In Me
            If Item.ValidationID.Equals(validationID) Then
                foundItem = Item
                Exit For
            End If
        Next
        Return foundItem
    End Function

    ''' <summary>
    ''' Forwards to the typed lookup so both interfaces share one search.
    ''' </summary>
    Private Function IValidationCollection_ItemByKey(validationID As Guid) As IValidation Implements IValidationCollection.ItemByKey
        Return ItemByKey(validationID)
    End Function

    ''' <summary>
    ''' The new rule is only appended in memory, and it reaches the database on the next save.
    ''' </summary>
    Public Function Add(ByVal projectID As Guid, ByVal parentRuleID As Guid) As ICFIValidation Implements ICFIValidationCollection.Add
        Dim newValidation As New Validation(projectID, parentRuleID)
        MyBase.Add(newValidation)
        Return newValidation
    End Function

    Private Function IValidationCollection_Add(projectID As Guid, parentRuleID As Guid) As IValidation Implements IValidationCollection.Add
        Return Add(projectID, parentRuleID)
    End Function
    ''' <summary>
    ''' The match is found first and removed after the loop, so the list is not changed during the
    ''' For Each. An unknown ID does nothing.
    ''' </summary>
    Public Overloads Sub Remove(ByVal validationID As Guid) Implements IValidationCollection.Remove
        Dim foundItem As ICFIValidation = Nothing
        For Each Item As ICFIValidation In Me
            If Item.ValidationID.Equals(validationID) Then
                foundItem = Item
                Exit For
            End If
        Next
        If foundItem IsNot Nothing Then Me.Remove(foundItem)
    End Sub

    ''' <summary>
    ''' Removing through this overload rather than MyBase.Remove is what queues the item for
    ''' deletion on the next save.
    ''' </summary>
    Friend Overloads Sub Remove(ByVal foundItem As ICFIValidation)
        'When in an editable root collection objects should be flagged for delete until saved.
        DeletedList.Add(foundItem)
        MyBase.Remove(foundItem)
    End Sub
#End Region
    ''' <summary>
    ''' Builds a ValidationRules element with one child per enabled rule and skips disabled ones. It
    ''' uses the given document, or a new one when doc is Nothing, appends the element to it and
    ''' returns the document rather than the element.
    ''' </summary>
    Public Overloads Function ToXMLNode(ByVal doc As XmlDocument, ByVal prefix As String, ByVal ns As String) As XmlNode Implements IValidationCollection.ToXMLNode
        Dim myDoc As XmlDocument = Nothing
        Dim ModelNode As XmlNode = Nothing
        If doc Is Nothing Then
            myDoc = New XmlDocument()
        Else : myDoc = doc
        End If
        ModelNode = myDoc.CreateNode(XmlNodeType.Element, prefix, "ValidationRules", ns)
        For Each rule As IValidation In Me
            If rule.Enabled Then
                ModelNode.AppendChild(rule.ToXMLNode(myDoc, prefix, ns))
            End If
        Next
        myDoc.AppendChild(ModelNode)
        Return myDoc
    End Function
    'Reenable Rules when created.
    Public Sub ToEnable() Implements IValidationCollection.ToEnable
        ' Enables each rule and, through its ConditionCollection, its nested conditions. An empty
        ' collection is left untouched.
        If Not Me.Count.Equals(0) Then
            For Each Item As ICFIValidation In Me
                Item.Enabled = True
                Item.ConditionCollection.ToEnable()
            Next
        End If
    End Sub

#End Region
#Region " Constructors "
    ''' <summary>
    ''' Private, so instances come only from the factory methods. GetEmptyCollection uses this one
    ''' for a collection with no connection string and no rows.
    ''' </summary>
    Private Sub New()
        'Prevent default constructor or constructor with out necessary arguements.

    End Sub

    ''' <summary>
    ''' The connection string is stored before Fetch runs because Fetch opens its own connection
    ''' from it.
    ''' </summary>
    Private Sub New(ByVal projID As Guid, ByVal connectionString As String)
        DataBaseConnectionString = connectionString
        Fetch(projID)
    End Sub

    ''' <summary>
    ''' Reads through the caller's already open connection and leaves it open.
    ''' </summary>
    Private Sub New(ByVal projID As Guid, ByVal parentID As Guid, ByVal cn As OleDbConnection)
        FetchChildCollection(projID, parentID, cn)
    End Sub
#End Region
#Region " Factory Methods "
    Public Shared Function GetValidationCollection(ByVal projID As Guid, ByVal connectionString As String) As ICFIValidationCollection
        Return New ValidationCollection(projID, connectionString)
    End Function
    Public Shared Function GetChildValidationCollection(ByVal projID As Guid, ByVal parentID As Guid, ByVal dbConnection As OleDbConnection) As ICFIValidationCollection
        Return New ValidationCollection(projID, parentID, dbConnection)
    End Function

    Public Shared Function GetEmptyCollection() As ICFIValidationCollection
        Return New ValidationCollection()
    End Function
#End Region
#Region " Data Access Methods "

    ''' <summary>
    ''' The query text comes from the query-definition factory for this collection type. Each row
    ''' read becomes a Validation that is handed the same open connection.
    ''' </summary>
    Private Sub Fetch(ByVal projID As Guid)
        Using cn As New OleDbConnection(DataBaseConnectionString)
            cn.Open()
            Using cmd As OleDbCommand = cn.CreateCommand()
                Dim Qd As New ValidationQueryDefinitions
                cmd.CommandType = CommandType.Text
                cmd.CommandText = Qd.QueryDefinitionFactory(Me).ListText()
                ' OLE DB parameters bind by position, so the order of AddWithValue calls must
                ' match the placeholders in the query text.
                cmd.Parameters.AddWithValue("ProjectID", projID)
                Using dr As OleDbDataReader = cmd.ExecuteReader()
                    Do While dr.Read
                        MyBase.Add(New Validation(dr, cn))
                    Loop
                End Using
            End Using
        End Using
    End Sub
#End Region
    Private Sub FetchChildCollection(projID As Guid, parentID As Guid, cn As OleDbConnection)
        Using cmd As OleDbCommand = cn.CreateCommand()
            Dim Qd As New ValidationQueryDefinitions
            cmd.CommandType = CommandType.Text
            ' The factory result is cast to ValidationEditQueryDefinition to get the child-list
            ' query. Its two parameters must be added as ProjectID and then ParentRuleID.
            cmd.CommandText = CType(Qd.QueryDefinitionFactory(Me), ValidationEditQueryDefinition).ChildListText()
            cmd.Parameters.AddWithValue("ProjectID", projID)
            cmd.Parameters.AddWithValue("ParentRuleID", parentID)
            Using dr As OleDbDataReader = cmd.ExecuteReader()
                Do While dr.Read
                    MyBase.Add(New Validation(dr, cn))
                Loop
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Saves on its own connection. It first deletes the queued items and clears the queue, then
    ''' inserts new items and updates existing ones.
    ''' </summary>
    Friend Sub Update()
        Using cn As New OleDbConnection(DataBaseConnectionString)
            cn.Open()
            For Each item As Validation In Me.DeletedList
                item.DeleteSelf(cn)
            Next
            ' Clearing after the deletes keeps a second save from deleting the same rows again.
            Me.DeletedList.Clear()
            'Add/Update any current child object.

            For Each item As Validation In Me
                If item.IsNew Then
                    item.Insert(cn)
                Else
                    item.Update(cn)
                End If
            Next

        End Using
    End Sub

    ''' <summary>
    ''' The interface Save maps to the Update that opens its own connection.
    ''' </summary>
    Private Sub IValidationCollection_Save() Implements IValidationCollection.Save
        Me.Update()
    End Sub

    ''' <summary>
    ''' Uses the same save order as Update but on the caller's connection, so a parent can save its
    ''' children within its own connection.
    ''' </summary>
    Friend Sub Update(cn As OleDbConnection)
        ''Flush all deletedItems.
        For Each item As Validation In Me.DeletedList
            item.DeleteSelf(cn)
        Next
        Me.DeletedList.Clear()
        'Add/Update any current child object.
        For Each item As Validation In Me
            If item.IsNew Then
                item.Insert(cn)
            Else
                item.Update(cn)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes every item still in the list from the database but leaves the in-memory list and
    ''' DeletedList unchanged.
    ''' </summary>
    Friend Sub Delete()
        Using cn As New OleDbConnection(DataBaseConnectionString)
            cn.Open()
            ''deletes all child objects first.
            ''This is a temporary objects model. do not delete.
            For Each item As Validation In Me
                item.DeleteSelf(cn)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Does the same as Delete but uses the caller's open connection.
    ''' </summary>
    Friend Sub Delete(ByVal cn As OleDbConnection)
        For Each item As Validation In Me
            item.DeleteSelf(cn)
        Next
    End Sub

End Class
