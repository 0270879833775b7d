Imports System.Data.OleDb
Imports Quarara.Business.Core

''' <summary>
''' Names of the project database tables that hold the inventory records, and the data columns
''' of those tables. AddParameters appends one parameter per data column of a table, in the
''' table's column order, which is the order the saved update queries declare them in; the key
''' and audit columns, which the callers add themselves, are left out.
''' </summary>
Public Class ValsavikTableInfo

    ''' <summary>
    ''' Key and audit columns of the measurement and calculation tables.
    ''' </summary>
    Private Shared ReadOnly KeyColumns As String() = {"MeasurementID", "CalculationID", "TreeCalculationID",
        "PlotMeasKey", "TreeMeasKey", "RegenMeasKey", "PlotID", "PlotKey", "TreeID", "TreeKey",
        "ProjectPeriodID", "PeriodNumber", "PlotNumber", "Created", "Updated", "UpdUser", "RetrievalID", "IsDeleted"}

    ''' <summary>
    ''' Data columns per table, read from the database on first use.
    ''' </summary>
    Private TableColumns As New Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' The column lists are read through the connection of the command they are added to, so the
    ''' controller is not kept.
    ''' </summary>
    Public Sub New(ByVal controller As ILibraryController)
    End Sub

#Region "Table names"
    Public ReadOnly Property Plots As String
        Get
            Return "Plots"
        End Get
    End Property

    Public ReadOnly Property PlotMeasurements As String
        Get
            Return "PlotMeasurements"
        End Get
    End Property

    Public ReadOnly Property PlotCustomMeasurements As String
        Get
            Return "PlotCustomMeasurements"
        End Get
    End Property

    Public ReadOnly Property Trees As String
        Get
            Return "Trees"
        End Get
    End Property

    Public ReadOnly Property TreeMeasurements As String
        Get
            Return "TreeMeasurements"
        End Get
    End Property

    Public ReadOnly Property TreeCustomMeasurements As String
        Get
            Return "TreeCustomMeasurements"
        End Get
    End Property

    Public ReadOnly Property TreeCalculations As String
        Get
            Return "TreeCalculations"
        End Get
    End Property

    Public ReadOnly Property RegenMeasurements As String
        Get
            Return "RegenMeasurements"
        End Get
    End Property

    Public ReadOnly Property RegenCustomMeasurements As String
        Get
            Return "RegenCustomMeasurements"
        End Get
    End Property

    Public ReadOnly Property RegenCalculations As String
        Get
            Return "RegenCalculations"
        End Get
    End Property
#End Region

#Region "Parameters"
    ''' <summary>
    ''' Adds the values of one period year.
    ''' </summary>
    Friend Sub AddParameters(ByVal measurements As SortedDictionary(Of Integer, Dictionary(Of String, String)), ByVal cm As OleDbCommand, ByVal tableName As String, ByVal periodYear As Integer)
        AddParameters(measurements(periodYear), cm, tableName)
    End Sub

    ''' <summary>
    ''' Adds one parameter per data column of the table, named after the column, with the text
    ''' value the record holds for it; a column the record does not hold, or holds empty or as
    ''' NO_VALUE, is passed as null.
    ''' </summary>
    Friend Sub AddParameters(ByVal elements As Dictionary(Of String, String), ByVal cm As OleDbCommand, ByVal tableName As String)
        For Each columnName As String In GetDataColumns(cm.Connection, tableName)
            If elements.ContainsKey(columnName) AndAlso elements(columnName) <> String.Empty AndAlso elements(columnName) <> Inventory.NO_VALUE Then
                cm.Parameters.AddWithValue(columnName, elements(columnName))
            Else
                cm.Parameters.AddWithValue(columnName, DBNull.Value)
            End If
        Next
    End Sub

    Private Function GetDataColumns(ByVal cn As OleDbConnection, ByVal tableName As String) As List(Of String)
        If Not TableColumns.ContainsKey(tableName) Then
            Dim columns As New List(Of String)
            Using cm As OleDbCommand = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = "SELECT * FROM " & tableName & " WHERE 1=0"
                Using dr As OleDbDataReader = cm.ExecuteReader
                    For i As Integer = 0 To dr.FieldCount - 1
                        If Not KeyColumns.Contains(dr.GetName(i)) Then columns.Add(dr.GetName(i))
                    Next
                End Using
            End Using
            TableColumns.Add(tableName, columns)
        End If
        Return TableColumns(tableName)
    End Function
#End Region

End Class
