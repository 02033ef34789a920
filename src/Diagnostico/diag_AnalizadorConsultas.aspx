<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.diag_AnalizadorConsultas" %>
<html>
<head><title>Analizador de consultas</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Tipo de análisis <asp:RadioButtonList id="rblTipoAnalisis" runat="server">
        <asp:ListItem Value="1" Selected="True">Consulta</asp:ListItem>
        <asp:ListItem Value="2">Procesa</asp:ListItem>
    </asp:RadioButtonList>
    <asp:TextBox id="txtTipoAnalisis" runat="server" Visible="False" />
    Sentencia SQL <asp:TextBox id="txtSentenciaSQL" runat="server" TextMode="MultiLine" />
    <input type="button" value="Ejecuta" id="cmdEjecuta" runat="server" onclick="window.showModalDialog('/LORSANIX/Diagnostico/diag_AnalizadorConsultasPass.aspx', '', 'dialogWidth:300px;dialogHeight:150px'); document.Form1.submit();" />
    <input type="submit" value="Limpia" id="cmdLimpia" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:Label id="lblResultadoConsulta" runat="server" Text="Resultado de la consulta" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
