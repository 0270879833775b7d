Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Controls.OptionsWindow
Imports System.IO

''' <summary>
''' Options panel that edits one analysis project through data binding and saves it when the options
''' are saved.
''' </summary>
Public Class CFIAnalysisProjectOptionsPanel
    Inherits OptionsPanel
#Region " PROPERTIES AND VARIABLES "
    ''' <summary>Panel Project Binding Source.</summary>
    Private WithEvents AnalysisProjectBindingSource As BindingSource
    ''' <summary>Analysis Project of the panel.</summary>
    Private WithEvents PanelProject As IAnalysisProject
#End Region
#Region " CONSTRUCTOR "
    ''' <summary>Normalized constructor.</summary>
    ''' <param name="aProject">Analysis project of the options panel.</param>
    Public Sub New(aProject As IAnalysisProject)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.PanelProject = aProject
        Me.AnalysisProjectBindingSource = New BindingSource
        ' All text bindings go through this source, so they follow the project given to the
        ' constructor.
        Me.AnalysisProjectBindingSource.DataSource = Me.PanelProject
        Me.SetBindingsOfControls()
        Me.SetDescriptionsOfControls()
    End Sub
#End Region
#Region " METHODS "

    Protected Overrides Sub OptionsSaving(sender as Object, e As EventArgs)
        MyBase.OptionsSaving(sender, e)
        ' The base handler runs first, then the project itself is saved.
        Me.PanelProject.Save()
    End Sub
    Protected Overrides Sub ResetForm(sender as Object, e As EventArgs)
        MyBase.ResetForm(sender, e)
        ' A stored project is read again, which drops the changes; a new one has nothing stored.
        If Not Me.PanelProject.IsNew Then Me.PanelProject.Reset()
        ' Cleared first so the list rebinds to the project's generators; assigning the same
        ' collection again would not refresh it.
        Me.GeneratorListBox.DataSource = Nothing
        Me.FillGeneratorList()
    End Sub
    ''' <summary>Sets the binding for controls with respect to the child</summary>
    Private Sub SetBindingsOfControls()
        Me.ProjectDescriptionLabel.DataBindings.Add( _
            New Binding("Text", Me.AnalysisProjectBindingSource, "Description", True))
        Me.CFIDataPathTextBox.DataBindings.Add( _
            New Binding("Text", Me.AnalysisProjectBindingSource, "CFIDataPath", True))
        Me.ProjectPathTextBox.DataBindings.Add( _
            New Binding("Text", Me.AnalysisProjectBindingSource, "ProjectPath", True))
        Me.TUNFileNameTextBox.DataBindings.Add( _
            New Binding("Text", Me.AnalysisProjectBindingSource, "TUNFileName", True))
        Me.TUNSizeTextBox.DataBindings.Add( _
            New Binding("Text", Me.AnalysisProjectBindingSource, "TUNFileSize", True))
        Me.REFFileTextBox.DataBindings.Add( _
            New Binding("Text", Me.AnalysisProjectBindingSource, "REFFileName", True))
        ' Mono drops the formattingEnabled argument; set as given, so text that is no number is
        ' left as it was instead of throwing.
        For Each boundControl As Control In {ProjectDescriptionLabel, CFIDataPathTextBox, ProjectPathTextBox, TUNFileNameTextBox, TUNSizeTextBox, REFFileTextBox}
            boundControl.DataBindings("Text").FormattingEnabled = True
        Next

        Me.FillGeneratorList()
    End Sub
    ''' <summary>Sets the accessible description of the controls.</summary>
    Private Sub SetDescriptionsOfControls()
        Me.ProjectDescriptionLabel.AccessibleDescription = "Active project description."
        Me.CFIDataPathTextBox.AccessibleDescription = "Location of data and executables (FOR FORTRAN PURPOSES)"
        Me.ProjectPathTextBox.AccessibleDescription = "Location of project data files."
        Me.TUNFileNameTextBox.AccessibleDescription = "Name of *.TUN file"
        Me.TUNSizeTextBox.AccessibleDescription = "Length of TUN file"
        Me.REFFileTextBox.AccessibleDescription = "Name of *.REF file (i.e. RED__DIM.REF, MAPLOT.REF, etc...)"
    End Sub
    ''' <summary>Fills the generator list with the project's generators.</summary>
    Private Sub FillGeneratorList()
        ' The generator list is bound directly to the project's collection rather than through the
        ' binding source.
        Me.GeneratorListBox.DataSource = Me.PanelProject.Generators
        Me.GeneratorListBox.ValueMember = "ID"
        Me.GeneratorListBox.DisplayMember = "FileName"
    End Sub
#End Region
#Region " EVENTS "
    ''' <summary>Handles property changed events for the analysis project</summary>
    Private Sub PanelProject_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles PanelProject.PropertyChanged
        ' Any change to the project marks the options as updated.
        Me.OptionsUpdated = True
        ' Mono's bindings do not read a changed property again by themselves.
        Me.AnalysisProjectBindingSource.ResetBindings(False)
    End Sub
    ''' <summary>Handles browse button events for locating data and executables for dialect specific technologies.</summary>
    Private Sub CFIDataBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CFIDataBrowseButton.Click
        ' The folder dialog is shared by both browse buttons, so its start folder is reset from
        ' the matching text box each time.
        Me.ProjectFolderBrowserDialog.SelectedPath = Me.CFIDataPathTextBox.Text
        If Me.ProjectFolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Stored with a trailing separator, so a chosen folder C:\Data is saved as C:\Data\.
            Me.PanelProject.CFIDataPath = _
                String.Format("{0}{1}", Me.ProjectFolderBrowserDialog.SelectedPath, Path.DirectorySeparatorChar)
        End If
    End Sub
    ''' <summary>Handles browse button events for locating project paths and data for the project.</summary>
    Private Sub ProjectDataBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectDataBrowseButton.Click
        Me.ProjectFolderBrowserDialog.SelectedPath = Me.ProjectPathTextBox.Text
        If Me.ProjectFolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Same rule as the data path: the stored project path always ends with a separator.
            Me.PanelProject.ProjectPath = _
                String.Format("{0}{1}", Me.ProjectFolderBrowserDialog.SelectedPath, Path.DirectorySeparatorChar)
        End If
    End Sub
    ''' <summary>Handles browse button events for generators within the project.</summary>
    Private Sub GeneratorAddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeneratorAddButton.Click
        Me.GeneratorOpenFileDialog.InitialDirectory = Me.PanelProject.CFIDataPath
        If Me.GeneratorOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Only the file name is stored, not its folder, so the generator is added under the
            ' project's ID by name alone.
            Me.PanelProject.Generators.AddAnalysisGenerator( _
                Me.PanelProject.ProjectID, _
                GeneratorOpenFileDialog.SafeFileName)
        End If
    End Sub
    ''' <summary>Handles browse button events for generators within the project.</summary>
    Private Sub GeneratorEditButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeneratorEditButton.Click
        ' Nothing happens when no generator is selected.
        If Me.GeneratorListBox.SelectedItem IsNot Nothing Then
            Dim selectedGenerator As IAnalysisGenerator = _
                DirectCast(Me.GeneratorListBox.SelectedItem, IAnalysisGenerator)

            Me.GeneratorOpenFileDialog.InitialDirectory = Me.PanelProject.CFIDataPath
            Me.GeneratorOpenFileDialog.FileName = selectedGenerator.FileName
            If Me.GeneratorOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' As with adding, only the file name is kept, so a file picked from another folder
                ' keeps just its name.
                selectedGenerator.FileName = GeneratorOpenFileDialog.SafeFileName
            End If
        End If
    End Sub
    ''' <summary>Handles browse button events for generators within the project.</summary>
    Private Sub GeneratorRemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeneratorRemoveButton.Click
        If Me.GeneratorListBox.SelectedItem IsNot Nothing Then
            ' The generator is removed by its file name, not by the selected object.
            Me.PanelProject.Generators.Remove(DirectCast(Me.GeneratorListBox.SelectedItem, IAnalysisGenerator).FileName)
        End If
    End Sub
#End Region
End Class
