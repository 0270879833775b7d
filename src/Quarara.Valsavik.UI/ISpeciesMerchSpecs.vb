''' <summary>
''' Declares one species' merchantability settings: diameter and top thresholds and a log length as
''' Single values, and equation, scale and taper names as strings, identified by a read-only species
''' code, name and key.
''' </summary>
Public Interface ISpeciesMerchSpecs

    ''' <summary>
    ''' Only these three identifying members are read-only; every other property below can be
    ''' reassigned by callers.
    ''' </summary>
    ReadOnly Property SPECSPECIES() As Short
    ReadOnly Property Spec_SpeciesName() As String
    ReadOnly Property Woodland_key() As Integer

    Property CUFT_Top_DOB() As Single
    Property BDFT_Top_DOB() As Single
    Property DBH_Frequency_Min() As Single
    Property DBH_BasalArea_Min() As Single
    Property CUFT_Min_DBH() As Single
    Property BDFT_Min_DBH() As Single
    Property Volume_Equation() As String
    Property CUFT_Form_Equation() As String
    Property BDFT_Form_Equation() As String
    Property Log_Length() As Single
    Property Site_Index_Equation() As String
    Property Form_Class_Equation() As String
    Property Total_Height_Equation() As String
    Property CUFT_Height_Equation() As String
    Property BDFT_Height_Equation() As String
    Property Scale_Rule() As String
    Property Taper_Coop() As String
    Property Taper_Coop_Subregion() As String

    Sub Hold_RegressCode()

End Interface
