using System.Web.UI;
using System.Web;
using System.IO;

/// <summary>
/// Helper class that allows to split up an existing page and
/// render it into multiple instances. Useful for displaying
/// a page or page sub controls multiple times while maintaining
/// only one version.
/// 
/// This class wraps a Page instance and allows you to host
/// an existing UserControl in it. You can load any UserControl
/// and  then render the control as string output.
/// 
/// Note that this is a generic class that specifically works
/// with UserControls. You need to def the type of the user control
/// that you want to load.
/// </summary>
/// <typeparam name="T">UserControl type to load</typeparam>
public class ViewManager<T> where T : UserControl
{
     private Page m_pageHolder;

    public ViewManager()
    {}
    
    /// <summary>
    /// Loads a UserControl into the internal Page instance
    /// of this class. Returns a reference to the loaded
    /// user control. You can bind data to its properties
    /// after the load and when you are done call RenderView
    /// to create the rendered output.
    /// </summary>
    public T LoadViewControl(string path) 
    {
        // A fresh Page per load means each control renders alone, without controls from earlier
        // loads.
        m_pageHolder = new Page();
        T ctl = (T)m_pageHolder.LoadControl(path);
        return ctl;
    }

    /// <summary>
    /// Renders the loaded user control instance to a string
    /// </summary>
    public string RenderView(T control)
    {
        StringWriter sw = new StringWriter();        
        // The control must be added to the page that loaded it before Execute runs, or nothing is
        // rendered.
        Page page = control.Page;
        page.Controls.Add(control);
        // Server.Execute needs a current request, so this only works inside ASP.NET request
        // handling; the false argument keeps the query string and form from being passed to the
        // page.
        HttpContext.Current.Server.Execute(page, sw, false);

        return sw.ToString();
    }
}
