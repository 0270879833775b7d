Imports System.Data
Imports System.Data.Common
Imports System.ComponentModel
Imports Microsoft.VisualBasic

''' <summary>
''' Represents a UI <i>Module</i> that may be plugged into the system 
''' </summary>
''' <remarks></remarks>
Public Class ModuleCatalogItem
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _ID As String = String.Empty
    Private _Name As String = String.Empty
    Private _Description As String = String.Empty
    Private _EntryPoint As String = String.Empty

    Private _isDeleted As Boolean = False
    Private _isDirty As Boolean = False
    ''' <summary>
    ''' Starts True so an item built from an ID is inserted on its first Save; Fetch clears it for
    ''' items read from the database.
    ''' </summary>
    Private _isNew As Boolean = True

    ''' <summary>
    ''' Snapshot taken by SetOrig and restored by Reset; EntryPoint has no snapshot field.
    ''' </summary>
    Private _ID_orig As String = String.Empty
    Private _Name_orig As String = String.Empty
    Private _Description_orig As String = String.Empty

#Region " Public Properties "
    ''' <summary>
    ''' Read-only; the field is set by the file constructor, Fetch and Reset, and serves as the key
    ''' for UPDATE and DELETE.
    ''' </summary>
    Public ReadOnly Property ID As String
        Get
            Return _ID
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
            OnPropertyChanged("Description")
        End Set
    End Property

    Public Property EntryPoint() As String
        Get
            Return _EntryPoint
        End Get
        Set(ByVal value As String)
            _EntryPoint = value
            OnPropertyChanged("EntryPoint")
        End Set
    End Property

    Public ReadOnly Property IsDeleted() As Boolean
        Get
            Return _isDeleted
        End Get
    End Property

    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _isDirty
        End Get
    End Property

    Public ReadOnly Property IsNew() As Boolean
        Get
            Return _isNew
        End Get
    End Property

#End Region

#Region " Public Overloads Functions "

    Public Sub New(ByVal dr As DbDataReader)
        Fetch(dr)
        SetOrig()
    End Sub

    ''' <summary>
    ''' The argument becomes the ID; all other fields stay empty and the item counts as new.
    ''' </summary>
    Public Sub New(ByVal file As String)
        _ID = file
        SetOrig()
    End Sub

#End Region

#Region " Public Sub Functions "

    Public Sub Save(ByVal cn As DbConnection)
        ' Worked cases: new and not removed inserts; loaded and removed deletes; loaded and dirty
        ' updates; new and removed, or loaded and clean, sends no command.
        If IsDeleted AndAlso Not IsNew Then
            Delete(cn)
        ElseIf IsNew AndAlso Not IsDeleted Then
            Insert(cn)
        ElseIf Not IsNew AndAlso IsDirty Then
            Update(cn)
        End If

        ' Cleared whichever branch ran, so a loaded item saved again without edits sends nothing,
        ' and an inserted item is updated on later saves once edited.
        _isDirty = False
        _isNew = False
    End Sub

    Public Sub Remove()
        _isDeleted = True
    End Sub
#End Region

