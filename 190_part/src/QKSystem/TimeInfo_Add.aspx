<%@ Page Language="C#" AutoEventWireup="false" Inherits="QKSystem_TimeInfo_Add" %>


<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
     <meta http-equiv="pragma" content="no-cache">
    <META http-equiv="Cache-Control" content="no-cache">
    <META http-equiv="expires" content="0">
   
    <title>无标题页</title>
    <script type="text/javascript">
       
       
    </script>
</head>
<body>
    <form id="form1" runat="server">
    <div>
        <div style="width:100%; height: 214px">
            <fieldset>
                <legend>成员考勤添加/修改</legend>
                <table style="width: 100%">
                    <tr align="center" style="color: #000000; background-color: #f0f5d2">
                        <td class="border0">
                            成员名称：</td>
                        <td class="border0">
                            <asp:Label ID="UserMeg" runat="server" Text="Label"></asp:Label></td>
                    </tr>
                    <tr align="center" style="color: #000000; background-color: #f0f5d2">
                        <td class="border0">
                            事须名称：</td>
                        <td class="border0">
                            <INPUT id="WName" type="text" value="1" runat="server" />
                        </td>
                    </tr>
                    <tr Align="center" style="background-color: #f0f5d2; color: #000000">
                        <td class="border0">
                            事须类别：</td>
                        <td class="border0">
                            &nbsp; &nbsp; &nbsp;  
                            <select id="Select1" runat="server">
                            </select>
                        </td>
                     </tr>
                     <tr Align="center" style="background-color: #f0f5d2; color: #000000">
                       <td class="border0">是否登记：</td>
                        <td class="border0">
                            &nbsp;<select id="Select2" runat="server">
                                <option value="1" selected="selected">是</option>
                                <option value="0">否</option>
                            </select>&nbsp;
                            <asp:TextBox ID="StartY" runat="server"  Width="29px"></asp:TextBox>该记事计分
                        </td>
                    </tr>
                    <tr align="center" style="color: #000000; background-color: #f0f5d2">
                        <td class="border0">
                            开始时间：</td>
                        <td class="border0">
                            <INPUT id="StartDate" style="width: 149px; height: 20px" type="text" runat="server" />
                        </td>
                    </tr>
                    <tr  Align="center"  style="background-color: #f0f5d2; color: #000000">
                           <td class="border0">
                            结束时间：</td>
                        <td class="border0">
                            &nbsp;
                             <INPUT id="EndDate" style="width: 149px; height: 20px" type="text" runat="server">&nbsp;<INPUT 
                                id="Button3" type="button" value="按时间段设置" runat="server"  /></td>
                    </tr>
                </table>
            </fieldset>
        </div>
        <asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="False"  CellPadding="4"
            ForeColor="Black"  
            BackColor="White" BorderColor="#CCCCCC" BorderStyle="None" BorderWidth="1px" CssClass="border">
            <FooterStyle CssClass="border" BackColor="#CCCC99" ForeColor="Black" />
            <SelectedItemStyle CssClass="border" BackColor="#CC3333" ForeColor="White" />
            <PagerStyle CssClass="border" BackColor="White" ForeColor="Black" HorizontalAlign="Left" />
            <AlternatingItemStyle CssClass="border" BackColor="#ECEDFC" ForeColor="Black" />
            <ItemStyle CssClass="border" BackColor="#F7F7DE" ForeColor="Black" />
            <Columns>
                <asp:BoundColumn DataField="WorkDate" HeaderText="日期"></asp:BoundColumn>
                <asp:TemplateColumn HeaderText="状态">
                    <ItemTemplate>
                        &nbsp; &nbsp;<input id= "XC11" type="checkbox" runat="server" />
                        <INPUT id="XT11a" type="text" runat="server" />
                        -
                        <INPUT id="XT11b" type="text" runat="server" />&nbsp;<br />
                        <INPUT id= "XC12" type="checkbox" runat="server" />
                        <INPUT id="XT12a" type="text" runat="server" />
                        -
                        <INPUT id="XT12b" type="text" runat="server" />&nbsp;<br />
                        <INPUT id= "XC13" type="checkbox" runat="server" />
                        <INPUT id="XT13a" type="text" runat="server" />
                        -
                        <INPUT id="XT13b" type="text" runat="server" />&nbsp;<br />
                        <INPUT id= "XC14" type="checkbox" runat="server" />
                        <INPUT id="XT14a" type="text" runat="server" />
                        -
                       
                        <INPUT id="XT14b" type="text" runat="server"  />
                    </ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="应上时数">
                    <ItemTemplate>
                        <input runat="server" type="text" id="planHour" />
                    </ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="加班时数">
                    <ItemTemplate>
                        <input id="OHour" runat="server" type="text" >
                    </ItemTemplate>
                </asp:TemplateColumn>
                <asp:TemplateColumn HeaderText="签到时数">
                    <ItemTemplate>
                        <input id="VHour" runat="server" type="text" >
                    </ItemTemplate>
                </asp:TemplateColumn>
               
               
            </Columns>
            <HeaderStyle CssClass="border" BackColor="#333333" Font-Bold="True" ForeColor="White" />
        </asp:DataGrid>
        <br />
        &nbsp;
        &nbsp;<INPUT id="Button1" type="button" value=" 确 定 " runat="server"    />
        
        &nbsp; &nbsp; &nbsp; &nbsp;<INPUT id="Button2" type="button" value=" 取 消 " runat="server" /><br />
        &nbsp;<br />
        &nbsp;&nbsp;
        &nbsp;</div>
    </form>
</body>
</html>
