' Holds the merchantability standards for one species, loaded from the database when the public
' constructor runs. Fetch joins the Species and SpeciesMerchantabilityStandards tables for the
' requested species code. It copies the first matching row into private fields and keeps the field
' initializers for most columns that are null. The properties expose these values through
' ISpeciesMerchSpecs, with the identity fields read-only and the rest open to later changes by
' callers. When no row matches, the top and minimum diameters are set to -1.0 so that defaults are
' used.
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports System.Text
Imports Quarara.Core.UI

Public Class SpeciesMerchSpecs
    Implements ISpeciesMerchSpecs

    ''' <summary>
    ''' Species code as read from the database; stays 0 if no row matches or the code column is
    ''' null.
    ''' </summary>
    Private SPECIES As Short
    Private SpecSpeciesName As String
    ''' <summary>
    ''' Zero marks a timber species and any other value a woodland species, as tested by the
    ''' regeneration extension helpers; stays 0 when nothing is loaded.
    ''' </summary>
    Private WoodlandKey As Integer
    ''' <summary>
    ''' These initial values are the fallbacks kept when a column is null; the two top diameters are
    ''' the exception, since a null column sets them to -1.0 instead.
    ''' </summary>
    Private CUFTTopDOB As Single = 4.5
    Private BDFTTopDOB As Single = 9.0
    Private DBHFrequencyMin As Single = 5.0
    Private DBHBasalAreaMin As Single = 5.0
    Private CUFTMinDBH As Single = 5.0
    Private BDFTMinDBH As Single = 11.0
    ''' <summary>
    ''' "XX" and "&lt;NULL&gt;" stay unchanged when the matching column is null or no row is found,
    ''' so consumers see these strings rather than empty text.
    ''' </summary>
    Private VolumeEquation As String = "XX"
    Private CUFTFormEquation As String = "XX"
    Private BDFTFormEquation As String = "XX"
    Private LogLength As Single = 16.0
    Private SiteIndexEquation As String = "<NULL>"
    Private FormClassEquation As String = "<NULL>"
    Private TotalHeightEquation As String = "XX"
    Private CUFTHeightEquation As String = "XX"
    Private BDFTHeightEquation As String = "XX"
    Private ScaleRule As String = "XX"
    Private TaperCoop As String = "XX"
    Private TaperCoopSubregion As String = "XX"

    ''' <summary>
    ''' The three identity properties are read-only and change only through Fetch.
    ''' </summary>
    Public ReadOnly Property SPECSPECIES As Short Implements ISpeciesMerchSpecs.SPECSPECIES
        Get
            Return SPECIES
        End Get
    End Property
    Public ReadOnly Property Spec_SpeciesName As String Implements ISpeciesMerchSpecs.Spec_SpeciesName
        Get
            Return SpecSpeciesName
        End Get
    End Property
    Public ReadOnly Property Woodland_key As Integer Implements ISpeciesMerchSpecs.Woodland_key
        Get
            Return WoodlandKey
        End Get
    End Property

    ''' <summary>
    ''' Settable properties let callers override loaded values; the setters do no range checks, so
    ''' -1.0 or any other value is stored as given.
    ''' </summary>
    Public Property CUFT_Top_DOB As Single Implements ISpeciesMerchSpecs.CUFT_Top_DOB
        Get
            Return CUFTTopDOB
        End Get

        Set(value As Single)
            CUFTTopDOB = value
        End Set
    End Property

    Public Property BDFT_Top_DOB As Single Implements ISpeciesMerchSpecs.BDFT_Top_DOB
        Get
            Return BDFTTopDOB
        End Get

        Set(value As Single)
            BDFTTopDOB = value
        End Set
    End Property

    Public Property DBH_Frequency_Min As Single Implements ISpeciesMerchSpecs.DBH_Frequency_Min
        Get
            Return DBHFrequencyMin
        End Get

        Set(value As Single)
            DBHFrequencyMin = value
        End Set
    End Property

    Public Property DBH_BasalArea_Min As Single Implements ISpeciesMerchSpecs.DBH_BasalArea_Min
        Get
            Return DBHBasalAreaMin
        End Get

        Set(value As Single)
            DBHBasalAreaMin = value
        End Set
    End Property

    Public Property CUFT_Min_DBH As Single Implements ISpeciesMerchSpecs.CUFT_Min_DBH
        Get
            Return CUFTMinDBH
        End Get
        Set(value As Single)
            CUFTMinDBH = value
        End Set
    End Property


    Public Property BDFT_Min_DBH As Single Implements ISpeciesMerchSpecs.BDFT_Min_DBH
        Get
            Return BDFTMinDBH
        End Get

        Set(value As Single)
            BDFTMinDBH = value
        End Set
    End Property


    Public Property Volume_Equation As String Implements ISpeciesMerchSpecs.Volume_Equation
        Get
            Return VolumeEquation
        End Get

        Set(value As String)
            VolumeEquation = value
        End Set
    End Property

    Public Property CUFT_Form_Equation As String Implements ISpeciesMerchSpecs.CUFT_Form_Equation
        Get
            Return CUFTFormEquation
        End Get

        Set(value As String)
            CUFTFormEquation = value
        End Set
    End Property

    Public Property BDFT_Form_Equation As String Implements ISpeciesMerchSpecs.BDFT_Form_Equation
        Get
            Return BDFTFormEquation
        End Get

        Set(value As String)
            BDFTFormEquation = value
        End Set
    End Property

    Public Property Log_Length As Single Implements ISpeciesMerchSpecs.Log_Length
        Get
            Return LogLength
        End Get

        Set(value As Single)
            LogLength = value
        End Set
    End Property

    Public Property Site_Index_Equation As String Implements ISpeciesMerchSpecs.Site_Index_Equation
        Get
            Return SiteIndexEquation
        End Get

        Set(value As String)
            SiteIndexEquation = value
        End Set
    End Property

    Public Property Form_Class_Equation As String Implements ISpeciesMerchSpecs.Form_Class_Equation
        Get
            Return FormClassEquation
        End Get

        Set(value As String)
            FormClassEquation = value
        End Set
    End Property

    Public Property Total_Height_Equation As String Implements ISpeciesMerchSpecs.Total_Height_Equation
        Get
            Return TotalHeightEquation
        End Get

        Set(value As String)
            TotalHeightEquation = value
        End Set
    End Property

    Public Property CUFT_Height_Equation As String Implements ISpeciesMerchSpecs.CUFT_Height_Equation
        Get
            Return CUFTHeightEquation
        End Get

        Set(value As String)
            CUFTHeightEquation = value
        End Set
    End Property

    Public Property BDFT_Height_Equation As String Implements ISpeciesMerchSpecs.BDFT_Height_Equation
        Get
            Return BDFTHeightEquation
        End Get

        Set(value As String)
            BDFTHeightEquation = value
        End Set
    End Property

    Public Property Scale_Rule As String Implements ISpeciesMerchSpecs.Scale_Rule
        Get
            Return ScaleRule
        End Get

        Set(value As String)
            ScaleRule = value
        End Set
    End Property

    Public Property Taper_Coop As String Implements ISpeciesMerchSpecs.Taper_Coop
        Get
            Return TaperCoop
        End Get

        Set(value As String)
            TaperCoop = value
        End Set
    End Property

    Public Property Taper_Coop_Subregion As String Implements ISpeciesMerchSpecs.Taper_Coop_Subregion
        Get
            Return TaperCoopSubregion
        End Get

        Set(value As String)
            TaperCoopSubregion = value
        End Set
    End Property

    ''' <summary>
    ''' Private, so every instance is built through the public constructor and Fetch.
    ''' </summary>
    Private Sub New()
        '   Default constructor for teh merch slecifications

    End Sub

    ''' <summary>
    ''' Loads the specifications for species code ispc at once; the controller must be an
    ''' IVALSAVIKController, because Fetch casts it to get the connection string.
    ''' </summary>
    Public Sub New(controller As IModuleController, whichEqn As String, ispc As Integer, currentplot As Quarara.Business.Valsavik.Inventory.IPlot)
        Fetch(controller, ispc)
    End Sub

    Private Sub Fetch(controller As IModuleController, ispc As Integer)
        ' ispc = species code of interest
        Using cn As New OleDbConnection(CType(controller, IVALSAVIKController).DBConnectionString)
            cn.Open()

            Using cmd As OleDbCommand = cn.CreateCommand
                cmd.CommandType = CommandType.Text
                ' The column aliases in this query are the names the reader looks up below, so
                ' renaming an alias means changing the matching reader call. The species code is
                ' written into the text as a number from CStr(ispc).
                cmd.CommandText = "SELECT Species.SpeciesCode as Species_Code, Species.SpeciesName as Species_Name, " _
                  & "SpeciesMerchantabilityStandards.WoodlandKey AS Woodland_Key, " _
                  & "SpeciesMerchantabilityStandards.CFIIndex AS CFI_Index, " _
                  & "SpeciesMerchantabilityStandards.CUFTTopDOB AS CUFT_Top_DOB, " _
                  & "SpeciesMerchantabilityStandards.BDFTTopDOB AS BDFT_Top_DOB, " _
                  & "SpeciesMerchantabilityStandards.FrequencyMinDBH AS DBH_Frequency_Min, " _
                  & "SpeciesMerchantabilityStandards.BasalAreaMinDBH AS DBH_BasalArea_Min, " _
                  & "SpeciesMerchantabilityStandards.CUFTMinDBH AS CUFT_Min_DBH, " _
                  & "SpeciesMerchantabilityStandards.BDFTMinDBH AS BDFT_Min_DBH, " _
                  & "SpeciesMerchantabilityStandards.LogLength AS Log_Length, " _
                  & "SpeciesMerchantabilityStandards.VolumeEquation AS Volume_Equation, " _
                  & "SpeciesMerchantabilityStandards.ScaleRule AS Scale_Rule, " _
                  & "SpeciesMerchantabilityStandards.TaperCoop AS Taper_Coop, " _
                  & "SpeciesMerchantabilityStandards.TaperCoopSubregion AS Taper_Coop_Subregion, " _
                  & "SpeciesMerchantabilityStandards.SiteIndexEquation AS Site_Index_Equation, " _
                  & "SpeciesMerchantabilityStandards.FormClassEquation AS Form_Class_Equation, " _
                  & "SpeciesMerchantabilityStandards.TotalHeightEquation AS Total_Height_Equation, " _
                  & "SpeciesMerchantabilityStandards.CUFTHeightEquation AS CUFT_Height_Equation, " _
                  & "SpeciesMerchantabilityStandards.BDFTHeightEquation AS BDFT_Height_Equation " _
                  & "FROM Species INNER JOIN SpeciesMerchantabilityStandards ON Species.SpeciesCode = SpeciesMerchantabilityStandards.SpeciesCode " _
                  & "WHERE Species.SpeciesCode=" & CStr(ispc) & " ORDER BY Species.SpeciesCode; "

                ' Set inside the loop after the first row's fields are copied, and used only to
                ' leave the loop.
                Dim found_flag As Boolean = False

                Using reader As OleDbDataReader = cmd.ExecuteReader
                    ' HasRows separates the no-match case, handled in the Else branch, from the
                    ' normal load.
                    If reader.HasRows Then
                        While reader.Read
                            ' GetInt16 expects the code and woodland key columns to be stored as
                            ' 16-bit integers; any other stored type makes it throw
                            ' InvalidCastException. A null column leaves the field at its prior
                            ' value.
                            If Not reader.IsDBNull(reader.GetOrdinal("Species_Code")) Then SPECIES = reader.GetInt16(reader.GetOrdinal("Species_Code"))
                            If Not reader.IsDBNull(reader.GetOrdinal("Species_Name")) Then SpecSpeciesName = reader.GetString(reader.GetOrdinal("Species_Name"))
                            ' The woodland key is read as a 16-bit value and widened into the
                            ' Integer field.
                            If Not reader.IsDBNull(reader.GetOrdinal("Woodland_Key")) Then WoodlandKey = reader.GetInt16(reader.GetOrdinal("Woodland_Key"))

                            ' Note, for cvblevel we need 4.5 for 4" and 9.0 for 9"
                            ' If any of these are 0.0, we will need to compare the cvblevel to 9 or 4.5 and adjust
                            If Not String.IsNullOrEmpty(reader("CUFT_Top_DOB").ToString) Then
                                ' A null column converts to empty text through ToString, so only
                                ' non-null values reach CType; for example, a stored 4 gives
                                ' CUFTTopDOB 4.0.
                                CUFTTopDOB = CType(reader("CUFT_Top_DOB"), Single)
                            Else
                                ' A null column is recorded as -1.0 rather than the 4.5 default,
                                ' matching the no-row case below.
                                CUFTTopDOB = -1.0
                            End If

                            If Not String.IsNullOrEmpty(reader("BDFT_Top_DOB").ToString) Then
                                BDFTTopDOB = CType(reader("BDFT_Top_DOB"), Single)

                            Else
                                BDFTTopDOB = -1.0
                            End If

                            ' Unlike the top diameters, the four minimum diameters and the log
                            ' length keep their initial values when the column is null.
                            If Not String.IsNullOrEmpty(reader("DBH_Frequency_Min").ToString) Then
                                DBHFrequencyMin = CType(reader("DBH_Frequency_Min"), Single)
                            End If

                            If Not String.IsNullOrEmpty(reader("DBH_BasalArea_Min").ToString) Then
                                DBHBasalAreaMin = CType(reader("DBH_BasalArea_Min"), Single)
                            End If

                            ' For example, a null CUFT_Min_DBH keeps 5.0, while a null
                            ' CUFT_Top_DOB gives -1.0.
                            If Not String.IsNullOrEmpty(reader("CUFT_Min_DBH").ToString) Then
                                CUFTMinDBH = CType(reader("CUFT_Min_DBH"), Single)
                            End If

                            If Not String.IsNullOrEmpty(reader("BDFT_Min_DBH").ToString) Then
                                BDFTMinDBH = CType(reader("BDFT_Min_DBH"), Single)
                            End If

                            If Not String.IsNullOrEmpty(reader("Log_Length").ToString) Then
                                LogLength = CType(reader("Log_Length"), Single)
                            End If

                            ' Equation and rule columns are copied as text; a null column leaves
                            ' the "XX" or "<NULL>" initial value in place.
                            If Not String.IsNullOrEmpty(reader("Site_Index_Equation").ToString) Then
                                SiteIndexEquation = reader("Site_Index_Equation").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("Form_Class_Equation").ToString) Then
                                FormClassEquation = reader("Form_Class_Equation").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("Total_Height_Equation").ToString) Then
                                TotalHeightEquation = reader("Total_Height_Equation").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("CUFT_Height_Equation").ToString) Then
                                CUFTHeightEquation = reader("CUFT_Height_Equation").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("BDFT_Height_Equation").ToString) Then
                                BDFTHeightEquation = reader("BDFT_Height_Equation").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("Volume_Equation").ToString) Then
                                VolumeEquation = reader("Volume_Equation").ToString
                            End If

                            ' The cubic-foot and board-foot form equations are both filled from
                            ' the Form_Class_Equation column; the query has no separate
                            ' form-equation columns.
                            If Not String.IsNullOrEmpty(reader("Form_Class_Equation").ToString) Then
                                CUFTFormEquation = reader("Form_Class_Equation").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("Form_Class_Equation").ToString) Then
                                ' Assigns through the property setter rather than the field, which
                                ' has the same effect here because the setter only stores the
                                ' value.
                                BDFT_Form_Equation = reader("Form_Class_Equation").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("Scale_Rule").ToString) Then
                                ' The scale rule and the two taper settings are also set through
                                ' their property setters.
                                Scale_Rule = reader("Scale_Rule").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("Taper_Coop").ToString) Then
                                Taper_Coop = reader("Taper_Coop").ToString
                            End If

                            If Not String.IsNullOrEmpty(reader("Taper_Coop_Subregion").ToString) Then
                                Taper_Coop_Subregion = reader("Taper_Coop_Subregion").ToString
                            End If

                            ' Exit the loop if the species was found
                            found_flag = True

                            ' found_flag is always True at this point, so only the first returned
                            ' row is read, and any further rows for the same code are ignored.
                            If found_flag Then Exit While
                        End While
                    Else
                        ' No species found and therefore set the top of the bole values to null so that the defaults are used
                        CUFT_Top_DOB = -1.0
                        BDFT_Top_DOB = -1.0
                        ' Along with the two top diameters above, the minimum diameters also
                        ' become -1.0 here, while the log length, the frequency and basal area
                        ' minimums, the name and the species code keep their initial values.
                        CUFT_Min_DBH = -1.0
                        BDFT_Min_DBH = -1.0
                        ' Reassigning "XX" matches the initial value, so the volume equation reads
                        ' "XX" both when no row matched and when the column was null.
                        Volume_Equation = "XX"
                    End If
                End Using

            End Using
        End Using

    End Sub

    Public Sub Hold_RegressCode() Implements ISpeciesMerchSpecs.Hold_RegressCode

    End Sub

End Class
