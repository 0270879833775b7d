' Plug-in entry found through MEF under the IModuleInitializer contract, with metadata naming the
' module; Load builds a TaskViewerController on the host controller, and Run loads, starts and
' returns it.
Imports System.ComponentModel.Composition
Imports Quarara.Core.UI

<Export(GetType(IModuleInitializer)), _
ExportMetadata("PlugInID", "Quarara.UI.TaskViewer"), _
ExportMetadata("Description", "Task Panel Viewing Module"), _
ExportMetadata("ModuleName", "Task Panel Viewer")> _
Public Class TaskViewerInitializer
    Inherits ModuleInitializerBase
    Public Overrides Function Load() As IModuleController
        Return New TaskViewerController(Me.AppController)
    End Function
    Public Overrides Function Run() As IModuleController
        Dim controller As TaskViewerController = CType(Me.Load(), TaskViewerController)
        controller.Run()
        Return controller
    End Function


End Class
