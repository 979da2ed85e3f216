/*
 * Changes one column across catalog entries, with rules that depend on the column. The array
 * overload calls the single-ID Update for each element in order. For BGQX and MjID the texts are
 * names turned into IDs through lookup tables, and Type is not consulted. For any other column the
 * texts are compared and written as they are.
 */
using System;
using System.Collections.Generic;

namespace GARRAVEX.Catalog
{
	public class BatchUpdate:CatalogBase
	{
		public BatchUpdate()
		{
		}
		
		#region 批量更新公文
		/// <summary>
		/// Over replaces the whole field value with NewText. Remove replaces every occurrence of
		/// OldText inside the value with NewText.
		/// </summary>
		public enum BatchUpdate_Type
		{
			Over = 1,
			Remove = 2
		}
		/// <summary>
		/// 批量更新公文(按公文数组)
		/// </summary>
		public void Update(Int64[] CIDs, string ColumnsName, String OldText, String NewText, BatchUpdate_Type Type)
		{
		    for (int i = 0; i < CIDs.Length; i++)
		    {
		         this.Update(CIDs[i], ColumnsName, OldText, NewText, Type);               
		    }
		}
		/// <summary>
		/// 批量更新公文(按公文ID)
		/// </summary>
		public void Update(Int64 CID,string ColumnsName,String OldText,String NewText,BatchUpdate_Type Type)
		{
			// An ID of 0 is skipped.
			if (CID == 0)
				return ;
			if (ColumnsName == "BGQX")
		    {
		        GARRAVEX.MisTable.BGQX bgqx = new GARRAVEX.MisTable.BGQX();
				// An empty OldText sets the column without a check. Otherwise the column changes
				// only when its stored value, compared as text, equals the ID looked up for
				// OldText. The MjID branch below follows the same rule.
				if(OldText=="")
		        {
		         this.ReFieldValue(CID, ColumnsName, bgqx.Get_BGQXID(NewText).ToString());   
		           return ;
		        }
		        else
		        {
		            int idBGQ = bgqx.Get_BGQXID(OldText);   
                    if (idBGQ.ToString() == this.Get_Catalog_Columns_Value(CID, ColumnsName).ToString())
		            {
		            	this.ReFieldValue(CID,ColumnsName,bgqx.Get_BGQXID(NewText).ToString());
		            	return;	            	
		            }
		        }
		    }
		    else if (ColumnsName == "MjID")
		    {
		        GARRAVEX.MisTable.Mj mj = new GARRAVEX.MisTable.Mj();
				if(OldText=="")
		        {
		         this.ReFieldValue(CID, ColumnsName, mj.Get_MJID(NewText).ToString());   
		           return ;
		        }
		        else
		        {
		            short idMJ = mj.Get_MJID(OldText);
		            if (idMJ.ToString() == this.Get_Catalog_Columns_Value(CID, ColumnsName).ToString())
		            {
		            	this.ReFieldValue(CID, ColumnsName, mj.Get_MJID(NewText).ToString());
		            	return;	            	
		            }
		        }
		    }
		    else
		    {		       
		        // With OldText empty the column is overwritten. Otherwise OldText must occur in
		        // the current value: for "ABC" with OldText "B" and NewText "X", Over writes "X"
		        // and Remove writes "AXC".
		        if(OldText=="")
		        {
		         this.ReFieldValue(CID, ColumnsName, NewText);   
		           return ;
		        }
		        else if (Type == BatchUpdate_Type.Over)
				{
					if (this.Get_Catalog_Columns_Value(CID, ColumnsName).ToString().IndexOf(OldText) != -1)
						this.ReFieldValue(CID, ColumnsName, NewText);
				}
				else if (Type == BatchUpdate_Type.Remove)
				{
					if (this.Get_Catalog_Columns_Value(CID, ColumnsName).ToString().IndexOf(OldText) != -1)
						this.ReFieldValue(CID, ColumnsName, this.Get_Catalog_Columns_Value(CID, ColumnsName).ToString().Replace(OldText, NewText));
				}
		    }
			
		}
		#endregion
	}
}
