Option Explicit On

Imports System.Data.Common
Imports System.Data.OleDb
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik.Analysis
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Valsavik

''' <summary>
''' Holds the validation service and the loaded project and reservation. The project-dependent
''' properties are usable only after LoadProjectInfo succeeds.
''' </summary>
Public Class LibraryController
    Inherits LibraryControllerBase

    Private ControllerValidationService As ICFIValidationService

    Private _VALSAVIKTableInfo As ValsavikTableInfo = Nothing

    Private _cfiProject As Project = Nothing
    Private _cfiReservation As Reservation = Nothing


#Region "Properties"

    Public ReadOnly Property ValidationService As ICFIValidationService
        Get
            Return ControllerValidationService
        End Get
    End Property

    Public Property TableInfo As ValsavikTableInfo
        Get
            Return _VALSAVIKTableInfo
        End Get
        Set(value As ValsavikTableInfo)
            _VALSAVIKTableInfo = value
        End Set
    End Property

    ''' <summary>
    ''' CFIProject stays Nothing until a project load succeeds. Reading any of the period
    ''' properties before that throws NullReferenceException.
    ''' </summary>
    Public ReadOnly Property MeasurementPeriods As IProjectPeriods
        Get
            Return CFIProject.Periods
        End Get
    End Property

    Public ReadOnly Property CurrentMeasurementPeriod As IProjectPeriod
        Get
            Return CFIProject.Periods.CurrentMeasurementPeriod
        End Get
    End Property

    Public ReadOnly Property LastMeasurementPeriod As IProjectPeriod
        Get
            Return CFIProject.Periods.LastMeasurementPeriod
        End Get
    End Property


    Public ReadOnly Property TertiaryMeasurementPeriod As IProjectPeriod
        Get
            Return CFIProject.Periods.TertiaryMeasurementPeriod
        End Get
    End Property
#End Region

