' Holds a read-only summary of one analysis run, filled either from a data-reader row or copied
' from an IAnalysisRun. Once SetController has supplied a LibraryController, the print-file list
' is rebuilt from disk on each read. Until then the property returns the list from the last
' rebuild, which starts empty.
Namespace Analysis
	Public Class AnalysisRunListItem
		Implements IAnalysisRunListItem

		' reporting library controls
		Private _Controller As LibraryController = Nothing
		Private _RunID As Guid = Guid.Empty
		Private _ProjectID As Guid = Guid.Empty
		Private _Title As String = String.Empty
		Private _Description As String = String.Empty
		''' <summary>
		''' Replaced whole on each rebuild; callers only see it through a read-only wrapper.
		''' </summary>
		Private RunPrintFileList As New List(Of String)

		Public ReadOnly Property RunID As Guid Implements IAnalysisRunListItem.RunID
			Get
				Return _RunID
			End Get
		End Property
		Public ReadOnly Property ProjectID As Guid Implements IAnalysisRunListItem.ProjectID
			Get
				Return _ProjectID
			End Get
		End Property
		Public ReadOnly Property Title As String Implements IAnalysisRunListItem.Title
			Get
				Return _Title
			End Get
		End Property
		Public ReadOnly Property Description As String Implements IAnalysisRunListItem.Description
			Get
				Return _Description
			End Get
		End Property

		Public ReadOnly Property PrintFileList As IList(Of String) Implements IAnalysisRunListItem.PrintFileList
			Get
				' Without a controller the project cannot be looked up, so the previous list is
				' returned. For example, ProjectPath "C:\Work\Proj\" and Title "Run1" give the
				' directory "C:\Work\Proj\Run1", because trailing backslashes are trimmed so the
				' separator is not doubled.
				If _Controller IsNot Nothing Then
					Dim projectOB = ProjectManagement.AnalysisProject.GetAnalysisProject(_Controller, _ProjectID)
					Dim directoryInfo As IO.DirectoryInfo
					directoryInfo = New IO.DirectoryInfo(projectOB.ProjectPath.TrimEnd("\"c) & IO.Path.DirectorySeparatorChar & _Title)
					RunPrintFileList = AnalysisRun.BuildRunPrintFileList(directoryInfo)
				End If

				Return RunPrintFileList.AsReadOnly
			End Get
		End Property

		' method to allow reporting library access
		Public Sub SetController(ByVal controller As LibraryController)
			_Controller = controller
		End Sub

		Private Sub New()

		End Sub

		Friend Sub New(ByVal dr As OleDb.OleDbDataReader)
			Fetch(dr)
		End Sub

		''' <summary>
		''' Copies only the four identifying values and sets no controller, so PrintFileList stays
		''' empty until SetController is called.
		''' </summary>
		Friend Sub New(ByVal arun As IAnalysisRun)
			_RunID = arun.RunID
			_ProjectID = arun.ProjectID
			_Title = arun.Title
			_Description = arun.Description
		End Sub

		Private Sub Fetch(ByVal dr As OleDb.OleDbDataReader)
			' A NULL column leaves the field at its initial value from the declarations above.
			If Not dr.IsDBNull(dr.GetOrdinal("RunID")) Then _RunID = dr.GetGuid(dr.GetOrdinal("RunID"))
			If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then _ProjectID = dr.GetGuid(dr.GetOrdinal("ProjectID"))
			If Not dr.IsDBNull(dr.GetOrdinal("Title")) Then _Title = dr.GetString(dr.GetOrdinal("Title"))
			If Not dr.IsDBNull(dr.GetOrdinal("Description")) Then _Description = dr.GetString(dr.GetOrdinal("Description"))

		End Sub
	End Class
End Namespace
