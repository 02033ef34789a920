<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CostoRuta_ABC" %>
<html>
<head><title>Costo de ruta</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Costo de ruta <asp:TextBox id="txtIDCostoRuta" runat="server" />
    Ruta <asp:TextBox id="txtIDRuta" runat="server" />
    <input type="button" value="Ruta" id="cmdRuta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Ruta')" />
    <asp:TextBox id="txtNombreRuta" runat="server" ReadOnly="True" />
    Costo <asp:TextBox id="txtCosto" runat="server" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    Peso inicial <asp:TextBox id="txtPesoInicial" runat="server" />
    Peso final <asp:TextBox id="txtPesoFinal" runat="server" />
    Volumen inicial <asp:TextBox id="txtVolumenInicial" runat="server" />
    Volumen final <asp:TextBox id="txtVolumenFinal" runat="server" />
    <asp:CheckBox id="chkRuta" runat="server" AutoPostBack="True" Enabled="False" Text="Ruta" />
    <asp:TextBox id="txtURL" runat="server" style="display:none" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/CostoRuta.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/CostoRuta.aspx'" />
</form>
</body>
</html>
