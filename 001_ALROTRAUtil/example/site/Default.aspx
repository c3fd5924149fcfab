<%@ Page Language="C#" %>
<%@ Register TagPrefix="alr" Namespace="ALROTRA.Util" Assembly="ALROTRA.Util" %>
<script runat="server">
	void Page_Load(object sender, EventArgs e)
	{
		NotesLabel.Text = "First line\nSecond <line>";
		WebControlUtil.SelectItemByValue(ColourLabel, "green");
	}
</script>
<html>
<body>
<form runat="server">
<p>Notes (read-only): <alr:TextBoxLabel id="NotesLabel" runat="server" IsReadOnly="true" /></p>
<p>Notes (editable): <alr:TextBoxLabel id="NotesBox" runat="server" Text="Edit me" /></p>
<p>Colour (read-only): <alr:DropDownLabel id="ColourLabel" runat="server" IsReadOnly="true">
	<asp:ListItem Value="red">Red</asp:ListItem>
	<asp:ListItem Value="green">Green & blue</asp:ListItem>
</alr:DropDownLabel></p>
<p>Colour (editable): <alr:DropDownLabel id="ColourList" runat="server">
	<asp:ListItem Value="red">Red</asp:ListItem>
	<asp:ListItem Value="green">Green</asp:ListItem>
</alr:DropDownLabel></p>
<alr:WebTemplate id="Footer" runat="server" FileName="Footer.htm"><Template><p>No footer file</p></Template></alr:WebTemplate>
<alr:WebTemplate id="Header" runat="server" FileName="Missing.htm"><Template><p>Declared template, since Missing.htm is not there</p></Template></alr:WebTemplate>
</form>
</body>
</html>
