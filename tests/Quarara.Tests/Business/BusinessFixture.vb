Imports System.Data.Common
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.ProjectManagement

''' <summary>
''' Each test gets a fresh copy of the sample project database and the business library built over
''' it the way the CFI module builds it (LibraryInitializer with a Jet connection string).
''' </summary>
Public MustInherit Class BusinessFixture

    ''' <summary>
    ''' Path of this test's database copy. The name hides IO.File, so the class has to be written in
    ''' full below.
    ''' </summary>
    Protected File As String
    Protected Library As LibraryInitializer
    Protected Facade As IValsavikBusinessFacade

    ''' <summary>
    ''' The sample project's last measurement period is Year1 and its current one is Year2.
    ''' </summary>
    Public Const Year1 As Integer = 2004
    Public Const Year2 As Integer = 2014

    <SetUp>
    Public Sub OpenSampleProject()
        File = SampleDatabase.Create()
        Library = Open(File)
        Facade = CType(Library.Facade, IValsavikBusinessFacade)
    End Sub

    <TearDown>
    Public Sub DeleteSampleProject()
        ' Also deletes the -wal and -shm files SQLite keeps beside a database in WAL mode.
        For Each name In {File, File & "-wal", File & "-shm"}
            IO.File.Delete(name)
        Next
    End Sub

    Protected Shared Function Open(databaseFile As String) As LibraryInitializer
        ' The Jet connection string is parsed into a builder, which is the form
        ' LibraryInitializeArgs takes.
        Dim connection As New DbConnectionStringBuilder With {.ConnectionString = SampleDatabase.JetConnectionString(databaseFile)}
        Dim initializer As New LibraryInitializer
        initializer.Initialize(New LibraryInitializeArgs(connection))
        Return initializer
    End Function

    Protected ReadOnly Property Controller As LibraryController
        Get
            ' The cast throws if the library was built with another controller type.
            Return CType(Library.Controller, LibraryController)
        End Get
    End Property

    Protected Function PlotID(plotNumber As Integer) As Guid
        For Each plot As IProjectPlot In Facade.GetProjectPlots(SampleDatabase.SampleProjectID)
            If plot.PlotNumber = plotNumber Then Return plot.PlotID
        Next
        ' Throws rather than returning an empty Guid, so a wrong plot number fails at once.
        Throw New ArgumentException("No plot " & plotNumber)
    End Function

End Class
