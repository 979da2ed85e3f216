' Carries a result object with its row count, page count and page index.
Namespace ASClass.Struct
Public Structure PageDate
    Dim Date_Table As Object
    Dim DataCount As Integer
    Dim PageCount As Integer
    Dim PageIndex As Integer
End Structure

End Namespace
