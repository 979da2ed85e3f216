Option Strict On
Option Explicit On


Partial Public Class TWInfoManagement_UserTree

    '''<summary>
    '''CatUserTree1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將原始宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents CatUserTree1 As Global.Control_UserTree_CatUserTree

    '''<summary>
    '''CatUserTree2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改欄位宣告位置，請將原始宣告從設計工具檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents CatUserTree2 As Global.Control_UserTree_CatUserTree

    '''<summary>
    '''Profile 屬性。
    '''</summary>
    '''<remarks>
    '''自動產生的屬性。
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance 屬性。
    '''</summary>
    '''<remarks>
    '''自動產生的屬性。
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
