<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_Texto" %>
<html>
<head><title>Captura de texto</title>
<script type="text/javascript">
// The text goes back into the opener's field whose name the page shows in lblCampo.
function Acepta() {
    var f = window.opener.document.Form1;
    var c = document.getElementById('lblCampo').innerHTML;
    if (f[c]) f[c].value = document.Form1.txtCampo.value;
    window.close();
    return false;
}
</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3><asp:Label id="lblTitulo" runat="server" /></h3>
    <asp:Label id="lblCampo" runat="server" style="display:none" />
    <asp:Label id="lblTituloCampo" runat="server" />
    <asp:TextBox id="txtCampo" runat="server" TextMode="MultiLine" Rows="8" Columns="60" />
    <input type="button" value="Aceptar" id="cmdAceptar" runat="server" onclick="return Acepta()" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="window.close()" />
</form>
</body>
</html>
