/*
 * Builds an XML settings document for a client-side PDF viewer control on an ASP.NET page and
 * emits it as a hidden input named __VIEWSTATEPCTRL, encoded by SOAGlobe.HiddenFieldEncode. The
 * object must be created during a request, because the constructor captures the Session, Server,
 * Request and Response of HttpContext.Current. Callers set the public properties and then call
 * WebOpen, which runs BeforeOutPut to build the root and settings elements, appends a WebOpen
 * element and hands the document to FinalOutPut. Settings are written only when they differ from
 * their constructor defaults. m_bOutPut turns every call after the first output into a no-op.
 */
using System;
using System.Web;

namespace SOAPDFX
{
    public sealed class SOAPDFCtrl
    {
        private System.Web.SessionState.HttpSessionState Session = null;
        private System.Web.HttpServerUtility PageServer = null;
        private System.Web.HttpRequest Request = null;
        private System.Web.HttpResponse Response = null;

        /// <summary>
        /// 构造函数
        /// </summary>
        public SOAPDFCtrl()
        {
            // HttpContext.Current is null outside a request, so constructing the control there
            // throws a NullReferenceException.
            Session = System.Web.HttpContext.Current.Session;
            PageServer = System.Web.HttpContext.Current.Server;
            Request = System.Web.HttpContext.Current.Request;
            Response = System.Web.HttpContext.Current.Response;

            // These are the defaults that BeforeOutPut compares against. A -1 in a color field
            // means unset and suppresses that element, and an empty string suppresses the matching
            // string element.
            m_BorderStyle = soaBorderStyle.BorderFlat;
            m_BorderColor = -1;
            m_MainStyle = soaMainStyle.UserCustom;
            m_Titlebar = true;
            m_TitlebarColor = -1;
            m_TitlebarTextColor = -1;
            // Because BeforeOutPut writes <Menubar>0</Menubar> whenever this flag is false, output
            // from a fresh instance includes that element.
            m_Menubar = false;
            m_MenubarStyle = soaMenubarStyle.Standard;
            m_MenubarColor = -1;
            m_MenubarTextColor = -1;
            m_Toolbars = true;
            m_CanCopy = true;
            m_Caption = "";
            m_ServerAddr = "";
            m_ServerPort = "";
            m_SaveDocURL = "";
            m_SaveHtmlURL = "";
            m_SaveDataURL = "";
            m_AllowPrintCopies = 0;
            m_bOutPut = false;
            m_DataSource = "";
        }

        #region 枚举定义
        /// <summary>
        /// Written to BorderStyle as its integer value. BorderFlat, the constructor default, is
        /// never written.
        /// </summary>
        public enum soaBorderStyle
        {
            BorderNone = 0,
            BorderFlat = 1,
            Border3D = 2,
            Border3DThin = 3
        }

        public enum soaMainStyle
        {
            UserCustom = 0,
            VistaGreen = 1,
            VistaBlue = 2
        }

        /// <summary>
        /// Emitted as its integer value in MenubarStyle unless it is Standard.
        /// </summary>
        public enum soaMenubarStyle
        {
            Standard = 0,           //标准
            Horizontal1 = 1,        //横排1
            Horizontal2 = 2,        //横排2
            Vertical1 = 3,          //竖排1
            Vertical2 = 4,          //竖排2
            Center1 = 5             //取消简洁模式菜单项，禁止扁平化展示，居中显示
        }

        public enum soaWorkMode
        {
            docUseRevision = 0,
            docAdmin = 1,
            docNoRevision = 2,
            docReadOnly = 3,
            docHandDrawOnly = 4,
            xlsEditing = 5,
            xlsReadOnly = 6,
            pptEditing = 7
        }
        #endregion

        #region 成员变量
        private soaBorderStyle m_BorderStyle;
        /// <summary>
        /// Holds an OLE color as produced by ColorTranslator.ToOle, or -1 for unset. Any negative
        /// value fails the &gt;= 0 check and is treated as unset.
        /// </summary>
        private int m_BorderColor;

