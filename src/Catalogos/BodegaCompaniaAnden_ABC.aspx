<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.BodegaCompaniaAnden_ABC" %>
<html>
<head><title>Andén por bodega compañía</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.getElementById('txtIDBodega').value)" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label4" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/BodegaCompaniaAnden.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/BodegaCompaniaAnden.aspx'" />
</form>
</body>
</html>
