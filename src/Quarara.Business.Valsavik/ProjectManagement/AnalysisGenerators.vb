' Holds the generators of one project as a bindable list that can be searched by file name, and
' stages removals so that Update can apply them to the database. Removed items move to
' DeletedList. Update deletes those first, then inserts new items and updates stored ones; each of
' these calls skips items that are not dirty.
Imports System.Data.OleDb

Namespace ProjectManagement

    Public Class AnalysisGenerators
        Inherits System.ComponentModel.BindingList(Of ProjectManagement.AnalysisGenerator)
        Implements ProjectManagement.IAnalysisGenerators


        ''' <summary>
        ''' Generators taken out of the list but not yet deleted in the database; Update empties it
        ''' after deleting them.
        ''' </summary>
        Private DeletedList As New List(Of IAnalysisGenerator)

        Private _Controller As LibraryController = Nothing

#Region "Common"
        ''' <summary>
        ''' Linear scan with an ordinal, case-sensitive comparison. Duplicate names are not
        ''' prevented, so the first match wins here, in ItemByFileName and in Remove.
        ''' </summary>
        Public Function ContainsFileName(filename As String) As Boolean Implements IAnalysisGenerators.ContainsFileName
            For Each gen As AnalysisGenerator In Me
                If gen.[FileName].Equals(filename) Then Return True
            Next
            Return False
        End Function
        Public Function ItemByFileName(filename As String) As IAnalysisGenerator Implements IAnalysisGenerators.ItemByFileName
            For Each gen As AnalysisGenerator In Me
                If gen.[FileName].Equals(filename) Then Return gen
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' The item is added before its file name is set, so the name change raises an ItemChanged
        ''' list event through the BindingList, and the owning project is marked dirty. With an
        ''' empty name nothing changes and the generator stays clean.
        ''' </summary>
        Public Function AddAnalysisGenerator(projectid As Guid, filename As String) As IAnalysisGenerator Implements IAnalysisGenerators.AddAnalysisGenerator
            Dim genX As AnalysisGenerator = AnalysisGenerator.NewAnalysisGenerator(_Controller, projectid)
            Add(genX)
            genX.[FileName] = filename
            Return genX
        End Function
        ''' <summary>
        ''' Hides the base Remove(item). It removes only the first generator with this name and does
        ''' nothing when no name matches.
        ''' </summary>
        Public Shadows Sub Remove(filename As String) Implements IAnalysisGenerators.Remove
            For Each genX As AnalysisGenerator In Me
                If genX.[FileName].Equals(filename) Then
                    MyBase.Remove(genX)
                    DeletedList.Add(genX)
                    ' Leaves the loop right after the list changes, because continuing to
                    ' enumerate a modified list throws.
                    Exit For
                End If
            Next
        End Sub

#End Region

#Region "Construction/Destruction"
        Private Sub New()
        End Sub

        Private Sub New(controller As LibraryController)
            Me._Controller = controller
        End Sub

        Private Sub New(controller As LibraryController, projectID As Guid)
            Me._Controller = controller
            Fetch(projectID)
        End Sub

#End Region

#Region "Data Operations"
        Friend Shared Function NewAnalysisGenerators(controller As LibraryController) As AnalysisGenerators
            Return New AnalysisGenerators(controller)
        End Function

        Friend Shared Function GetAnalysisGenerators(controller As LibraryController, projectID As Guid) As AnalysisGenerators
            Return New AnalysisGenerators(controller, projectID)
        End Function

        ''' <summary>
        ''' Builds one generator per returned row, each reading its own columns from the shared
        ''' reader. Items are added during construction, before any owner subscribes to list events.
        ''' </summary>
        Private Sub Fetch(projectID As Guid)
            Using DbConn As New OleDbConnection(_Controller.DatabaseConnectionString)
                DbConn.Open()
                Using cm = DbConn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "PRESUP_GetAnalysisProjectGenerators"
                    cm.Parameters.AddWithValue("ProjectID", projectID)
                    Using dr = cm.ExecuteReader()
                        While dr.Read
                            Dim genX As AnalysisGenerator = AnalysisGenerator.GetAnalysisGenerator(_Controller, dr)
                            Add(genX)
                        End While
                    End Using
                End Using
            End Using
        End Sub

        Friend Sub Update()
            ' Deletes run first; a removed generator that was never saved returns from DeleteSelf
            ' without a database call.
            For Each gen As AnalysisGenerator In DeletedList
                gen.DeleteSelf()
            Next
            DeletedList.Clear()

            For Each gen As AnalysisGenerator In Me
                ' Insert and Update both return early for items that are not dirty, so only
                ' changed generators are written.
                If gen.IsNew Then gen.Insert() Else gen.Update()
            Next
        End Sub

#End Region


    End Class

End Namespace
