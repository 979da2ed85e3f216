using System.Data;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_G;

namespace GARRAVEX.Map
{
    /// <summary>
    /// 地图: written from its callers, 229's File/ReadFile.aspx (MapId): one map's row (MapName, Suffix, Content), and
    /// 150's GeogMap/add_map.aspx: a new map and its picture; through ZaltaTro's Cls_GeogMapInfo. 201's GeogMap/Default.aspx:
    /// the maps, a map deleted, the marker points found, read and deleted; 192's Add-point.aspx: a point added
    /// (Cls_GeogMapPointInfo).
    /// </summary>
    public class MapBase : UserConn.UserConn
    {
        /// <summary>Every map (MapId, MapName ...).</summary>
        public DataTable GetMap()
        {
            return MapInfo("GetMap", 0);
        }

        public DataTable GetMap(int MapID)
        {
            return MapInfo("GetMap", MapID);
        }

        public string getMapName(int MapID)
        {
            DataTable dt = GetMap(MapID);
            return dt.Rows.Count == 0 ? "" : dt.Rows[0]["MapName"].ToString();
        }

        /// <summary>Map MapID and its points deleted.</summary>
        public void DelMap(int MapID)
        {
            MapInfo("DelMap", MapID);
        }

        DataTable MapInfo(string Operation, int MapID)
        {
            Cls_GeogMapInfo GeogMapInfo = new Cls_GeogMapInfo();
            GeogMapInfo.Operation = Operation;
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
    
        /// <summary>A marker point GeogStr at X, Y of map MapID (the values as the page's query gives them).</summary>
        public void AddPoint(string MapID, string GeogStr, string X, string Y, string ShowMode)
        {
            Cls_GeogMapPointInfo Point = NewPoint("AddPoint");
            Point.MapID = System.Convert.ToInt32(MapID);
            Point.GeogStr = GeogStr;
            Point.PointX = (int)System.Convert.ToDouble(X);
            Point.PointY = (int)System.Convert.ToDouble(Y);
            Point.ShowMode = ShowMode == "" ? 0 : System.Convert.ToInt32(ShowMode);
            PointInfo(Point);
        }

        public void DelPoint(int PointID)
        {
            Cls_GeogMapPointInfo Point = NewPoint("DelPoint");
            Point.PointID = PointID;
            PointInfo(Point);
        }

        /// <summary>The point PointID (PointId, GeogStr, MapId, PointX, PointY, ShowMode).</summary>
        public DataTable Get_a_Point(int PointID)
        {
            Cls_GeogMapPointInfo Point = NewPoint("GetPoint");
            Point.PointID = PointID;
            return PointInfo(Point);
        }

        /// <summary>The points whose GeogStr holds Key, regardless of case.</summary>
        public DataTable SearchPoint(string Key)
        {
            Cls_GeogMapPointInfo Point = NewPoint("SearchPoint");
            Point.GeogStr = Key;
            return PointInfo(Point);
        }

        Cls_GeogMapPointInfo NewPoint(string Operation)
        {
            Cls_GeogMapPointInfo Point = new Cls_GeogMapPointInfo();
            Point.Operation = Operation;
            Point.OperationUid = UserUID;
            Point.Password = UserPsw;
            return Point;
        }

        DataTable PointInfo(Cls_GeogMapPointInfo Point)
        {
            SqlConnection SqlDB_Conn = this.GetSqlDBconn();
            DataTable dt = Point.GeogMapPointInfo(ref SqlDB_Conn);
            SqlDB_Conn.Close();
            return dt;
        }
    }
}
