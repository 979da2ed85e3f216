Namespace Struct
Public Structure PageDate
    ''' <summary>
    ''' Holds a DataView of the page's rows, while the counts describe the whole table.
    ''' </summary>
    Dim Date_Table As Object
    Dim DataCount As Integer
    Dim PageCount As Integer
    Dim PageIndex As Integer
End Structure
End Namespace
