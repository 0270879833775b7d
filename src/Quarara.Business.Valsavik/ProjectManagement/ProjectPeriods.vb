Imports System.ComponentModel
Imports Quarara.Business.Valsavik.Inventory

Namespace ProjectManagement

    ''' <summary>
    ''' Items keep the query's order, PeriodNumber then PlannedStartDate, and AddProjectPeriod
    ''' appends to the end. The Current, Last and Tertiary properties read positions from that
    ''' order.
    ''' </summary>
    Public Class ProjectPeriods
        Inherits BindingList(Of IProjectPeriod)
        Implements IProjectPeriods

        Private _Controller As LibraryController = Nothing

        Private Sub New()
            ' This is required by dataobject derived classes.
        End Sub

        Private Sub New(controller As LibraryController, ByVal projectID As Guid)
            _Controller = controller
            Fetch(projectID)
        End Sub


        ''' <summary>
        ''' The most recently added measurement period.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Must be revised to actual measurement periods for a project.</remarks>
        Public ReadOnly Property CurrentMeasurementPeriod As IProjectPeriod Implements IProjectPeriods.CurrentMeasurementPeriod
            Get
                If Me.Count > 0 Then
                    ' Every item must be a ProjectPeriod. Any other IProjectPeriod added through
                    ' the list would make this cast, and the loops in GetPeriodForYear, throw.
                    Return DirectCast(Me(Me.Count - 1), ProjectPeriod)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' The second most recently added measurement period.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Must be revised to actual measurement periods for a project.</remarks>
        Public ReadOnly Property LastMeasurementPeriod As IProjectPeriod Implements IProjectPeriods.LastMeasurementPeriod
            Get
                If Me.Count > 1 Then
                    ' Example: with three periods, Current is index 2, Last is index 1 and
                    ' Tertiary is index 0.
                    Return DirectCast(Me(Me.Count - 2), ProjectPeriod)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' The third most recently added measurement period.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>Must be revised to actual measurement periods for a project.</remarks>
        Public ReadOnly Property TertiaryMeasurementPeriod As IProjectPeriod Implements IProjectPeriods.TertiaryMeasurementPeriod
            Get
                If Me.Count > 2 Then
                    Return DirectCast(Me(Me.Count - 3), ProjectPeriod)
                Else
                    Return Nothing
                End If
            End Get
        End Property


        Public Sub AddProjectPeriod(periodKey As Guid) Implements IProjectPeriods.AddProjectPeriod
            ' Duplicates are not checked; adding the same key twice lists the period twice.
            Me.Add(New ProjectPeriod(_Controller, periodKey))
        End Sub

        Public Sub AddProjectPeriod(aPeriod As IPeriod) Implements IProjectPeriods.AddProjectPeriod
            ' To avoid confusion between overloaded methods.
            Me.Add(New ProjectPeriod(_Controller, aPeriod))
        End Sub


        Public Shared Function GetProjectPeriods(ByVal controller As LibraryController, ByVal projectID As Guid) As IProjectPeriods
            Return New ProjectPeriods(controller, projectID)
        End Function


        ''' <summary>
        ''' With periods in ascending year order, returns the latest period whose year is at most
        ''' yeartofind. If every period is later, it returns the earliest period, and an empty list
        ''' returns Nothing. Among periods of the same year, the last in list order wins. Example:
        ''' for years 2000, 2005 and 2010, a yeartofind of 2007 gives the 2005 period, and 1995
        ''' gives the 2000 period.
        ''' </summary>
        Public Function GetPeriodForYear(ByVal yeartofind As Integer) As IProjectPeriod Implements IProjectPeriods.GetPeriodForYear
            Dim periodForYear As IProjectPeriod = CurrentMeasurementPeriod

            ' This pass leaves periodForYear on the last period with the smallest year.
            For Each projectperiod As ProjectPeriod In Me
                ' Points to the first available measurement period number when the year of the measurement period 
                ' is less than periodForYear.PeriodYear
                If projectperiod.PeriodYear <= periodForYear.PeriodYear Then
                    periodForYear = projectperiod
                End If
            Next

            For Each projectperiod As ProjectPeriod In Me
                ' Will scroll through all of the measurement periods; with the first if, it will set periodForYear to
                ' the projectperiod of the same year in the collection if projectperiod.PeriodYear is greater than
                ' periodForYear.PeriodYear (this will allow us to go through multiple measurements in certain cycles)---
                ' and with the second if, it will KEEP setting periodForYear to the projectperiod of the same year
                ' in the collection if projectperiod.PeriodYear is greater than periodForYear.PeriodYear and equal to
                ' yeartofind.
                If projectperiod.PeriodYear >= periodForYear.PeriodYear Then
                    If projectperiod.PeriodYear <= yeartofind Then
                        periodForYear = projectperiod
                    End If
                End If
            Next

            Return periodForYear
        End Function

        Private Sub Fetch(ByVal projectID As Guid)

            Using cn As New OleDb.OleDbConnection(_Controller.DatabaseConnectionString)

                cn.Open()

                Using cm As OleDb.OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.Text
                    cm.CommandText = DirectCast(_Controller.QueryDefinitionFactory(Me), ProjectQueryDefinition).ProjectPeriodsListText
                    cm.Parameters.AddWithValue("ProjectID", projectID)
                    Using dr As OleDb.OleDbDataReader = cm.ExecuteReader
                        While dr.Read
                            Me.Add(New ProjectPeriod(_Controller, dr))
                        End While
                    End Using
                End Using

            End Using

        End Sub

    End Class

End Namespace
