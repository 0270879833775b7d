' A bindable list of a project's measurement periods. GetPeriodsForProject fetches the period IDs
' for the project and loads each one as a full Period, while NewPeriods starts empty and is filled
' through AddPeriod. CurrentMeasurementPeriod is simply the last item, so it depends on load and
' sort order. GetPeriodForYear and Sort both read the controller's current measurement period, so
' a controller has to be supplied by a factory or by SetController first.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports Quarara.Business.Core

Namespace ProjectManagement

    Public Class Periods
        Inherits ComponentModel.BindingList(Of IPeriod)
        Implements IPeriods

#Region "Public Properties"
        Public ReadOnly Property CurrentMeasurementPeriod As IPeriod _
                Implements IPeriods.CurrentMeasurementPeriod
            Get
                ' With three periods this returns index 2; an empty list gives Nothing.
                If Me.Count > 0 Then
                    Return Me.Item(Me.Count - 1)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Sub AddPeriod(aperiod As IPeriod) _
                Implements IPeriods.AddPeriod
            ' The base BindingList Add raises ListChanged, so bound views see the new period.
            Add(aperiod)
        End Sub

        Public Sub SetController(controller As ILibraryController) _
                Implements IPeriods.SetController
            ' CType throws InvalidCastException unless the argument is a LibraryController.
            _Controller = CType(controller, LibraryController)
        End Sub
#End Region

#Region "Private variables"
        Private _Controller As LibraryController = Nothing
#End Region

#Region "Constructors"
        Private Sub New() 'Catch for Serializing class
            MyBase.New()
        End Sub


        Private Sub New(ByVal controller As LibraryController)
            _Controller = controller
        End Sub

        Private Sub New(ByVal controller As LibraryController,
                        ByVal projectID As Guid)
            _Controller = controller
            Fetch(projectID)
        End Sub

        Public Shared Function NewPeriods(ByVal controller As LibraryController) As Periods
            Return New Periods(controller)
        End Function

        Public Shared Function GetPeriodsForProject(ByVal controller As LibraryController,
                                                    ByVal projectID As Guid) As Periods
            Return New Periods(controller, projectID)
        End Function
#End Region

#Region "Public Functions"

        Public Function GetPeriodForYear(yeartofind As Integer) As IPeriod _
                Implements IPeriods.GetPeriodForYear
            ' Starts from the controller's current period, loaded afresh by ID with its own query.
            Dim defaultperiod As IPeriod = Period.GetPeriod(_Controller, _Controller.CurrentMeasurementPeriod.PeriodID)
            ' Each item is cast to Period, so a list holding another IPeriod type throws here.
            ' This pass ends at the last period, in list order, whose year is not above the
            ' running pick: for years 2019, 2020, 2021 and a current 2021, it settles on 2019.
            For Each p As Period In Me
                If p.PeriodYear <= defaultperiod.PeriodYear Then
                    defaultperiod = p
                End If
            Next

            ' Then keeps the last period whose year lies between that pick and yeartofind.
            ' Continuing the example, 2020 gives the 2020 period, while 2018 matches nothing and
            ' returns 2019.
            For Each p As Period In Me
                If p.PeriodYear >= defaultperiod.PeriodYear AndAlso p.PeriodYear <= yeartofind Then
                    defaultperiod = p
                End If
            Next

            Return defaultperiod
        End Function
#End Region

#Region "Private Functions"
        Private Sub Fetch(ByVal projectID As Guid)
            Using cn As New OleDbConnection(_Controller.DatabaseConnectionString)
                cn.Open()
                Using cm As OleDbCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "VALSAVIK_GetMeasurementPeriods"
                    cm.Parameters.AddWithValue("ProjectID", projectID)
                    Using dr As OleDbDataReader = cm.ExecuteReader
                        Do While dr.Read
                            ' Each row triggers Period.GetPeriod, which opens a second connection
                            ' and query while this reader stays open, so n periods cost n + 1
                            ' queries.
                            Add(Period.GetPeriod(_Controller, dr.GetGuid(dr.GetOrdinal("ProjectPeriodID"))))
                        Loop
                    End Using
                End Using
            End Using
        End Sub
#End Region

#Region "Overrides"
        Protected Overrides Sub ApplySortCore(prop As System.ComponentModel.PropertyDescriptor, direction As System.ComponentModel.ListSortDirection)
            ' Passes straight to the base BindingList implementation.
            MyBase.ApplySortCore(prop, direction)
        End Sub
#End Region

#Region "Sort Function"
        Public Sub Sort(direction As System.ComponentModel.ListSortDirection) _
                Implements IPeriods.Sort
            ' The descriptor comes from the type of the controller's current period, and Find with
            ' False matches the name PeriodYear case-sensitively.
            Dim properties As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(_Controller.CurrentMeasurementPeriod)
            Dim prop As System.ComponentModel.PropertyDescriptor = properties.Find("PeriodYear", False)
            ApplySortCore(prop, direction)
        End Sub
#End Region

    End Class

End Namespace
