' Holds one plot's summary figures for one volume key and writes them over the matching row of the
' PlotSummaries table. Callers fill the per-acre figures through the properties and set the plot
' measurement key and volume key with the Set methods before calling Save, because those two keys
' select the row. Two of the written figures are derived on the way out: the quadratic mean
' diameter comes from the stored accumulation and the trees per acre, and the Reineke index is
' recomputed from the same pair. Save builds a parameterized UPDATE with a PARAMETERS declaration
' and runs it on the caller's connection.
Imports System.Data.OleDb
Imports System.Text
Imports Quarara.Business.Valsavik

Public Class PlotSummaryDetail

#Region "Fields"

    Private DetailSummaryID As Guid
    Private DetailMeasurementID As Guid
    ''' <summary>
    ''' Together with DetailVolumeKey, this selects the PlotSummaries row that Save updates.
    ''' </summary>
    Private DetailPlotMeasurementKey As String
    Private DetailVolumeKey As VolumeKeyType
    Private DetailTreesPerAcre As Single
    ''' <summary>
    ''' Holds whatever the caller accumulates under QuadraticMeanDiameter; the reported diameter is
    ''' derived from it rather than stored directly.
    ''' </summary>
    Private DetailQuadraticMeanDiameter As Single
    Private DetailBasalAreaAcre As Single
    ''' <summary>
    ''' Written only by the ReinekeSDI getter.
    ''' </summary>
    Private DetailReinekeSDI As Single
    Private DetailSummationSDI As Single
    Private DetailCUFTVolume As Single
    Private DetailCUFTSawTimber As Single
    Private DetailBDFTVolume As Single
    Private DetailCUFTGrowth As Single
    Private DetailBDFTGrowth As Single
    Private DetailTimbSeedAcre As Short
    Private DetailTimbSap2Acre As Short
    Private DetailTimbSap4Acre As Short
    Private DetailWoodSeedAcre As Short
    Private DetailWoodSap2Acre As Short
    Private DetailWoodSap4Acre As Short

#End Region

