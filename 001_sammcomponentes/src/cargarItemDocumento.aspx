<%@ Page AutoEventWireup="false" %>
<%@ Register Src="controlDocuInsumo.ascx" TagName="controlDocuInsumo" TagPrefix="samm" %>
<html>
<head><meta charset="utf-8" /></head>
<body>
    <form id="frm" runat="server">
        <samm:controlDocuInsumo ID="ctl" runat="server" />
    </form>
</body>
</html>
