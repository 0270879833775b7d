Imports Quarara.Business.Valsavik

''' <summary>
''' Builds up a PlotSummary from trees and regen. Regular and harvest growth each have their own
''' Set and Reset calls.
''' </summary>
Public Interface IPlotSummaryAccumulator
    Sub SetPlotSummary(ByVal summary As PlotSummary)
    Sub SetToCalculateRegularGrowth()
    Sub ResetCalculateGrowth()
    Sub SetToCalculateHarvestGrowth()
    Sub ResetCalculateHarvestGrowth()
    ''' <summary>
    ''' The current period year; the previous one is given separately through
    ''' SetPreviousPeriodYear.
    ''' </summary>
    Sub SetPeriodYear(ByVal periodYear As Integer)

    'General ask the plot measurements for the previous year
    Sub SetPreviousPeriodYear(ByVal previousPeriodYear As Integer)

    'Add this tree's information into the plotsummary record.
    Sub AddTree(ByVal tree As Business.Valsavik.Inventory.ITree, ByVal trackingType As Inventory.TreeTrackingType)

    'Add this regen data into the plotsummary record
    Sub AddRegen(ByVal regen As Business.Valsavik.Inventory.IRegen)

    'Save the summaries for both the works on hand and worked upon.
    Sub SavePlotSummaries()
End Interface
