' Value type that bundles fifteen Single volume figures. They run from total cubic volume, through
' the board-foot, cubic-foot and cord-wood product volumes, to stump and tip volume. The
' constructor copies its arguments into the public fields in declaration order, and as a structure
' it is copied on assignment.
Imports Quarara.Business.Core
Imports Quarara.Business.Valsavik
Imports Quarara.Business.Valsavik.Inventory

Public Structure VolumeInputStructure

    ''' <summary>
    ''' All fields are public and mutable, so callers can change any single volume after
    ''' construction.
    ''' </summary>
    Public TotalCubicVol As Single
    Public GrossScribnerBoardFtVol As Single
    Public NetScribnerBoardFtVol As Single
    Public GrossMerchCubicFootVol As Single
    Public NetMerchCubicFootVol As Single
    Public MerchCordWoodVol As Single
    Public GrossSecondProdVolCubicFeet As Single
    Public NetSecondProdVolCubicFeet As Single
    Public SecondProdCordWoodVol As Single
    Public GrossInNatQtrBoardFtVol As Single
    Public NetInNatQtrBoardFtVol As Single
    Public GrossSecondProdBoardFtVol As Single
    Public NetSecondProdBoardFtVol As Single
    Public StumpVol As Single
    Public TipVol As Single

    ''' <summary>
    ''' Arguments map by position to the fields above, so the tenth argument, GrInterQtrBdFt, lands
    ''' in GrossInNatQtrBoardFtVol; a parameterless New leaves every field at 0.
    ''' </summary>
    Public Sub New(ByVal totCuVol As Single,
                   ByVal GrScrBdFtVol As Single,
                   ByVal NetScrBdFtVol As Single,
                   ByVal GrMerCuFtVol As Single,
                   ByVal NetMerCuFtVol As Single,
                   ByVal MerCordWood As Single,
                   ByVal Gr2ndPrdCuFt As Single,
                   ByVal Net2ndPrdCuFt As Single,
                   ByVal SecPrdCordWood As Single,
                   ByVal GrInterQtrBdFt As Single,
                   ByVal NetInterQtrBdFt As Single,
                   ByVal GrSecPrdBdFt As Single,
                   ByVal NetSecPrdBdFt As Single,
                   ByVal StmVol As Single,
                   ByVal TipVol As Single)

        Me.TotalCubicVol = totCuVol
        Me.GrossScribnerBoardFtVol = GrScrBdFtVol
        Me.NetScribnerBoardFtVol = NetScrBdFtVol
        Me.GrossMerchCubicFootVol = GrMerCuFtVol
        Me.NetMerchCubicFootVol = NetMerCuFtVol
        Me.MerchCordWoodVol = MerCordWood
        Me.GrossSecondProdVolCubicFeet = Gr2ndPrdCuFt
        Me.NetSecondProdVolCubicFeet = Net2ndPrdCuFt
        Me.SecondProdCordWoodVol = SecPrdCordWood
        Me.GrossInNatQtrBoardFtVol = GrInterQtrBdFt
        Me.NetInNatQtrBoardFtVol = NetInterQtrBdFt
        Me.GrossSecondProdBoardFtVol = GrSecPrdBdFt
        Me.NetSecondProdBoardFtVol = NetSecPrdBdFt
        Me.StumpVol = StmVol
        ' The parameter TipVol hides the field of the same name, so Me is required to reach the
        ' field.
        Me.TipVol = TipVol

    End Sub


End Structure
