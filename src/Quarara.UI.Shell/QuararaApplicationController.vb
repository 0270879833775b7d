' Shell application controller. Initialize builds a module catalog from plugin DLLs and subscribes
' to the module selected and removed event topics. Run then clears the status label, registers an
' options dialog that holds one application options panel, and starts the modules named by three
' panel settings. Each module that starts is added as a static module. The two handlers are
' reached through the event topics and forward their string arguments to the base class.
Imports System.Windows.Forms

Imports Quarara.UI.Core
Imports Quarara.UI.Core.Constants

Public Class QuararaApplicationController

    Inherits ApplicationControllerBase


    Public Sub New()
        MyBase.New()
    End Sub

    Private WithEvents ControllerRegisteredAppModuleCatalog As ApplicationModuleCatalog = Nothing
    
    Private ControllerStaticModules As New List(Of IModuleController)
    Public Overrides ReadOnly Property RegisteredAppModuleCatalog() As ApplicationModuleCatalog
        Get
            Return ControllerRegisteredAppModuleCatalog
        End Get
    End Property

    Public Overrides Sub Initialize()
        ' The catalog receives this controller and then loads files matching *.dll from Plugins.
        ' The field is declared WithEvents, so catalog events can be handled in this class.
        ControllerRegisteredAppModuleCatalog = New ApplicationModuleCatalog(Me)
        ControllerRegisteredAppModuleCatalog.Load("Plugins", "*.dll")
        ' Handlers are registered by method name as strings, so renaming either handler would
        ' break its subscription without a compile error.
        EventTopics.AddListener("ModuleSelected", Me, "ModuleSelectedHandler")
        EventTopics.AddListener("ModuleRemoved", Me, "ModuleRemovedHandler")
    End Sub

    Public Overrides Sub Run()
        Dim appOptionsDialog As OptionsDialog
        Dim appStaticModuleController As IModuleController = Nothing

        ' Expects a ToolStripStatusLabel registered under MainStatusStripLabel, and blanks it
        ' before any module starts.
        Me.GetByName(Of ToolStripStatusLabel)("MainStatusStripLabel").Text = String.Empty

        appOptionsDialog = New OptionsDialog(Me)
        ' The dialog is stored under MainOptionsDialog so it can be looked up by that name later.
        Me.Add("MainOptionsDialog", appOptionsDialog)

        appOptionsDialog.OptionPanels.Add(New AppOptionsPanel(Me))

        ' The same steps repeat for the upper-left, lower-left and right panel settings. A Nothing
        ' result is skipped, so only modules that started are added.
        appStaticModuleController = RunAppModuleInstance(My.Settings.UpperLeftPanel)
        If Not appStaticModuleController Is Nothing Then
            AddStaticModule(appStaticModuleController)
        End If

        appStaticModuleController = RunAppModuleInstance(My.Settings.LowerLeftPanel)
        If Not appStaticModuleController Is Nothing Then
            AddStaticModule(appStaticModuleController)
        End If

        appStaticModuleController = RunAppModuleInstance(My.Settings.RightPanel)
        If Not appStaticModuleController Is Nothing Then
            AddStaticModule(appStaticModuleController)
        End If

    End Sub

    ''' <summary>
    ''' ParamArray accepts any number of string arguments from the topic and passes them on as one
    ''' array.
    ''' </summary>
    Sub ModuleSelectedHandler(ByVal ParamArray moduleInfo() As String)
        OnModuleSelected(moduleInfo)
    End Sub

    Sub ModuleRemovedHandler(ByVal ParamArray moduleInfo() As String)
        OnModuleRemoved(moduleInfo)
    End Sub

End Class
