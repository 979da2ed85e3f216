using System.Data;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_G;

namespace GARRAVEX.Map
{
    /// <summary>
    /// 地图: written from its callers, 229's File/ReadFile.aspx (MapId): one map's row (MapName, Suffix, Content), and
    /// 150's GeogMap/add_map.aspx: a new map and its picture; through ZaltaTro's Cls_GeogMapInfo.
    /// </summary>
    public class MapBase : UserConn.UserConn
    {
        public DataTable GetMap(int MapID)
        {
            Cls_GeogMapInfo GeogMapInfo = new Cls_GeogMapInfo();
            GeogMapInfo.Operation = "GetMap";
            GeogMapInfo.MapID = MapID;
            GeogMapInfo.OperationUid = UserUID;
            GeogMapInfo.Password = UserPsw;
            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            DataTable dt = GeogMapInfo.GeogMapInfo(ref SqlDB_Conn);
            SqlDB_Conn.Close();
            return dt;
        }

        /// <summary>A new map (its name, size, and the type its path ends with); gives its MapID.</summary>
        public int AddMap(string MapName, string Path, int Width, int Height)
        {
            Cls_GeogMapInfo GeogMapInfo = new Cls_GeogMapInfo();
            GeogMapInfo.Operation = "AddMap";
            GeogMapInfo.MapName = MapName;
            GeogMapInfo.MapWidth = Width;
            GeogMapInfo.MapHeith = Height;
            GeogMapInfo.Suffix = System.IO.Path.GetExtension(Path);
            GeogMapInfo.OperationUid = UserUID;
            GeogMapInfo.Password = UserPsw;
            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            DataTable dt = GeogMapInfo.GeogMapInfo(ref SqlDB_Conn);
            SqlDB_Conn.Close();
            return System.Convert.ToInt32(dt.Rows[0]["MapID"]);
        }

        /// <summary>Map MapID's picture (FileName gives its type) stored in the database.</summary>
        public void WriteMap(int MapID, string FileName, byte[] Content)
        {
            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            ZaltaTro.ClToMod.rsToBin(ref Content, MapID, UserUID, System.IO.Path.GetExtension(FileName), "GeogMap", SqlDB_Conn, "", 0);
            SqlDB_Conn.Close();
        }
    }
}
