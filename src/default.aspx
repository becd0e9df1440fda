<%@ Page AutoEventWireup="false" CodeBehind="default.aspx.vb" Inherits="_Default" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="~/menu.ascx" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>Inventory</title></head>
<body>
    <uc:Menu ID="Menu" runat="server" />
</body>
</html>
