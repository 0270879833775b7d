Namespace Inventory
    ''' <summary>
    ''' Layout of the tree process list (_prjVALSAVIK_GetProcessTreeList) and the text kept for a
    ''' missing value. The named tree columns come first, the 50 tree calculation columns take
    ''' ordinals 12 to 61 and the measurement columns follow from ordinal 62 to the end.
    ''' </summary>
    Friend Module ProcessListFields
        ''' <summary>
        ''' Stands for a null column or a period without a row, as "-1" does in the other records.
        ''' </summary>
        Friend Const NO_VALUE As String = "-1"
        Friend Const FIRST_CALCULATION_FIELD As Integer = 12
        Friend Const FIRST_MEASUREMENT_FIELD As Integer = 62
    End Module
End Namespace
