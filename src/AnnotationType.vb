''' <summary>
''' Kind of schema annotation, numbered element first, then type.
''' </summary>
Public Enum AnnotationType As Integer
    Element = 0
    Type = 1
End Enum