        private soaMainStyle m_MainStyle;
        private bool m_Titlebar;        //是否显示标题栏
        private int m_TitlebarColor;    //标题栏的颜色
        private int m_TitlebarTextColor;
        private bool m_Menubar;         //是否显示菜单栏
        private soaMenubarStyle m_MenubarStyle;
        private int m_MenubarColor;
        private int m_MenubarTextColor;
        private bool m_Toolbars;        //是否显示工具栏
        private bool m_CanCopy;         //是否允许复制文本
        private string m_Caption;       //标题文字
        private string m_ServerAddr;    //服务器地址
        private string m_ServerPort;    //服务端口
        private string m_SaveDocURL;    //保存PDF JS地址
        private string m_SaveHtmlURL;   //保存HTML JS地址
        private string m_SaveDataURL;   //保存XML JS地址
        private int m_AllowPrintCopies; //允许打印的份数
        /// <summary>
        /// Set by FinalOutPut after the hidden field is written. WebOpen checks it, so a second
        /// call emits nothing.
        /// </summary>
        private bool m_bOutPut;         //是否已经输出对象
        private string m_DataSource;    //PDF文档的绝对路径
        #endregion

        #region 对外属性
        /// <summary>
        /// 总体风格
        /// </summary>
        public soaMainStyle MainStyle
        {
            get
            {
                return m_MainStyle;
            }
            set
            {
                m_MainStyle = value;
            }
        }

        /// <summary>
        /// 是否显示标题栏
        /// </summary>
        public bool Titlebar
        {
            get
            {
                return m_Titlebar;
            }
            set
            {
                m_Titlebar = value;
            }
        }

        //标题栏的颜色
        public System.Drawing.Color TitlebarColor
        {
            get
            {
                return System.Drawing.ColorTranslator.FromOle(m_TitlebarColor);
            }
            set
            {
                // Stored as an OLE BGR integer: Color.Red becomes 255, and BeforeOutPut then
                // writes <TitlebarColor>255</TitlebarColor>.
                m_TitlebarColor = System.Drawing.ColorTranslator.ToOle(value);
            }
        }

        //标题栏的文字颜色
        public System.Drawing.Color TitlebarTextColor
        {
            get
            {
                return System.Drawing.ColorTranslator.FromOle(m_TitlebarTextColor);
            }
            set
            {
                m_TitlebarTextColor = System.Drawing.ColorTranslator.ToOle(value);
            }
        }

        /// <summary>
        /// 服务器地址
        /// </summary>
        public string Server
        {
            get
            {
                return m_ServerAddr;
            }
            set
            {
                m_ServerAddr = value;
            }
        }

        /// <summary>
        /// 服务端口
        /// </summary>
        public string ServerPort
        {
            get
            {
                return m_ServerPort;
            }
            set
            {
                m_ServerPort = value;
            }
        }
        #endregion

