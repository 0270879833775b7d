' Holds a read-only copy of one measurement period of a project. It can be built in three ways:
' from the current row of the project-periods query through Fetch, from a period looked up by key
' through Period.GetPeriod, or from an IPeriod the caller already holds. The last two copy the
' same seven values field by field. Nothing in the class changes the values after construction.
Imports System.Text
Imports Quarara.Business.Valsavik.Inventory

Namespace ProjectManagement
    Public Class ProjectPeriod
        Implements IProjectPeriod


        ''' <summary>
        '''   Internal Definitions
        ''' </summary>
        ''' <remarks></remarks>
        Private _Controller As LibraryController = Nothing

        Private _PeriodID As Guid = Guid.Empty
        Private _Number As Int16 = 0S
        Private _Description As String = String.Empty
        ''' <summary>
        ''' These default dates stay in place whenever the matching column is null or the source
        ''' supplies no other value.
        ''' </summary>
        Private _PlannedStartDate As Date = #1/1/1000#
        Private _PlannedEndDate As Date = #1/1/1000#
        Private _ActualStartDate As Date = #1/1/1000#
        Private _ActualEndDate As Date = #1/1/1000#


        Public ReadOnly Property PeriodID As Guid Implements IProjectPeriod.PeriodID
            Get
                Return _PeriodID
            End Get
        End Property

        Public ReadOnly Property Number As Short Implements IProjectPeriod.Number
            Get
                Return _Number
            End Get
        End Property

        Public ReadOnly Property Description As String Implements ProjectManagement.IProjectPeriod.Description
            Get
                Return _Description
            End Get
        End Property


        ''' <summary>
        ''' The reference property used for determining what "year" this period represents.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property PeriodYear As Integer Implements IProjectPeriod.PeriodYear
            Get
                ' Derived from the planned start date only. A period whose planned start was never
                ' set reports the year of the default literal.
                Return Year(PlannedStartDate)
            End Get
        End Property

        Public ReadOnly Property PlannedStartDate As Date Implements ProjectManagement.IProjectPeriod.PlannedStartDate
            Get
                Return _PlannedStartDate
            End Get
        End Property

        Public ReadOnly Property PlannedEndDate As Date Implements ProjectManagement.IProjectPeriod.PlannedEndDate
            Get
                Return _PlannedEndDate
            End Get
        End Property

        Public ReadOnly Property ActualStartDate As Date Implements ProjectManagement.IProjectPeriod.ActualStartDate
            Get
                Return _ActualStartDate
            End Get
        End Property

        Public ReadOnly Property ActualEndDate As Date Implements ProjectManagement.IProjectPeriod.ActualEndDate
            Get
                Return _ActualEndDate
            End Get
        End Property


        ''' <summary>
        ''' The reader must already be positioned on a row; Fetch never calls Read, so the caller
        ''' drives the loop.
        ''' </summary>
        Friend Sub New(controller As LibraryController, ByVal dr As OleDb.OleDbDataReader)
            _Controller = controller
            Fetch(dr)
        End Sub

        Friend Sub New(controller As LibraryController, ByVal periodKey As Guid)
            _Controller = controller
            ' The values are copied at construction, so later changes to the found period are not
            ' seen through this object.
            Dim foundPeriod As IPeriod = Period.GetPeriod(_Controller, periodKey)
            With foundPeriod
                _PeriodID = .PeriodID
                _Number = .Number
                _Description = .Description
                _PlannedStartDate = .PlannedStartDate
                _PlannedEndDate = .PlannedEndDate
                _ActualStartDate = .ActualStartDate
                _ActualEndDate = .ActualEndDate
            End With
        End Sub

        Friend Sub New(controller As LibraryController, ByVal aPeriod As IPeriod)
            _Controller = controller
            ' Same copy as the key-based constructor, minus the lookup.
            With aPeriod
                _PeriodID = .PeriodID
                _Number = .Number
                _Description = .Description
                _PlannedStartDate = .PlannedStartDate
                _PlannedEndDate = .PlannedEndDate
                _ActualStartDate = .ActualStartDate
                _ActualEndDate = .ActualEndDate
            End With
        End Sub


        Private Sub Fetch(ByVal dr As OleDb.OleDbDataReader)
            ' The reader's column names differ from the property names (ProjectPeriodID,
            ' PeriodNumber, PeriodDescription), so the query must supply exactly these names,
            ' because GetOrdinal throws for a missing column. A null column keeps the field
            ' default.
            If Not dr.IsDBNull(dr.GetOrdinal("ProjectPeriodID")) Then _PeriodID = dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))
            If Not dr.IsDBNull(dr.GetOrdinal("PeriodNumber")) Then _Number = dr.GetInt16(dr.GetOrdinal("PeriodNumber"))
            If Not dr.IsDBNull(dr.GetOrdinal("PeriodDescription")) Then _Description = dr.GetString(dr.GetOrdinal("PeriodDescription"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlannedStartDate")) Then _PlannedStartDate = dr.GetDateTime(dr.GetOrdinal("PlannedStartDate"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlannedEndDate")) Then _PlannedEndDate = dr.GetDateTime(dr.GetOrdinal("PlannedEndDate"))
            If Not dr.IsDBNull(dr.GetOrdinal("ActualStartDate")) Then _ActualStartDate = dr.GetDateTime(dr.GetOrdinal("ActualStartDate"))
            If Not dr.IsDBNull(dr.GetOrdinal("ActualEndDate")) Then _ActualEndDate = dr.GetDateTime(dr.GetOrdinal("ActualEndDate"))
        End Sub

    End Class
End Namespace
