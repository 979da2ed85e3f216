/*
 * An empty public class with only a default constructor; it holds no state and no behaviour.
 */
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

namespace GARRAVEXLibrary
{
	public class Test
	{		
		public Test()
		{
			
		}
	}
}
