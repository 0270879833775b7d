' Holds one read-only summary row for a regeneration measurement, built in one of three ways: from
' the current row of a data reader, from a regen loaded by key, or by copying an existing regen
' object. The reader path expects the columns of the regen list query: MeasurementID, PlotNumber,
' MinorPlot, SpeciesCode, SpeciesName, IDBH, StemCount and PeriodYear. After construction no
' member changes any field. Identity is RegenKey alone, which Equals and LookupKey both use, and
' Description formats the row for display.
Imports System.Data.OleDb
Imports Quarara.Business.Validation.Core
Imports System.Text

Namespace Inventory
    Public Class PlotRegenListItem
        Implements IPlotRegenListItem, IInventoryListItem


#Region " Business & UI Properties "

        ''' <summary>
        ''' Stays Guid.Empty when the reader's MeasurementID is NULL, so all such items share one
        ''' key.
        ''' </summary>
        Private _RegenID As Guid = Guid.Empty

        Public ReadOnly Property RegenKey() As Guid Implements IPlotRegenListItem.RegenKey
            Get
                Return _RegenID
            End Get
        End Property

        ''' <summary>
        ''' Matches by RegenKey only, ignoring every other field. BindingList.Remove finds items
        ''' through Equals, so PlotRegenList.UpdatePlotRegenListItem drops the old row for a key
        ''' before it adds the replacement.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean Implements IPlotRegenListItem.Equals
            Dim mykey As Object = Me.RegenKey
            If Me.GetType.Equals(obj.GetType) AndAlso Not mykey Is Nothing Then
                ' The type test above ensures the cast targets a PlotRegenListItem.
                Return DirectCast(obj, PlotRegenListItem).RegenKey.Equals(mykey)
            Else
                Return False
            End If
        End Function

        Private _PlotNumber As Integer = 0
        Public ReadOnly Property PlotNumber() As Integer Implements IPlotRegenListItem.PlotNumber
            Get
                Return _PlotNumber
            End Get
        End Property

        Private _MinorPlot As Short = 0
        Public ReadOnly Property MinorPlot() As Short Implements IPlotRegenListItem.MinorPlot
            Get
                Return _MinorPlot
            End Get
        End Property

        Private _SpeciesCode As Short = 0
        Public ReadOnly Property SpeciesCode() As Short Implements IPlotRegenListItem.SpeciesCode
            Get
                Return _SpeciesCode
            End Get
        End Property

        ''' <summary>
        ''' "N/A" is kept when SpeciesName comes back NULL, which the list query's RIGHT JOIN yields
        ''' for a species code with no Species row. The by-key constructor sets an empty string
        ''' instead.
        ''' </summary>
        Private _SpeciesName As String = "N/A"
        Public ReadOnly Property SpeciesName() As String Implements IPlotRegenListItem.SpeciesName
            Get
                Return _SpeciesName
            End Get
        End Property

        Private _IDBH As Short = 0
        Public ReadOnly Property IDBH() As Short Implements IPlotRegenListItem.IDBH
            Get
                Return _IDBH
            End Get
        End Property

        Private _StemCount As Integer = 0
        Public ReadOnly Property StemCount() As Integer Implements IPlotRegenListItem.StemCount
            Get
                Return _StemCount
            End Get
        End Property

        ''' <summary>
        ''' In the list query this is the year of the period's planned start date, converted with
        ''' CLng.
        ''' </summary>
        Private _PeriodYear As Integer = 0
        Public ReadOnly Property PeriodYear() As Integer
            Get
                Return _PeriodYear
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IInventoryListItem.Description
            Get
                ' Worked example: MinorPlot 2, SpeciesCode 12, SpeciesName "Oak" and IDBH 4 give
                ' "Minor Plot 2, Species 12-Oak,   DBH 4". The three spaces come from joining ", "
                ' with "  DBH".
                Return String.Format("Minor Plot {0}, Species {1}-{2}, " & _
                                     "  DBH {3}", Me.MinorPlot, Me.SpeciesCode, _
                                               Me.SpeciesName, Me.IDBH)
            End Get
        End Property

        Public ReadOnly Property LookupKey() As Guid Implements IInventoryListItem.LookupKey
            Get
                Return Me.RegenKey
            End Get
        End Property

#End Region

#Region " Constructors "

        ''' <summary>
        ''' The reader must already be positioned on a row. GetOrdinal throws if any of the eight
        ''' columns is absent.
        ''' </summary>
        Friend Sub New(ByVal controller As Core.ILibraryController, ByVal dr As OleDbDataReader)
            'Load the regen item from the data reader
            Me.Fetch(dr)
        End Sub

        Friend Sub New(ByVal controller As Core.ILibraryController, ByVal regenkey As Guid)
            ' Loads the full regen by key. The log values pass through CShort or CInt, so a
            ' non-numeric value, or one above 32767 for the Short fields, throws.
            Dim aregen As Regen = Regen.GetRegen(DirectCast(controller, LibraryController), regenkey)
            With aregen
                Me._RegenID = .RegenKey
                Me._PlotNumber = .PlotNumber
                Me._MinorPlot = CShort(.LogElements("MinorPlot"))
                Me._SpeciesCode = CShort(.LogElements("SpeciesCode"))
                Me._SpeciesName = ""
                Me._IDBH = CShort(.LogElements("IDBH"))
                Me._StemCount = CInt(.LogElements("StemCount"))
                Me._PeriodYear = .PeriodYear
            End With
        End Sub

        ''' <summary>
        ''' The object is also cast to IInventoryItem for PlotNumber and LogElements, so an IRegen
        ''' that does not implement it raises InvalidCastException.
        ''' </summary>
        Friend Sub New(ByVal controller As Core.ILibraryController, ByVal aregenitem As IRegen)
            'Copy the values of the regen item
            With aregenitem
                Me._RegenID = .RegenKey
                Me._PlotNumber = DirectCast(aregenitem, IInventoryItem).PlotNumber
                Me._MinorPlot = CShort(DirectCast(aregenitem, IInventoryItem).LogElements("MinorPlot"))
                Me._SpeciesCode = CShort(DirectCast(aregenitem, IInventoryItem).LogElements("SpeciesCode"))
                Me._IDBH = CShort(DirectCast(aregenitem, IInventoryItem).LogElements("IDBH"))
                Me._StemCount = CInt(DirectCast(aregenitem, IInventoryItem).LogElements("StemCount"))
                Me._PeriodYear = .PeriodYear
                Me._SpeciesName = .SpeciesName
            End With
        End Sub


#End Region

#Region " Methods "

        ''' <summary>
        ''' Uses the datareader object to populate the properties of this
        ''' regen list item object
        ''' </summary>
        ''' <param name="dr">An open OleDb DataReader object</param>
        ''' <remarks></remarks>
        Private Sub Fetch(ByVal dr As OleDbDataReader)
            'Get the values from the datareader, if the database values 
            'are not NULL, otherwise, keep the default value set
            If Not dr.IsDBNull(dr.GetOrdinal("MeasurementID")) Then
                Me._RegenID = dr.GetGuid(dr.GetOrdinal("MeasurementID"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("PlotNumber")) Then
                ' GetInt32 needs the provider to return a 32-bit integer. A Short column here
                ' would throw instead of widening.
                Me._PlotNumber = dr.GetInt32(dr.GetOrdinal("PlotNumber"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("MinorPlot")) Then
                ' GetInt16 needs a Short column. The same holds for SpeciesCode and IDBH below.
                Me._MinorPlot = dr.GetInt16(dr.GetOrdinal("MinorPlot"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("SpeciesCode")) Then
                Me._SpeciesCode = dr.GetInt16(dr.GetOrdinal("SpeciesCode"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("SpeciesName")) Then
                Me._SpeciesName = dr.GetString(dr.GetOrdinal("SpeciesName"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("IDBH")) Then
                Me._IDBH = dr.GetInt16(dr.GetOrdinal("IDBH"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("StemCount")) Then
                Me._StemCount = dr.GetInt32(dr.GetOrdinal("StemCount"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("PeriodYear")) Then
                ' CLng in the query yields a 32-bit Long, which matches GetInt32.
                Me._PeriodYear = dr.GetInt32(dr.GetOrdinal("PeriodYear"))
            End If
        End Sub

#End Region

    End Class
End Namespace
