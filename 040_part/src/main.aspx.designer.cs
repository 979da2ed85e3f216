#pragma warning disable 1591

/// <summary>
///CheckCard_Main 类。
///</summary>
/// <remarks>
/// 自动生成的字段。
/// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
/// </remarks>
public partial class CheckCard_Main {
    
    /// <summary>
    ///Cat_Name 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.Label Cat_Name;
    
    /// <summary>
    ///Calendar1 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.Calendar Calendar1;
    
    /// <summary>
    ///DataList1 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.DataList DataList1;
    
    /// <summary>
    ///LinkButtonIN 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.LinkButton LinkButtonIN;
    
    /// <summary>
    ///LinkButtonOUT 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.LinkButton LinkButtonOUT;
    
    /// <summary>
    ///HyperLink1 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.HyperLink HyperLink1;
    
    /// <summary>
    ///HyperLink2 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.WebControls.HyperLink HyperLink2;
    
    /// <summary>
    ///Time 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlInputHidden Time;
    
    /// <summary>
    ///Form1 控件。
    ///</summary>
    /// <remarks>
    /// 自动生成的字段。
    /// 若要进行修改，请将字段声明从设计器文件移动到代码隐藏文件。
    /// </remarks>
    protected global::System.Web.UI.HtmlControls.HtmlForm Form1;
    
    /// <summary>
    ///Profile 属性。
    ///</summary>
    protected System.Web.Profile.DefaultProfile Profile {
        // The cast assumes the site uses the default profile type, so this getter throws
        // InvalidCastException if a custom profile class is configured.
        get {
            // Context.Profile is read on every call rather than cached, so each access sees the
            // profile of the current request.
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }
    
    /// <summary>
    ///ApplicationInstance 属性。
    ///</summary>
    protected ASP.global_asax ApplicationInstance {
        // The cast assumes the running application object is the global_asax class, so accessing
        // this property throws InvalidCastException if it is some other HttpApplication type.
        get {
            // Every access reads the value from the current request context, so the page keeps no
            // reference of its own between calls.
            return ((ASP.global_asax)(this.Context.ApplicationInstance));
        }
    }
}
