using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Windows.Forms;
using System.Collections;
using System.Text.RegularExpressions;

namespace GARRAVEX.Html
{
    /// <summary>
    /// 替换批注内容里的图片
    /// </summary>
    public class ReplaceImg : GARRAVEX.UserConn.UserConn
    {
        public ReplaceImg() { }

        private long daybookid;                //日志编号
        private string postil;                 //批注内容
        /// <summary>
        /// 日志编号
        /// </summary>
        public long pDayBookID
        {
            get { return daybookid; }
            set { daybookid = value; }
        }
        /// <summary>
        /// 批注内容
        /// </summary>
        public string pPostil
        {
            get { return postil; }
            set { postil = value; }
        }

        /// <summary>
        /// 获取正在上传的文件集合，用于上传图片(客户端上传的图片)(废弃)----消除quote与ReplaceStrImg方法冗余
        /// </summary>
        /// <param name="Postil">批注内容</param>
        /// <param name="DayBookID">日志编号</param>
        /// <param name="FilesList">正在上传的文件集合</param>
        /// <returns></returns>
        public string ReplaceStrImg(string Postil, long DayBookID, HttpFileCollection FilesList)
        {
            string reStr = Postil;
            string[] sPostil;
            string html;
            string strImg;
            // Base URL for the image handler: an application path of /app/ gives /app/file/, and a
            // site at the root gives /file/ because TrimEnd leaves an empty string.
            string path = HttpContext.Current.Request.ApplicationPath.TrimEnd('/') + "/file/";
            // Number of rows already in DayBookImg for this daybook, used to offset every new
            // identity; with 3 stored images the first piece found (i = 1) is numbered 4.
            int count = P_Geti(DayBookID);
            //处理图片
            sPostil = reStr.Split(new string[] { "file://localhost/" }, System.StringSplitOptions.None);
            html = sPostil[0];
            for (int i = 1; i < sPostil.Length; i++)
            {
                int pos = sPostil[i].IndexOf("\"");
                int pos2 = sPostil[i].IndexOf("."); //是为了防止出现图片连接没有包含后缀名情况
                // A piece with no quote or no dot is not appended, so its text is left out of the
                // result; the dot test looks at the whole piece, not only the part before the
                // quote.
                if (pos != -1 && pos2 != -1)
                {
                    // FilePath is the text up to the first quote, C:/a.jpg in the example, and it
                    // must equal the FileName of a posted upload for the image to be stored.
                    string FilePath = sPostil[i].Substring(0, sPostil[i].IndexOf("\""));
                    // The file name's extension with its dot, so "a.jpg" gives ".jpg".
                    string Suffix = System.IO.Path.GetExtension(FilePath);
                    // P_NewImg returns 0 when no non-empty upload has that name, and the URL is
                    // then still built with BID=0.
                    int ImgNo = P_NewImg(FilesList, FilePath, DayBookID, Suffix, (System.Convert.ToInt32(i + count)).ToString());
                    string DBImgId = ImgNo.ToString();//用于加载的图片编号
                    // sPath keeps everything from the quote on, so the rest of the tag and the
                    // text after it (">x in the example) are carried over after the new URL.
                    string sPath = sPostil[i].Substring(sPostil[i].IndexOf("\""));
                    strImg = path + "getImgData.aspx?dayBookID=" + DayBookID + "&BID=" + DBImgId + "&Xtype=ReadDBImg&ImgID=DBRmtimgNo." + (i + count) + sPath;
                    html = html + strImg;
                }
            }
            return html;
        }


