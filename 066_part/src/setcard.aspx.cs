/*
 * Shows every row of SL_user in a DataGrid and lets the user edit or delete rows, keyed by the Uid
 * text in the grid's first cell. The grid is bound only on first load, and each command handler
 * sets EditItemIndex and then calls bing to rebind. Update and delete first look up the Uid and
 * write only when a row comes back. OLE DB parameters are positional, so they are added in
 * placeholder order.
 */
using System;
using System.Data;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Data.OleDb;

public class CheckCard_SetCard:System.Web.UI.Page
{
 protected Label Cat_Name;
 protected DataGrid DataGrid1;
 protected HtmlForm Form1;

 protected void Page_Load(object sender, System.EventArgs e)
 {
  if(!IsPostBack)
  {
   // Rebinding on postback would replace the rows whose posted values the command handlers read.
   bing();
  }
 }
 public void bing()
 {
 DbFunction db=new DbFunction();
 string SQL="SELECT * FROM SL_user";
 OleDbConnection conn=db.GetDbConn();

 DataTable myTb=new DataTable();
 OleDbDataAdapter myAdapter=new OleDbDataAdapter(SQL,conn);
 myAdapter.Fill(myTb);
 conn.Close();
 DataGrid1.DataSource=myTb;
 DataGrid1.DataBind();
 }
 

 public void DataGrid1_EditCommand(Object source,DataGridCommandEventArgs e)
 {
 
  // Edit mode shows only after rebinding, which renders this row with editors.
  DataGrid1.EditItemIndex=e.Item.ItemIndex;
  bing();

 }
 public void DataGrid1_CancelCommand(Object source,DataGridCommandEventArgs e)
 {
  // -1 means no row is in edit mode.
  DataGrid1.EditItemIndex=-1;
  bing();
 }
 public void DataGrid1_UpdateCommand(Object source,DataGridCommandEventArgs e)
 {
  //人名
  string name=DataGrid1.Items[e.Item.ItemIndex].Cells[0].Text;
  //卡号
  TextBox tc2=(TextBox)(DataGrid1.Items[e.Item.ItemIndex].Cells[2].Controls[0]);
  string did = tc2.Text;
  // Text from cell 6 is written to the Did column below.
  TextBox tc6=(TextBox)(DataGrid1.Items[e.Item.ItemIndex].Cells[6].Controls[0]);
  string password = tc6.Text;

  // Takes the second control in cell 3, so a changed cell layout makes this index or cast throw.
  CheckBox cb = (CheckBox)(DataGrid1.Items[e.Item.ItemIndex].Cells[3].Controls[1]);
  bool isadmin = cb.Checked;  

  string sqlstr;
  DbFunction db=new DbFunction();
  string SQL="SELECT * FROM SL_User WHERE Uid=?";
  OleDbConnection conn=db.GetDbConn();

  DataTable myTb=new DataTable();
  OleDbDataAdapter myAdapter=new OleDbDataAdapter(SQL,conn);
  myAdapter.SelectCommand.Parameters.AddWithValue("?",name);
  myAdapter.Fill(myTb);

  // With no matching Uid nothing is written, yet the grid still leaves edit mode below.
  if(myTb.Rows.Count!=0)
  {
   // Each of the three updates binds the new value first and Uid second, matching the placeholder
   // order.
   sqlstr="update SL_User set mac=? WHERE Uid=?";
   OleDbCommand myComand=new OleDbCommand(sqlstr,conn);
   myComand.Parameters.AddWithValue("?",did);
   myComand.Parameters.AddWithValue("?",name);
   myComand.ExecuteNonQuery();

   sqlstr="update SL_User set IsAdmin=? WHERE Uid=?";
   myComand=new OleDbCommand(sqlstr,conn);
   myComand.Parameters.AddWithValue("?",isadmin);
   myComand.Parameters.AddWithValue("?",name);
   myComand.ExecuteNonQuery();

   sqlstr="update SL_User set Did=? WHERE Uid=?";
   myComand=new OleDbCommand(sqlstr,conn);
   myComand.Parameters.AddWithValue("?",password);
   myComand.Parameters.AddWithValue("?",name);
   myComand.ExecuteNonQuery();
  }
  conn.Close();

  DataGrid1.EditItemIndex=-1;
  bing();
 }
 public void DataGrid1_DeleteCommand(Object source,DataGridCommandEventArgs e)
 {
  string name=DataGrid1.Items[e.Item.ItemIndex].Cells[0].Text;
  string sqlstr;
  DbFunction db=new DbFunction();
  string SQL="SELECT * FROM SL_User WHERE Uid=?";
  OleDbConnection conn=db.GetDbConn();

  DataTable myTb=new DataTable();
  OleDbDataAdapter myAdapter=new OleDbDataAdapter(SQL,conn);
  myAdapter.SelectCommand.Parameters.AddWithValue("?",name);
  myAdapter.Fill(myTb);

  // The row is deleted only when the lookup finds the Uid.
  if(myTb.Rows.Count!=0)
  {
   sqlstr="delete from SL_User WHERE Uid=?";
   OleDbCommand myComand=new OleDbCommand(sqlstr,conn);
   myComand.Parameters.AddWithValue("?",name);
   myComand.ExecuteNonQuery();
  }
  conn.Close();

  DataGrid1.EditItemIndex=-1;
  bing();
 }
 
}
