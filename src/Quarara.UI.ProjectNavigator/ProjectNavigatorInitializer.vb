' Exposes the project navigator module for discovery through MEF export metadata and builds its
' controller. Load creates the controller and copies the catalog provider and connection string
' from the first configuration entry matching the catalog key; Run loads the controller, then runs
' it.
Imports System.ComponentModel.Composition
Imports Quarara.UI.Core
Imports System.Configuration


<ExportMetadata("PlugInID", "Quarara.UI.ProjectNavigator")> _
<ExportMetadata("Description", "QUARARA Project Navigation Panel Module")> _
<ExportMetadata("ModuleName", "Project Navigator")> _
<Export(GetType(IModuleInitializer))> _
Public Class ProjectNavigatorInitializer
    Inherits ModuleInitializerBase

    Public Overrides Function Load() As IModuleController

        Dim controller As New ProjectNavigatorController(AppController)
        Dim connstrings As ConnectionStringSettingsCollection = ConfigurationManager.ConnectionStrings

        If Not (connstrings Is Nothing) Then
            For Each connstring As ConnectionStringSettings In connstrings
                ' Only the text after the last dot is compared, so "X.AppCatalogConnectionString"
                ' matches; a name with no dot is compared whole, since LastIndexOf returns -1.
                Dim connname As String = connstring.Name.Substring(connstring.Name.LastIndexOf(".") + 1)
                If connname.Equals("AppCatalogConnectionString") Then
                    ' One configured provider name is replaced by a different invariant name
                    ' before being stored; every other name passes through unchanged.
                    If connstring.ProviderName.Equals("Microsoft.SqlServerCe.Client.3.5") Then
                        controller.DBNetProviderType = "System.Data.SqlServerCe.3.5"
                    Else
                        controller.DBNetProviderType = connstring.ProviderName
                    End If
                    controller.DBConnectionString = connstring.ConnectionString
                    Exit For
                End If
            Next connstring
        End If

        Return controller
    End Function

    Public Overrides Function Run() As IModuleController
        Dim controller As IModuleController

        controller = Load()
        controller.Run()
        Return controller
    End Function
End Class
