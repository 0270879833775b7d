Imports System.ComponentModel.Composition
Imports Quarara.Core.UI

''' <summary>
''' MEF exports this class as an IModuleInitializer, carrying these three metadata entries.
''' </summary>
<Export(GetType(IModuleInitializer)), _
ExportMetadata("PlugInID", "Quarara.UI.TaskViewer"), _
ExportMetadata("Description", "Task Panel Viewing Module"), _
ExportMetadata("ModuleName", "Task Panel Viewer")> _
Public Class TaskViewerInitializer
    Inherits ModuleInitializerBase
    Public Overrides Function Load() As IModuleController
        Dim module1 As TaskViewerController = New TaskViewerController(Me.AppController)
        Return module1
    End Function
    Public Overrides Function Run() As IModuleController
        ' Run goes through Load, so every call builds a fresh controller. The cast holds
        ' because Load always returns TaskViewerController.
        Dim module1 As TaskViewerController = CType(Me.Load(), TaskViewerController)
        module1.Run()
        Return module1
    End Function


End Class
