Imports System.ComponentModel
Imports System.Data.OleDb
Imports Quarara.Business.Core

Namespace Analysis
    ''' <summary>
    ''' Representación de una colección de resultados de cálculos de DA.
    ''' </summary>
Public Class AnalysisRuns
    Inherits BindingList(Of IAnalysisRunListItem)
    Implements IAnalysisRuns

    Private _Controller As LibraryController = Nothing

#Region "Interface"
    ''' <summary>
    ''' Shadows the inherited Count so the interface member reports the list's size.
    ''' </summary>
    Public Shadows ReadOnly Property Count As Integer Implements IAnalysisRuns.Count
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Determina si contiene la key indicada.
    ''' </summary>
    ''' <param name="key">Key a determinar.</param>
    ''' <returns>Un flag que indica el resultado de la operación.</returns>
    Public Function ContainsKey(key As Guid) As Boolean Implements IAnalysisRuns.ContainsKey
        Dim run As AnalysisRunListItem

        ' An empty list yields False.
        ContainsKey = False
        For Each run In Me
            If run.RunID.Equals(key) Then
                ContainsKey = True
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Retorna el item indicado.
    ''' </summary>
    ''' <param name="key">Identificador del recurso del cual se retornará el item.</param>
    ''' <returns>El item indicado por la key.</returns>
    Public Function ItemByKey(key As Guid) As IAnalysisRunListItem Implements IAnalysisRuns.ItemByKey
        ' Returns Nothing when no entry matches. With duplicate IDs, the first match wins.
        Dim item As AnalysisRunListItem = Nothing

        For Each run As AnalysisRunListItem In Me
            If run.RunID.Equals(key) Then
                item = run
                Exit For
            End If
        Next

        Return item

    End Function

    ''' <summary>
    ''' Remueve el item indicado.
    ''' </summary>
    ''' <param name="id">Identificador del item a remover.</param>
    Public Sub RemoveByKey(id As Guid) Implements IAnalysisRuns.RemoveByKey
        Dim run As IAnalysisRun = Nothing

        For Each item As IAnalysisRunListItem In Me
            If item.RunID.Equals(id) Then
                ' Storage is updated first: the run is loaded by ID, marked removed and saved.
                ' Only then is the entry taken out of the list. If the save throws, the list still
                ' holds the entry. If no entry matches, nothing happens.
                run = AnalysisRun.GetAnalysisRun(_Controller, item.RunID)
                run.Remove()
                run.Save()
                Me.Remove(item)
                ' Leaving the loop right after Remove is required, because changing the list
                ' invalidates the For Each enumerator.
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Establece el controlador utilizado.
    ''' </summary>
    ''' <param name="controller">Controlador a establecer.</param>
    Public Sub SetController(controller As ILibraryController) Implements IAnalysisRuns.SetController
        _Controller = controller
    End Sub

    ''' <summary>
    ''' Agrega el resultado de cálculo informado.
    ''' </summary>
    ''' <param name="arun">Resultado de cálculo a agregar.</param>
    Public Sub AddAnalysisRun(arun As IAnalysisRun) Implements IAnalysisRuns.AddAnalysisRun
        Me.Add(New AnalysisRunListItem(arun))
    End Sub

#End Region

#Region " Constructores "

    Private Sub New()
        ' Se require utilizar los factory methods del tipo
    End Sub

    Private Sub New(controller As LibraryController)
        _Controller = controller
    End Sub

    Private Sub New(controller As LibraryController, projectID As Guid)
        _Controller = controller
        Fetch(projectID)
    End Sub

    Public Shared Function NewAnalysisRuns(controller As LibraryController) As AnalysisRuns
        Return New AnalysisRuns(controller)
    End Function

    Public Shared Function GetAnalysisRunsForProject(controller As LibraryController, projectID As Guid) As AnalysisRuns
        Return New AnalysisRuns(controller, projectID)
    End Function

#End Region

#Region " Métodos Privados "

    Private Sub Fetch(projectID As Guid)

        ' The Using blocks close the reader, command and connection even when a read fails.
        Using conn As New OleDbConnection(Me._Controller.DatabaseConnectionString)
            conn.Open()

            Using cmd As OleDbCommand = conn.CreateCommand()
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = "PRESUP_GetProjectAnalysisRuns"
                ' OleDb binds stored-procedure parameters by position, not by name, so their order
                ' must match the procedure's parameter list.
                cmd.Parameters.AddWithValue("ProjectID", projectID)

                Using dr As OleDbDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        Dim item As New AnalysisRunListItem(dr)
                        ' Each loaded item gets the same controller so it can reach the database
                        ' later.
                        item.SetController(Me._Controller)
                        Me.Add(item)
                    End While
                End Using

            End Using
        End Using

    End Sub

#End Region

End Class
End Namespace