#Region "Constructors"

    Public Sub New()

    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property SummaryDetailID As Guid
        Get
            Return DetailSummaryID
        End Get
    End Property

    Public Property TreesPerAcre As Single
        Get
            Return DetailTreesPerAcre
        End Get
        Set(ByVal value As Single)
            DetailTreesPerAcre = value
        End Set
    End Property

    ''' <summary>
    ''' The stored value is not itself a diameter. SummaryQuadraticMeanDiameter divides it by
    ''' TreesPerAcre and takes the square root, so it must be on the scale of a squared diameter
    ''' times trees per acre for that result to be a diameter.
    ''' </summary>
    Public Property QuadraticMeanDiameter As Single
        Get
            Return DetailQuadraticMeanDiameter
        End Get
        Set(ByVal value As Single)
            DetailQuadraticMeanDiameter = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 unless both the stored value and TreesPerAcre are positive, which also keeps the
    ''' square root away from negative input. With 900 stored over 25 trees, the quotient is 36 and
    ''' the result is 6. This is the value Save writes to the QMD column.
    ''' </summary>
    Public ReadOnly Property SummaryQuadraticMeanDiameter As Single
        Get
            Dim qmd As Single = 0
            If QuadraticMeanDiameter > 0 AndAlso TreesPerAcre > 0 Then
                qmd = CSng(Math.Sqrt(QuadraticMeanDiameter / TreesPerAcre))
            End If
            Return qmd
        End Get
    End Property

    Public Property BasalAreaAcre As Single
        Get
            Return DetailBasalAreaAcre
        End Get
        Set(ByVal value As Single)
            DetailBasalAreaAcre = value
        End Set
    End Property

    ''' <summary>
    ''' The getter rewrites the cached field each time it is read. If TreesPerAcre is zero or
    ''' negative the result is 0. With 100 trees and a stored value of
    ''' 1600 the diameter is 4, and the index is 100 * 0.4 ^ 1.605, about 23.0. A negative
    ''' QuadraticMeanDiameter makes the root NaN.
    ''' </summary>
    Public ReadOnly Property ReinekeSDI As Single
        Get
            ' The diameter here is the same figure SummaryQuadraticMeanDiameter returns, so the
            ' index is trees per acre times (QMD / 10) ^ 1.605. That is the per-tree fixed-radius
            ' formula from CalculateSDI, scaled by tree count.
            If TreesPerAcre > 0 Then
                Dim diameter As Double = Math.Sqrt(QuadraticMeanDiameter / TreesPerAcre)
                DetailReinekeSDI = CSng(TreesPerAcre * Math.Pow(diameter / 10, 1.605))
            Else
                DetailReinekeSDI = 0
            End If
            Return DetailReinekeSDI
        End Get
    End Property

    Public Property SummationSDI As Single
        Get
            Return DetailSummationSDI
        End Get
        Set(ByVal value As Single)
            DetailSummationSDI = value
        End Set
    End Property

    Public Property CUFTVolume As Single
        Get
            Return DetailCUFTVolume
        End Get
        Set(ByVal value As Single)
            DetailCUFTVolume = value
        End Set
    End Property

    Public Property CUFTSawTimber As Single
        Get
            Return DetailCUFTSawTimber
        End Get
        Set(ByVal value As Single)
            DetailCUFTSawTimber = value
        End Set
    End Property

    Public Property BDFTVolume As Single
        Get
            Return DetailBDFTVolume
        End Get
        Set(ByVal value As Single)
            DetailBDFTVolume = value
        End Set
    End Property

    Public Property CUFTGrowth As Single
        Get
            Return DetailCUFTGrowth
        End Get
        Set(ByVal value As Single)
            DetailCUFTGrowth = value
        End Set
    End Property

    Public Property BDFTGrowth As Single
        Get
            Return DetailBDFTGrowth
        End Get
        Set(ByVal value As Single)
            DetailBDFTGrowth = value
        End Set
    End Property

    Public Property TimbSeedAcre As Short
        Get
            Return DetailTimbSeedAcre
        End Get
        Set(ByVal value As Short)
            DetailTimbSeedAcre = value
        End Set
    End Property

    Public Property TimbSap2Acre As Short
        Get
            Return DetailTimbSap2Acre
        End Get
        Set(ByVal value As Short)
            DetailTimbSap2Acre = value
        End Set
    End Property

    Public Property TimbSap4Acre As Short
        Get
            Return DetailTimbSap4Acre
        End Get
        Set(ByVal value As Short)
            DetailTimbSap4Acre = value
        End Set
    End Property

    Public Property WoodSeedAcre As Short
        Get
            Return DetailWoodSeedAcre
        End Get
        Set(ByVal value As Short)
            DetailWoodSeedAcre = value
        End Set
    End Property

    Public Property WoodSap2Acre As Short
        Get
            Return DetailWoodSap2Acre
        End Get
        Set(ByVal value As Short)
            DetailWoodSap2Acre = value
        End Set
    End Property

    Public Property WoodSap4Acre As Short
        Get
            Return DetailWoodSap4Acre
        End Get
        Set(ByVal value As Short)
            DetailWoodSap4Acre = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub SetDetailMeasurementID(ByVal measurementID As Guid)
        DetailMeasurementID = measurementID
    End Sub

    Public Sub SetDetailPlotMeasurementKey(ByVal plotMeasurementKey As String)
        DetailPlotMeasurementKey = plotMeasurementKey
    End Sub

    ''' <summary>
    ''' The second half of the WHERE key used by Save.
    ''' </summary>
    Public Sub SetVolumeKey(ByVal volumeKey As VolumeKeyType)
        DetailVolumeKey = volumeKey
    End Sub

    ''' <summary>
    ''' Updates the existing PlotSummaries row whose PlotMeasKey and VolumeKey match the keys set
    ''' earlier. It inserts nothing, so if no row matches, the call completes with no rows changed.
    ''' The connection must already be open for ExecuteNonQuery to run.
    ''' </summary>
    Public Sub Save(ByVal connection As OleDbConnection)
        ' Today has a zero time part, so Updated records only the day.
        Dim updatedDate As DateTime = Today
        ' Every save stamps the same user name and a RetrievalID of 0.
        Dim updateUser As String = "appuser"
        Dim retrievalID As Integer = 0

        Dim sql As New StringBuilder()
        ' The PARAMETERS clause declares the names and types that the UPDATE refers to in
        ' brackets. Its order is what the provider binds the added parameters against.
        sql.Append("PARAMETERS ")
        sql.Append("PlotMeasKey Text ( 255 ), ")
        sql.Append("VolumeKey Short, ")
        sql.Append("TreesPerAcre IEEESingle, ")
        sql.Append("QMD IEEESingle, ")
        sql.Append("BasalAreaAcre IEEESingle, ")
        sql.Append("ReinekeSDI IEEESingle, ")
        sql.Append("SummationSDI IEEESingle, ")
        sql.Append("CUFTVolume IEEESingle, ")
        sql.Append("CUFTSawtimber IEEESingle, ")
        sql.Append("BDFTVolume IEEESingle, ")
        sql.Append("CUFTGrowth IEEESingle, ")
        sql.Append("BDFTGrowth IEEESingle, ")
        sql.Append("TimbSeedAcre Short, ")
        sql.Append("TimbSap2Acre Short, ")
        sql.Append("TimbSap4Acre Short, ")
        sql.Append("WoodSeedAcre Short, ")
        sql.Append("WoodSap2Acre Short, ")
        sql.Append("WoodSap4Acre Short, ")
        sql.Append("Updated DateTime, ")
        sql.Append("UpdUser Text ( 255 ), ")
        sql.AppendLine("RetrievalID Long;")
        sql.Append("UPDATE PlotSummaries SET ")
        sql.Append("PlotSummaries.TreesPerAcre = [TreesPerAcre], ")
        sql.Append("PlotSummaries.QMD = [QMD], ")
        sql.Append("PlotSummaries.BasalAreaAcre = [BasalAreaAcre], ")
        sql.Append("PlotSummaries.ReinekeSDI = [ReinekeSDI], ")
        sql.Append("PlotSummaries.SummationSDI = [SummationSDI], ")
        sql.Append("PlotSummaries.CUFTVolume = [CUFTVolume], ")
        sql.Append("PlotSummaries.CUFTSawtimber = [CUFTSawtimber], ")
        sql.Append("PlotSummaries.BDFTVolume = [BDFTVolume], ")
        sql.Append("PlotSummaries.CUFTGrowth = [CUFTGrowth], ")
        sql.Append("PlotSummaries.BDFTGrowth = [BDFTGrowth], ")
        sql.Append("PlotSummaries.TimbSeedAcre = [TimbSeedAcre], ")
        sql.Append("PlotSummaries.TimbSap2Acre = [TimbSap2Acre], ")
        sql.Append("PlotSummaries.TimbSap4Acre = [TimbSap4Acre], ")
        sql.Append("PlotSummaries.WoodSeedAcre = [WoodSeedAcre], ")
        sql.Append("PlotSummaries.WoodSap2Acre = [WoodSap2Acre], ")
        sql.Append("PlotSummaries.WoodSap4Acre = [WoodSap4Acre], ")
        sql.Append("PlotSummaries.Updated = [Updated], ")
        sql.Append("PlotSummaries.UpdUser = [UpdUser], ")
        sql.AppendLine("PlotSummaries.RetrievalID = [RetrievalID] ")
        ' The key columns appear last in the statement but first in the PARAMETERS list, which is
        ' why PlotMeasKey and VolumeKey are added first below.
        sql.AppendLine("WHERE (((PlotSummaries.PlotMeasKey)=[PlotMeasKey]) AND ((PlotSummaries.VolumeKey)=[VolumeKey]));")

        Using command As OleDbCommand = connection.CreateCommand()
            command.CommandType = CommandType.Text
            command.CommandText = sql.ToString
            With command
                ' OleDb binds these by position against the PARAMETERS declaration, so this
                ' sequence must stay in the declared order. The names passed here are not used for
                ' matching, which is why the date added as "UpdatedDate" still fills Updated.
                .Parameters.AddWithValue("PlotMeasKey", DetailPlotMeasurementKey)
                .Parameters.AddWithValue("VolumeKey", DetailVolumeKey)
                .Parameters.AddWithValue("TreesPerAcre", DetailTreesPerAcre)
                ' QMD and ReinekeSDI are read through the derived properties rather than the raw
                ' fields, so the row gets the square-rooted diameter and a freshly computed index.
                .Parameters.AddWithValue("QMD", SummaryQuadraticMeanDiameter)
                .Parameters.AddWithValue("BasalAreaAcre", DetailBasalAreaAcre)
                .Parameters.AddWithValue("ReinekeSDI", ReinekeSDI)
                .Parameters.AddWithValue("SummationSDI", DetailSummationSDI)
                .Parameters.AddWithValue("CUFTVolume", DetailCUFTVolume)
                .Parameters.AddWithValue("CUFTSawtimber", DetailCUFTSawTimber)
                .Parameters.AddWithValue("BDFTVolume", DetailBDFTVolume)
                .Parameters.AddWithValue("CUFTGrowth", DetailCUFTGrowth)
                .Parameters.AddWithValue("BDFTGrowth", DetailBDFTGrowth)
                .Parameters.AddWithValue("TimbSeedAcre", DetailTimbSeedAcre)
                .Parameters.AddWithValue("TimbSap2Acre", DetailTimbSap2Acre)
                .Parameters.AddWithValue("TimbSap4Acre", DetailTimbSap4Acre)
                .Parameters.AddWithValue("WoodSeedAcre", DetailWoodSeedAcre)
                .Parameters.AddWithValue("WoodSap2Acre", DetailWoodSap2Acre)
                .Parameters.AddWithValue("WoodSap4Acre", DetailWoodSap4Acre)
                .Parameters.AddWithValue("UpdatedDate", updatedDate)
                .Parameters.AddWithValue("UpdUser", updateUser)
                .Parameters.AddWithValue("RetrievalID", retrievalID)
                .ExecuteNonQuery()
            End With
        End Using
    End Sub

#End Region

End Class
