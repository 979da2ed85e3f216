/*
 * Declares the upload delegate, which takes the posted files, an array of image descriptors and a
 * 64-bit DayBookID, and returns an int.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

using System.Data.SqlClient;

using ZaltaTro;

using static ZaltaTro.ClToMod ;
using static ZaltaTro.ClTo_U;

public delegate int UploadImgDelegate(HttpFileCollection FilesList, PictureMessage.Imgfile[] imgfiles, Int64 DayBookID);
