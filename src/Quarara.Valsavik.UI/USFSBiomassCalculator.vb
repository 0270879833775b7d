Imports System.ComponentModel.Composition
Imports System.Runtime.InteropServices
Imports Quarara.Business.Core
Imports Quarara.Business.Validation.Core
Imports Quarara.Business.Validation.Core.CommonErrorChecks
Imports Quarara.Business.Validation.Valsavik

''' <summary>
''' Calculator is used to calculate analyzer function - FIA biomass.
''' </summary>
''' <remarks></remarks>
Public Class USFSBiomassCalculator
    Implements IDisposable
    Implements ICalculateBio
    Implements IErrorCheckedObject


    ''' <summary>
    ''' These fields are passed by reference to the library, so a call can overwrite an input
    ''' field as well as the outputs.
    ''' </summary>
    Dim CalculatorRegion As Integer
    Dim CalculatorForest As String = String.Empty
    Dim CalculatorSpecies As Integer
    Dim CalculatorBioeq As String = String.Empty
    Dim CalculatorDBHob As Single
    Dim CalculatorHtTot As Single
    Dim CalculatorVol As Single
    ''' <summary>
    ''' Both output arrays are declared (8), so each holds 9 Singles, indexes 0 to 8. The
    ''' library gets the address of element 0 and writes onward from there, so the declared size
    ''' limits how far it may write.
    ''' </summary>
    Dim CalculatorBioGrn(8) As Single
    Dim CalculatorBioDry(8) As Single
    Dim CalculatorErrFlg As Integer
    Private Const I9 As Integer = 8
    Private Const I15 As Integer = 14

#Region "DLL Declarations"
    ''' <summary>
    ''' The native call binds its arguments by position, not by name. Several neighbouring
    ''' parameters share a type, so a reordered argument still compiles but sends the wrong
    ''' value. Each string is followed by its length, passed by value.
    ''' </summary>
    Declare Sub BIOLIB Lib "VolLib.dll" (ByRef REGN As Integer, <MarshalAs(UnmanagedType.VBByRefStr)>
                    ByRef FORST As String, ByVal FORST_LEN As Integer, ByRef SPEC As Integer,
                    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef BIOEQ As String, ByVal BIOEQ_LEN As Integer,
                    ByRef DBHOB As Single, ByRef HTTOT As Single, ByRef VOL As Single, ByRef BIOGRN As Single, ByRef BIODRY As Single, ByRef ERRFLG As Integer)

