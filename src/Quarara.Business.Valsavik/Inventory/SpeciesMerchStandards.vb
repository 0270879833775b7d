Option Explicit On
Option Strict On
Imports System.Data.Common
Imports System.Data.OleDb

Namespace Inventory
    ''' <summary>
    ''' Read-only merchantability standards for one species code, loaded from
    ''' VALSAVIK_GetMerchStandards. In the shown code, instances are built only through
    ''' DefineMerchStandards.
    ''' </summary>
    Public Class SpeciesMerchStandards
        Implements ISpeciesMerchStandards

        ''' <summary>
        ''' Only Fetch reads this, to get the connection string. The parameterized constructor
        ''' assigns it just before calling Fetch, and the parameterless constructor leaves it
        ''' Nothing.
        ''' </summary>
        Private _Controller As LibraryController = Nothing

        ''' <summary>
        ''' This comes from the returned row, not from the argument. For example,
        ''' DefineMerchStandards(controller, 12) with no matching row makes Fetch return early, and
        ''' this stays 0, so callers cannot read the requested code back from an empty result.
        ''' </summary>
        Private _SpeciesCode As Integer
        ''' <summary>
        ''' GetGuid does no conversion, so the BIAProjectID column has to arrive as a Guid. A text
        ''' column throws InvalidCastException.
        ''' </summary>
        Private _BIAProjectID As Guid
        ''' <summary>
        ''' This field and the Integer fields through _LogLength each load from one underscored
        ''' column in Fetch, such as Woodland_Key. Each keeps 0 when its column is DBNull or no row
        ''' is read.
        ''' </summary>
        Private _WoodlandKey As Integer
        Private _CFIIndex As Integer
        Private _CUFTTopDOB As Integer
        Private _BDFTTopDOB As Integer
        Private _DBHFrequencyMin As Integer
        Private _DBHBasalAreaMin As Integer
        Private _CUFTMinDBH As Integer
        Private _BDFTMinDBH As Integer
        Private _LogLength As Integer
        ''' <summary>
        ''' This field backs the VolumeEquation property and holds the Volume_Equation column.
        ''' </summary>
        Private _VolumeEquation As String
        Private _ScaleRule As Integer
        ''' <summary>
        ''' This is tied to _TaperCoopSubregion only by being read from the same row. Nothing here
        ''' checks that the two values agree.
        ''' </summary>
        Private _TaperCoop As String
        Private _TaperCoopSubregion As Integer
        ''' <summary>
        ''' The equation fields hold whatever text the row contains. Nothing in this class parses or
        ''' validates that text.
        ''' </summary>
        Private _SiteIndexEquation As String
        Private _FormClassEquation As String
        Private _TotalHeightEquation As String
        Private _CUFTHeightEquation As String
        Private _BDFTHeightEquation As String
        ' Validation Properties
        Private _CreatedDate As Date
        ''' <summary>
        ''' Fetch reads no date or user columns. _CreatedDate and _UpdDate therefore always hold the
        ''' day the object was built, and _UpdUser always holds N/A.
        ''' </summary>
        Private _UpdDate As Date
        Private _UpdUser As String
        ''' <summary>
        ''' No method assigns these four flags after the constructors. Every instance reports
        ''' IsDeleted and IsPurged as False, IsDirty as False and IsNew as True, even after Fetch
        ''' has loaded a row.
        ''' </summary>
        Private _isDeleted As Boolean
        Private _isPurged As Boolean
        Private _isDirty As Boolean
        Private _isNew As Boolean

        ''' <summary>
        ''' Every property is get-only, and no method changes a field once construction ends. Values
        ''' are fixed when DefineMerchStandards returns, and repeated reads give the same result.
        ''' </summary>
        Public ReadOnly Property SpeciesCode As Integer Implements ISpeciesMerchStandards.SpeciesCode
            Get
                Return _SpeciesCode
            End Get
        End Property

        Public ReadOnly Property BIAProjectID As Guid Implements ISpeciesMerchStandards.BIAProjectID
            Get
                Return _BIAProjectID
            End Get
        End Property

        Public ReadOnly Property WoodlandKey As Integer Implements ISpeciesMerchStandards.WoodlandKey
            Get
                Return _WoodlandKey
            End Get
        End Property

        Public ReadOnly Property CFIIndex As Integer Implements ISpeciesMerchStandards.CFIIndex
            Get
                Return _CFIIndex
            End Get
        End Property

        Public ReadOnly Property CUFTTopDOB As Integer Implements ISpeciesMerchStandards.CUFTTopDOB
            Get
                Return _CUFTTopDOB
            End Get
        End Property

        Public ReadOnly Property BDFTTopDOB As Integer Implements ISpeciesMerchStandards.BDFTTopDOB
            Get
                Return _BDFTTopDOB
            End Get
        End Property

        Public ReadOnly Property DBHFrequencyMin As Integer Implements ISpeciesMerchStandards.DBHFrequencyMin
            Get
                Return _DBHFrequencyMin
            End Get
        End Property

        Public ReadOnly Property DBHBasalAreaMin As Integer Implements ISpeciesMerchStandards.DBHBasalAreaMin
            Get
                Return _DBHBasalAreaMin
            End Get
        End Property

        Public ReadOnly Property CUFTMinDBH As Integer Implements ISpeciesMerchStandards.CUFTMinDBH
            Get
                Return _CUFTMinDBH
            End Get
        End Property

        Public ReadOnly Property BDFTMinDBH As Integer Implements ISpeciesMerchStandards.BDFTMinDBH
            Get
                Return _BDFTMinDBH
            End Get
        End Property

        Public ReadOnly Property LogLength As Integer Implements ISpeciesMerchStandards.LogLength
            Get
                Return _LogLength
            End Get
        End Property

        Public ReadOnly Property VolumeEquation As String Implements ISpeciesMerchStandards.VolumeEquation
            Get
                Return _VolumeEquation
            End Get
        End Property

        Public ReadOnly Property ScaleRule As Integer Implements ISpeciesMerchStandards.ScaleRule
            Get
                Return _ScaleRule
            End Get
        End Property

        ''' <summary>
        ''' Like the equation properties, this returns String.Empty rather than Nothing when
        ''' Taper_Coop was DBNull or no row was read, so String.IsNullOrEmpty tests both cases the
        ''' same way.
        ''' </summary>
        Public ReadOnly Property TaperCoop As String Implements ISpeciesMerchStandards.TaperCoop
            Get
                Return _TaperCoop
            End Get
        End Property

        Public ReadOnly Property TaperCoopSubregion As Integer Implements ISpeciesMerchStandards.TaperCoopSubregion
            Get
                Return _TaperCoopSubregion
            End Get
        End Property

        Public ReadOnly Property SiteIndexEquation As String Implements ISpeciesMerchStandards.SiteIndexEquation
            Get
                Return _SiteIndexEquation
            End Get
        End Property

        Public ReadOnly Property FormClassEquation As String Implements ISpeciesMerchStandards.FormClassEquation
            Get
                Return _FormClassEquation
            End Get
        End Property

        Public ReadOnly Property TotalHeightEquation As String Implements ISpeciesMerchStandards.TotalHeightEquation
            Get
                Return _TotalHeightEquation
            End Get
        End Property

        Public ReadOnly Property CUFTHeightEquation As String Implements ISpeciesMerchStandards.CUFTHeightEquation
            Get
                Return _CUFTHeightEquation
            End Get
        End Property

        Public ReadOnly Property BDFTHeightEquation As String Implements ISpeciesMerchStandards.BDFTHeightEquation
            Get
                Return _BDFTHeightEquation
            End Get
        End Property

        ' Validation Properties
        Public ReadOnly Property CreatedDate As Date
            Get
                ' This is the local date at midnight from Today, taken when the constructor ran.
                ' It is not a stored timestamp, so two objects built on the same day return equal
                ' values.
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
        ''' Zero, Guid.Empty and empty strings are the "not set" values. After Fetch, a stored zero
        ''' cannot be told apart from a null column.
        ''' </summary>
        Private Sub New()
            ' force the use of the special new statements
            _SpeciesCode = 0
            _BIAProjectID = System.Guid.Empty
            _WoodlandKey = 0
            _CFIIndex = 0
            _CUFTTopDOB = 0
            _BDFTTopDOB = 0
            _DBHFrequencyMin = 0
            _DBHBasalAreaMin = 0
            _CUFTMinDBH = 0
            _BDFTMinDBH = 0
            _LogLength = 0
            _VolumeEquation = String.Empty
            _ScaleRule = 0
            _TaperCoop = String.Empty
            _TaperCoopSubregion = 0
            _SiteIndexEquation = String.Empty
            _FormClassEquation = String.Empty
            _TotalHeightEquation = String.Empty
            _CUFTHeightEquation = String.Empty
            _BDFTHeightEquation = String.Empty
            _CreatedDate = Today()
            _UpdDate = Today()
            _UpdUser = "N/A"
            _isDeleted = False
            _isPurged = False
            _isDirty = False
            _isNew = True
        End Sub

        ''' <summary>
        ''' Every field is reset before Fetch, so DBNull columns keep these defaults. _SpeciesCode
        ''' starts at 0 and comes only from the Species_Code column. A null Species_Code therefore
        ''' leaves 0, not the requested code.
        ''' </summary>
        Private Sub New(ByVal controller As LibraryController,
                        ByVal speciesCode As Integer)
            ' force the use of the special new statements
            _SpeciesCode = 0
            ' These assignments repeat the parameterless constructor's defaults line for line
            ' instead of chaining to it. A changed default has to be changed in both constructors
            ' to keep the two paths alike.
            _BIAProjectID = System.Guid.Empty
            _WoodlandKey = 0
            _CFIIndex = 0
            _CUFTTopDOB = 0
            _BDFTTopDOB = 0
            _DBHFrequencyMin = 0
            _DBHBasalAreaMin = 0
            _CUFTMinDBH = 0
            _BDFTMinDBH = 0
            _LogLength = 0
            _VolumeEquation = String.Empty
            _ScaleRule = 0
            _TaperCoop = String.Empty
            _TaperCoopSubregion = 0
            _SiteIndexEquation = String.Empty
            _FormClassEquation = String.Empty
            _TotalHeightEquation = String.Empty
            _CUFTHeightEquation = String.Empty
            _BDFTHeightEquation = String.Empty
            _CreatedDate = Today()
            _UpdDate = Today()
            _UpdUser = "N/A"
            _isDeleted = False
            _isPurged = False
            _isDirty = False
            _isNew = True
            ' The controller must be assigned before Fetch, because Fetch opens its connection
            ' from it.
            _Controller = controller
            ' If Open, the query or any column read throws, the exception leaves this constructor,
            ' and DefineMerchStandards returns no object.
            Fetch(speciesCode)
        End Sub

        ''' <summary>
        ''' Each call builds a new object and opens its own connection for one query. Nothing is
        ''' cached, so every species load also pays for this query.
        ''' </summary>
        Public Shared Function DefineMerchStandards(ByVal controller As LibraryController,
                                                    ByVal speciesCode As Integer) As SpeciesMerchStandards
            ' controller must not be Nothing, because Fetch reads its DatabaseConnectionString
            ' before any query runs.
            Return New SpeciesMerchStandards(controller, speciesCode)
        End Function

        ''' <summary>
        ''' Only the first row is read. If several rows match, the row used depends on the ordering
        ''' of the stored query. Column names here use underscores while the parameter is named
        ''' SpeciesCode. Every name must match the query output exactly, or GetOrdinal throws.
        ''' </summary>
        Private Sub Fetch(ByVal speciesCode As Integer)
            ' The nested Using blocks dispose in reverse order: reader, then command, then
            ' connection. They run on every exit path, including the early Return when no row
            ' comes back and any exception.
            Using myConnection As OleDbConnection = New OleDbConnection(_Controller.DatabaseConnectionString)
                myConnection.Open()
                Using dbCmd As OleDbCommand = myConnection.CreateCommand()
                    dbCmd.CommandType = CommandType.StoredProcedure
                    dbCmd.CommandText = "VALSAVIK_GetMerchStandards"
                    ' OLE DB binds parameters by position, not by name, so this one value fills
                    ' the stored query's first parameter whatever it is called there. AddWithValue
                    ' infers the OLE DB type from the Integer argument.
                    dbCmd.Parameters.AddWithValue("SpeciesCode", speciesCode)
                    Using dbReader As OleDbDataReader = dbCmd.ExecuteReader()
                        ' Every field below is read only when its column is not DBNull. Otherwise
                        ' the constructor default stays in place.
                        If Not dbReader.Read() Then Return

                        ' GetInt32 requires a 32-bit integer column. A Short or Double column
                        ' throws InvalidCastException instead of being converted.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Species_Code")) Then _SpeciesCode = dbReader.GetInt32(dbReader.GetOrdinal("Species_Code"))
                        ' A null project keeps Guid.Empty.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("BIAProjectID")) Then _BIAProjectID = dbReader.GetGuid(dbReader.GetOrdinal("BIAProjectID"))
                        ' Each column is looked up by name twice, once for IsDBNull and once for
                        ' the typed read. GetOrdinal falls back to a case-insensitive match, but a
                        ' name that is absent throws IndexOutOfRangeException and stops the load
                        ' at that column.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Woodland_Key")) Then _WoodlandKey = dbReader.GetInt32(dbReader.GetOrdinal("Woodland_Key"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("CFI_Index")) Then _CFIIndex = dbReader.GetInt32(dbReader.GetOrdinal("CFI_Index"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("CUFT_Top_DOB")) Then _CUFTTopDOB = dbReader.GetInt32(dbReader.GetOrdinal("CUFT_Top_DOB"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("BDFT_Top_DOB")) Then _BDFTTopDOB = dbReader.GetInt32(dbReader.GetOrdinal("BDFT_Top_DOB"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("DBH_Frequency_Min")) Then _DBHFrequencyMin = dbReader.GetInt32(dbReader.GetOrdinal("DBH_Frequency_Min"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("DBH_BasalArea_Min")) Then _DBHBasalAreaMin = dbReader.GetInt32(dbReader.GetOrdinal("DBH_BasalArea_Min"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("CUFT_Min_DBH")) Then _CUFTMinDBH = dbReader.GetInt32(dbReader.GetOrdinal("CUFT_Min_DBH"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("BDFT_Min_DBH")) Then _BDFTMinDBH = dbReader.GetInt32(dbReader.GetOrdinal("BDFT_Min_DBH"))
                        ' The reads run in a fixed order and assign as they go. A cast failure on
                        ' Log_Length, for example, happens after Species_Code through BDFT_Min_DBH
                        ' are already set, but the exception still discards the whole object.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Log_Length")) Then _LogLength = dbReader.GetInt32(dbReader.GetOrdinal("Log_Length"))
                        ' Equation columns are read as strings. A null column leaves String.Empty,
                        ' never Nothing.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Volume_Equation")) Then _VolumeEquation = dbReader.GetString(dbReader.GetOrdinal("Volume_Equation"))
                        ' Scale_Rule and Taper_Coop_Subregion follow the same 32-bit integer rule
                        ' as the other GetInt32 reads.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Scale_Rule")) Then _ScaleRule = dbReader.GetInt32(dbReader.GetOrdinal("Scale_Rule"))
                        ' GetString does no conversion either, so Taper_Coop must be a text
                        ' column. A numeric column throws InvalidCastException instead of being
                        ' formatted.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Taper_Coop")) Then _TaperCoop = dbReader.GetString(dbReader.GetOrdinal("Taper_Coop"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Taper_Coop_Subregion")) Then _TaperCoopSubregion = dbReader.GetInt32(dbReader.GetOrdinal("Taper_Coop_Subregion"))
                        ' The equation texts are copied exactly as stored, because nothing here
                        ' trims or normalizes them.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Site_Index_Equation")) Then _SiteIndexEquation = dbReader.GetString(dbReader.GetOrdinal("Site_Index_Equation"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Form_Class_Equation")) Then _FormClassEquation = dbReader.GetString(dbReader.GetOrdinal("Form_Class_Equation"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("Total_Height_Equation")) Then _TotalHeightEquation = dbReader.GetString(dbReader.GetOrdinal("Total_Height_Equation"))
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("CUFT_Height_Equation")) Then _CUFTHeightEquation = dbReader.GetString(dbReader.GetOrdinal("CUFT_Height_Equation"))
                        ' This is the last column read. The Using blocks then close the reader
                        ' while it is still on that first row, so any later rows are dropped.
                        If Not dbReader.IsDBNull(dbReader.GetOrdinal("BDFT_Height_Equation")) Then _BDFTHeightEquation = dbReader.GetString(dbReader.GetOrdinal("BDFT_Height_Equation"))
                    End Using
                End Using
            End Using
        End Sub
    End Class
End Namespace
