' Holds one tree species' codes, names, taxonomy and merchandising standards, loaded from the
' database by species code and exposed only through read-only properties. DefineSpecies is the
' public way to build one. It calls the private constructor, which sets default values, reads the
' species row through Fetch, and then asks SpeciesMerchStandards for the standards of the same
' code. No method here writes data back to the database.
Option Explicit On
Option Strict On
Imports System.Data.Common
Imports System.Data.OleDb

Namespace Inventory
    Public Class Species
        Implements ISpecies

        ''' <summary>
        ''' Set only by the loading constructor, and Fetch needs it for the connection string.
        ''' </summary>
        Private _Controller As LibraryController = Nothing

        ' Primary Properties
        Private _SpeciesID As Guid
        ''' <summary>
        ''' Stays 0 when no species row is found, because Fetch only overwrites it from a non-null
        ''' column.
        ''' </summary>
        Private _SpeciesCode As Integer
        Private _SpeciesName As String
        Private _CoopSpeciesCode As String
        Private _NickName As String
        Private _Family As String
        Private _Genus As String
        Private _Species As String
        ' Secondary Properties
        Private _MerchStandards As ISpeciesMerchStandards
        ' Validation Properties
        Private _CreatedDate As Date
        Private _UpdDate As Date
        Private _UpdUser As String
        Private _isDeleted As Boolean
        Private _isPurged As Boolean
        Private _isDirty As Boolean
        Private _isNew As Boolean

        ' Primary Properties
        Public ReadOnly Property SpeciesID As Guid Implements ISpecies.SpeciesID
            Get
                Return _SpeciesID
            End Get
        End Property

        Public ReadOnly Property SpeciesCode As Integer Implements ISpecies.SpeciesCode
            Get
                Return _SpeciesCode
            End Get
        End Property

        Public ReadOnly Property SpeciesName As String Implements ISpecies.SpeciesName
            Get
                Return _SpeciesName
            End Get
        End Property

        Public ReadOnly Property CoopSpeciesCode As String Implements ISpecies.CoopSpeciesCode
            Get
                Return _CoopSpeciesCode
            End Get
        End Property

        Public ReadOnly Property NickName As String Implements ISpecies.NickName
            Get
                Return _NickName
            End Get
        End Property

        Public ReadOnly Property Family As String Implements ISpecies.Family
            Get
                Return _Family
            End Get
        End Property

        Public ReadOnly Property Genus As String Implements ISpecies.Genus
            Get
                Return _Genus
            End Get
        End Property

        Public ReadOnly Property Species As String
            Get
                Return _Species
            End Get
        End Property

        ' Secondary Properties
        Public ReadOnly Property MerchStandards As ISpeciesMerchStandards Implements ISpecies.MerchStandards
            Get
                Return _MerchStandards
            End Get
        End Property

        ' Validation Properties
        Public ReadOnly Property CreatedDate As Date
            Get
                Return _CreatedDate
            End Get
        End Property

        Public ReadOnly Property UpdatedDate As Date
            Get
                Return _UpdDate
            End Get
        End Property

        Public ReadOnly Property LastUpdateUser As String
            Get
                Return _UpdUser
            End Get
        End Property

        Public ReadOnly Property IsDeleted As Boolean
            Get
                Return _isDeleted
            End Get
        End Property

        Public ReadOnly Property IsPurged As Boolean
            Get
                Return _isPurged
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean
            Get
                Return _isDirty
            End Get
        End Property

        Public ReadOnly Property IsNew As Boolean
            Get
                Return _isNew
            End Get
        End Property

        ''' <summary>
        ''' Gives every field a non-null default: a fresh Guid, code 0, empty strings, today's date
        ''' for both dates and "N/A" as the user.
        ''' </summary>
        Private Sub New()
            ' force the use of the special new statements
            _SpeciesID = System.Guid.NewGuid()
            _SpeciesCode = 0
            _SpeciesName = String.Empty
            _CoopSpeciesCode = String.Empty
            _NickName = String.Empty
            _Family = String.Empty
            _Genus = String.Empty
            _Species = String.Empty
            _MerchStandards = Nothing
            _CreatedDate = Today()
            _UpdDate = Today()
            _UpdUser = "N/A"
            _isDeleted = False
            _isPurged = False
            _isDirty = False
            _isNew = True
        End Sub

        ''' <summary>
        ''' Defaults are set before Fetch because Fetch only overwrites columns that come back
        ''' non-null. If no row matches, the object keeps the fresh Guid, code 0 and empty strings,
        ''' and IsNew stays True.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController,
                        ByVal speciesCode As Int16)
            ' force the use of the special new statements
            _SpeciesID = System.Guid.NewGuid()
            _SpeciesCode = 0
            _SpeciesName = String.Empty
            _CoopSpeciesCode = String.Empty
            _NickName = String.Empty
            _Family = String.Empty
            _Genus = String.Empty
            _Species = String.Empty
            _MerchStandards = Nothing
            _CreatedDate = Today()
            _UpdDate = Today()
            _UpdUser = "N/A"
            _isDeleted = False
            _isPurged = False
            _isDirty = False
            _isNew = True
            ' _Controller must be assigned before Fetch runs, since Fetch opens its connection
            ' from it.
            _Controller = controller
            Fetch(speciesCode)
            ' Merch standards are looked up with the caller's code, not with the SpeciesCode read
            ' from the row, so this lookup runs even when Fetch found no row.
            _MerchStandards = SpeciesMerchStandards.DefineMerchStandards(controller, speciesCode)
        End Sub

        ''' <summary>
        ''' Each call builds a new object and runs a fresh species query and standards lookup.
        ''' Nothing is cached here, so two calls with the same code produce two separate objects.
        ''' </summary>
        Public Shared Function DefineSpecies(ByVal controller As LibraryController,
                                             ByVal speciesCode As Int16) As Species
            Return New Species(controller, speciesCode)
        End Function

        ''' <summary>
        ''' Only the first row returned is read. Column names must match the output of
        ''' VALSAVIK_GetSpecies, because GetOrdinal throws for a name that is not present.
        ''' </summary>
        Private Sub Fetch(ByVal speciesCode As Int16)
            ' The connection, command and reader are each disposed by their Using blocks, so
            ' nothing stays open after Fetch returns, even when a read throws.
            Using myConnection As OleDbConnection = New OleDbConnection(_Controller.DatabaseConnectionString)
                myConnection.Open()
                Using dbCmd As OleDbCommand = myConnection.CreateCommand()
                    dbCmd.CommandType = CommandType.StoredProcedure
                    dbCmd.CommandText = "VALSAVIK_GetSpecies"
                    ' The Int16 code is passed as it is, so AddWithValue infers a 16-bit parameter
                    ' type from it.
                    dbCmd.Parameters.AddWithValue("SpeciesCode", speciesCode)
                    Using dbReader As OleDbDataReader = dbCmd.ExecuteReader()
                        If dbReader.Read() Then

                        ' Each column is tested for DBNull first, because the typed getters throw
                        ' on a null value. A null column leaves the constructor's default in
                        ' place.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("SpeciesID")) Then _SpeciesID = dbReader.GetGuid(dbReader.GetOrdinal("SpeciesID"))
                        ' GetInt32 requires this column to come back as a 32-bit integer. A column
                        ' of another numeric type makes the getter throw InvalidCastException.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("SpeciesCode")) Then _SpeciesCode = dbReader.GetInt32(dbReader.GetOrdinal("SpeciesCode"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("SpeciesName")) Then _SpeciesName = dbReader.GetString(dbReader.GetOrdinal("SpeciesName"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("CoopSpeciesCode")) Then _CoopSpeciesCode = dbReader.GetString(dbReader.GetOrdinal("CoopSpeciesCode"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("NickName")) Then _NickName = dbReader.GetString(dbReader.GetOrdinal("NickName"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Family")) Then _Family = dbReader.GetString(dbReader.GetOrdinal("Family"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Genus")) Then _Genus = dbReader.GetString(dbReader.GetOrdinal("Genus"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Species")) Then _Species = dbReader.GetString(dbReader.GetOrdinal("Species"))
                        End If
                    End Using
                End Using
            End Using
        End Sub

    End Class
End Namespace
