<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CadenaDireccionFiscal_ABC" %>
<html>
<head><title>Cadena y dirección fiscal</title></head>
<body>
<form id="Form1" runat="server">
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    Nombre destino <asp:TextBox id="txtNombreDestino" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/CadenaDireccionFiscal.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/CadenaDireccionFiscal.aspx'" />
    Cadena <asp:TextBox id="txtIDCadena" runat="server" />
    Nombre cadena <asp:TextBox id="txtNombreCadena" runat="server" />
    <input type="button" value="Cadena" id="cmdCadena" runat="server" />
    <input type="button" value="Dirección fiscal" id="cmdDireccionFiscal" runat="server" />
    Dirección fiscal <asp:TextBox id="txtIDDireccionFiscal" runat="server" />
    Nombre dirección fiscal <asp:TextBox id="txtNombreDireccionFiscal" runat="server" />
</form>
</body>
</html>
