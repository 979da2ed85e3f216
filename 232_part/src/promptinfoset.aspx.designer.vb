Partial Public Class PromptInfo_PromptInfoSet_
End Class
