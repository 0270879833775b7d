' Keeps the specifications of one analysis run as a bindable list and records removed items so
' their rows can be deleted on save. Instances come only from the two shared factories: one gives
' an empty list, the other loads the run's rows through a stored procedure. Update deletes removed
' items first, then inserts new items and updates existing ones.
Option Strict On
Option Explicit On

Imports System.ComponentModel

Namespace Analysis
	Public Class AnalysisRunSpecifications
		Inherits BindingList(Of IAnalysisRunSpecification)
		Implements IAnalysisRunSpecifications

		Private DeletedList As New List(Of IAnalysisRunSpecification)
		Private SpecificationsController As LibraryController = Nothing

		Public ReadOnly Property IsDirty As Boolean Implements IAnalysisRunSpecifications.IsDirty
			Get
				' Pending deletions alone make the list dirty, even when every remaining item is
				' clean.
				If DeletedList.Count > 0 Then Return True

				For Each spec As IAnalysisRunSpecification In Me
					If spec.IsDirty Then Return True
				Next
				Return False

			End Get
		End Property

		Public Function Contains(ByVal specificationID As Guid) As Boolean Implements IAnalysisRunSpecifications.Contains
			Dim Found As Boolean = False
			' Items are cast to AnalysisRunSpecification, so the list must hold only that class. A
			' missing ID returns False here and Nothing from ItemByKey.
			For Each spec As AnalysisRunSpecification In Me
				If spec.ID = specificationID Then
					Found = True
					Exit For
				End If
			Next

			Return Found
		End Function
		Public Function ItemByKey(ByVal specificationID As Guid) As IAnalysisRunSpecification Implements IAnalysisRunSpecifications.ItemByKey
			Dim Found As AnalysisRunSpecification = Nothing
			For Each spec As AnalysisRunSpecification In Me
				If spec.ID = specificationID Then
					Found = spec
					Exit For
				End If
			Next

			Return Found

		End Function
		Public Function Add(ByVal runID As Guid) As IAnalysisRunSpecification Implements IAnalysisRunSpecifications.Add
			' The new item shares this list's controller and starts new and clean.
			Dim spec As New AnalysisRunSpecification(SpecificationsController, runID)
			MyBase.Add(spec)
			Return spec

		End Function

		''' <summary>
		''' Removes the first item with the given ID; an unknown ID does nothing. These methods
		''' shadow rather than override, so a removal through a BindingList or IList reference
		''' bypasses DeletedList.
		''' </summary>
		Public Shadows Sub Remove(ByVal specificationID As Guid) Implements IAnalysisRunSpecifications.Remove
			Dim Found As IAnalysisRunSpecification = Nothing
			For Each spec As IAnalysisRunSpecification In Me
				If spec.ID = specificationID Then
					Found = spec
					Exit For
				End If
			Next
			If Found IsNot Nothing Then Remove(Found)
		End Sub
		Friend Shadows Sub Remove(ByVal foundItem As IAnalysisRunSpecification)
			DeletedList.Add(foundItem)
			MyBase.Remove(foundItem)
		End Sub

		Private Sub New()
		End Sub
		Private Sub New(ByVal controller As LibraryController)
			SpecificationsController = controller
		End Sub
		Private Sub New(ByVal controller As LibraryController, ByVal runID As Guid)
			SpecificationsController = controller
			Fetch(runID)
		End Sub

		Friend Shared Function NewAnalysisRunSpecifications(ByVal controller As LibraryController) As AnalysisRunSpecifications
			Return New AnalysisRunSpecifications(controller)
		End Function
		Friend Shared Function GetAnalysisRunSpecifications(ByVal controller As LibraryController, ByVal runID As Guid) As AnalysisRunSpecifications
			Return New AnalysisRunSpecifications(controller, runID)
		End Function

		Private Sub Fetch(ByVal runID As Guid)
			Using cn As New OleDb.OleDbConnection(SpecificationsController.DatabaseConnectionString)
				cn.Open()
				Using cm As OleDb.OleDbCommand = cn.CreateCommand()
					cm.CommandType = CommandType.StoredProcedure
					cm.CommandText = "PRESUP_GetAnalysisRunSpecifications"
					cm.Parameters.AddWithValue("RunID", runID)
					Using dr = cm.ExecuteReader()

						Do While dr.Read()
							MyBase.Add(New AnalysisRunSpecification(SpecificationsController, dr))
						Loop
					End Using
				End Using
			End Using

		End Sub
		Friend Sub Update()
			' Items removed while still new are skipped by DeleteSelf. Each remaining item picks
			' Insert or Update by its IsNew flag, and clean items return early inside those
			' methods.
			For Each item As AnalysisRunSpecification In DeletedList
				item.DeleteSelf()
			Next
			DeletedList.Clear()

			For Each spec As AnalysisRunSpecification In Me
				If spec.IsNew Then
					spec.Insert()
				Else
					spec.Update()
				End If
			Next

		End Sub
		''' <summary>
		''' Deletes the rows of items still in the list, leaving both the list and DeletedList
		''' unchanged.
		''' </summary>
		Friend Sub Delete()
			For Each spec As AnalysisRunSpecification In Me
				spec.DeleteSelf()
			Next
		End Sub


	End Class
End Namespace
