<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.IDTipoTransporteAnden_ABC" %>
<html>
<head><title>Tipo de transporte por andén</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Tipo de transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" />
    <input type="button" value="Tipo de transporte" id="cmdTipoTransporte" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoTransporte')" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.getElementById('txtIDBodega').value)" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoTransporteAnden.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoTransporteAnden.aspx'" />
</form>
</body>
</html>