#Region "Project + Reservation"

    ''' <summary>
    ''' Information about the current Project. If no project has been directly assigned via LoadProjectInfo() then this information comes from the database.
    ''' </summary>
    ''' <remarks>Theoretically there should only ever be one project in a VALSAVIK 2.0 application as it is an evolution form of the firmly stand-alone VALSAVIK 1.0</remarks>
    Public ReadOnly Property CFIProject As Project
        Get
            Return _cfiProject
        End Get
    End Property

    ''' <summary>
    ''' The ID of the Project
    ''' </summary>
    Public ReadOnly Property ProjectID As Guid
        Get
            Return CFIProject.ProjectID
        End Get
    End Property

    ''' <summary>
    ''' Information about the current Reservation. Based upon the loaded Project.
    ''' </summary>
    Public ReadOnly Property CFIReservation As Reservation
        Get
            Return _cfiReservation
        End Get
    End Property

    ''' <summary>
    ''' The project-associated Reservation's Code.
    ''' </summary>
    Public ReadOnly Property ProjectReservationCode() As String
        Get
            ' This requires a loaded reservation. It throws NullReferenceException while
            ' CFIReservation is Nothing.
            Return CFIReservation.Code
        End Get
    End Property

    ''' <summary>
    ''' The project-associated Reservation's Name.
    ''' </summary>
    Public ReadOnly Property ProjectReservationName() As String
        Get
            Return CFIReservation.Name
        End Get
    End Property

    ''' <summary>
    ''' Interim Plot Tree Tracking method adopted for the Current Project.
    ''' </summary>
    Public ReadOnly Property ProjectTreeTracking As TreeTrackingType
        Get
            Return CFIProject.ProjectTreeTracking
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The validation service is created and given its connection string before its error
    ''' checks are preloaded for Plot, Tree and Regen. Project loading comes last, so if it
    ''' throws, the validation service is already in place but CFIProject stays Nothing.
    ''' </summary>
    Public Overrides Sub Run(controllerInfo As Core.LibraryInitializeArgs)
        'Call run command of base
        MyBase.Run(controllerInfo)

        '# initialize
        ControllerValidationService = New CFIValidationServiceInitializer().GetService(controllerInfo.ErrorCheckingServiceName)

        '*********************************
        '* Add any text error code laoding
        '*  code to run prior to pre-fetching
        '*  the database error codes
        ControllerValidationService.ConnectionString = controllerInfo.ConnectionStringBuilder.ConnectionString

        'fetch all error codes for specifici tables
        ControllerValidationService.PreLoadErrorChecks(New Type() {GetType(Plot), GetType(Tree), GetType(Regen)})
        '*
        '*********************************


        '· Try to load the TPA Project info
        LoadProjectInfo()

    End Sub

    ''' <summary>
    ''' Takes an object reference and builds and returns the appropriate query definition that
    ''' corresponds to that object. Returns Nothing if it fails to find the appropriate query definition.
    ''' </summary>
    ''' <param name="requestingObject">The object type to construct a QueryDefinition for.</param>
    Public Function QueryDefinitionFactory(requestingObject As Object) As IQueryDefinition
        ' Passing Nothing throws NullReferenceException at GetType. Any type without a
        ' matching Case returns Nothing.
        Dim theReturnQueryDefinition As IQueryDefinition = Nothing
        Dim theType As Type = requestingObject.GetType

        ' Matching uses Type.Name alone, so any type with the same short name from another
        ' namespace maps to the same definition.
        Select Case theType.Name
            Case GetType(Region).Name
                theReturnQueryDefinition = New RegionQueryDefinition
            Case GetType(Agency).Name
                theReturnQueryDefinition = New AgencyQueryDefinition
            Case GetType(Reservation).Name
                theReturnQueryDefinition = New ReservationQueryDefinition
            ' The Periods and Plots collections share the Project definition, while a single
            ' Period has its own definition.
            Case GetType(Project).Name, GetType(ProjectPeriods).Name, GetType(ProjectPlots).Name   'If asked to return a Project query, Periods, or Plots query
                theReturnQueryDefinition = New ProjectQueryDefinition   'Build Project query
            Case GetType(Period).Name        'Project period
                theReturnQueryDefinition = New PeriodQueryDefinition
            Case GetType(Plot).Name, GetType(PlotTrees).Name, GetType(PlotRegenList).Name, GetType(PlotNumberList).Name, GetType(PlotProcessListItem).Name
                theReturnQueryDefinition = New PlotQueryDefinition
            Case GetType(Tree).Name      'Tree data object
                theReturnQueryDefinition = New TreeQueryDefinition
            Case GetType(Regen).Name     'Regen data object
                theReturnQueryDefinition = New RegenQueryDefinition
            Case GetType(AnalysisRun).Name
                theReturnQueryDefinition = New AnalysisRunQueryDefinition
            Case GetType(AppColumn).Name
                theReturnQueryDefinition = New AppColumnQueryDefinition
            Case GetType(Species).Name
                theReturnQueryDefinition = New SpeciesQueryDefinition
        End Select

        Return theReturnQueryDefinition

    End Function

    ''' <summary>
    ''' Only the ID lookup sits inside the Try. The load call after it raises its own
    ''' LibraryControllerException, so those errors are not wrapped twice.
    ''' </summary>
    Public Overridable Sub LoadProjectInfo()
        Dim theProjectID As Guid = Guid.Empty

        Try
            'Get the Project ID associated with this library
            Dim theDBFactory As DbProviderFactory = DbProviderFactories.GetFactory("System.Data.OleDb")

            'Create a database connection
            Using theConn As DbConnection = theDBFactory.CreateConnection
                theConn.ConnectionString = DatabaseConnectionString
                theConn.Open()

                Using theCmd As DbCommand = theConn.CreateCommand
                    theCmd.CommandType = CommandType.StoredProcedure
                    theCmd.CommandText = "GetProjectID"
                    ' ExecuteScalar returns Nothing when the procedure yields no row. In that
                    ' case theProjectID keeps its default value and loading still proceeds
                    ' with it.
                    Dim result = theCmd.ExecuteScalar

                    ' A DBNull result fails the Guid cast here, and the catch block below
                    ' wraps it.
                    theProjectID = If(result Is Nothing, Nothing, CType(result, Guid))
                End Using
            End Using
        Catch ex As Exception
            Throw New LibraryControllerException(String.Format("Encountered an error executing {0} stored procedure.", "GetProjectID"), ex)
        End Try

        'Load the info
        LoadProjectInfo(theProjectID)
    End Sub

    ''' <summary>
    ''' Loads the project and reservation
    ''' </summary>
    ''' <param name="projectID">The Project ID to load specific to the Project object</param>
    Public Overridable Sub LoadProjectInfo(ByVal projectID As Guid)
        ' The project must load before the reservation, because the reservation ID is read
        ' from the loaded project.
        Try
            'Load the project
            _cfiProject = Project.GetProject(Me, projectID)
        Catch ex As Exception
            Throw New LibraryControllerException("Encountered an error loading project information.", ex)
        End Try

        'Load the reservation
        LoadReservationInfo(CFIProject.ReservationID)
    End Sub

    ''' <summary>
    ''' Loads the reservation and sets the Reservation Code value for the library
    ''' </summary>
    ''' <param name="reservationID">The Reservation ID to load specific to the Reservation object</param>
    Public Overridable Sub LoadReservationInfo(ByVal reservationID As Guid)
        Try
            'Load the reservation
            _cfiReservation = Reservation.GetReservation(Me, reservationID)
        Catch ex As Exception
            Throw New LibraryControllerException("Encountered an error loading reservation information.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "N/A" when no row comes back or when SpeciesName is null. Only the first row is
    ''' read.
    ''' </summary>
    Public Function GetSpeciesName(ByVal speciescode As Integer) As String
        'Return variable
        Dim GetSpeciesNameRetVal As String = "N/A"

        ' OLE DB binds stored procedure parameters by position and not by name, so SpeciesCode
        ' must remain the procedure's first parameter.
        Try
            'Create a new connection
            Using theconn As New OleDbConnection(DatabaseConnectionString)
                'Open the connection
                theconn.Open()

                'Create the command
                Using theCommand = theconn.CreateCommand
                    'Set the type to stored procedure
                    theCommand.CommandType = CommandType.StoredProcedure

                    'Set the stored procedure name
                    theCommand.CommandText = "VALSAVIK_GetSpeciesName"

                    'Add Parameters
                    theCommand.Parameters.AddWithValue("SpeciesCode", speciescode)

                    'Execute the reader
                    Using theReader = theCommand.ExecuteReader()
                        'Traverse the results
                        If theReader.HasRows Then
                            'Read the row
                            theReader.Read()

                            'Get the Species Name
                            If Not theReader.IsDBNull(theReader.GetOrdinal("SpeciesName")) Then
                                GetSpeciesNameRetVal = theReader.GetString(theReader.GetOrdinal("SpeciesName"))
                            End If

                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New LibraryControllerException(String.Format("Encountered an error executing {0} stored procedure.", "VALSAVIK_GetSpeciesName"), ex)
        End Try

        'Return
        Return GetSpeciesNameRetVal
    End Function

    ''' <summary>
    ''' Returns plot types ordered by PlotTypeID. An empty table yields an empty list, never
    ''' Nothing.
    ''' </summary>
    Public Function GetPlotTypes() As IList(Of PlotTypeListItem)
        'The Return value
        Dim GetPlotTypesRetVal As IList(Of PlotTypeListItem) = New List(Of PlotTypeListItem)

        Try
            'Create connection
            Using theConnection As New OleDbConnection(DatabaseConnectionString)
                'Open the connection
                theConnection.Open()

                'Create the command
                Using theCommand = theConnection.CreateCommand

                    'The type is text
                    theCommand.CommandType = CommandType.Text

                    'Set the text
                    theCommand.CommandText = "SELECT PlotTypeID, Description FROM PlotTypeCodes Order By PlotTypeID"

                    'Execute the reader
                    Using theReader = theCommand.ExecuteReader()
                        'Traverse
                        While theReader.Read
                            ' GetString throws on a null Description, so a single null row
                            ' fails the whole call through the catch block below.
                            GetPlotTypesRetVal.Add(New PlotTypeListItem(theReader.GetInt32(theReader.GetOrdinal("PlotTypeID")),
                                theReader.GetString(theReader.GetOrdinal("Description"))))
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' With no format arguments, String.Format returns the text unchanged.
            Throw New LibraryControllerException(String.Format("Encountered an error attempting to return PlotTypeCodes."), ex)
        End Try

        'Return
        Return GetPlotTypesRetVal
    End Function
End Class

''' <summary>
''' Builds the controller and facade instances that the library base exposes through Controller
''' and Facade.
''' </summary>
Public Class LibraryInitializer
    Inherits LibraryInitializerBase

    Private InitializerFacade As ILibraryFacade
    Private InitializerController As ILibraryController


    Public Overrides ReadOnly Property Facade As ILibraryFacade
        Get
            Return InitializerFacade
        End Get
    End Property

    Public Overrides ReadOnly Property Controller As ILibraryController
        Get
            Return InitializerController
        End Get
    End Property

    ''' <summary>
    ''' Creates the controller and its TableInfo without calling Run, so the validation service
    ''' and project info are not loaded yet.
    ''' </summary>
    Public Overrides Sub BuildLibraryController()
        'Initialize
        InitializerController = New LibraryController

        'Initialize data components
        With CType(InitializerController, LibraryController)
            ' TableInfo receives the controller itself, so the controller must be assigned
            ' before this line runs.
            .TableInfo = New ValsavikTableInfo(InitializerController)
        End With

    End Sub

    Public Overrides Sub BuildLibraryFacade()
        'Initialize the facade
        InitializerFacade = New ValsavikBusinessFacade
    End Sub
End Class
