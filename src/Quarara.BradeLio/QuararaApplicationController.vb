' Starts the application's modules. Initialize first subscribes to the module selection and
' removal topics, then asks each module initializer held by the context to load its controller,
' and runs those controllers whose life cycle is Start. Each initializer receives this controller
' before Load, and a failure in one module is logged without stopping the others. The two handler
' methods are reached through the topic registrations and pass their string arguments on to the
' base class.
Imports log4net
Imports System.ComponentModel.Composition.Hosting
Imports Quarara.Core.UI
Imports Quarara.Core.UI.WinForms
Public Class QuararaApplicationController
    Inherits WinFormsApplicationController

#Region "Logger"
    Private Logger As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
#End Region

#Region "Class Members"
    ''' <summary>
    ''' Kept so Initialize can reach the context's ModuleInitializers.
    ''' </summary>
    Private ControllerContext As IApplicationContext
#End Region

#Region "Constructors"
    Public Sub New(context As IApplicationContext)
        MyBase.New(context)
        ControllerContext = context
    End Sub
#End Region

#Region "Class Methods"
    Public Overrides Sub Initialize()

        ' Listeners are registered by method name as a string, so these names must keep matching
        ' the public handler methods below.
        EventTopics.AddListener("ModuleSelected", Me, "ModuleSelectedHandler")
        EventTopics.AddListener("ModuleRemoved", Me, "ModuleRemovedHandler")

        If GetByName(Of ToolStripStatusLabel)("MainStatusStripLabel") IsNot Nothing Then
            GetByName(Of ToolStripStatusLabel)("MainStatusStripLabel").Text = String.Empty
        End If
        For Each initializer In ControllerContext.ModuleInitializers
            Dim currentInitializer = initializer.Value
            Dim controller As IModuleController = Nothing
            If currentInitializer IsNot Nothing Then
                ' Set before Load, so the module already has this controller while building
                ' itself.
                currentInitializer.SetAppController(Me)
                Try
                    controller = currentInitializer.Load() ' This is actually going to build our module allowing it to self intitialize.
                Catch ex As Exception
                    Logger.Error($"Problem loading {currentInitializer.ToString()}.", ex)
                End Try
            Else
                Logger.Error($"{initializer.ToString()} has no initializer.")
            End If

            If controller IsNot Nothing Then
                Try
                    ' Controllers with any other LifeCycle are loaded but not run here.
                    If controller.LifeCycle = ModuleLifeCycle.Start Then controller.Run()
                Catch ex As Exception
                    Logger.Error($"Problem initializing {controller.ToString()}.", ex)
                End Try
            Else
                ' Reached when the initializer is Nothing, or when Load threw or returned Nothing,
                ' so a missing initializer logs two errors.
                Logger.Error($"{initializer.ToString()} has no controller.")
            End If

        Next
    End Sub 'Initialize

    Public Sub ModuleSelectedHandler(ParamArray moduleInfo As String())
        OnModuleSelected(moduleInfo)
    End Sub

    Public Sub ModuleRemovedHandler(ParamArray moduleInfo As String())
        OnModuleRemoved(moduleInfo)
    End Sub
#End Region

End Class
