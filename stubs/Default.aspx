<%@ Page %>
<%@ Register TagPrefix="dnn" TagName="WhatsNew" Src="~/src/WhatsNew.ascx" %>
<%-- Stand-in for the host site's page that holds the module. --%>
<html><head runat="server"></head><body><form runat="server"><dnn:WhatsNew runat="server" /></form></body></html>