        #region 私有成员
        /// <summary>
        /// 输出之前检查并设置一些需要预先设置的属性
        /// </summary>
        private void BeforeOutPut(System.Xml.XmlDocument xmldoc)
        {
            // LoadXml replaces whatever the passed document held with a bare root, so this must
            // run before any element is added to DocumentElement.
            System.Text.StringBuilder s = new System.Text.StringBuilder();
            s.Append("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");

            s.Append("<SOAPDFCtrl>");
            s.Append("</SOAPDFCtrl>");
            xmldoc.LoadXml(s.ToString());

            System.Xml.XmlNode root = xmldoc.DocumentElement;

            if (m_BorderStyle != soaBorderStyle.BorderFlat)
            {
                System.Xml.XmlNode xnBorderStyle = xmldoc.CreateElement("BorderStyle");
                xnBorderStyle.InnerText = ((int)m_BorderStyle).ToString();
                root.AppendChild(xnBorderStyle);
            }

            if (m_BorderColor >= 0)
            {
                System.Xml.XmlNode xnBorderColor = xmldoc.CreateElement("BorderColor");
                xnBorderColor.InnerText = m_BorderColor.ToString();
                root.AppendChild(xnBorderColor);
            }

            // UserCustom writes nothing, VistaGreen maps to "1" and VistaBlue to "2". Any other
            // integer cast to soaMainStyle falls through with the initial "2".
            if (m_MainStyle != soaMainStyle.UserCustom)
            {
                string strMainStyle = "2";
                switch (m_MainStyle)
                {
                    case soaMainStyle.VistaGreen:
                        strMainStyle = "1";
                        break;
                    case soaMainStyle.VistaBlue:
                        strMainStyle = "2";
                        break;
                }

                System.Xml.XmlNode xnMainStyle = xmldoc.CreateElement("MainStyle");
                xnMainStyle.InnerText = strMainStyle;
                root.AppendChild(xnMainStyle);
            }
            // Boolean flags are written only in their off state, as "0". The on state is the
            // default here and produces no element; the same holds for Menubar, Toolbars and
            // CanCopy.
            if (!m_Titlebar)
            {
                System.Xml.XmlNode xnTitlebar = xmldoc.CreateElement("Titlebar");
                xnTitlebar.InnerText = "0";
                root.AppendChild(xnTitlebar);
            }

            if (m_TitlebarColor >= 0)
            {
                System.Xml.XmlNode xnTitlebarColor = xmldoc.CreateElement("TitlebarColor");
                xnTitlebarColor.InnerText = m_TitlebarColor.ToString();
                root.AppendChild(xnTitlebarColor);
            }

            if (m_TitlebarTextColor >= 0)
            {
                System.Xml.XmlNode xnTitlebarTextColor = xmldoc.CreateElement("TitlebarTextColor");
                xnTitlebarTextColor.InnerText = m_TitlebarTextColor.ToString();
                root.AppendChild(xnTitlebarTextColor);
            }

            if (!m_Menubar)
            {
                System.Xml.XmlNode xnMenubar = xmldoc.CreateElement("Menubar");
                xnMenubar.InnerText = "0";
                root.AppendChild(xnMenubar);
            }

            if (m_MenubarStyle != soaMenubarStyle.Standard)
            {
                System.Xml.XmlNode xnMenubarStyle = xmldoc.CreateElement("MenubarStyle");
                xnMenubarStyle.InnerText = ((int)m_MenubarStyle).ToString();
                root.AppendChild(xnMenubarStyle);
            }

            if (m_MenubarColor >= 0)
            {
                System.Xml.XmlNode xnMenubarColor = xmldoc.CreateElement("MenubarColor");
                xnMenubarColor.InnerText = m_MenubarColor.ToString();
                root.AppendChild(xnMenubarColor);
            }

            if (m_MenubarTextColor >= 0)
            {
                System.Xml.XmlNode xnMenubarTextColor = xmldoc.CreateElement("MenubarTextColor");
                xnMenubarTextColor.InnerText = m_MenubarTextColor.ToString();
                root.AppendChild(xnMenubarTextColor);
            }

            if (!m_Toolbars)
            {
                System.Xml.XmlNode xnToolbars = xmldoc.CreateElement("Toolbars");
                xnToolbars.InnerText = "0";
                root.AppendChild(xnToolbars);
            }

            if (!m_CanCopy)
            {
                System.Xml.XmlNode xnCanCopy = xmldoc.CreateElement("CanCopy");
                xnCanCopy.InnerText = "0";
                root.AppendChild(xnCanCopy);
            }

            if (m_Caption != "")
            {
                System.Xml.XmlNode xnCaption = xmldoc.CreateElement("Caption");
                // Only the caption is Base64-encoded as UTF-8, so non-ASCII title text travels as
                // ASCII. The other strings go in as text and rely on InnerText for XML escaping.
                xnCaption.InnerText = SOAGlobe.Base64Encode_UTF8(m_Caption);
                root.AppendChild(xnCaption);
            }

            if (m_ServerAddr != "")
            {
                System.Xml.XmlNode xnServer = xmldoc.CreateElement("Server");
                xnServer.InnerText = m_ServerAddr;
                root.AppendChild(xnServer);
            }

            if (m_ServerPort != "")
            {
                System.Xml.XmlNode xnServerPort = xmldoc.CreateElement("ServerPort");
                xnServerPort.InnerText = m_ServerPort;
                root.AppendChild(xnServerPort);
            }

            if (m_SaveDocURL != "")
            {
                System.Xml.XmlNode xnSaveDocURL = xmldoc.CreateElement("SaveDocURL");
                xnSaveDocURL.InnerText = m_SaveDocURL;
                root.AppendChild(xnSaveDocURL);
            }

            if (m_SaveHtmlURL != "")
            {
                System.Xml.XmlNode xnSaveHtmlURL = xmldoc.CreateElement("SaveHtmlURL");
                xnSaveHtmlURL.InnerText = m_SaveHtmlURL;
                root.AppendChild(xnSaveHtmlURL);
            }

            if (m_SaveDataURL != "")
            {
                System.Xml.XmlNode xnSaveDataURL = xmldoc.CreateElement("SaveDataURL");
                xnSaveDataURL.InnerText = m_SaveDataURL;
                root.AppendChild(xnSaveDataURL);
            }

            string strCookies = "";
            for (int i = 0; i < Request.Cookies.Count; i++)
            {
                strCookies += Request.Cookies[i].Name + "=";
                strCookies += Request.Cookies[i].Value + ";";
            }

            if (strCookies != "")
            {
                System.Xml.XmlNode xnCookies = xmldoc.CreateElement("CookiesHttpOnly");
                xnCookies.InnerText = strCookies;
                root.AppendChild(xnCookies);
            }

            // Zero, the default, and negative counts both leave the element out.
            if (m_AllowPrintCopies > 0)
            {
                System.Xml.XmlNode xnPrintCopies = xmldoc.CreateElement("AllowPrintCopies");
                xnPrintCopies.InnerText = m_AllowPrintCopies.ToString();
                root.AppendChild(xnPrintCopies);
            }

        }

