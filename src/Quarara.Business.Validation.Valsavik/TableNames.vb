''' <summary>
''' Table IDs as the validation options read them. Non (0) is what a rule whose column is unknown
''' or inactive gets.
''' </summary>
Public Enum TableNames
    Non = 0
End Enum
