<%@ Control AutoEventWireup="false" CodeBehind="menu.ascx.vb" Inherits="UserControl_Menu" %>
<div>
    <span id="DllVersionText" runat="server"></span>
    <span id="staffAccess" runat="server"></span>
    <span id="ShopName" runat="server"></span>
    <asp:HyperLink ID="hlLogOut" runat="server" />
</div>
<div id="navMenu" runat="server"></div>