        /// <summary>
        /// 获取正在上传的文件集合，用于上传图片(客户端上传的图片)
        /// </summary>
        /// <param name="FilesList">正在上传的文件集合</param>
        /// <returns></returns>
        public PictureMessage ReplaceStrImg(HttpFileCollection FilesList)
        {
            //匹配图片
            // 图片正则表达式;
            string imgRegex = "(<img[^>]*src=(['\"]?))(file://localhost/.[^'\">]*\\.(gif|jpg|bmp|jpeg|png))(\\2[^>]*>)";
            //进行匹配
            MatchCollection matches = Regex.Matches(pPostil, imgRegex, RegexOptions.IgnoreCase);
            // The matches were taken from pPostil before any replacement, so rewriting the text
            // inside the loop does not change which tags are visited.
            string imgUri = HttpContext.Current.Request.ApplicationPath.TrimEnd('/') + "/file/getImgData.aspx?dayBookID=" + pDayBookID;
            int mc = 0;
            string Suffix = string.Empty;
            string imgFile = string.Empty;
            string imidentity = string.Empty;

            int imgbatchId = 0;
            string newImg = string.Empty;
            PictureMessage msg = new PictureMessage(matches.Count);
            //创建存储图片结构的数组信息
            foreach (Match match in matches)
            {
                imgFile = match.Groups[3].Value;

                // FileName drops the prefix, giving C:/a.png in the example; that is the name
                // FileIdx compares with each upload's FileName.
                msg.imgfiles[mc].FileName = imgFile.Replace("file://localhost/", "");
                //获取文件的 后缀
                Suffix = match.Groups[4].Value;
                msg.imgfiles[mc].Suffix = Suffix;
                //定义网页识别图片的唯一标识
                imidentity = "DBRmtimgNo." + mc;
                msg.imgfiles[mc].Identity = imidentity;
                //开始上传文件
                imgbatchId = UploadImg(FilesList, msg.imgfiles[mc], pDayBookID);
                msg.imgfiles[mc].BatchId = imgbatchId;
                //设置网页读取图片路径
                newImg = imgUri + "&BID=" + imgbatchId + "&Xtype=ReadDBImg&ImgID=" + "DBRmtimgNo." + mc;
                //将批注的图片路径修改数据库读取的路径
                pPostil = pPostil.Replace(imgFile, newImg);
                mc++;
            }

            //批注的内容应该包括  图片的网页地址（修改后的）
            msg.Postil = pPostil;
            //返回 图片的批注Txt 和  存储图片的结构
            return msg;
        }

        /// <summary>
        /// 获取正在上传的文件集合，用于上传图片(远程url带图片js文件中出现的图片)
        /// </summary>
        /// <param name="ImgPath">图片存放的路径前缀</param>
        /// <param name="HtmlByteData">网页内容</param>
        /// <param name="ImgList">图片地址列表</param>
        /// <returns></returns>
        public byte[] ReplaceStrImg(string ImgPath, byte[] HtmlByteData, ref ArrayList ImgList)
        {
            String HTMLStrHtml, strRegex, strUrl;
            //替换【Utf-8】
            HTMLStrHtml = System.Text.Encoding.GetEncoding("GB2312").GetString(HtmlByteData);
            //	image tag 正则表达式
            strRegex = "(<img[^>]*src=(['\"]?))([^'\"<]*getImgData.aspx.[^'\">]*)(\\2[^>]*>)";
            // Matches come from the text before the host is stripped in the next steps, so group 3
            // may still hold an absolute URL that begins with the current host.
            MatchCollection matches = Regex.Matches(HTMLStrHtml, strRegex, RegexOptions.IgnoreCase);
            string oHostaddress = "http://" + HttpContext.Current.Request.Url.Authority;
            string sFile = string.Empty;
            string imgFile = string.Empty;
            string newImg = string.Empty;
            string Suffix = string.Empty;
            string imidentity = string.Empty;
            int mc = 0;
            //获取当前服务器
            string orgServer = "/miremexWEB360/Control/HtmlEditor/Images";
            // The host is removed first and the editor image folder is then given it back; done
            // the other way round, the first replacement would strip the host just added.
            HTMLStrHtml = HTMLStrHtml.Replace(oHostaddress, "");
            //替换为正式环境的地址
            HTMLStrHtml = HTMLStrHtml.Replace(orgServer, oHostaddress + orgServer);
            //保存图片到本地
            foreach (Match match in matches)
            {
                imgFile = match.Groups[3].Value;
                if (imgFile.IndexOf(oHostaddress) == -1)
                {
                    strUrl = oHostaddress + imgFile;
                }
                else
                {
                    strUrl = imgFile;
                }
                //去除字符串【amp;】，这是从字符串【&amp;】变过来的
                strUrl = strUrl.Replace("amp;", "");
                // ImgList is the caller's list and may already hold URLs from earlier calls; a URL
                // already in it is neither added nor renamed here, and mc counts only new URLs.
                if (!ImgList.Contains(strUrl))
                {
                    ImgList.Add(strUrl);
                    // With ImgPath img/ the first new URL becomes img/0.jpg and the next
                    // img/1.jpg; the extension is always .jpg.
                    sFile = ImgPath + mc + ".jpg";
                    // The replacement uses imgFile as matched, so every occurrence of that src
                    // text in the page gets the same local name.
                    HTMLStrHtml = HTMLStrHtml.Replace(imgFile, sFile);
                    mc++;
                }
            }
            HtmlByteData = System.Text.Encoding.GetEncoding("GB2312").GetBytes(HTMLStrHtml);
            return HtmlByteData;
        }

