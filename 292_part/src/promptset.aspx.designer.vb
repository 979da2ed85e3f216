Partial Public Class PromptInfo_PromptSet
End Class
