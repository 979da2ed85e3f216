/*
 * Resolves the icon image name for a file extension or a tree-node type and returns it under the
 * application's /Resources/images/Suffix/ folder. Node types are strings starting with #, each
 * mapped to a fixed GIF name built from the requested size. Any other value is treated as a file
 * extension and goes through CreatICO, which uses an existing GIF or writes a PNG from
 * ZaltaTro.ClToMod.GetIcon the first time it is needed. GetCatPath maps an existing tree image
 * name onto the same names with a new size and open state. Both folder paths are read from
 * HttpContext.Current when the object is built, so it must be created during a request.
 */
using System;
using ZaltaTro;
using System.Security.Cryptography;
using System.Web;
using System.IO;
using System.Drawing.Imaging;

namespace GARRAVEX.ICO
{
    /// <summary>
    /// 创建文件图标
    /// </summary>
    public class GetCreat
    {
        /// <summary>
        /// 创建文件图标服务器端物理路径
        /// </summary>
        string ImagePath;
        /// <summary>
        /// 创建文件图标虚拟路径
        /// </summary>
        string ImageAppPath;
        /// <summary>
        /// 创建文件图标
        /// </summary>
        public GetCreat()
        {
            // ImagePath is used for the existence checks and for writing files, while ImageAppPath
            // is the URL prefix that callers get back.
            ImagePath = HttpContext.Current.Request.PhysicalApplicationPath + "/Resources/images/Suffix/";
            ImageAppPath = HttpContext.Current.Request.ApplicationPath + "/Resources/images/Suffix/";
        }
        /// <summary>
        /// 绑定16位图标
        /// </summary>
        /// <param name="Suffix"></param>
        /// <returns></returns>
        private string BindIco16(string Suffix)
        {
            // Strips one leading dot and uppercases, so .doc and doc both become DOC, and the
            // names tried are DOC16.gif and then DOC16.png.
            string suffix = Suffix.IndexOf('.') == 0 ? Suffix.Substring(1).ToUpper() : Suffix.ToUpper();
            //判断*.gif图标文件是否存在
            FileInfo fileinfo = new FileInfo(ImagePath + suffix + "16.gif");
            // A GIF already in the folder is used in preference to any generated PNG.
            if (fileinfo.Exists) return suffix + "16.gif";
            //判断*.png图片是否存在
            FileInfo fileinfoPng = new FileInfo(ImagePath + suffix + "16.png");
            // The PNG is generated only once; later calls find the file and return its name at
            // once.
            if (!fileinfoPng.Exists)
            {
                //创建物理文件
                FileStream iStream = fileinfoPng.Open(FileMode.Create, FileAccess.ReadWrite);
                byte Size = 0;
                byte res = 1;
                bool saved = false;
                try
                {
                    // The second argument here is res (1), while BindIco32 passes Size (0); that
                    // is the only difference between the two icon requests. Suffix is the caller's
                    // original text, dot included.
                    System.Drawing.Icon iPic = ZaltaTro.ClToMod.GetIcon(ref Suffix, ref res);
                    iPic.ToBitmap().Save(iStream, ImageFormat.Png);
                    iStream.Flush();
                    saved = true;
                }
                finally
                {
                    iStream.Close();
                    // saved stays false if GetIcon or Save throws, so the partial file is deleted
                    // and the next call tries again; the exception still reaches the caller.
                    if (!saved) fileinfoPng.Delete();
                }
            }
            return suffix + "16.png";
        }
        /// <summary>
        /// 绑定32位图标
        /// </summary>
        /// <param name="Suffix"></param>
        /// <returns></returns>
        private string BindIco32(string Suffix)
        {
            // The result is always SUFFIX32.png, so pdf gives PDF32.png, generated on first use as
            // in BindIco16.
            string suffix = Suffix.IndexOf('.') == 0 ? Suffix.Substring(1).ToUpper() : Suffix.ToUpper();
            FileInfo fileinfo = new FileInfo(ImagePath + suffix + "32.gif");
            //判断*.png图片是否存在
            FileInfo fileinfoPng = new FileInfo(ImagePath + suffix + "32.png");
            if (!fileinfoPng.Exists)
            {
                //创建物理文件
                FileStream iStream = fileinfoPng.Open(FileMode.Create, FileAccess.ReadWrite);
                byte Size = 0;
                byte res = 1;
                bool saved = false;
                try
                {
                    System.Drawing.Icon iPic = ZaltaTro.ClToMod.GetIcon(ref Suffix, ref Size);
                    iPic.ToBitmap().Save(iStream, ImageFormat.Png);
                    iStream.Flush();
                    saved = true;
                }
                finally
                {
                    iStream.Close();
                    if (!saved) fileinfoPng.Delete();
                }
            }
            return suffix + "32.png";
        }

