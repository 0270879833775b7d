Imports System.ComponentModel.Composition
Imports System.Data.Common
Imports Quarara.Core.UI

''' <summary>
''' Exported through MEF as an IModuleInitializer. Its PlugInID is the AppModule value the project
''' navigator stores with each CFI project link.
''' </summary>
<Export(GetType(IModuleInitializer))> <ExportMetadata("PlugInID", "Quarara.Valsavik.UI")> <ExportMetadata("ModuleName", "CFI")> <ExportMetadata("Description", "QUARARA Continuous Forest Inventory Module")>
Public Class VALSAVIKInitializer
    Inherits ModuleInitializerBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The project's connection is published as "DBConnectionTracker" only while a project is
    ''' being opened. At start-up, before any project is chosen, the controller gets no
    ''' connection and is not run.
    ''' </summary>
    Public Overrides Function Load() As IModuleController
        Dim cfiController As New VALSAVIKController(AppController)
        Dim connection = TryCast(AppController.GetItemByName("DBConnectionTracker"), DbConnectionStringBuilder)

        If connection IsNot Nothing Then
            cfiController.DBConnectionString = connection.ConnectionString
        End If

        Return cfiController
    End Function

    Public Overrides Function Run() As IModuleController
        Dim controller As IModuleController = Load()
        controller.Run()
        Return controller
    End Function

End Class
