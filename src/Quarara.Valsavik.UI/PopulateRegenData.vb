' Computes a DBH, a basal area and a stand density index term for each regeneration item of the
' current plot from its integer measured DBH. The results are written into the matching
' RegenCalculations row. Every item is written, with zeros when no positive DBH was measured,
' through a parameterized UPDATE on a connection opened per item.
Imports Quarara.Business.Valsavik.Inventory
Public Class PopulateRegenData
    Inherits ProcessingStepBase


    ''' <summary>
    ''' Scales the stored integer DBH to the real DBH, so 57 becomes 5.7.
    ''' </summary>
    Private Const DBHConversionFactor As Single = 0.1!
    ''' <summary>
    ''' The same basal-area constant as in PopulateDBH, but here the area is written without
    ''' rounding.
    ''' </summary>
    Private Const ForestersConstant As Single = 0.00545415!

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Populate Regen Data"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Populate regen data."
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 16
        End Get
    End Property

    Public Sub New(ByVal controller As Quarara.Core.UI.IModuleController, ByVal processor As IProcessor)
        MyBase.New(controller, processor)
    End Sub

    Public Overrides Sub Process()

        MyBase.Process()
        SetItemCount(CurrentPlot.PlotRegen.Count)
        OnStepProcessing()
        If ItemCount = 0 Then
            OnStepProcessing($"{Space(3)}Plot {CurrentPlot.PlotNumber.ToString()}: No Regen")
        Else
            Using processList = Processor.GetRegenListForPlot(CurrentPlot)
                SetCurrentRegen(processList.NextItem)
                While CurrentRegen IsNot Nothing
                    If Processor.ProcessingCanceled Then Exit While
                    OnStepProcessing("Regen")
                    Dim realDBH As Single = 0
                    Dim sngBA As Single = 0
                    Dim sngTPA As Single = 0
                    Dim sngSDI As Single = 0
                    Dim iDBHmeasured As Integer = CurrentRegen.GetMeasuredIDBH
                    ' A zero or negative measurement leaves DBH, BA and SDI at 0, yet the row
                    ' below is still updated with those zeros.
                    If iDBHmeasured > 0 Then
                        realDBH = CalculateRealDBH(iDBHmeasured)
                        sngBA = CalculateBasalAreaForDBH(realDBH)
                    End If
                    If realDBH > 0 Then
                        ' Example: a realDBH of 5.7 gives 0.57^1.605 ≈ 0.406. The divisor is a
                        ' Long literal, and dividing a Single by it is still floating-point
                        ' division.
                        sngSDI = CSng((realDBH / 10&) ^ 1.605!)
                    End If
                    ' OleDb binds ? placeholders by position, not by name. The Parameters.Add
                    ' calls below must therefore stay in placeholder order: CalcDBH, CalcBA,
                    ' CalcRegenSDI, Updated, CalculationID.
                    Dim sqlcmd As String = "UPDATE RegenMeasurements" &
                        "        INNER JOIN RegenCalculations ON RegenMeasurements.MeasurementID = RegenCalculations.CalculationID" &
                        " SET" &
                        "    RegenCalculations.CalculationID = [RegenMeasurements]![MeasurementID]," &
                        "        RegenCalculations.RegenMeasKey = [RegenMeasurements]![RegenMeasKey]," &
                        "        RegenCalculations.CalcDBH = ?," &
                        "        RegenCalculations.CalcBA = ?," &
                        "        RegenCalculations.CalcRegenSDI = ?," &
                        "        RegenCalculations.Updated = ?," &
                        "        RegenCalculations.UpdUser = 'AppUser'" &
                        " WHERE" &
                        "  RegenCalculations.CalculationID= ?"
                    Using cn = New System.Data.OleDb.OleDbConnection(Processor.Controller.DBConnectionString)
                        cn.Open()
                        Using cmd = cn.CreateCommand
                            With cmd
                                .CommandText = sqlcmd
                                .Parameters.Add("@CalcDBH", System.Data.OleDb.OleDbType.Single).Value = realDBH
                                .Parameters.Add("@CalcBA", System.Data.OleDb.OleDbType.Single).Value = sngBA
                                .Parameters.Add("@CalcRegenSDI", System.Data.OleDb.OleDbType.Single).Value = sngSDI
                                ' Date part only, so repeated runs on the same day store the same
                                ' value.
                                .Parameters.Add("@Updated", System.Data.OleDb.OleDbType.Date).Value = Now.Date
                                ' The measurement ID is wrapped in braces before it is compared
                                ' with CalculationID.
                                .Parameters.Add("@CalculationID", System.Data.OleDb.OleDbType.VarWChar).Value = "{" & CurrentRegen.LogElements.Item("MeasurementID") & "}"
                                .ExecuteNonQuery()
                            End With
                        End Using
                    End Using
                    IncrementProcessedItemCount()
                    SetCurrentRegen(processList.NextItem)
                End While
                ClearProcessedItemDetail()
            End Using
            ' Runs only when the plot had regen.
            ClearProcessingDetail()
        End If
    End Sub

#Region "Private methods"

    ''' <summary>
    ''' Scales by 0.1 and rounds to one decimal through Double, which trims Single noise from the
    ''' multiply. For example, 57 is stored as 5.7.
    ''' </summary>
    Private Function CalculateRealDBH(iDBH As Integer) As Single
        Dim realDBH As Single
        realDBH = iDBH * DBHConversionFactor
        Return CSng((Math.Round(CType(realDBH, Double), 1)))
    End Function

    Private Function CalculateBasalAreaForDBH(dbh As Single) As Single
        Return ForestersConstant * CType(dbh ^ 2, Single)
    End Function

#End Region

End Class