        /// <summary>
        /// 创建文件图标
        /// </summary>
        /// <param name="iSuffix">文件后缀</param>
        /// <param name="Size">图标型号,为16时是16位大小,其他(默认)为32位大小</param>
        /// <returns>文件名称</returns>
        public string CreatICO(string iSuffix, byte Size)
        {
            string Suffix = iSuffix.IndexOf('.') == 0 ? iSuffix.Substring(1).ToUpper() : iSuffix.ToUpper();
            // Only exactly 16 picks the 16 size; 0, 24, 32 or any other byte gives the 32 name.
            // The raw iSuffix is passed on and normalised there.
            if (Size == 16) return BindIco16(iSuffix);
            return BindIco32(iSuffix);
        }

        /// <summary>
        /// 获取图标的图片路径
        /// </summary>
        /// <param name="Suffix">文件类型</param>
        /// <param name="Mode">GDB类型</param>
        /// <param name="Children">子类目下是否有数字，0(默认)否，1:是</param>
        /// <param name="Kind">文件类型，即业务库/档案室等</param>
        /// <param name="GDBH">库标识</param>
        /// <param name="Size">图片型号</param>
        /// <param name="open">是否展开子类目，为True：展开，否则折叠</param>
        /// <returns></returns>
        public string GetSufImgPath(string Suffix, short Mode, short Children, short Kind, string GDBH, string Size, bool open)
        {
            #region 变量及私有方法

            string IconPath = string.Empty;

            #endregion 变量及私有方法

            // Keys are compared uppercased, so #folder and #FOLDER match the same case; Size goes
            // into the name as given, so Size 16 with open true gives folderopen16.Gif.
            switch (Suffix.ToUpper())
            {
                #region 分类目

                case "#ORGCATEGORY":
                    // These three library types get the Archive icons, and every other Mode gets
                    // the BigCatalog ones.
                    if (Mode == (int)GARRAVEX.ClTo_G.GDBValue.NrGdbType.Archive ||
                        Mode == (int)GARRAVEX.ClTo_G.GDBValue.NrGdbType.Newpig ||
                        Mode == (int)GARRAVEX.ClTo_G.GDBValue.NrGdbType.Event)
                    {
                        if (open == true)
                        {
                            IconPath = "Archiveopen" + Size + ".Gif";
                        }
                        else
                        {
                            IconPath = "Archiveclose" + Size + ".Gif";
                        }
                    }
                    else
                    {
                        if (open == true)
                        {
                            IconPath = "BigCatalogopen" + Size + ".Gif";
                        }
                        else
                        {
                            IconPath = "BigCatalogclose" + Size + ".Gif";
                        }
                    }
                    break;
                case "#TPLS":
                    IconPath = "Template" + Size + ".Gif";
                    break;
                case "#CATEGORYTPLS":
                    IconPath = "CategoryTpls" + Size + ".Gif";
                    break;
                case "#RECYCLEBIN":
                    // Children 0 selects the empty-bin picture, and any other value the full one.
                    if (Children == 0)
                    {
                        IconPath = "Recyclebin_e" + Size + ".Gif";
                    }
                    else
                    {
                        IconPath = "Recyclebin_f" + Size + ".Gif";
                    }
                    break;
                case "#CATEGORY":
                    if (open == true)
                    {
                        IconPath = "Catalogopen" + Size + ".Gif";
                    }
                    else
                    {
                        IconPath = "CatalogClose" + Size + ".Gif";
                    }
                    break;
                case "#FOLDER":
                    if (open == true)
                    {
                        IconPath = "folderopen" + Size + ".Gif";
                    }
                    else
                    {
                        IconPath = "folderclose" + Size + ".Gif";
                    }
                    break;
                case "#RPTTPLS":
                    IconPath = "RptTpls" + Size + ".Gif";
                    break;
                case "#FILETPLS":
                    IconPath = "FileTpls" + Size + ".Gif";
                    break;
                case "#OTHERFIELDTPLS":
                    IconPath = "AnnexFieldTpls" + Size + ".Gif";
                    break;
                case "#KINDTPLS":
                    IconPath = "AnnexFieldTpls" + Size + ".Gif";
                    break;
                case "#OTHERFIELDTEMPLATE":
                    IconPath = "AnnexFieldTpls" + Size + ".Gif";
                    break;
                case "#ARCHIVE":
                    // The two SubEvent modes take priority over open; only other modes fall
                    // through to the open or closed pair.
                    if (Mode == (int)GARRAVEX.ClTo_G.GDBValue.NrGdbType.SubEvent)
                    {
                        IconPath = "subArchive" + Size + ".Gif";
                    }
                    else if (Mode == (int)GARRAVEX.ClTo_G.GDBValue.NrGdbType.SubEventRebut)
                    {
                        IconPath = "subArchivecancel" + Size + ".Gif";
                    }
                    else if (open == true)
                    {
                        IconPath = "subArchiveopen" + Size + ".Gif";
                    }
                    else
                    {
                        IconPath = "subArchiveclose" + Size + ".Gif";
                    }
                    break;
                case "#SV":
                    IconPath = "SERVER" + Size + ".Gif";
                    break;
                case "#DB":
                    IconPath = "DiskStation" + Size + ".Gif";
                    break;
                case "#NET":
                    IconPath = "NETWORK" + Size + ".Gif";
                    break;
                default:
                    // Any value that is not a listed node type is treated as a file extension.
                    // Convert.ToByte needs Size to be a number from 0 to 255, so 16 works but abc
                    // or 300 throws. The icon file is created on disk here even when a later step
                    // replaces the name.
                    IconPath = CreatICO(Suffix, Convert.ToByte(Size));
                    break;

                    #endregion 分类目
            }
            // Kind overrides the name chosen above for everything except #CATEGORY and #FOLDER:
            // with Kind 2, #TPLS gives danwei + Size instead of Template + Size. Kind 0, or any
            // value above 4, keeps the earlier name.
            if (Suffix.ToUpper() != "#CATEGORY" && Suffix.ToUpper() != "#FOLDER")
            {
                switch (Kind)
                {
                    case 1:
                        IconPath = "Author" + Size + ".Gif";
                        break;
                    case 2:
                        IconPath = "danwei" + Size + ".Gif";
                        break;
                    case 3:
                        IconPath = "ZiChang" + Size + ".Gif";
                        break;
                    case 4:
                        IconPath = "wuping" + Size + ".Gif";
                        break;
                    default: break;
                }
            }

            // GDBH is checked last and overrides both earlier steps, even for categories and
            // folders; the four strings are compared exactly, case included, so at most one can
            // match.
            if (GDBH == "mireMexOrg")
            {
                IconPath = "organization" + Size + ".Gif";
            }
            if (GDBH == "mireMexUser")
            {
                IconPath = "infokeepBox" + Size + ".Gif";
            }
            if (GDBH == "mireMexSearch")
            {
                IconPath = "Search" + Size + ".Gif";
            }
            if (GDBH == "mireMexCM")
            {
                IconPath = "MisCM" + Size + ".Gif";
            }

            // For Suffix pdf, Size 32, Kind 0 and no GDBH match, this returns the application path
            // + /Resources/images/Suffix/PDF32.png.
            return ImageAppPath + IconPath;

        }

