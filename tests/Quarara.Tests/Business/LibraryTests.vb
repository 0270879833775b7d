Imports System.Data.OleDb
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory

<TestFixture>
Public Class LibraryTests
    Inherits BusinessFixture

    ''' <summary>
    ''' Stands for the program's Regen class: the validation service keys its rule lists by type name.
    ''' </summary>
    Private Class Regen
    End Class

    <Test>
    Public Sub InitializerLoadsTheProjectAndPreloadsTheRules()
        Assert.That(Facade.ProjectID, [Is].EqualTo(SampleDatabase.SampleProjectID))
        Assert.That(Facade.ProjectReservationCode, [Is].EqualTo("0PCR"))
        Assert.That(Facade.ProjectReservationName, [Is].EqualTo("Cedar River Reservation"))
        ' The current period is 2014 and the last is 2004, matching Year2 and Year1.
        Assert.That(Facade.CurrentMeasurementPeriod.PeriodYear, [Is].EqualTo(Year2))
        Assert.That(Facade.LastMeasurementPeriod.PeriodYear, [Is].EqualTo(Year1))
        Assert.That(Facade.ProjectTreeTracking, [Is].EqualTo(TreeTrackingType.History))
        ' The sample project has three plots.
        Assert.That(Facade.CFIProject.Plots.Count, [Is].EqualTo(3))
        ' No Regen has been made yet: its rules come from the preload.
        Dim checks = Controller.ValidationService.NewErrorCheckRules(New Regen).GetErrorCheckRulesList()
        ' Only StemCount has rules for this type name.
        Assert.That(checks.Keys, [Is].EquivalentTo({"StemCount"}))
    End Sub

    <Test>
    Public Sub AProjectWithoutATreeTrackingColumnDoesNotLoad()
        ' Edits the copied database before the library opens it.
        Using cn As New OleDbConnection(SampleDatabase.JetConnectionString(File))
            cn.Open()
            Using cm = cn.CreateCommand()
                ' Removing the TreeHistory column row leaves the project with no tree tracking
                ' column.
                cm.CommandText = "DELETE FROM AppColumns WHERE ColumnName = 'TreeHistory'"
                cm.ExecuteNonQuery()
            End Using
        End Using
        ' Open reports the failure as a LibraryControllerException, and the cause is its
        ' InnerException.
        Dim ex = Assert.Throws(Of LibraryControllerException)(Sub() Open(File))
        Assert.That(ex.InnerException.Message, [Is].EqualTo("No tree lifecycle tracking method fields found."))
    End Sub

End Class
