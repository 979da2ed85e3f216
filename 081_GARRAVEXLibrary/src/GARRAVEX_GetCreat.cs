/*
 * Builds icon URLs for tree and list items. GetSufImgPath maps special "#..." suffixes to fixed
 * image names, and sends any other suffix to CreatICO. CreatICO writes a missing 16- or 32-pixel
 * icon file for that extension into the image folder, using ZaltaTro.ClToMod.GetIcon. Kind and
 * GDBH values can then override the chosen name. GetCatPath maps an older stored image name to the
 * current name by substring. SufImgPath and SufImgPath32 wrap the result in an img tag. The
 * constructor reads the current request's paths, so instances must be created while an HTTP
 * request is active.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using ZaltaTro;
using System.IO;

namespace GARRAVEXLibrary
{
	public class GARRAVEX_GetCreat
	{
		
		/// <summary>
		/// Physical folder where generated icons are written; ImageAppPath is the matching URL
		/// prefix put in front of every name returned. Both end with "/Resources/images/Suffix/".
		/// </summary>
		private string ImagePath;
		private string ImageAppPath;

		public GARRAVEX_GetCreat()
		{	
			// The physical path is simply concatenated; IsInImageFolder normalises it with
			// GetFullPath before any comparison.
			this.ImagePath=HttpContext.Current.Request.PhysicalApplicationPath + "/Resources/images/Suffix/";
			this.ImageAppPath= HttpContext.Current.Request.ApplicationPath+ "/Resources/images/Suffix/";
		}

		/// <summary>
		/// 绑定小图标
		/// </summary>
		/// <param name="Suffix"></param>
		private void BindIco16(string Suffix)
		{
			// Only a dot at index 0 is removed before upper-casing: ".pdf" and "pdf" both give
			// "PDF16.Gif", but "a.pdf" gives "A.PDF16.Gif".
			string suffix = Suffix.IndexOf('.') == 0 ? Suffix.Substring(1).ToUpper() : Suffix.ToUpper();
			System.IO.FileInfo file = new System.IO.FileInfo(ImagePath + suffix + "16.Gif");
			// An icon is generated only when the file is missing and its resolved folder is the
			// image folder itself. A suffix with path separators or ".." that resolves elsewhere
			// gets no file.
			if (!file.Exists && this.IsInImageFolder(file))
			{
				// FileMode.Create creates the file, or truncates it if it appeared since the
				// Exists check.
				System.IO.FileStream f =file.Open(System.IO.FileMode.Create,System.IO.FileAccess.ReadWrite);
				byte b2=Convert.ToByte(1);
				bool saved = false;
				try
				{
					// The original Suffix, still with any leading dot, is passed to GetIcon; the
					// small icon passes 1 and BindIco32 passes 0.
					System.Drawing.Icon ico = ZaltaTro.ClToMod.GetIcon(ref Suffix, ref b2);
					// The icon's bitmap is encoded as PNG into the stream, whatever the file's
					// extension.
					ico.ToBitmap().Save(f, System.Drawing.Imaging.ImageFormat.Png);
					f.Flush();
					saved = true;
				}
				finally
				{
					f.Close();
					// If GetIcon or Save throws, the partial file is deleted so a later call can
					// try again. The exception still propagates, because there is no catch.
					if (!saved) file.Delete();
				}
			}
		}

		/// <summary>
		/// 绑定大图标
		/// </summary>
		/// <param name="Suffix"></param>
		private void BindIco32(string Suffix)
		{
			// Same as BindIco16 but for the 32 size, written to "<SUFFIX>32.Gif".
			string suffix = Suffix.IndexOf('.') == 0 ? Suffix.Substring(1).ToUpper() : Suffix.ToUpper();
			System.IO.FileInfo file = new System.IO.FileInfo(ImagePath + suffix + "32.Gif");
			if (!file.Exists && this.IsInImageFolder(file))
			{
				System.IO.FileStream f =file.Open(System.IO.FileMode.Create,System.IO.FileAccess.ReadWrite);
				byte b=Convert.ToByte(0);
				bool saved = false;
				try
				{
					System.Drawing.Icon ico = ZaltaTro.ClToMod.GetIcon(ref Suffix, ref b);
					ico.ToBitmap().Save(f, System.Drawing.Imaging.ImageFormat.Png);
					f.Flush();
					saved = true;
				}
				finally
				{
					f.Close();
					if (!saved) file.Delete();
				}
			}
		}

		/// <summary>
		/// 图标文件是否直接位于图标目录下
		/// </summary>
		/// <param name="file"></param>
		/// <returns></returns>
		private bool IsInImageFolder(System.IO.FileInfo file)
		{
			// The root is trimmed of trailing separators because FileInfo.DirectoryName has none.
			// The ordinal case-insensitive comparison accepts only files directly in this folder,
			// not in subfolders.
			string root = System.IO.Path.GetFullPath(this.ImagePath).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar);
			return string.Equals(file.DirectoryName, root, StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// Generates the icon file only for Size 16 or 32; any other size just returns the name.
		/// E.g. ".doc" with 16 creates DOC16.Gif if it is missing and returns "DOC16.Gif", a bare
		/// name without the URL prefix.
		/// </summary>
		public string CreatICO(string iSuffix, byte Size)
		{
			string suffix = iSuffix.IndexOf('.') == 0 ? iSuffix.Substring(1).ToUpper() : iSuffix.ToUpper();
			if (Size == 16)
			{
				this.BindIco16(iSuffix);
			}
			if (Size == 32)
			{
				this.BindIco32(iSuffix);
			}
			return suffix + Size + ".Gif";
		}
		
		/// <summary>
		/// 小图标路径
		/// </summary>
		/// <param name="Suffix"></param>
		/// <param name="Mode"></param>
		/// <param name="Children"></param>
		/// <param name="Kind"></param>
		/// <param name="GDBH"></param>
		/// <returns></returns>
		public string SufImgPath(string Suffix, short Mode, short Children, short Kind,string GDBH)
		{
			//默认图标，小图标
			string s = GetSufImgPath(Suffix, Mode, Children, Kind, GDBH, "16", false);			
			// Only the URL is computed per call; the tag's other attributes are fixed text.
			return "<img src='" + s + "' hight='16' width='16' runat='server' name='IMG' border='0'>";
		}

		/// <summary>
		/// 大图标路径。
		/// </summary>
		/// <param name="Suffix"></param>
		/// <param name="Mode"></param>
		/// <param name="Children"></param>
		/// <param name="Kind"></param>
		/// <param name="GDBH"></param>
		/// <returns></returns>
		public string SufImgPath32(string Suffix, short Mode, short Children, short Kind,string GDBH)
		{
			//默认图标，大图标
			string s = GetSufImgPath(Suffix, Mode, Children, Kind, GDBH, "32", false);
			return "<img src='" + s + "' hight='32' width='32' runat='server' name='IMG' border='0'>";
		}

		/// <summary>
		/// 不同大小不同打开状态图标路径
		/// </summary>
		/// <param name="Suffix"></param>
		/// <param name="Mode"></param>
		/// <param name="Children"></param>
		/// <param name="Kind"></param>
		/// <param name="GDBH"></param>
		/// <param name="Size"></param>
		/// <param name="open"></param>
		/// <returns></returns>
		public string GetSufImgPath(string Suffix, short Mode, short Children, short Kind,string GDBH, string Size, bool open)
		{
			string imgName = "";
			// Suffixes are compared upper-cased, so "#Folder" and "#FOLDER" match the same case; a
			// null Suffix throws here.
			switch(Suffix.ToUpper())
			{ 
				case "#ORGCATEGORY":
					// Org categories with Mode 50 or 51 use the archive images; every other mode
					// uses the big-catalog images.
					if(Mode == 50 || Mode == 51)
					{
						if(open)
							imgName="Archiveopen"+Size+".Gif";
						else
							imgName="Archiveclose"+Size+".Gif";
					}
					else
					{
						if(open)
							imgName="BigCatalogopen"+Size+".Gif";
						else
							imgName="BigCatalogclose"+Size+".Gif";
					}
					break;
				case "#TPLS":
					imgName="Template"+Size+".Gif";
					break;
				case "#CATEGORYTPLS":
					imgName="CategoryTpls"+Size+".Gif";
					break;
				case "#RECYCLEBIN"://回收站路径
					// Children 0 selects the empty bin image; any other count, negative included,
					// selects the full one.
					if(Children==0)
						imgName="Recyclebin_e"+Size+".Gif";
					else
						imgName="Recyclebin_f"+Size+".Gif";
					break;
				case "#CATEGORY":
					if(open)
						imgName= "Catalogopen"+Size+".Gif";
					else
						imgName="CatalogClose"+Size+".Gif";
					break;
				case "#FOLDER":
					if(open)
						imgName="folderopen"+Size+".Gif";
					else
						imgName="folderclose"+Size+".Gif";
					break;
				case "#RPTTPLS":
					imgName="RptTpls"+Size+".Gif";
					break;
				case "#FILETPLS":
					imgName="FileTpls"+Size+".Gif";
					break;
				case "#OTHERFIELDTPLS":
					imgName="AnnexFieldTpls"+Size+".Gif";
					break;
				// Second spelling mapped to the same image as "#OTHERFIELDTPLS".
				case "#OTHERFIELDTEMPLATE":			//别名 
					imgName="AnnexFieldTpls"+Size+".Gif";
					break;
				case "#ARCHIVE":
					// Mode 51 uses one image with no open/closed variant, so the open flag is
					// ignored.
					if(Mode == 51)
					{
						imgName = "subArchive" + Size + ".Gif";
						break;
					}
					if(open)
						imgName="subArchiveopen"+Size+".Gif";
					else
						imgName="subArchiveclose"+Size+".Gif";
					break;
					//TM路径设置
				case "#SV":
					imgName="SERVER"+Size+".Gif";
					break;
				case "#DB":
					imgName="DiskStation"+Size+".Gif";
					break;
				case "#NET":
					imgName="NETWORK"+Size+".Gif";
					break;
				default:
					// Any other suffix is treated as a file extension. Size must parse as a byte
					// ("16", "32"); a non-numeric Size throws FormatException from Convert.ToByte.
					imgName = CreatICO(Suffix, System.Convert.ToByte(Size));
					break;
			}
			//专业分类的图标
			if(Suffix.ToUpper() != "#CATEGORY")
			{
				// For every suffix except "#CATEGORY", Kinds 1 to 4 replace the image chosen
				// above. AC_AddCategory stores Mode values below 50 as this Kind. Kind 0 and all
				// other values keep the earlier choice.
				switch(Kind)
				{
					case 0:
						break;
					case 1:
						imgName = "Author" + Size + ".Gif";
						break;
					case 2:
						imgName = "danwei" + Size + ".Gif";
						break;
					case 3:
						imgName = "ZiChang" + Size + ".Gif";
						break;
					case 4:
						imgName = "wuping" + Size + ".Gif";
						break;
					
				}
			}
			//自定义
			if(GDBH == "mireMexOrg")
				imgName = "organization" + Size + ".Gif";
			if(GDBH == "mireMexUser")
				imgName = "infokeepBox" + Size + ".Gif";
			if(GDBH == "mireMexSearch")
				imgName = "Search" + Size + ".Gif";
			if(GDBH == "mireMexCM")
				imgName = "MisCM" + Size + ".Gif";
			// The GDBH checks above are exact, case-sensitive and applied last, so a match
			// overrides both the suffix and the Kind choice. E.g. "#FOLDER", Size "16", open false
			// and no override gives ImageAppPath + "folderclose16.Gif".
			return this.ImageAppPath + imgName;
		}
		/// <summary>
		/// 根据最老最原始的图标名先获得，不同大小不同打开状态图标路径
		/// </summary>
		/// <param name="OldImgName"></param>
		/// <param name="Size"></param>
		/// <param name="open"></param>
		/// <returns></returns>
		public string GetCatPath(string OldImgName, string Size, bool open)
		{
			// Matching is a case-insensitive substring test in a fixed order, and the first hit
			// wins. "subArchive" must come before "Archive", and "BigCatalog" before "Catalog",
			// because the shorter word also appears in the longer one. E.g.
			// "BigCatalogclose16.Gif" with Size "32" and open true gives "BigCatalogopen32.Gif".
			string imgName = "";


			if(OldImgName.ToUpper().IndexOf("subArchive".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
				{
					if(!open)
						imgName = "subArchiveclose" + Size + ".Gif";
					else
						imgName = "subArchiveopen" + Size + ".Gif";
					return this.ImageAppPath + imgName;
				}
			if(OldImgName.ToUpper().IndexOf("Archive".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				if(!open)
					imgName = "Archiveclose" + Size + ".Gif";
				else
					imgName = "Archiveopen" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}


			if(OldImgName.ToUpper().IndexOf("BigCatalog".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				if(!open)
					imgName = "BigCatalogclose" + Size + ".Gif";
				else
					imgName = "BigCatalogopen" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}
			
			if(OldImgName.ToUpper().IndexOf("Template".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "Template" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}
			
			if(OldImgName.ToUpper().IndexOf("CategoryTpls".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "CategoryTpls" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}
			
			if(OldImgName.ToUpper().IndexOf("Recyclebin_e".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "Recyclebin_e" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			if(OldImgName.ToUpper().IndexOf("Recyclebin_f".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "Recyclebin_f" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			if(OldImgName.ToUpper().IndexOf("Catalog".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				if(!open)
					imgName = "CatalogClose" + Size + ".Gif";
				else
					imgName = "Catalogopen" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			if(OldImgName.ToUpper().IndexOf("folder".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				if(!open)
					imgName = "folderclose" + Size + ".Gif";
				else
					imgName = "folderopen" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			if(OldImgName.ToUpper().IndexOf("RptTpls".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "RptTpls" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			if(OldImgName.ToUpper().IndexOf("FileTpls".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "FileTpls" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			if(OldImgName.ToUpper().IndexOf("AnnexFieldTpls".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "AnnexFieldTpls" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}


			if(OldImgName.ToUpper().IndexOf("SERVER".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "SERVER" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}
			
			if(OldImgName.ToUpper().IndexOf("DiskStation".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "DiskStation" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			if(OldImgName.ToUpper().IndexOf("NETWORK".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "NETWORK" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			//自定义
			if(OldImgName.ToUpper().IndexOf("organization".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "organization" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			if(OldImgName.ToUpper().IndexOf("infokeepBox".ToUpper())!=-1)//-1 代表当前字符串在正在处理的字符串中不存在
			{
				imgName = "infokeepBox" + Size + ".Gif";
				return this.ImageAppPath + imgName;
			}

			// With no known name in OldImgName the result is an empty string, not a URL.
			return "";
		}
	}
}