        private void FinalOutPut(System.Xml.XmlDocument xmldoc)
        {
            // InnerXml includes the UTF-8 declaration and the root element, so after BeforeOutPut
            // this string is never empty.
            string xmlCodeBase64 = xmldoc.InnerXml;
            if (xmlCodeBase64 != "")
            {
                bool bForm = false;
                // The cast throws InvalidCastException if the current handler is not a Page.
                System.Web.UI.Page mypage = (System.Web.UI.Page)(System.Web.HttpContext.Current.Handler);
                System.Web.UI.ControlCollection mypageControls = mypage.Controls;

                // Only the page's direct child controls are checked. Control.ToString returns the
                // type's full name, so an instance of System.Web.UI.HtmlControls.HtmlForm matches.
                foreach (System.Web.UI.Control ctrl in mypageControls)
                {
                    if (ctrl.ToString().IndexOf("HtmlForm") > -1)
                    {
                        bForm = true;
                        break;
                    }
                }

                // With a server form, RegisterClientScriptBlock renders the input inside the form,
                // so it is posted back, and a repeated key is ignored. Without one, Response.Write
                // places it at the current point of the response output.
                if (bForm)
                {
                    // Shifting the Base64 alphabet by two yields no quote, '<', '>' or '&', so the
                    // encoded value can be concatenated into the attribute without HTML escaping.
                    mypage.RegisterClientScriptBlock("__VIEWSTATEPCTRL", "<input type=\"hidden\" name=\"__VIEWSTATEPCTRL\" value=\"" + SOAGlobe.HiddenFieldEncode(xmlCodeBase64) + "\" />");
                }
                else
                {
                    Response.Write("<input type=\"hidden\" name=\"__VIEWSTATEPCTRL\" value=\"" + SOAGlobe.HiddenFieldEncode(xmlCodeBase64) + "\" />");
                }
                m_bOutPut = true;
            }
        }

        #endregion

        #region 对外方法
        /// <summary>
        /// 网页中打开文档
        /// </summary>
        /// <param name="Document">文档的绝对路径</param>
        public void WebOpen(string Document)
        {
            // Returns silently once output has happened, so only the first WebOpen per instance
            // writes anything.
            if (m_bOutPut)
                return;
            System.Xml.XmlDocument myXmlDoc = new System.Xml.XmlDocument();
            // Must run before the root lookup below, because BeforeOutPut is what loads the
            // SOAPDFCtrl root element.
            BeforeOutPut(myXmlDoc);

            System.Xml.XmlNode root = myXmlDoc.DocumentElement;
            System.Xml.XmlNode xnWebOpen = myXmlDoc.CreateElement("WebOpen");
            System.Xml.XmlAttribute xaFileName = myXmlDoc.CreateAttribute("FileName");
            // The path goes into the FileName attribute as plain text, escaped by the XML writer
            // rather than Base64-encoded like Caption. With default settings and no request
            // cookies, the root holds <Menubar>0</Menubar> followed by this WebOpen element.
            xaFileName.InnerText = Document;
            xnWebOpen.Attributes.Append(xaFileName);
            root.AppendChild(xnWebOpen);

            FinalOutPut(myXmlDoc);
        }
        #endregion
    }
}
