''' <summary>
''' Names five kinds of field content; values start at zero.
''' </summary>
Public Enum FieldContentType
    Infrastructure
    Annotation
    Code
    Range
    Open
End Enum
