Imports System.ComponentModel.Composition
Imports System.Runtime.InteropServices
Imports Quarara.Business.Core

''' <summary>
''' Calculator is used to calculate analyzer function - FIA Tree Volume.
''' </summary>
''' <remarks></remarks>
Public Class USFSVolumeCalculator
    Implements IDisposable
    Implements ICalculate

#Region "All Const and Variable Definitions"

    ''' <summary>
    ''' Every field here is passed by reference, so the library receives its address and may
    ''' change inputs as well as fill outputs. Field types must match the declared parameter
    ''' types exactly. For example, the primary and secondary log counts are Single while the
    ''' total is Integer.
    ''' </summary>
    Dim CalculatorRegion As Integer
    Dim CalculatorForest As String = String.Empty
    Dim CalculatorVolumeEquation As String = String.Empty
    Dim CalculatorMinimumTopDIBPrimary As Single
    Dim CalculatorMinimumTopDIBSecondary As Single
    Dim CalculatorStump As Single
    Dim CalculatorDBHOutsideBark As Single
    Dim CalculatorDRCOutsideBark As Single
    Dim CalculatorHeightType As String = String.Empty
    Dim CalculatorTotalTreeHeight As Single
    Dim CalculatorLogLength As Integer
    Dim CalculatorMinimumTopDIBHeightPrimary As Single
    Dim CalculatorMinimumTopDIBHeightSecondary As Single
    Dim CalculatorUpperStemHeightFirst As Single
    Dim CalculatorUpperStemHeightSecond As Single
    Dim CalculatorUpperStemDiameterFirst As Single
    Dim CalculatorUpperStemDiameterSecond As Single
    Dim CalculatorReferenceHeight As Integer
    Dim CalculatorFlewellingAverageZFirst As Single
    Dim CalculatorFlewellingAverageZSecond As Single
    Dim CalculatorGirardFormClass As Integer
    Dim CalculatorDBHDoubleBarkThickness As Single
    Dim CalculatorBarkThicknessRatio As Single
    ''' <summary>
    ''' Declared (14), so it holds 15 Singles. I15 repeats that upper bound for the library.
    ''' </summary>
    Dim CalculatorTreeVolumes(14) As Single
    ''' <summary>
    ''' Declared (19, 6), so it holds 20 x 7 = 140 Singles. .NET stores it with the second index
    ''' varying fastest, so element (2, 3) sits 2 x 7 + 3 = 17 Singles from the start. I20 and
    ''' I7 carry these upper bounds.
    ''' </summary>
    Dim CalculatorLogVolumes(19, 6) As Single
    ''' <summary>
    ''' Declared (20, 2), so it holds 21 x 3 = 63 Singles. I21 and I3 carry these upper bounds.
    ''' </summary>
    Dim CalculatorLogEndDiameters(20, 2) As Single
    ''' <summary>
    ''' Holds 20 values, which matches I20. The heights array below holds 21 values, which
    ''' matches I21.
    ''' </summary>
    Dim CalculatorLogLengths(19) As Single
    Dim CalculatorLogEndDOBHeights(20) As Single
    Dim CalculatorLogCountTotal As Integer
    Dim CalculatorLogCountPrimary As Single
    Dim CalculatorLogCountSecondary As Single
    Dim CalculatorCubicVolumeTotalFlag As Integer
    Dim CalculatorBoardFootVolumeFlag As Integer
    Dim CalculatorCubicFootVolumeFlag As Integer
    Dim CalculatorCordwoodVolumeFlag As Integer
    Dim CalculatorVolumeSecondaryFlag As Integer
    Dim CalculatorContractSpecies As String = String.Empty
    Dim CalculatorProductCode As String = String.Empty
    Dim CalculatorFirstLiveLimbHeight As Integer
    Dim CalculatorLive As String = String.Empty
    Dim CalculatorStandBasalArea As Integer
    Dim CalculatorStandSiteIndex As Integer
    Dim CalculatorCruiseType As String = String.Empty
    Dim CalculatorErrorCode As Integer
    ''' <summary>
    ''' The only field with a non-zero default. District 1 is sent unless the caller sets
    ''' another.
    ''' </summary>
    Dim CalculatorDistrict As Integer = 1
    Dim CalculatorRules As MerchantabilityRules

    ''' <summary>
    ''' These are the upper bounds of the output arrays, not their lengths. For example, I20 =
    ''' 19 for arrays that hold 20 entries. Any change to an array declaration needs the
    ''' matching constant changed too. They are passed by reference as constants, so anything
    ''' the library writes to them is not kept.
    ''' </summary>
    Private Const I3 As Integer = 2
    Private Const I7 As Integer = 6
    Private Const I15 As Integer = 14
    Private Const I20 As Integer = 19
    Private Const I21 As Integer = 20

#End Region

#Region "DLL Declarations"

    Declare Sub VOLUMELIBRARY Lib "VolLib.dll" (ByRef REGN As Integer, <MarshalAs(UnmanagedType.VBByRefStr)>
                    ByRef FORST As String, ByVal FORST_LEN As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef VOLEQ As String, _
                    ByVal VOLEQ_LEN As Integer, ByRef MTOPP As Single, ByRef MTOPS As Single, _
                    ByRef STUMP As Single, ByRef DBHOB As Single, ByRef DRCOB As Single, _
                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef HTTYPE As String, ByVal HTTYPE_LEN As Integer, _
                    ByRef HTTOT As Single, ByRef HTLOG As Integer, ByRef HT1PRD As Single, _
                    ByRef HT2PRD As Single, ByRef UPSHT1 As Single, ByRef UPSHT2 As Single, _
                    ByRef UPSD1 As Single, ByRef UPSD2 As Single, ByRef HTREF As Integer, _
                    ByRef AVGZ1 As Single, ByRef AVGZ2 As Single, ByRef FCLASS As Integer, _
                    ByRef DBTBH As Single, ByRef BTR As Single, ByRef I3 As Integer, _
                    ByRef I7 As Integer, ByRef I15 As Integer, ByRef I20 As Integer, _
                    ByRef I21 As Integer, ByRef VOL As Single, ByRef LOGVOL As Single, _
                    ByRef LOGDIA As Single, ByRef LOGLEN As Single, ByRef BOLHT As Single, _
                    ByRef TLOGS As Integer, ByRef NOLOGP As Single, ByRef NOLOGS As Single, _
                    ByRef CUTFLG As Integer, ByRef BFPFLG As Integer, ByRef CUPFLG As Integer, _
                    ByRef CDPFLG As Integer, ByRef SPFLG As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef CONSPEC As String, ByVal CONSPEC_LEN As Integer, _
                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef PROD As String, ByVal PROD_LEN As Integer, ByRef HTTFLL As Integer, _
                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef LIVE As String, ByVal LIVE_LEN As Integer, ByRef BA As Integer, _
                    ByRef SI As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef [CTYPE] As String, ByVal CTYPE_LEN As Integer, _
                    ByRef ERRFLAG As Integer, ByRef DIST As Integer)

    ''' <summary>
    ''' Calculate calls this entry point. It takes the same arguments as VOLUMELIBRARY with the
    ''' merchantability rules added after DIST. "vollib.dll" and "VolLib.dll" name the same
    ''' file, because Windows file names ignore case.
    ''' </summary>
    Declare Sub VOLLIBVB Lib "vollib.dll" (ByRef REGN As Integer, <MarshalAs(UnmanagedType.VBByRefStr)>
                    ByRef FORST As String, ByVal FORST_LEN As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef VOLEQ As String, _
                    ByVal VOLEQ_LEN As Integer, ByRef MTOPP As Single, ByRef MTOPS As Single, _
                    ByRef STUMP As Single, ByRef DBHOB As Single, ByRef DRCOB As Single, _
                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef HTTYPE As String, ByVal HTTYPE_LEN As Integer, _
                    ByRef HTTOT As Single, ByRef HTLOG As Integer, ByRef HT1PRD As Single, _
                    ByRef HT2PRD As Single, ByRef UPSHT1 As Single, ByRef UPSHT2 As Single, _
                    ByRef UPSD1 As Single, ByRef UPSD2 As Single, ByRef HTREF As Integer, _
                    ByRef AVGZ1 As Single, ByRef AVGZ2 As Single, ByRef FCLASS As Integer, _
                    ByRef DBTBH As Single, ByRef BTR As Single, ByRef I3 As Integer, _
                    ByRef I7 As Integer, ByRef I15 As Integer, ByRef I20 As Integer, _
                    ByRef I21 As Integer, ByRef VOL As Single, ByRef LOGVOL As Single, _
                    ByRef LOGDIA As Single, ByRef LOGLEN As Single, ByRef BOLHT As Single, _
                    ByRef TLOGS As Integer, ByRef NOLOGP As Single, ByRef NOLOGS As Single, _
                    ByRef CUTFLG As Integer, ByRef BFPFLG As Integer, ByRef CUPFLG As Integer, _
                    ByRef CDPFLG As Integer, ByRef SPFLG As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef CONSPEC As String, ByVal CONSPEC_LEN As Integer, _
                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef PROD As String, ByVal PROD_LEN As Integer, ByRef HTTFLL As Integer, _
                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef LIVE As String, ByVal LIVE_LEN As Integer, ByRef BA As Integer, _
                    ByRef SI As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef CLTYPE As String, ByVal CLTYPE_LEN As Integer, _
                    ByRef ERRFLAG As Integer, ByRef DIST As Integer, ByRef MERCHRULE As MerchantabilityRules)