#Region " Private Sub Functions "

    Private Sub Fetch(ByVal dr As DbDataReader)
        With dr
            ' A NULL column leaves the field at its String.Empty default; GetOrdinal throws if a
            ' column of that name is missing from the reader.
            If Not .IsDBNull(.GetOrdinal("ID")) Then _ID = .GetString(.GetOrdinal("ID"))
            If Not .IsDBNull(.GetOrdinal("Name")) Then _Name = .GetString(.GetOrdinal("Name"))
            If Not .IsDBNull(.GetOrdinal("Description")) Then _Description = .GetString(.GetOrdinal("Description"))
            If Not .IsDBNull(.GetOrdinal("EntryPoint")) Then _EntryPoint = .GetString(.GetOrdinal("EntryPoint"))
        End With

        ' The reader is neither advanced nor closed here, so the caller must already have it
        ' positioned on a row.
        _isDirty = False
        _isNew = False
    End Sub

    Private Sub Insert(ByVal cn As DbConnection)
        Using cm As DbCommand = cn.CreateCommand
            cm.CommandText = "INSERT INTO Modules (ID, " & _
                                                  "Name, " & _
                                                  "Description, " & _
                                                  "EntryPoint) " & _
                                    "VALUES        (@ID," & _
                                                  "@Name," & _
                                                  "@Description," & _
                                                  "@EntryPoint)"
            DoInsertUpdate(cm)
        End Using

    End Sub


    Private Sub Update(ByVal cn As DbConnection)
        Using cm As DbCommand = cn.CreateCommand
            ' The row is found by the current ID; Name, Description and EntryPoint are
            ' overwritten.
            cm.CommandText = "UPDATE       Modules SET          Name = @Name, " & _
                                                            "Description = @Description, " & _
                                                            "EntryPoint = @EntryPoint " & _
                                "WHERE        (Modules.ID = @ID)"

            DoInsertUpdate(cm)
        End Using

    End Sub

    ''' <summary>
    ''' Adds the same four string parameters for both INSERT and UPDATE, named without the @ prefix
    ''' used in the SQL, and runs the command on the caller's connection, which must already be
    ''' open.
    ''' </summary>
    Private Sub DoInsertUpdate(ByVal cm As DbCommand)
        With cm
            .CommandType = CommandType.Text

            Dim param As DbParameter = .CreateParameter

            param.DbType = DbType.String
            param.ParameterName = "ID"
            param.Value = _ID
            .Parameters.Add(param)

            param = .CreateParameter
            param.DbType = DbType.String
            param.ParameterName = "Name"
            param.Value = _Name
            .Parameters.Add(param)

            param = .CreateParameter
            param.DbType = DbType.String
            param.ParameterName = "Description"
            param.Value = _Description
            .Parameters.Add(param)

            param = .CreateParameter
            param.DbType = DbType.String
            param.ParameterName = "EntryPoint"
            param.Value = _EntryPoint
            .Parameters.Add(param)

            .ExecuteNonQuery()
        End With

    End Sub

    Private Sub Delete(ByVal cn As DbConnection)
        Using cm As DbCommand = cn.CreateCommand

            cm.CommandText = "DELETE FROM Modules WHERE        (Modules.ID = @ID)"
            Dim param As DbParameter = cm.CreateParameter


            param.DbType = DbType.String
            param.ParameterName = "ID"
            param.Value = _ID
            cm.Parameters.Add(param)

            cm.ExecuteNonQuery()
        End Using


    End Sub

    Private Sub OnPropertyChanged(ByVal fieldname As String)
        ' The flag is set before the event is raised, so handlers already see IsDirty as True.
        _isDirty = True
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(fieldname))
    End Sub
#End Region

#Region " Shared Functions "

    ''' <summary>
    ''' True when at least one Modules row has the given ID; only HasRows is read, so no row is
    ''' fetched.
    ''' </summary>
    Public Shared Function Exists(ByVal cn As DbConnection, ByVal moduleid As String) As Boolean
        Dim result As Boolean = False
        Using cm As DbCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            cm.CommandText = "SELECT ID FROM Modules WHERE ID=@ModuleID"
            Dim paramModules As DbParameter = cm.CreateParameter
            paramModules.DbType = DbType.String
            paramModules.ParameterName = "ModuleID"
            paramModules.Value = moduleid
            cm.Parameters.Add(paramModules)

            Using dr As DbDataReader = cm.ExecuteReader
                result = dr.HasRows
            End Using
        End Using
        Return result
    End Function

#End Region

#Region " Public Functions "
    ''' <summary>
    ''' Used to keep track of the original values.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetOrig()
        ' Called by both constructors after the fields are filled, so Reset right after
        ' construction returns to the loaded values.
        _ID_orig = ID
        _Name_orig = Name
        _Description_orig = Description
    End Sub

    ''' <summary>
    ''' Can be called by the UI to Cancel / Reset the edit session.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Reset()
        ' Writes the fields directly, so no PropertyChanged is raised and IsDirty keeps its value.
        _ID = _ID_orig
        _Name = _Name_orig
        _Description = _Description_orig
    End Sub
#End Region

End Class
