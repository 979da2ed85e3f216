using System.Data;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_G;

namespace GARRAVEX.Map
{
    /// <summary>
    /// 地图: written from its caller, 229's File/ReadFile.aspx (MapId): one map's row (MapName, Suffix, Content) through
    /// ZaltaTro's Cls_GeogMapInfo.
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
    }
}