        /// <summary>
        /// 根据机构树的图片路径获取实际的显示路径
        /// </summary>
        /// <param name="OldImgName"></param>
        /// <param name="Size">图片型号</param>
        /// <param name="open">是否展开子类目，为True：展开，否则折叠</param>
        /// <returns></returns>
        public string GetCatPath(string OldImgName, string Size, bool open)
        {
            // Each test is a case-insensitive substring search over the whole name, so order
            // matters: the sub-archive names contain Archive and BigCatalog contains Catalog, so
            // the longer names must be checked first to be told apart.
            string ImgPath = string.Empty;
            //档案室标识为ArchiveClose.gif
            if (OldImgName.ToUpper().IndexOf("subArchiveclose".ToUpper()) != -1)
            {
                // The three sub-archive names keep their own state and ignore open, so any name
                // containing subArchiveopen stays open at the new size.
                ImgPath = "subArchiveclose" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            if (OldImgName.ToUpper().IndexOf("subArchivecancel".ToUpper()) != -1)
            {
                ImgPath = "subArchivecancel" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            if (OldImgName.ToUpper().IndexOf("subArchiveopen".ToUpper()) != -1)
            {
                ImgPath = "subArchiveopen" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            if (OldImgName.ToUpper().IndexOf("Archive".ToUpper()) != -1)
            {
                // For the plain Archive, BigCatalog, Catalog and folder names the open argument
                // decides, whatever state the old name had: Archiveclose16.Gif with open true
                // gives Archiveopen + Size.
                if (open == false)
                {
                    ImgPath = "Archiveclose" + Size + ".Gif";
                }
                else
                {
                    ImgPath = "Archiveopen" + Size + ".Gif";
                }
                return ImageAppPath + ImgPath;
            }
            //大类目标识为BigCatalogclose.gif
            if (OldImgName.ToUpper().IndexOf("BigCatalog".ToUpper()) != -1)
            {
                if (open == false)
                {
                    ImgPath = "BigCatalogclose" + Size + ".Gif";
                }
                else
                {
                    ImgPath = "BigCatalogopen" + Size + ".Gif";
                }
                return ImageAppPath + ImgPath;
            }
            //模板类目标识为Template.gif
            if (OldImgName.ToUpper().IndexOf("Template".ToUpper()) != -1)
            {
                ImgPath = "Template" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //案卷模板类目标识为CategoryTpls.gif
            if (OldImgName.ToUpper().IndexOf("CategoryTpls".ToUpper()) != -1)
            {
                ImgPath = "CategoryTpls" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //回收站隐藏时的标识为Recyclebin_e.gif
            if (OldImgName.ToUpper().IndexOf("Recyclebin_e".ToUpper()) != -1)
            {
                ImgPath = "Recyclebin_e" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //回收站出现时的标识为Recyclebin_f.gif
            if (OldImgName.ToUpper().IndexOf("Recyclebin_f".ToUpper()) != -1)
            {
                ImgPath = "Recyclebin_f" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //类目标识为Catalogclose.gif
            if (OldImgName.ToUpper().IndexOf("Catalog".ToUpper()) != -1)
            {
                if (open == false)
                {
                    ImgPath = "CatalogClose" + Size + ".Gif";
                }
                else
                {
                    ImgPath = "Catalogopen" + Size + ".Gif";
                }
                return ImageAppPath + ImgPath;
            }
            //文件夹类目标识为Folderclose.gif
            if (OldImgName.ToUpper().IndexOf("folder".ToUpper()) != -1)
            {
                if (open == false)
                {
                    ImgPath = "folderclose" + Size + ".Gif";
                }
                else
                {
                    ImgPath = "folderopen" + Size + ".Gif";
                }
                return ImageAppPath + ImgPath;
            }
            //报表类目标识为RptTpls.gif
            if (OldImgName.ToUpper().IndexOf("RptTpls".ToUpper()) != -1)
            {
                ImgPath = "RptTpls" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //文件类目标识为FileTpls.gif
            if (OldImgName.ToUpper().IndexOf("FileTpls".ToUpper()) != -1)
            {
                ImgPath = "FileTpls" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //其他字段类目标识为AnnexFieldTpls.gif
            if (OldImgName.ToUpper().IndexOf("AnnexFieldTpls".ToUpper()) != -1)
            {
                ImgPath = "AnnexFieldTpls" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //服务器标识为SERVER.gif
            if (OldImgName.ToUpper().IndexOf("SERVER".ToUpper()) != -1)
            {
                ImgPath = "SERVER" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //磁盘标识符为DiskStation.gif
            if (OldImgName.ToUpper().IndexOf("DiskStation".ToUpper()) != -1)
            {
                ImgPath = "DiskStation" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //网络标识符为NETWORK.gif
            if (OldImgName.ToUpper().IndexOf("NETWORK".ToUpper()) != -1)
            {
                ImgPath = "NETWORK" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }

            //组织机构图标
            if (OldImgName.ToUpper().IndexOf("organization".ToUpper()) != -1)
            {
                ImgPath = "organization" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            //文件管理器
            if (OldImgName.ToUpper().IndexOf("infokeepBox".ToUpper()) != -1)
            {
                ImgPath = "infokeepBox" + Size + ".Gif";
                return ImageAppPath + ImgPath;
            }
            // A name that matches none of the tests comes back unchanged, without ImageAppPath
            // added and with its old size.
            return OldImgName;
        }
    }
}
