' Exported through MEF as a module initializer. Load builds a ProjectNavigatorController and
' copies the catalog provider and connection string from the application configuration into it.
' Run then calls Load and the controller's Run.
Imports System.ComponentModel.Composition
Imports System.Configuration
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms

<Export(GetType(IModuleInitializer))> <ExportMetadata("PlugInID", "Quarara.UI.ProjectNavigator")> <ExportMetadata("ModuleName", "Project Navigator")> <ExportMetadata("Description", "QUARARA Project Navigation Panel Module")>
Public Class ProjectNavigatorInitializer
    Inherits ModuleInitializerBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function Load() As IModuleController
        Dim navcontroller As New ProjectNavigatorController(AppController)
        Dim connSettings = ConfigurationManager.ConnectionStrings

        If Not connSettings Is Nothing Then
            For Each connSetting As ConnectionStringSettings In connSettings
                ' Only the part of the name after the last dot is compared, so
                ' "X.AppCatalogConnectionString" matches, and a name with no dot is compared
                ' whole. The first match wins; with no match both settings stay empty, and loading
                ' the list in Run fails.
                If connSetting.Name.Substring(connSetting.Name.LastIndexOf(".") + 1).Equals("AppCatalogConnectionString") Then
                    ' This one provider name is swapped for a different invariant name before
                    ' DbProviderFactories uses it; every other provider name is passed through
                    ' unchanged.
                    If connSetting.ProviderName.Equals("Microsoft.SqlServerCe.Client.3.5") Then
                        navcontroller.DBNetProviderType = "System.Data.SqlServerCe.3.5"
                    Else
                        navcontroller.DBNetProviderType = connSetting.ProviderName
                    End If
                    navcontroller.DBConnectionString = connSetting.ConnectionString
                    Exit For
                End If
            Next
        End If

        Return navcontroller
    End Function

    Public Overrides Function Run() As IModuleController
        ' Each call to Run builds a fresh controller through Load.
        Dim controller As IModuleController = Load()
        controller.Run()
        Return controller
    End Function

End Class
