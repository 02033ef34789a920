<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.BodegaCompaniaCajon_ABC" %>
<html>
<head><title>Cajón por bodega y compañía</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Área de cajón <asp:TextBox id="txtIDAreaCajon" runat="server" />
    Pasillo de cajón <asp:TextBox id="txtIDPasilloCajon" runat="server" />
    Lado de cajón <asp:TextBox id="txtIDLadoCajon" runat="server" />
    Cajón <asp:TextBox id="txtIDCajon" runat="server" />
    <input type="button" value="..." id="cmdCajon" runat="server" onclick="window.open('comm_Cajon.aspx?IDBodega=' + document.getElementById('txtIDBodega').value, 'Cajon')" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='BodegaCompaniaCajon.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='BodegaCompaniaCajon.aspx'" />
</form>
</body>
</html>
