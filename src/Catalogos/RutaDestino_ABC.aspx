<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RutaDestino_ABC" %>
<html>
<head><title>Destino por ruta</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Ruta <asp:TextBox id="txtIDRuta" runat="server" />
    <input type="button" value="Ruta" id="cmdRuta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Ruta')" />
    <asp:TextBox id="txtNombreRuta" runat="server" ReadOnly="True" />
    <asp:TextBox id="Textbox1" runat="server" style="display:none" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    <input type="button" value="Destino" id="Button1" runat="server" style="display:none" />
    <asp:TextBox id="Textbox3" runat="server" style="display:none" />
    <asp:TextBox id="Textbox4" runat="server" style="display:none" />
    Secuencia <asp:TextBox id="txtSecuencia" runat="server" />
    Kilómetros <asp:TextBox id="txtKilometros" runat="server" />
    Valor comparativo <asp:TextBox id="txtValorComparativo" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/RutaDestino.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/RutaDestino.aspx'" />
</form>
</body>
</html>
