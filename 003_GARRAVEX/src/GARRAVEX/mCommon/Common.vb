Namespace GARRAVEX.mCommon
    Public Class Common
        ''' <summary>
        ''' 表单控件类型（ofType）
        ''' </summary>
        Public Enum HformCtl As Short
            单行文本框 = 0
            密码输入框 = 1
            文件上传 = 2
            单选按钮 = 3
            复选框 = 4
            多行文本框 = 5
            下拉选择框 = 6
            开关窗钮 = 7
        End Enum
    End Class
End Namespace
