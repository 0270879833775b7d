' Holds one read-only summary row for a tree in a plot's tree list. It is filled from the current
' row of a data reader (TreeID, TreeNumber, SpeciesCode, SpeciesName), from a tree loaded by key,
' or by copying an ITree. Every constructor stores the controller, which Period reads on each
' access. Equality and LookupKey both rest on TreeKey.
Imports System.Data.OleDb
Imports System.Text

Namespace Inventory
    Public Class PlotTreesItem
        Implements IPlotTreesItem, IInventoryListItem

        Private _Controller As LibraryController = Nothing

#Region " Business & UI Properties "

        ''' <summary>
        ''' Stays Guid.Empty when the reader's TreeID is NULL.
        ''' </summary>
        Private _TreeID As Guid = Guid.Empty
        Public ReadOnly Property TreeKey() As Guid Implements IPlotTreesItem.TreeKey
            Get
                Return _TreeID
            End Get
        End Property

        ''' <summary>
        ''' Compares by TreeKey only. PlotTrees.UpdatePlotTree relies on this when Remove locates
        ''' the stale row.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean Implements IPlotTreesItem.Equals
            Dim mykey As Object = Me.TreeKey
            If Me.GetType.Equals(obj.GetType) AndAlso Not mykey Is Nothing Then
                Return DirectCast(obj, PlotTreesItem).TreeKey.Equals(mykey)
            Else
                Return False
            End If
        End Function

        Private _TreeNumber As Short = 0
        Public ReadOnly Property TreeNumber() As Short Implements IPlotTreesItem.TreeNumber
            Get
                Return _TreeNumber
            End Get
        End Property

        Private _SpeciesCode As Short = 0
        Public ReadOnly Property SpeciesCode() As Short Implements IPlotTreesItem.SpeciesCode
            Get
                Return _SpeciesCode
            End Get
        End Property

        ''' <summary>
        ''' "N/A" is kept when the RIGHT JOIN finds no Species row for the tree's code.
        ''' </summary>
        Private _SpeciesName As String = "N/A"
        Public ReadOnly Property SpeciesName() As String Implements IPlotTreesItem.SpeciesName
            Get
                Return _SpeciesName
            End Get
        End Property

        Public ReadOnly Property LookupKey() As Guid Implements IInventoryListItem.LookupKey
            Get
                Return Me.TreeKey
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IInventoryListItem.Description
            Get
                ' Worked example: TreeNumber 7, SpeciesCode 12 and SpeciesName "Oak" give "Tree
                ' 007,   Species 12-Oak". D3 pads to at least three digits, so 1234 prints in
                ' full.
                Return String.Format("Tree {0:D3},   Species {1}-{2}", TreeNumber, SpeciesCode, SpeciesName)
            End Get
        End Property

        'Return the current period in use by the project
        Public ReadOnly Property Period() As Integer
            Get
                ' Parses the current period's description on every call, so a description of "3"
                ' gives 3. A non-numeric description throws InvalidCastException.
                Return CInt(_Controller.CurrentMeasurementPeriod.Description)
            End Get
        End Property

#End Region

#Region " Constructors "

        ''' <summary>
        ''' The reader must already be positioned on a row that has all four columns.
        ''' </summary>
        Friend Sub New(ByVal controller As LibraryController, ByVal dr As OleDbDataReader)
            MyBase.New()

            _Controller = controller
            Fetch(dr)
        End Sub

        Friend Sub New(ByVal controller As LibraryController, ByVal treekey As Guid)
            MyBase.New()
            _Controller = controller

            ' Loads the full tree by key and copies only the four summary fields.
            Dim atree As Tree = Tree.GetTree(_Controller, treekey)
            With atree
                Me._TreeID = .TreeID
                Me._TreeNumber = .TreeNumber
                Me._SpeciesCode = .SpeciesCode
                Me._SpeciesName = .SpeciesName
            End With
        End Sub

        Friend Sub New(ByVal controller As LibraryController, ByVal atree As ITree)
            MyBase.New()
            _Controller = controller
            With atree
                Me._TreeID = .TreeID
                Me._TreeNumber = .TreeNumber
                Me._SpeciesCode = .SpeciesCode
                Me._SpeciesName = .SpeciesName
            End With
        End Sub


#End Region

#Region " Methods "

        ''' <summary>
        ''' Uses the datareader object to populate the properties of this
        ''' treelist item object
        ''' </summary>
        ''' <param name="dr">An open OleDb DataReader object</param>
        ''' <remarks></remarks>
        Private Sub Fetch(ByVal dr As OleDbDataReader)
            'Get the values from the datareader, if the database values 
            'are not NULL, otherwise, keep the default value set
            If Not dr.IsDBNull(dr.GetOrdinal("TreeID")) Then
                Me._TreeID = dr.GetGuid(dr.GetOrdinal("TreeID"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("TreeNumber")) Then
                ' GetInt16 requires a Short column. A 32-bit column would throw rather than
                ' narrow.
                Me._TreeNumber = dr.GetInt16(dr.GetOrdinal("TreeNumber"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("SpeciesCode")) Then
                Me._SpeciesCode = dr.GetInt16(dr.GetOrdinal("SpeciesCode"))
            End If
            If Not dr.IsDBNull(dr.GetOrdinal("SpeciesName")) Then
                Me._SpeciesName = dr.GetString(dr.GetOrdinal("SpeciesName"))
            End If
        End Sub

#End Region

    End Class
End Namespace
