<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_Calendario" %>
<html>
<head><title>Calendario</title>
<script type="text/javascript">
// The day clicked goes back as day/month/year into the opener's field named by ?Campo=.
function Dia(celda) {
    var d = celda.innerText.replace(/\s/g, '');
    if (d == '') return false;
    var c = new URLSearchParams(location.search).get('Campo');
    var f = window.opener.document.Form1;
    if (f[c]) f[c].value = d + '/' + (document.Form1.ddlMeses.selectedIndex + 1) + '/' + document.Form1.ddlAno.value;
    window.close();
    return false;
}
</script>
</head>
<body>
<form id="Form1" runat="server">
    Año <asp:DropDownList id="ddlAno" runat="server" AutoPostBack="True" />
    Mes <asp:DropDownList id="ddlMeses" runat="server" AutoPostBack="True" />
    <table border="1">
        <tr><th>Domingo</th><th>Lunes</th><th>Martes</th><th>Miércoles</th><th>Jueves</th><th>Viernes</th><th>Sábado</th></tr>
        <tr><td onclick="return Dia(this)"><asp:Label id="Label1" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label2" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label3" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label4" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label5" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label6" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label7" runat="server" /></td></tr>
        <tr><td onclick="return Dia(this)"><asp:Label id="Label8" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label9" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label10" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label11" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label12" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label13" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label14" runat="server" /></td></tr>
        <tr><td onclick="return Dia(this)"><asp:Label id="Label15" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label16" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label17" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label18" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label19" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label20" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label21" runat="server" /></td></tr>
        <tr><td onclick="return Dia(this)"><asp:Label id="Label22" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label23" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label24" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label25" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label26" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label27" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label28" runat="server" /></td></tr>
        <tr><td onclick="return Dia(this)"><asp:Label id="Label29" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label30" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label31" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label32" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label33" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label34" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label35" runat="server" /></td></tr>
        <tr><td onclick="return Dia(this)"><asp:Label id="Label36" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label37" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label38" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label39" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label40" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label41" runat="server" /></td><td onclick="return Dia(this)"><asp:Label id="Label42" runat="server" /></td></tr>
    </table>
</form>
</body>
</html>