#End Region

    ''' <summary>
    ''' Calculator is used to calculate analyzer function - FIA biomass.
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        ' The checks must be registered before any setter runs, because every setter re-runs
        ' them.
        AddErrorChecks()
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
            OnPropertyChanged("Region")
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
            OnPropertyChanged("Forest")
        End Set
    End Property
    ''' <summary>
    ''' The Species that the volume calculation be executed for
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Species As Integer
        Get
            Return CalculatorSpecies
        End Get
        Set(value As Integer)
            CalculatorSpecies = value
            OnPropertyChanged("Species")
        End Set
    End Property
    ''' <summary>
    ''' The Volume Equation that the volume calculation be executed for
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BioMassEquation As String
        Get
            Return CalculatorBioeq
        End Get
        Set(value As String)
            CalculatorBioeq = value
            OnPropertyChanged("BioMassEquation")
        End Set
    End Property
    ''' <summary>
    ''' The DBHOB (diameter at breast height) that of the tree to which the volume calculation be executed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DBHob As Single
        Get
            Return CalculatorDBHob
        End Get
        Set(value As Single)
            CalculatorDBHob = value
            OnPropertyChanged("DBHob")
        End Set
    End Property
    ''' <summary>
    ''' The TOT HT that of the tree to which the volume calculation be executed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HtTot As Single
        Get
            Return CalculatorHtTot
        End Get
        Set(value As Single)
            CalculatorHtTot = value
            OnPropertyChanged("HtTot")
        End Set
    End Property
    ''' <summary>
    ''' The Tree Volume That the volume calculation be executed for
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property VolumeInput As Single
        Get
            Return CalculatorVol
        End Get
        Set(value As Single)
            CalculatorVol = value
            OnPropertyChanged("VolumeInput")
        End Set
    End Property
    ''' <summary>
    ''' Output Variable: Green Biomass Measurements
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BioGreen As Single()
        Get
            ' Returns the live array, not a copy. Each Calculate overwrites it in place, so
            ' callers holding it see the new values.
            Return CalculatorBioGrn
        End Get
    End Property
    ''' <summary>
    ''' Output Variable: Dry Biomass Measurements
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BioDry As Single()
        Get
            ' Same live array as BioGreen, filled by the same call.
            Return CalculatorBioDry
        End Get
    End Property
    ''' <summary>
    ''' Output Variable that determines the success or failure.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrorFlag As Integer
        Get
            Return CalculatorErrFlg
        End Get
        Set(value As Integer)
            ' The library writes this on every Calculate, so a value set here is replaced by
            ' the next run.
            CalculatorErrFlg = value
        End Set
    End Property

    Private _ErrorChecks As IErrorCheckRules
    Private ReadOnly Property ErrorCheckRules As IErrorCheckRules
        Get
            ' Created on first use. The constructor's call to AddErrorChecks is that first
            ' use.
            If _ErrorChecks Is Nothing Then
                _ErrorChecks = New ErrorCheckRules(Me)
            End If
            Return _ErrorChecks
        End Get
    End Property

    Public ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection Implements IErrorCheckedObject.BrokenErrorChecks
        Get
            Return Me.ErrorCheckRules.GetBrokenErrorCheckRules()
        End Get
    End Property
    ''' <summary>
    ''' returns whether or not all the properties meet their validation rules
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsValid As Boolean Implements IErrorCheckedObject.IsValid
        Get
            ' The cast cannot fail, because _ErrorChecks is only ever assigned an
            ' ErrorCheckRules instance.
            Return CType(Me.ErrorCheckRules, ErrorCheckRules).IsValid
        End Get
    End Property
    ''' <summary>
    ''' the ID of the record this error check object is checking
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property RecordID As System.Guid Implements IErrorCheckedObject.RecordID
        Get
            Throw New NotImplementedException
        End Get
    End Property
    ''' <summary>
    ''' Type of Cfi record this biolib calculator is associated with
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property RecordType As ErrorCheckedRecordType Implements IErrorCheckedObject.RecordType
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Private Sub AddErrorChecks()
        ' Region must be 1 or more. Zero, which is the field's default, and negative values
        ' break this check.
        Me.ErrorCheckRules.AddCheck(AddressOf IntegerMinValue, New IntegerMinValueRuleArgs("Region", 1))
        ' Forest must be exactly two digits. For example, "05" passes, but "5", "105" and "A5"
        ' do not.
        Me.ErrorCheckRules.AddCheck(AddressOf RegExMatch, New RegExRuleArgs("Forest", "^\d{2}$"))
    End Sub
    Private Sub OnPropertyChanged(ByVal fieldname As String)
        ' Only Region and Forest have checks registered. The other property names passed here
        ' have no rule to re-run.
        Me.ErrorCheckRules.CheckRules(fieldname)
    End Sub
    ''' <summary>
    ''' Calculate the execution of the BIOLIB with the given inputs.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Calculate() Implements ICalculateBio.Calculate


        ' When a check is broken, nothing is sent to the library and ErrorFlag keeps its
        ' previous value.
        If Me.IsValid Then
            ' A Nothing BioMassEquation makes .Length throw before the library is reached. An
            ' empty string passes a length of 0.
            BIOLIB(CalculatorRegion, CalculatorForest, CalculatorForest.Length, CalculatorSpecies, CalculatorBioeq, CalculatorBioeq.Length,
                   CalculatorDBHob, CalculatorHtTot, CalculatorVol, CalculatorBioGrn(0), CalculatorBioDry(0), CalculatorErrFlg)
        Else
            Throw New Exception("USFSBiomassCalculator has one or more invalid inputs so cannot calculate.")
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

#End Region


End Class
