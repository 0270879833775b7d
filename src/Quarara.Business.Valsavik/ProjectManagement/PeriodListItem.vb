' Read-only snapshot of one period row for display in lists, filled once from the current row of a
' reader that another class in the assembly passes in. It keeps no controller, does no validation
' or change tracking, and never touches the database itself. The two IDs are held as strings and
' read with GetString, so the reader must return ProjectPeriodID and ProjectID as text.
Option Explicit On
Option Strict On

Imports System.Data.OleDb

Namespace ProjectManagement

    Public Class PeriodListItem
        Implements IPeriodListItem

#Region "Public Properties"
        ''' <summary>
        ''' Empty string when the row's ProjectPeriodID was null.
        ''' </summary>
        Public ReadOnly Property PeriodID As String _
            Implements IPeriodListItem.PeriodID
            Get
                Return _PeriodID
            End Get
        End Property

        Public ReadOnly Property ProjectID As String _
            Implements IPeriodListItem.ProjectID
            Get
                Return _ProjectID
            End Get
        End Property

        ''' <summary>
        ''' Zero when the row's PeriodNumber was null.
        ''' </summary>
        Public ReadOnly Property Number As Short _
            Implements IPeriodListItem.Number
            Get
                Return _Number
            End Get
        End Property

        Public ReadOnly Property Description As String _
            Implements IPeriodListItem.Description
            Get
                Return _Description
            End Get
        End Property

        Public ReadOnly Property PlannedStartDate As Date _
            Implements IPeriodListItem.PlannedStartDate
            Get
                Return _PlannedStartDate
            End Get
        End Property

        Public ReadOnly Property PlannedEndDate As Date _
            Implements IPeriodListItem.PlannedEndDate
            Get
                Return _PlannedEndDate
            End Get
        End Property

        Public ReadOnly Property ActualStartDate As Date _
            Implements IPeriodListItem.ActualStartDate
            Get
                Return _ActualStartDate
            End Get
        End Property

        Public ReadOnly Property ActualEndDate As Date _
            Implements IPeriodListItem.ActualEndDate
            Get
                Return _ActualEndDate
            End Get
        End Property
#End Region


#Region "Private Variables"
        Private _PeriodID As String = String.Empty
        Private _ProjectID As String = String.Empty
        Private _Number As Short = 0
        Private _Description As String = String.Empty
        ''' <summary>
        ''' Unset or null dates keep the year-1000 default, the same value Period uses.
        ''' </summary>
        Private _PlannedStartDate As Date = #1/1/1000#
        Private _PlannedEndDate As Date = #1/1/1000#
        Private _ActualStartDate As Date = #1/1/1000#
        Private _ActualEndDate As Date = #1/1/1000#
#End Region

#Region "Constructors"
        Private Sub New() 'Catch for Serializing class
            MyBase.New
        End Sub

        ''' <summary>
        ''' Does not call Read; the caller must have positioned dr on a row, and the reader stays
        ''' open and owned by the caller.
        ''' </summary>
        Friend Sub New(ByVal dr As OleDbDataReader)
            Fetch(dr)
        End Sub
#End Region

#Region "Database Methods"
        ''' <summary>
        ''' Uses the same column names as Period.Fetch and the PeriodQueryDefinition select list; a
        ''' missing name makes GetOrdinal throw, and a null value keeps the field's default.
        ''' </summary>
        Private Sub Fetch(ByVal dr As OleDbDataReader)
            If Not dr.IsDBNull(dr.GetOrdinal("ProjectPeriodID")) Then _PeriodID = dr.GetString(dr.GetOrdinal("ProjectPeriodID"))
            If Not dr.IsDBNull(dr.GetOrdinal("ProjectID")) Then _ProjectID = dr.GetString(dr.GetOrdinal("ProjectID"))
            ' PeriodNumber must be a 16-bit integer column, or GetInt16 throws
            ' InvalidCastException.
            If Not dr.IsDBNull(dr.GetOrdinal("PeriodNumber")) Then _Number = dr.GetInt16(dr.GetOrdinal("PeriodNumber"))
            If Not dr.IsDBNull(dr.GetOrdinal("PeriodDescription")) Then _Description = dr.GetString(dr.GetOrdinal("PeriodDescription"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlannedStartDate")) Then _PlannedStartDate = dr.GetDateTime(dr.GetOrdinal("PlannedStartDate"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlannedEndDate")) Then _PlannedEndDate = dr.GetDateTime(dr.GetOrdinal("PlannedEndDate"))
            If Not dr.IsDBNull(dr.GetOrdinal("ActualStartDate")) Then _ActualStartDate = dr.GetDateTime(dr.GetOrdinal("ActualStartDate"))
            If Not dr.IsDBNull(dr.GetOrdinal("ActualEndDate")) Then _ActualEndDate = dr.GetDateTime(dr.GetOrdinal("ActualEndDate"))
        End Sub
#End Region

    End Class

End Namespace
