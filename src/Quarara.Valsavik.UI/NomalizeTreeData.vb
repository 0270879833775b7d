' A processing step that runs its prerequisite steps and brackets them with progress messages: a
' start-time line before MyBase.Process, then a status line and an end-time line after it.
Imports Quarara.Business.Valsavik.Inventory
Imports System
Public Class NomalizeTreeData
    Inherits ProcessingStepBase


    Public Overrides ReadOnly Property Name As String
        Get
            Return "Normalize Tree Data"
        End Get
    End Property

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Normalize tree data."
        End Get
    End Property


    Public Overrides ReadOnly Property ProcessIndex As Short
        Get
            Return 13
        End Get
    End Property


    ''' <summary>
    ''' Accepts a CFIProcessor, which is handed to the base constructor as its IProcessor.
    ''' </summary>
    Public Sub New(controller As Quarara.Core.UI.IModuleController, processor As CFIProcessor)
        MyBase.New(controller, processor)

    End Sub

    Public Overrides Sub Process()


        Dim cfrBizFacade As Quarara.Business.Valsavik.IValsavikBusinessFacade = CType(Controller, VALSAVIKController).BusinessFacade
        ' The start stamp is sent before antecedents run, so the span up to the end stamp includes
        ' their work. ToLongTimeString formats the time using the current culture.
        OnStepProcessing($"{Name} start time: {Now.ToLongTimeString}")
        MyBase.Process()

        OnStepProcessing("WORK IN PROGRESS - Step incomplete.")


        OnStepProcessing($"{Name} end time: {Now.ToLongTimeString}")

    End Sub

    Private Sub NormalizeASDGTree(controller As Quarara.Core.UI.IModuleController, aplot As IPlot, atree As ITree, ByRef report As VALSAVIKTextReport, whichstatus As String, ByRef BaseGMP As Integer)
        Dim dbhAndBAformula As String
        dbhAndBAformula = "Round((Calc_DBH]^2-(CoeffA+CoeffB/[Calc_DBH])*1)^0.5,1)"
        For Each mkey In atree.Measurements.Keys
            Using cn = New OleDb.OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
                cn.Open()
                Using cmd = cn.CreateCommand
                    If whichstatus = "Tree_Class" Then
                        With cmd
                            .CommandText = $"UPDATE TreeMeasurements{dbhAndBAformula} Where Tree_Class >= 1 and Tree_Class <= 4 or Tree_Class = 9"
                            .ExecuteNonQuery()
                        End With
                    ElseIf whichstatus = "Tree Status" Then
                        With cmd
                            .CommandText = $"UPDATE TreeMeasurements{dbhAndBAformula} Where Tree_Status >= 1 and Tree_Status <= 4 "
                            .ExecuteNonQuery()
                        End With
                    ElseIf whichstatus = "Tree_History" Then
                        With cmd
                            .CommandText = $"UPDATE TreeMeasurements{dbhAndBAformula} Where Tree_History = 0"
                            .ExecuteNonQuery()
                        End With

                    End If
                End Using
            End Using
        Next

    End Sub

End Class