#End Region

    Sub New()

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' The Region that the volume calculation be executed for
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Region As Integer
        Get
            Return CalculatorRegion
        End Get
        Set(value As Integer)
            CalculatorRegion = value
        End Set
    End Property
    ''' <summary>
    ''' The Forest that the volume calculation be executed for
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Forest As String
        Get
            Return CalculatorForest
        End Get
        Set(value As String)
            CalculatorForest = value
        End Set
    End Property
    ''' <summary>
    ''' The Volume Equation that the volume calculation be executed for
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VolumeEquation As String
        Get
            Return CalculatorVolumeEquation
        End Get
        Set(value As String)
            CalculatorVolumeEquation = value
        End Set
    End Property
    ''' <summary>
    ''' The Primary Minimum Top DIB in inches
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MinimumTopDIBPrimary As Single
        Get
            Return CalculatorMinimumTopDIBPrimary
        End Get
        Set(value As Single)
            CalculatorMinimumTopDIBPrimary = value
        End Set
    End Property
    ''' <summary>
    ''' The Secondary Minimum Top DIB in inches, a zero can be substituted when there is no secondary products
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MinimumTopDIBSecondary As Single
        Get
            Return CalculatorMinimumTopDIBSecondary
        End Get
        Set(value As Single)
            CalculatorMinimumTopDIBSecondary = value
        End Set
    End Property
    ''' <summary>
    ''' The Stump Height (in feet), a zero can be substituted for default
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Stump As Single
        Get
            Return CalculatorStump
        End Get
        Set(value As Single)
            CalculatorStump = value
        End Set
    End Property
    ''' <summary>
    ''' Diameter at Breast Height Outside Bark (in inches)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DBHOutsideBark As Single
        Get
            Return CalculatorDBHOutsideBark
        End Get
        Set(value As Single)
            CalculatorDBHOutsideBark = value
        End Set
    End Property
    ''' <summary>
    ''' Diameter at Root Collar Outside Bark (in inches)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DRCOutsidBark As Single
        Get
            Return CalculatorDRCOutsideBark
        End Get
        Set(value As Single)
            CalculatorDRCOutsideBark = value
        End Set
    End Property
    ''' <summary>
    ''' Take Values of F (False) or T (True).
    ''' Suggested to use Merchantable Height
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Take Values of F (False) or T (True).
    ''' Suggested to use Merchantable Height</remarks>
    Public Property HeightType As String
        Get
            Return CalculatorHeightType
        End Get
        Set(value As String)
            CalculatorHeightType = value
        End Set
    End Property
    ''' <summary>
    ''' The Total Tree Height
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TotalTreeHeight As Single
        Get
            Return CalculatorTotalTreeHeight
        End Get
        Set(value As Single)
            CalculatorTotalTreeHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Length of Logs (in feet); Standard Lengths are 8,12, and 16.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LogLength As Integer
        Get
            Return CalculatorLogLength
        End Get
        Set(value As Integer)
            CalculatorLogLength = value
        End Set
    End Property
    ''' <summary>
    ''' For use with Newton Formula and is forced to 0 when used for other volume equations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MinimumTopDIBHeightPrimary As Single
        Get
            Return CalculatorMinimumTopDIBHeightPrimary
        End Get
        Set(value As Single)
            CalculatorMinimumTopDIBHeightPrimary = value
        End Set
    End Property
    ''' <summary>
    ''' For use with Newton Formula and is forced to 0 when used for other volume equations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MinimumTopDIBHeightSecondary As Single
        Get
            Return CalculatorMinimumTopDIBHeightSecondary
        End Get
        Set(value As Single)
            CalculatorMinimumTopDIBHeightSecondary = value
        End Set
    End Property
    ''' <summary>
    ''' Used only with Behre’s formula and is forced to 0 when used for other volume equations
    ''' Reference: Wykoff, W.R. 1990. A basal area increment model for individual conifers in the northern Rocky Mountains. For. Sci. 36(4): 1077-1104.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Used only with Behre’s formula and is forced to 0 when used for other volume equations
    ''' Reference: Wykoff, W.R. 1990. A basal area increment model for individual conifers in the northern Rocky Mountains. For. Sci. 36(4): 1077-1104.</remarks>
    Public Property UpperStemHeightFirst As Single
        Get
            Return CalculatorUpperStemHeightFirst
        End Get
        Set(value As Single)
            CalculatorUpperStemHeightFirst = value
        End Set
    End Property
    ''' <summary>
    ''' zero when not used for other volume equations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UpperStemHeightSecond As Single
        Get
            Return CalculatorUpperStemHeightSecond
        End Get
        Set(value As Single)
            CalculatorUpperStemHeightSecond = value
        End Set
    End Property
    ''' <summary>
    ''' zero when not used for other volume equations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UpperStemDiameterFirst As Single
        Get
            Return CalculatorUpperStemDiameterFirst
        End Get
        Set(value As Single)
            CalculatorUpperStemDiameterFirst = value
        End Set
    End Property
    ''' <summary>
    ''' zero when not used for other volume equations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UpperStemDiameterSecond As Single
        Get
            Return CalculatorUpperStemDiameterSecond
        End Get
        Set(value As Single)
            CalculatorUpperStemDiameterSecond = value
        End Set
    End Property
    ''' <summary>
    ''' Only 0, 4.5 or 17.3 (feet) should be used. 0 (zero) for other volume equations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ReferenceHeight As Integer
        Get
            Return CalculatorReferenceHeight
        End Get
        Set(value As Integer)
            CalculatorReferenceHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Only used for Flewellings volume equation for Region 10; 0.5 used for other volume equations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Only used for Flewellings volume equation for Region 10; 0.5 used for other volume equations</remarks>
    Public Property FlewellingAverageZFirst As Single
        Get
            Return CalculatorFlewellingAverageZFirst
        End Get
        Set(value As Single)
            CalculatorFlewellingAverageZFirst = value
        End Set
    End Property
    ''' <summary>
    ''' Only used for Flewellings volume equation for Region 10; pass SECOND AVERAGE_Z in ‘Big Blocks’ if not computed; 0 when not used.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FlewellingAverageZSecond As Single
        Get
            Return CalculatorFlewellingAverageZSecond
        End Get
        Set(value As Single)
            CalculatorFlewellingAverageZSecond = value
        End Set
    End Property
    ''' <summary>
    ''' Used only for R10 Girard Form Class. May be any three digit number; 0 for other volume equations.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Used only for R10 Girard Form Class. May be any three digit number; 0 for other volume equations.</remarks>
    Public Property GirardFormClass As Integer
        Get
            Return CalculatorGirardFormClass
        End Get
        Set(value As Integer)
            CalculatorGirardFormClass = value
        End Set
    End Property
    ''' <summary>
    ''' DBH Minus DBH Outside Bark; should be passed as 0 when not used.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DBHDoubleBarkThickness As Single
        Get
            Return CalculatorDBHDoubleBarkThickness
        End Get
        Set(value As Single)
            CalculatorDBHDoubleBarkThickness = value
        End Set
    End Property
    ''' <summary>
    ''' Bark Thickness Ratio; pass zero when not used.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BarkThicknessRatio As Single
        Get
            Return CalculatorBarkThicknessRatio
        End Get
        Set(value As Single)
            CalculatorBarkThicknessRatio = value
        End Set
    End Property
    ''' <summary>
    ''' Output Variable: Tree Volumes CubicFoot/BoardFootMesured/BoardFootCalculated/BFDif%/CordWood/CubicMetres/Juniper
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TreeVolumes As Single()
        Get
            ' Returns the live array, not a copy. The next Calculate overwrites its contents
            ' in place.
            Return CalculatorTreeVolumes
        End Get
    End Property
    ''' <summary>
    ''' Output Variable: All the same types of logs volumes as Tree Volumes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogVolumes As Single(,)
        Get
            ' The live two-dimensional array. It is indexed (log, column) in the .NET layout
            ' described at its declaration.
            Return CalculatorLogVolumes
        End Get
    End Property
    ''' <summary>
    ''' Output Variable: the height of merchantability top diameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogEndDiameters As Single(,)
        Get
            ' Same live-array rule as the other outputs. There are 21 rows of 3 values.
            Return CalculatorLogEndDiameters
        End Get
    End Property
    ''' <summary>
    ''' Output Variable: Logs Lengths
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogLengths As Single()
        Get
            Return CalculatorLogLengths
        End Get
    End Property
    ''' <summary>
    ''' Output Variable: the height from the ground to the base of the log
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogEndDOBHeights As Single()
        Get
            Return CalculatorLogEndDOBHeights
        End Get
    End Property
    ''' <summary>
    ''' Output Variable: the total number of logs
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogCountTotal As Integer 'For Logs in Trunk of Tree
        Get
            ' Written only by the library through its by-reference argument. There is no
            ' setter.
            Return CalculatorLogCountTotal
        End Get
    End Property
    ''' <summary>
    ''' Output Variable: PrimaryLogCount
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogCountPrimary As Single
        Get
            Return CalculatorLogCountPrimary
        End Get
    End Property
    ''' <summary>
    ''' Output Variable: SecondaryLogCount
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogCountSecondary As Single
        Get
            Return CalculatorLogCountSecondary
        End Get
    End Property
    ''' <summary>
    ''' CubicVolumeTotalFlag-zero if Total Cubic Volume is fully merchantable, one if not fully merchantable
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CubicVolumeTotalFlag As Integer
        Get
            ' This flag and the three after it are passed by reference. After Calculate they
            ' hold whatever the library leaves, not necessarily what was set before.
            Return CalculatorCubicVolumeTotalFlag
        End Get
        Set(value As Integer)
            CalculatorCubicVolumeTotalFlag = value
        End Set
    End Property
    ''' <summary>
    ''' BoardFootVolumeFlag-zero if Board Foot Volume is fully merchantable, one if not fully merchantable
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BoardFootVolumeFlag As Integer
        Get
            Return CalculatorBoardFootVolumeFlag
        End Get
        Set(value As Integer)
            CalculatorBoardFootVolumeFlag = value
        End Set
    End Property
    ''' <summary>
    ''' CubicFootVolumeFlag -zero if Cubic Foot Volume is fully merchantable, one if not fully merchantable.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CubicFootVolumeFlag As Integer
        Get
            Return CalculatorCubicFootVolumeFlag
        End Get
        Set(value As Integer)
            CalculatorCubicFootVolumeFlag = value
        End Set
    End Property
    ''' <summary>
    ''' CordwoodVolumeFlag -zero if Cord Wood Volume is fully merchantable, one if not fully merchantable
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CordwoodVolumeFlag As Integer
        Get
            Return CalculatorCordwoodVolumeFlag
        End Get
        Set(value As Integer)
            CalculatorCordwoodVolumeFlag = value
        End Set
    End Property
    ''' <summary>
    ''' VolumeSecondaryFlag -Return by commercial species derived from conversion return by commercial species derived from conversion
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VolumeSecondaryFlag As Integer
        Get
            Return CalculatorVolumeSecondaryFlag
        End Get
        Set(value As Integer)
            ' Also passed by reference, so the value read after Calculate comes from the
            ' library.
            CalculatorVolumeSecondaryFlag = value
        End Set
    End Property
    ''' <summary>
    ''' Contract Species; Pass an empty string (‘’) if contract species is not used.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ContractSpecies As String
        Get
            Return CalculatorContractSpecies
        End Get
        Set(value As String)
            CalculatorContractSpecies = value
        End Set
    End Property
    ''' <summary>
    ''' Product Code; Pass an empty string (‘’) if product code is not used
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProductCode As String
        Get
            Return CalculatorProductCode
        End Get
        Set(value As String)
            CalculatorProductCode = value
        End Set
    End Property
    ''' <summary>
    ''' The height of first live limb if known; pass "0".
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FirstLiveLimbHeight As Integer
        Get
            Return CalculatorFirstLiveLimbHeight
        End Get
        Set(value As Integer)
            CalculatorFirstLiveLimbHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Pass "T' for live and "F' for dead "
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Live As String
        Get
            Return CalculatorLive
        End Get
        Set(value As String)
            CalculatorLive = value
        End Set
    End Property
    ''' <summary>
    ''' Stand Basal Area In Square Feet Per Acre; pass "0".
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StandBasalArea As Integer
        Get
            Return CalculatorStandBasalArea
        End Get
        Set(value As Integer)
            CalculatorStandBasalArea = value
        End Set
    End Property
    ''' <summary>
    ''' Stand Site Index; pass "0".
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StandSiteIndex As Integer
        Get
            Return CalculatorStandSiteIndex
        End Get
        Set(value As Integer)
            CalculatorStandSiteIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Cruise Type; pass one space (‘ ‘).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CruiseType As String
        Get
            Return CalculatorCruiseType
        End Get
        Set(value As String)
            CalculatorCruiseType = value
        End Set
    End Property
    ''' <summary>
    ''' Output Variable: the error code returned by the volume library
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>value:0 and length:length length(short) length(short) length -9:NO BE DONE(MIDDLE)
    '''  -1:NO BE DONE(MIDDLE) -1:NO BE DONE(MIDDLE) 
    ''' value:11 and length:10 length -3:ERROR length length length(short)
    ''' -3:ERROR length length length(short) -9:NO BE DONE
    ''' value:51 and length:50 length -3:ERROR length length length(short) -3:ERROR 
    ''' length length length(middle, can’t be started from short) length length -3:ERROR
    ''' value:101 and length:100  length -3:ERROR length length length(short) -3:ERROR
    ''' length length length(middle, can’t be started from short) -3:ERROR</remarks>
    Public ReadOnly Property ErrorCode As Integer
        Get
            ' Written by the library on each Calculate. No inputs are checked before the call,
            ' so read this afterwards.
            Return CalculatorErrorCode
        End Get
    End Property
    ''' <summary>
    ''' District; see Error Checks for used list. Default value is 1-North
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property District As Integer
        Get
            Return CalculatorDistrict
        End Get
        Set(value As Integer)
            CalculatorDistrict = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a value for callers, but Calculate sends the rules given as its argument.
    ''' </summary>
    Public Property MerchantabilityRules As MerchantabilityRules
        Get
            Return CalculatorRules
        End Get
        Set(value As MerchantabilityRules)
            CalculatorRules = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter shares its name with the field behind MerchantabilityRules and shadows it
    ''' inside this method. So the argument, not the property, is what reaches the library.
    ''' </summary>
    Public Sub Calculate(ByVal CalculatorRules As MerchantabilityRules) Implements ICalculate.Calculate
        ' The argument order must match the declaration position for position. Each string is
        ' followed by its .Length. A property set to Nothing makes .Length throw before the
        ' call, while String.Empty sends 0. The array outputs are passed as their first
        ' element so the library gets the start of each array's storage.
        VOLLIBVB(CalculatorRegion, CalculatorForest, CalculatorForest.Length, CalculatorVolumeEquation,
                 CalculatorVolumeEquation.Length, CalculatorMinimumTopDIBPrimary, CalculatorMinimumTopDIBSecondary,
                 CalculatorStump, CalculatorDBHOutsideBark, CalculatorDRCOutsideBark, CalculatorHeightType,
                 CalculatorHeightType.Length, CalculatorTotalTreeHeight, CalculatorLogLength, CalculatorMinimumTopDIBHeightPrimary,
                 CalculatorMinimumTopDIBHeightSecondary, CalculatorUpperStemHeightFirst, CalculatorUpperStemHeightSecond,
                 CalculatorUpperStemDiameterFirst, CalculatorUpperStemDiameterSecond, CalculatorReferenceHeight,
                 CalculatorFlewellingAverageZFirst, CalculatorFlewellingAverageZSecond, CalculatorGirardFormClass,
                 CalculatorDBHDoubleBarkThickness, CalculatorBarkThicknessRatio, I3, I7, I15, I20, I21,
                 CalculatorTreeVolumes(0), CalculatorLogVolumes(0, 0), CalculatorLogEndDiameters(0, 0), CalculatorLogLengths(0), CalculatorLogEndDOBHeights(0),
                 CalculatorLogCountTotal, CalculatorLogCountPrimary, CalculatorLogCountSecondary,
                 CalculatorCubicVolumeTotalFlag, CalculatorBoardFootVolumeFlag, CalculatorCubicFootVolumeFlag,
                 CalculatorCordwoodVolumeFlag, CalculatorVolumeSecondaryFlag, CalculatorContractSpecies, CalculatorContractSpecies.Length,
                 CalculatorProductCode, CalculatorProductCode.Length,
                 CalculatorFirstLiveLimbHeight, CalculatorLive, CalculatorLive.Length, CalculatorStandBasalArea,
                 CalculatorStandSiteIndex, CalculatorCruiseType, CalculatorCruiseType.Length, CalculatorErrorCode, CalculatorDistrict, CalculatorRules)
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

#End Region
End Class
