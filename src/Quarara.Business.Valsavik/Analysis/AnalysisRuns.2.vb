' Holds a bindable list of analysis run summaries, each identified by its RunID GUID. The project
' factory fills the list by running the PRESUP_GetProjectAnalysisRuns stored procedure and
' wrapping each returned row as a list item that shares this list's controller. Key lookups and
' removal scan the list from the start and stop at the first item whose RunID matches. Removal
' also loads the full run through the controller, marks it removed and saves it, so a controller
' must be set by a factory or by SetController before RemoveByKey is called.
Imports System.Data.OleDb

Namespace Analysis
Public Class AnalysisRuns
    Inherits System.ComponentModel.BindingList(Of IAnalysisRunListItem)
    Implements IAnalysisRuns


#Region " Business Methods "
    Public ReadOnly Property Count() As Integer Implements IAnalysisRuns.Count
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns False when the list is empty or no item has the key; each item is cast to
    ''' AnalysisRunListItem as it is read.
    ''' </summary>
    Public Function ContainsKey(key As Guid) As Boolean Implements IAnalysisRuns.ContainsKey
        Dim retval As Boolean = False

        For Each runinfo As AnalysisRunListItem In Me
            If runinfo.RunID.Equals(key) Then
                retval = True
                Exit For
            End If
        Next

        Return retval
    End Function

    ''' <summary>
    ''' Returns Nothing when no RunID matches; if two items share a key, the first one in list order
    ''' is returned.
    ''' </summary>
    Public Function ItemByKey(key As Guid) As IAnalysisRunListItem Implements IAnalysisRuns.ItemByKey
        Dim retval As AnalysisRunListItem = Nothing

        For Each runinfo As AnalysisRunListItem In Me
            If runinfo.RunID.Equals(key) Then
                retval = runinfo
                Exit For
            End If
        Next

        Return retval
    End Function

    ''' <summary>
    ''' Does nothing when no item has the given RunID.
    ''' </summary>
    Public Sub RemoveByKey(id As Guid) Implements IAnalysisRuns.RemoveByKey
        For Each runinfo In Me
            If runinfo.RunID.Equals(id) Then
                Dim existingrun As AnalysisRun = AnalysisRun.GetAnalysisRun(_Controller, runinfo.RunID)
                ' The stored run is marked removed and saved before its summary leaves the list,
                ' so if loading or saving throws, the list still shows the run.
                DirectCast(existingrun, IAnalysisRun).Remove()
                DirectCast(existingrun, IAnalysisRun).Save()
                ' Removing from the list inside the For Each works only because the loop is left
                ' right afterwards.
                Remove(runinfo)
                Exit Sub
            End If
        Next
    End Sub

    Public Sub SetController(controller As Core.ILibraryController) Implements IAnalysisRuns.SetController
        _Controller = controller
    End Sub

    ''' <summary>
    ''' Unlike the items built in Fetch, this wrapper is not given the controller here.
    ''' </summary>
    Public Sub AddAnalysisRun(arun As IAnalysisRun) Implements IAnalysisRuns.AddAnalysisRun
        Add(New AnalysisRunListItem(arun))
    End Sub
#End Region

#Region " Private Variables "
    Private _Controller As LibraryController = Nothing
    Private Sub New()

    End Sub

    Private Sub New(controller As LibraryController)
        _Controller = controller
    End Sub

    Private Sub New(controller As LibraryController, projectID As Guid)
        _Controller = controller
        Call Fetch(projectID)
    End Sub
#End Region

#Region " Factory Methods "
    Public Shared Function NewAnalysisRuns(controller As LibraryController) As AnalysisRuns
        Return New AnalysisRuns(controller)
    End Function

    Public Shared Function GetAnalysisRunsForProject(controller As LibraryController, projectID As Guid) As AnalysisRuns
        Return New AnalysisRuns(controller, projectID)
    End Function
#End Region

#Region " Shared Methods "

#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Called once, from the project constructor; rows are appended in the order the reader returns
    ''' them.
    ''' </summary>
    Private Sub Fetch(projectID As Guid)
        Using conn As New OleDbConnection(_Controller.DatabaseConnectionString)
            conn.Open()

            Using cmd As OleDbCommand = conn.CreateCommand()
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "PRESUP_GetProjectAnalysisRuns"
                cmd.Parameters.AddWithValue("ProjectID", projectID)

                Using dr As OleDbDataReader = cmd.ExecuteReader()
                    While (dr.Read())

                        Dim listitem As AnalysisRunListItem = New AnalysisRunListItem(dr)
                        listitem.SetController(_Controller)
                        Add(listitem)
                    End While

                End Using

            End Using
        End Using
    End Sub
#End Region
End Class
End Namespace
