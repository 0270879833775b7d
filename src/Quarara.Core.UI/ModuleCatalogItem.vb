' Represents one row of the Modules table as an editable, change-notifying object that saves
' itself through a DbConnection supplied by the caller. Loading from a data reader marks it as
' stored and clean and snapshots its values, while the file constructor creates a new item with
' only ID set. Setting Name, Description or EntryPoint raises PropertyChanged and marks it dirty,
' and Remove marks it deleted. Save then chooses Delete, Insert or Update from these flags and
' clears the new and dirty flags afterwards.
Imports System.ComponentModel
Imports System.Data.Common

Public Class ModuleCatalogItem
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    'Module properties
    Private _ID As String = String.Empty
    Public ReadOnly Property ID As String
        Get
            Return Me._ID
        End Get
    End Property

    Private _Name As String = String.Empty
    Public Property Name As String
        Get
            Return Me._Name
        End Get
        Set(value As String)
            Me._Name = value
            Me.OnPropertyChanged("Name")
        End Set
    End Property

    Private _Description As String = String.Empty
    Public Property Description As String
        Get
            Return Me._Description
        End Get
        Set(value As String)
            Me._Description = value
            Me.OnPropertyChanged("Description")
        End Set
    End Property

    Private _EntryPoint As String = String.Empty
    Public Property EntryPoint As String
        Get
            Return Me._EntryPoint
        End Get
        Set(value As String)
            Me._EntryPoint = value
            Me.OnPropertyChanged("EntryPoint")
        End Set
    End Property

    'Domain logic
    Private _isDeleted As Boolean = False
    Public ReadOnly Property IsDeleted As Boolean
        Get
            Return Me._isDeleted
        End Get
    End Property

    Private _isDirty As Boolean = False
    Public ReadOnly Property IsDirty As Boolean
        Get
            Return Me._isDirty
        End Get
    End Property

    ''' <summary>
    ''' Only the data reader constructor sets this to False before a Save; items from the file
    ''' constructor start as new.
    ''' </summary>
    Private _isNew As Boolean = True
    Public ReadOnly Property IsNew As Boolean
        Get
            Return Me._isNew
        End Get
    End Property

    'Original properties
    Private _ID_orig As String = String.Empty
    Private _Name_orig As String = String.Empty
    Private _Description_orig As String = String.Empty

    'Constructors
    Public Sub New(dr As DbDataReader)

        ' Fetch clears the flags before SetOrig takes the snapshot that Reset later restores.
        Me.Fetch(dr)
        Me.SetOrig()

    End Sub

    Public Sub New(file As String)

        Me._ID = file

    End Sub

    'Operations
    Public Sub Save(cn As DbConnection)

        ' Deleted stored rows are deleted, new undeleted items inserted and stored dirty items
        ' updated; an item that is both new and deleted writes nothing, and a stored clean item is
        ' left alone.
        If Me.IsDeleted AndAlso Not Me.IsNew Then

            Me.Delete(cn)

        ElseIf Me.IsNew AndAlso Not Me.IsDeleted Then

            Me.Insert(cn)

        ElseIf Not Me.IsNew AndAlso Me.IsDirty Then

            Me.Update(cn)

        End If
        ' Runs whichever branch was taken, so a new deleted item also stops being new; IsDeleted
        ' is not cleared, so a later Save of a deleted item issues the DELETE again.
        Me._isDirty = False
        Me._isNew = False

    End Sub

    Public Sub Remove()

        Me._isDeleted = True

    End Sub

    'Helpers
    Private Sub Fetch(dr As DbDataReader)

        ' Each of the four columns must exist in the reader, since GetOrdinal throws for a missing
        ' name; NULL columns keep the empty-string defaults, and GetString expects text values.
        With dr

            If Not .IsDBNull(.GetOrdinal("ID")) Then
                Me._ID = .GetString(.GetOrdinal("ID"))
            End If
            If Not .IsDBNull(.GetOrdinal("Name")) Then
                Me._Name = .GetString(.GetOrdinal("Name"))
            End If
            If Not .IsDBNull(.GetOrdinal("Description")) Then
                Me._Description = .GetString(.GetOrdinal("Description"))
            End If
            If Not .IsDBNull(.GetOrdinal("EntryPoint")) Then
                Me._EntryPoint = .GetString(.GetOrdinal("EntryPoint"))
            End If

        End With

        ' Fields are set directly rather than through the properties, so loading raises no
        ' PropertyChanged and leaves the item clean.
        Me._isDirty = False
        Me._isNew = False

    End Sub

    Private Sub Insert(cn As DbConnection)

        Using cm As DbCommand = cn.CreateCommand
            cm.CommandText = "INSERT INTO Modules (ID, Name, Description, EntryPoint) VALUES        (@ID,@Name,@Description,@EntryPoint)"
            Me.DoInsertUpdate(cm)
        End Using

    End Sub

    Private Sub Update(cn As DbConnection)

        Using cm As DbCommand = cn.CreateCommand
            cm.CommandText = "UPDATE       Modules SET          Name = @Name, Description = @Description, EntryPoint = @EntryPoint WHERE        (Modules.ID = @ID)"
            Me.DoInsertUpdate(cm)
        End Using

    End Sub

    ''' <summary>
    ''' Shared by Insert and Update, which differ only in CommandText: all four fields are bound by
    ''' name, and the UPDATE uses ID only in its WHERE clause.
    ''' </summary>
    Private Sub DoInsertUpdate(cm As DbCommand)

        cm.CommandType = CommandType.Text

        With cm
            Dim p As DbParameter = .CreateParameter

            p.DbType = DbType.String
            p.ParameterName = "ID"
            p.Value = Me._ID
            .Parameters.Add(p)
            p = .CreateParameter
            p.DbType = DbType.String
            p.ParameterName = "Name"
            p.Value = Me._Name
            .Parameters.Add(p)
            p = .CreateParameter
            p.DbType = DbType.String
            p.ParameterName = "Description"
            p.Value = Me._Description
            .Parameters.Add(p)
            p = .CreateParameter
            p.DbType = DbType.String
            p.ParameterName = "EntryPoint"
            p.Value = Me._EntryPoint
            .Parameters.Add(p)

            .ExecuteNonQuery()
        End With

    End Sub

    Private Sub Delete(cn As DbConnection)

        Dim p As DbParameter
        Using cm As DbCommand = cn.CreateCommand

            cm.CommandText = "DELETE FROM Modules WHERE        (Modules.ID = @ID)"

            p = cm.CreateParameter
            p.DbType = DbType.String
            p.ParameterName = "ID"
            p.Value = Me._ID
            cm.Parameters.Add(p)

            cm.ExecuteNonQuery()

        End Using

    End Sub

    ''' <summary>
    ''' Every property setter goes through here, so any assignment marks the item dirty, even when
    ''' the value is unchanged.
    ''' </summary>
    Private Sub OnPropertyChanged(fieldname As String)

        Me._isDirty = True
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))

    End Sub

    'Data access methods
    Public Shared Function Exists(cn As DbConnection, moduleid As String) As Boolean

        Dim outcome As Boolean = False

        Using cm As DbCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            cm.CommandText = "SELECT ID FROM Modules WHERE        (Modules.ID = @ModuleID)"

            Dim p As DbParameter = cm.CreateParameter
            p.DbType = DbType.String
            p.ParameterName = "ModuleID"
            p.Value = moduleid
            cm.Parameters.Add(p)

            Using dr As DbDataReader = cm.ExecuteReader
                ' HasRows is True when at least one row matches the ID.
                outcome = dr.HasRows
            End Using
        End Using

        Return outcome

    End Function

    Public Sub SetOrig()

        Me._ID_orig = Me.ID
        Me._Name_orig = Me.Name
        Me._Description_orig = Me.Description

    End Sub

    ''' <summary>
    ''' Restores only the three snapshot fields and writes them directly, so no PropertyChanged is
    ''' raised and IsDirty stays as it was.
    ''' </summary>
    Public Sub Reset()

        Me._ID = Me._ID_orig
        Me._Name = Me._Name_orig
        Me._Description = Me._Description_orig

    End Sub

End Class