        /// <summary>
        /// 更新图片内容
        /// </summary>
        /// <param name="FilesList">正在上传的文件集合</param>
        /// <param name="imgfile">图片信息(文件名、后缀、标识)</param>
        /// <param name="DayBookID">日志编号</param>
        /// <returns></returns>
        private int UploadImg(HttpFileCollection FilesList, PictureMessage.Imgfile imgfile, long DayBookID)
        {
            //获取Suffix
            string Suffix = imgfile.Suffix;//图片后缀
            string imidentity = imgfile.Identity;//图片标识
            string ImgPath = imgfile.FileName;//文件名
            //获取文件的index
            int fileIndex = FileIdx(FilesList, ImgPath);
            if (fileIndex < 0)
            {
                return 0;
            }
            //数据库连接对象
            SqlConnection conn = GetSqlDBconn();
            // Resetting the position makes the store read the upload from its first byte, even if
            // the stream was read before.
            FilesList[fileIndex].InputStream.Position = 0;
            // The number rsToBin returns goes back to the caller as the image's BatchId; the
            // suffix and identity come from the Imgfile entry.
            int ImgNo = ZaltaTro.ClToMod.rsToBin(FilesList[fileIndex].InputStream, DayBookID, UserUID, Suffix, "DAYBOOKIMG", conn, imidentity,0);
            if (conn != null)
            {
                conn.Close();
                conn = null;
            }
            return ImgNo;
        }

        /// <summary>
        /// This returns the first upload whose name matches and whose stream is not empty. When
        /// none matches, it returns -1.
        /// </summary>
        private static int FileIdx(HttpFileCollection FilesList, string ImgPath)
        {
            int i_count = FilesList.Count;
            string path = "";
            long flength = 0;
            for (int i = 0; i < i_count; i++)
            {
                path = FilesList[i].FileName;
                flength = FilesList[i].InputStream.Length;
                // Names are compared with ==, which is exact and case-sensitive, so C:/A.png does
                // not match c:/a.png.
                if (ImgPath == path && flength > 0)
                {
                    return i;
                }
            }
            return -1;
        }
        /// <summary>
        /// 判断日志图片个数
        /// </summary>
        /// <param name="DayBookID">日志编号</param>
        /// <returns></returns>
        private int P_Geti(long DayBookID)
        {
            //定义对象
            ZaltaTro.ClTo_G.Cls_GetFileContent Clsgfc = new ZaltaTro.ClTo_G.Cls_GetFileContent();
            SqlConnection mconn = GetSqlDBconn();//连接数据库

            // CID selects the daybook, and ID 0 with table DayBookImg is passed along with the
            // current user's UID and password; only the row count of the returned table is used.
            Clsgfc.CID = DayBookID;
            Clsgfc.ID = 0;
            Clsgfc.TableName = "DayBookImg";
            Clsgfc.OperationUid = UserUID;
            Clsgfc.Password = UserPsw;

            DataTable dt = Clsgfc.GetFileContent(mconn);
            mconn.Close();
            return dt.Rows.Count;
        }
        /// <summary>
        /// 修改文件内容
        /// </summary>
        /// <param name="FilesList">要修改的文件列表</param>
        /// <param name="ImgPath">要修改的文件名</param>
        /// <param name="DayBookID">日志编号</param>
        /// <param name="Suffix">文件扩展名</param>
        /// <param name="i">第几个文件</param>
        /// <returns>文件所在的表中的唯一编号</returns>        

        private int P_NewImg(HttpFileCollection FilesList, string ImgPath, long DayBookID, string Suffix, string i)
        {
            // P_FileNO runs three times with the same arguments and rescans the upload list each
            // time; all three give the same index because nothing in between changes the list.
            if (P_FileNO(FilesList, ImgPath) < 0)
            {
                return 0;
            }
            SqlConnection conn = GetSqlDBconn();//连接数据库
            FilesList[P_FileNO(FilesList, ImgPath)].InputStream.Position = 0;

            // The identity is DBRmtimgNo. followed by i, which the caller has already offset by
            // the stored image count.
            int ImgNo = ZaltaTro.ClToMod.rsToBin(FilesList[P_FileNO(FilesList, ImgPath)].InputStream, DayBookID, UserUID, Suffix, "DAYBOOKIMG", conn, "DBRmtimgNo." + i,0);

            conn.Close();
            conn = null;

            return ImgNo;
        }

        /// <summary>
        /// Same rule as FileIdx: first matching upload that is not empty, otherwise -1.
        /// </summary>
        private int P_FileNO(HttpFileCollection FilesList, string ImgPath)
        {
            for (int i = 0; i < FilesList.Count; i++)
            {
                if (ImgPath == FilesList[i].FileName && FilesList[i].InputStream.Length > 0)
                {
                    return i;
                }
            }
            return -1;
        }
    }
}
