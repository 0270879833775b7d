' Extension helpers that read regeneration records, whose logged and calculated values are string
' dictionaries, and classify those records by species type and size. Missing keys, empty text and
' "-1" all map to 0, so the size tests treat an unrecorded IDBH as a seedling. Species type comes
' from the merchantability specifications, which are either passed in or looked up through a
' processor by species code.
Imports Quarara.Business.Valsavik.Inventory

Friend Module RegenProcessingExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMeasuredStemCount(regen As IRegen) As Short
        Dim stemcount As Short = 0
        ' The key check avoids a failed lookup when the stem count was never logged; such a record
        ' then reads as 0 stems.
        If regen.LogElements.ContainsKey("StemCount") Then
            If Not String.IsNullOrEmpty(regen.LogElements("StemCount")) AndAlso Not regen.LogElements("StemCount").Equals("-1") Then
                stemcount = CType(regen.LogElements("StemCount"), Short)
            End If
        End If
        Return stemcount
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetMeasuredIDBH(regen As IRegen) As Integer
        Dim idbh As Integer = 0

        If regen.LogElements.ContainsKey("IDBH") Then
            If Not String.IsNullOrEmpty(regen.LogElements("IDBH")) AndAlso Not regen.LogElements("IDBH").Equals("-1") Then idbh = CType(regen.LogElements("IDBH"), Integer)
        End If

        Return idbh
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetCalculatedPerAcreExpansion(regen As IRegen) As Single
        Dim expnsn As Single = 0
        If regen.CalcElements.ContainsKey("PerAcreExpansion") Then
            If Not String.IsNullOrEmpty(regen.CalcElements("PerAcreExpansion")) AndAlso
               Not regen.CalcElements("PerAcreExpansion").Equals("-1") Then
                expnsn = CType(regen.CalcElements("PerAcreExpansion"), Single)
            End If
        End If
        Return expnsn
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetAdjustedPerAcreExpansion(regen As IRegen) As Single
        Dim expnsn As Single = 0
        ' Only the sign changes: -75.5 becomes 75.5, while a stored "-1" has already been turned
        ' into 0 and stays 0.
        expnsn = System.Math.Abs(GetCalculatedPerAcreExpansion(regen))
        Return expnsn
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsWoodlandSpecies(regen As IRegen, processor As IProcessor) As Boolean
        Dim spmrchspecs As ISpeciesMerchSpecs = processor.GetSpeciesMerchantabilitySpecifications(regen.SpeciesCode)
        Return IsWoodlandSpecies(regen, spmrchspecs)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsWoodlandSpecies(regen As IRegen, specifications As ISpeciesMerchSpecs) As Boolean
        ' Any nonzero woodland key marks a woodland species, and IsTimberSpecies uses the exact
        ' opposite test, so each species is exactly one of the two.
        Return specifications.Woodland_key <> 0
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsTimberSpecies(regen As IRegen, processor As IProcessor) As Boolean
        Dim spmrchspecs As ISpeciesMerchSpecs = processor.GetSpeciesMerchantabilitySpecifications(regen.SpeciesCode)
        Return IsTimberSpecies(regen, spmrchspecs)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsTimberSpecies(regen As IRegen, specifications As ISpeciesMerchSpecs) As Boolean
        Return specifications.Woodland_key = 0
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsSeedling(regen As IRegen) As Boolean
        ' A missing, empty or "-1" IDBH gives 0 and so counts as a seedling.
        Dim reqIDBH As Integer = GetMeasuredIDBH(regen)
        Return reqIDBH = 0
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsSapling2(regen As IRegen) As Boolean
        ' This is for Forest Inventory (FI), measured or not
        Dim reqIDBH As Integer = GetMeasuredIDBH(regen)
        ' Covers IDBH 1 to 29; a value of 30 falls into IsSapling4 instead.
        Return reqIDBH > 0 AndAlso reqIDBH < 30
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsSapling4(regen As IRegen) As Boolean
        ' This is for Forest Inventory (FI), measured or not
        Dim reqIDBH As Integer = GetMeasuredIDBH(regen)
        ' Covers IDBH 30 to 48; values of 49 and above match none of the three size tests.
        Return reqIDBH >= 30 AndAlso reqIDBH < 49
    End Function

End Module
