Imports Quarara.Controls.OptionsWindow
Imports Quarara.Core.UI
Imports System.ComponentModel.Composition

''' <summary>
''' The application's options form; the context composes it as the IOptionsForm.
''' </summary>
<Export(GetType(IOptionsForm))>
Public Class OptionsDialog
    Inherits Quarara.Controls.OptionsWindow.OptionsForm
    Implements IOptions

    Private OptionsDialogAppController As IApplicationController

    ReadOnly Property Controller As IApplicationController
        Get
            Return OptionsDialogAppController
        End Get
    End Property

    ''' <summary>
    ''' Exposes the base form's panel list to callers that only know IOptions.
    ''' </summary>
    ReadOnly Property OptionPanels As OptionsPanelList Implements IOptions.OptionPanels
        Get
            Return Panels
        End Get
    End Property

    Sub New()
        ' The base form receives the application's stored settings; Visual Basic requires this
        ' base constructor call to come first.
        MyBase.New(My.Settings)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

End Class
