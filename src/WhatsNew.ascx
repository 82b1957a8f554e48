<%@ Control AutoEventWireup="false" Inherits="Welnovel.DNN.Modules.DMX.WhatsNew.WhatsNew" %>
<asp:DataGrid ID="dgFiles" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="2" OnPageIndexChanged="FileGridPageCommand">
	<Columns>
		<asp:TemplateColumn><ItemTemplate><%# IconHtml(Eval("Icon").ToString()) %></ItemTemplate></asp:TemplateColumn>
		<asp:TemplateColumn><ItemTemplate><a href="?Command=Core_Download&amp;EntryId=<%# Eval("EntryId") %>"><%# Eval("Title") %></a></ItemTemplate></asp:TemplateColumn>
	</Columns>
</asp:DataGrid>
