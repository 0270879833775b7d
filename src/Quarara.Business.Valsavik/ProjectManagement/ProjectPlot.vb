' Holds a read-only copy of one plot attached to a project: its key, number, type ID and type
' description. It is built from the current row of the project-plots query, from a plot found by
' key through Plot.GetPlot, or from an IPlot already in hand. Only the reader path sets the type
' description, so the other two leave it as an empty string.
Imports System.Data.SqlClient
Imports Quarara.Business.Valsavik.Inventory

Namespace ProjectManagement
    Public Class ProjectPlot
        Implements IProjectPlot

        Private _Controller As LibraryController = Nothing
        Private _PlotID As Guid = Guid.Empty
        Private _PlotNumber As Int32 = 0
        Private _PlotTypeID As Short = 0
        ''' <summary>
        ''' Filled only by Fetch; the key-based and IPlot constructors leave it empty.
        ''' </summary>
        Private _PlotTypeDescription As String = String.Empty

        Public ReadOnly Property PlotID As Guid Implements ProjectManagement.IProjectPlot.PlotID
            Get
                Return _PlotID
            End Get
        End Property

        Public ReadOnly Property PlotNumber As Integer Implements ProjectManagement.IProjectPlot.PlotNumber
            Get
                Return _PlotNumber
            End Get
        End Property

        Public ReadOnly Property PlotTypeID As Short Implements ProjectManagement.IProjectPlot.PlotTypeID
            Get
                Return _PlotTypeID
            End Get
        End Property

        Public ReadOnly Property PlotTypeDescription As String Implements ProjectManagement.IProjectPlot.PlotTypeDescription
            Get
                Return _PlotTypeDescription
            End Get
        End Property


        ''' <summary>
        ''' Reads the reader's current row without advancing it, so the caller must have called Read
        ''' first.
        ''' </summary>
        Friend Sub New(ByVal controller As LibraryController, dr As Oledb.OleDbDataReader)
            _Controller = controller
            Fetch(dr)
        End Sub

        Friend Sub New(ByVal controller As LibraryController, plotkey As Guid)
            _Controller = controller
            ' The lookup result is copied at construction, so later changes to that plot are not
            ' reflected here.
            Dim foundPlot As Plot = Plot.GetPlot(_Controller, plotkey)
            With foundPlot
                _PlotID = .PlotID
                _PlotNumber = .PlotNumber
                _PlotTypeID = .PlotTypeID
            End With
        End Sub

        Friend Sub New(ByVal controller As LibraryController, aplot As IPlot)
            _Controller = controller
            With aplot
                _PlotID = .PlotID
                _PlotNumber = .PlotNumber
                _PlotTypeID = .PlotTypeID
            End With
        End Sub


        Private Sub Fetch(dr As OleDb.OleDbDataReader)
            ' Each column is copied only when not null. GetOrdinal throws if the query lacks one
            ' of these four column names.
            If Not dr.IsDBNull(dr.GetOrdinal("PlotID")) Then _PlotID = dr.GetGuid(dr.GetOrdinal("PlotID"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then _PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlotTypeID")) Then _PlotTypeID = dr.GetInt16(dr.GetOrdinal("PlotTypeID"))
            If Not dr.IsDBNull(dr.GetOrdinal("PlotTypeDescription")) Then _PlotTypeDescription = dr.GetString(dr.GetOrdinal("PlotTypeDescription"))
        End Sub

    End Class

End Namespace
