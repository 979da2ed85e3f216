/*
 * Writes the rows of category CID into FileTemp in a chosen sort order, numbering each by its
 * position. A sort expression is built from up to two fields, and the category's rows are ordered
 * with a DataView. One new FileTemp row is added per sorted row, and the inserts are saved through
 * a command builder. The category's "Mult_Tier_Sequence" field value is then reset with an empty
 * string.
 */
using System;
using System.Data;
using System.Web;
using System.Data.SqlClient;

namespace GARRAVEX.Catalog
{
    public class AutoTier : CatalogBase
    {
        public void AutoTier_Sequence(Int64 CID, string FieldName1, bool Sequence1, string FieldName2, bool Sequence2)
        {
            string strSequence;
            DataView dv;
            DataSet ds = new DataSet();
            SqlCommandBuilder cb;

            // "Name", true, "Size", false gives "Name,Size desc". Two empty names give "", and the
            // DataView then keeps the table's row order.
            strSequence = "";
            if (FieldName1 != "")
            {
                strSequence = FieldName1;
                if (!Sequence1)
                    strSequence = strSequence + " desc";
            }
            if (FieldName2 != "")
            {
                strSequence = strSequence + (strSequence != "" ? "," : "") + FieldName2;
                if (!Sequence2)
                    strSequence = strSequence + " desc";
            }

            DataTable dt = this.OpenCategory(CID, 0, "");

            SqlConnection myConnection = GetSqlDBconn();
            SqlDataAdapter myCommand = new SqlDataAdapter("Select * From FileTemp", myConnection);
            // The connection is closed before use, but the adapter still holds it. Fill and Update
            // open a closed connection themselves and close it again afterwards.
            myConnection.Close();
            myConnection = null;

            dv = new DataView(dt, "", strSequence, DataViewRowState.CurrentRows);

            cb = new SqlCommandBuilder(myCommand);
            // Fill loads FileTemp's columns so NewRow has a schema. The loaded rows are left
            // unchanged, so Update only inserts the new ones.
            myCommand.Fill(ds);

            for (int i = 0; i < dv.Count; i++)
            {
                DataRow dr;

                dr = ds.Tables[0].NewRow();
                dr["ID"] = dv[i]["ID"];
                dr["UID"] = this.UserUID;
                // Size holds the row's 1-based position in the sorted view, and every added row
                // gets the same Batch value.
                dr["Size"] = i + 1;
                dr["Batch"] = -888;
                ds.Tables[0].Rows.Add(dr);

            }
            myCommand.Update(ds);

            this.ReFieldValue(CID, "Mult_Tier_Sequence", "");
        }
    }
}
