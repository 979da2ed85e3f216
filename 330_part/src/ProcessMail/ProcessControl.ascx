<%@ Control Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessControl" %>
<script type="text/javascript">
    // The step's process: the states' grid (Menus) opens from the link; a state picked is shown and kept in the hidden field (its description its title).
    var <%= ClientID %> = {
        SetValue: function (name, des) {
            var h = document.getElementById("<%= Input_hidden.ClientID %>");
            h.value = name; h.title = des;
            document.getElementById("<%= Input_Text.ClientID %>").textContent = name;
            document.getElementById("<%= Input_Box.ClientID %>").style.display = "none";
        },
        fDisplayMenus: function () {
            var b = document.getElementById("<%= Input_Box.ClientID %>");
            b.style.display = b.style.display == "none" ? "" : "none";
        }
    };
</script>
<a id="Input_Link" runat="server"><span id="Input_Text" runat="server"></span> ▼</a>
<input type="hidden" id="Input_hidden" runat="server" />
<div id="Input_Box" runat="server" style="display:none;position:absolute;background:#fff;border:1px solid #999;">
    <div id="Menus" runat="server"></div>
</div>
