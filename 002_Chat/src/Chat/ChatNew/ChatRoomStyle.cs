/*
 * Stores and reads chat-room display styles (font name and size, italic, underline, font and
 * background colours) through Cls_MRoomStyleInfo. The private MRoomStyleInfo method maps an action
 * name to the fields that request needs, runs it on a connection from ChatUtility.GetDbcon and
 * closes that connection. The protected db_ methods turn the returned table into a success flag,
 * and db_RoomStyleGet also copies the stored values back into the caller's style object.
 */
using System;
using System.Data;
using System.Web;
using System.Data.SqlClient;


using GARRAVEX.UserConn;
using GARRAVEX.Catalog;

using static ZaltaTro.ClToMod;
using static ZaltaTro.ClTo_E;
using static ZaltaTro.ClTo_M;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_I;
using static ZaltaTro.ClTo_D;
using static ZaltaTro.ClTo_H;
using static ZaltaTro.ClTo_R;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_O;
using System.Data.Sql;

namespace Chat.ChatNew
{
    public class ChatRoomStyle
    {
        /// <summary>
        /// Add sends every style field except UIStyleID, Update sends all of them, and Del and Get
        /// send only UIStyleID and MID. Any other action name leaves the request without fields or
        /// an Action before it runs.
        /// </summary>
        private DataTable MRoomStyleInfo(MRoomStyleInfo style, string action)
        {
            Cls_MRoomStyleInfo mclass = new Cls_MRoomStyleInfo();
            SqlConnection dbcon = new SqlConnection();
            dbcon = ChatUtility.GetDbcon();

            switch (action)
            {
                case "Add":
                    {
                        mclass.UIStyleName = style.UIStyleName;
                        mclass.MID = style.MID;
                        mclass.FontName = style.FontName;
                        mclass.FontSize = style.FontSize;
                        mclass.Italic = style.Italic;
                        mclass.UderLine = style.UderLine;
                        mclass.FontColor = style.FontColor;
                        mclass.BackGroundColor = style.BackGroundColor;
                        mclass.Action = "ADD";
                        break;
                    }
                case "Update":
                    {
                        mclass.UIStyleID = style.UIStyleID;
                        mclass.UIStyleName = style.UIStyleName;
                        mclass.MID = style.MID;
                        mclass.FontName = style.FontName;
                        mclass.FontSize = style.FontSize;
                        mclass.Italic = style.Italic;
                        mclass.UderLine = style.UderLine;
                        mclass.FontColor = style.FontColor;
                        mclass.BackGroundColor = style.BackGroundColor;
                        mclass.Action = "Update";
                        break;
                    }
                case "Del":
                    {
                        mclass.UIStyleID = style.UIStyleID;
                        mclass.MID = style.MID;
                        mclass.Action = "DEL";
                        break;
                    }
                case "Get":
                    {
                        mclass.UIStyleID = style.UIStyleID;
                        mclass.MID = style.MID;
                        mclass.Action = "GET";
                        break;
                    }
            }
            // The connection is closed once the table is back, so every db_ method works only on
            // that table.
            DataTable dt = mclass.MRoomStyleInfo(dbcon);
            dbcon.Close();
            return dt;
        }
        /// <summary>
        /// Success means a non-null table with at least one row; db_RoomStyleUpdate and
        /// db_RoomStyleDel use the same test.
        /// </summary>
        protected bool db_RoomStyleAdd(MRoomStyleInfo style)
        {
            DataTable dt = MRoomStyleInfo(style, "Add");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        protected bool db_RoomStyleUpdate(MRoomStyleInfo style)
        {
            DataTable dt = MRoomStyleInfo(style, "Update");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Only the first row is read, even when several come back. FontSize, Italic and UderLine
        /// are read as 16-bit numbers. When there are no rows, the style object is left unchanged
        /// and false is returned.
        /// </summary>
        protected bool db_RoomStyleGet(MRoomStyleInfo style)
        {
            DataTable dt = MRoomStyleInfo(style, "Get");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    DataRow dr = dt.Rows[0];
                    {
                        style.UIStyleID = Convert.ToInt32(dr["UIStyleID"]);
                        style.UIStyleName = Convert.ToString(dr["UIStyleName"]);
                        style.MID = Convert.ToInt32(dr["MID"]);
                        style.FontName = Convert.ToString(dr["FontName"]);
                        style.FontSize = Convert.ToInt16(dr["FontSize"]);
                        style.Italic = Convert.ToInt16(dr["Italic"]);
                        style.UderLine = Convert.ToInt16(dr["UderLine"]);
                        style.FontColor = Convert.ToString(dr["FontColor"]);
                        style.BackGroundColor = Convert.ToString(dr["BackGroundColor"]);
                        return true;
                    }

                }
            }
            return false;
        }

        protected bool db_RoomStyleDel(MRoomStyleInfo style)
        {
            DataTable dt = MRoomStyleInfo(style, "Del");
            if (dt != null)
            {
                if (dt.Rows.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
