' Loads every criterion attached to one species regression, in stored record order, and exposes
' them through IList. The factory runs a query on the given connection and builds one
' SpeciesRegressionStrataItem per row. The read-only flag is lowered only while Fetch adds those
' items and is raised again afterward, so Add, Insert, Clear, Remove and RemoveAt called later
' throw NotSupportedException.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Text
Imports Quarara.Core.UI
Public Class SpeciesRegressionStrataItems
    Implements IList(Of ISpeciesRegressionStrataItem)
#Region " Model Properties "
    Private ListController As IVALSAVIKController = Nothing
    ''' <summary>
    ''' Starts as True; only Fetch lowers it, briefly, to fill the list.
    ''' </summary>
    Private ListIsReadOnly As Boolean = True
    Private SelectorList As IList(Of ISpeciesRegressionStrataItem) = New List(Of ISpeciesRegressionStrataItem)
    Public ReadOnly Property Count As Integer Implements ICollection(Of ISpeciesRegressionStrataItem).Count
        Get
            Return SelectorList.Count
        End Get
    End Property
    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of ISpeciesRegressionStrataItem).IsReadOnly
        Get
            Return ListIsReadOnly
        End Get
    End Property
    Public Property Item(index As Integer) As ISpeciesRegressionStrataItem Implements IList(Of ISpeciesRegressionStrataItem).Item
        Get
            Return SelectorList(index)
        End Get
        Set(value As ISpeciesRegressionStrataItem)
            SelectorList(index) = value
        End Set
    End Property
    Public Sub Add(item As ISpeciesRegressionStrataItem) Implements ICollection(Of ISpeciesRegressionStrataItem).Add
        If IsReadOnly Then
            Throw New NotSupportedException(String.Format("Unable to add {0}. List is readonly.", item.ToString))
        End If
        SelectorList.Add(item)
    End Sub
    Public Sub Clear() Implements ICollection(Of ISpeciesRegressionStrataItem).Clear
        If IsReadOnly Then
            Throw New NotSupportedException("Unable to clear list. List is readonly.")
        End If
        SelectorList.Clear()
    End Sub
    Public Sub CopyTo(array() As ISpeciesRegressionStrataItem, arrayIndex As Integer) Implements ICollection(Of ISpeciesRegressionStrataItem).CopyTo
        SelectorList.CopyTo(array, arrayIndex)
    End Sub
    Public Sub Insert(index As Integer, item As ISpeciesRegressionStrataItem) Implements IList(Of ISpeciesRegressionStrataItem).Insert
        If IsReadOnly Then
            Throw New NotSupportedException(String.Format("Unable to insert {0}. List is readonly.", item.ToString))
        End If
        SelectorList.Insert(index, item)
    End Sub
    Public Sub RemoveAt(index As Integer) Implements IList(Of ISpeciesRegressionStrataItem).RemoveAt
        If IsReadOnly Then
            Throw New NotSupportedException(String.Format("Unable to remove item at {0}. List is readonly.", index.ToString))
        End If
        SelectorList.RemoveAt(index)
    End Sub
    Public Function Contains(item As ISpeciesRegressionStrataItem) As Boolean Implements ICollection(Of ISpeciesRegressionStrataItem).Contains
        Return SelectorList.Contains(item)
    End Function
    Public Function GetEnumerator() As IEnumerator(Of ISpeciesRegressionStrataItem) Implements IEnumerable(Of ISpeciesRegressionStrataItem).GetEnumerator
        Return SelectorList.GetEnumerator
    End Function
    Public Function IndexOf(item As ISpeciesRegressionStrataItem) As Integer Implements IList(Of ISpeciesRegressionStrataItem).IndexOf
        Return SelectorList.IndexOf(item)
    End Function
    Public Function Remove(item As ISpeciesRegressionStrataItem) As Boolean Implements ICollection(Of ISpeciesRegressionStrataItem).Remove
        If IsReadOnly Then
            Throw New NotSupportedException(String.Format("Unable to remove {0}. List is readonly.", item.ToString))
        End If
        Return SelectorList.Remove(item)
    End Function
    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return SelectorList.GetEnumerator
    End Function
#End Region
#Region " Factory Methods "
    Private Sub New(controller As IModuleController, cn As OleDbConnection, regression As ISpeciesRegression)

        ListController = CType(controller, IVALSAVIKController)
        Fetch(cn, regression)

    End Sub
    ''' <summary>
    ''' The connection must already be open for ExecuteReader to run. The list is fully loaded by
    ''' the time this returns.
    ''' </summary>
    Public Shared Function GetRegressionSelectorsForRegression(controller As IModuleController, cn As OleDbConnection, regression As ISpeciesRegression) As SpeciesRegressionStrataItems
        Return New SpeciesRegressionStrataItems(controller, cn, regression)
    End Function
#End Region
#Region " Synced Fetch Method "
    Private Sub Fetch(cn As OleDbConnection, regression As ISpeciesRegression)

        Dim sql As New StringBuilder

        ' Each criterion is joined to AppColumns and AppTables to turn its ColumnID into the table
        ' and column names that GetMeasuredValue switches on.
        sql.Append("SELECT SpeciesRegressionCriteria.RegressionID, ")
        sql.Append("AppTables.TableName AS CheckTableName, ")
        sql.Append("AppColumns.ColumnName AS CheckFieldName, ")
        sql.Append("SpeciesRegressionCriteria.CheckPeriodNumber, ")
        sql.Append("SpeciesRegressionCriteria.CheckComparator, ")
        sql.Append("SpeciesRegressionCriteria.CheckValueList ")
        sql.Append("FROM SpeciesRegressionCriteria ")
        sql.Append("INNER JOIN (AppTables ")
        sql.Append("INNER JOIN AppColumns ON AppTables.ID = AppColumns.TableID) ON SpeciesRegressionCriteria.ColumnID = AppColumns.ID ")
        ' OleDb binds the ? placeholder by position, so only the order of the parameter added
        ' below matters, not its name.
        sql.Append("WHERE SpeciesRegressionCriteria.RegressionID = ? ")
        ' Ordering by RecordNumber fixes the list to the stored sequence of criteria.
        sql.Append("ORDER BY SpeciesRegressionCriteria.RecordNumber;")

        ListIsReadOnly = False
        Using cm As OleDbCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            cm.CommandText = sql.ToString
            cm.Parameters.Add("@RegressionID", OleDbType.Guid).Value = regression.Id
            Using dr As OleDbDataReader = cm.ExecuteReader
                ' When there are no rows, the list stays empty.
                If dr.HasRows Then
                    Do While dr.Read
                        ' Each item reads its fields from the reader's current row, so it must be
                        ' built before the next Read.
                        Dim strata As ISpeciesRegressionStrataItem = SpeciesRegressionStrataItem.GetSpeciesRegressionSelector(ListController, dr)
                        Add(strata)
                    Loop
                End If
            End Using
        End Using
        ' Restoring read-only makes later Add, Insert, Clear, Remove and RemoveAt calls from
        ' callers throw.
        ListIsReadOnly = True

    End Sub
#End Region
End Class
