<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RotacionSector_ABC" %>
<html>
<head><title>Rotación por sector</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Rotación ABC <asp:TextBox id="txtIDRotacionABC" runat="server" />
    <input type="button" value="Rotación ABC" id="cmdRotacionABC" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=RotacionABC', 'RotacionABC')" />
    <asp:TextBox id="txtNombreRotacionABC" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <asp:TextBox id="TxtNombreBodega" runat="server" ReadOnly="True" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <input type="button" value="Nave" id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.getElementById('txtIDBodega').value, 'Nave')" />
    <asp:TextBox id="txtNombreNave" runat="server" ReadOnly="True" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    <input type="button" value="Área" id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area&IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value, 'Area')" />
    <asp:TextBox id="txtNombreArea" runat="server" ReadOnly="True" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    <input type="button" value="Sector" id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector&IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value + '&IDArea=' + document.getElementById('txtIDArea').value, 'Sector')" />
    <asp:TextBox id="txtNombreSector" runat="server" ReadOnly="True" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/RotacionSector.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/RotacionSector.aspx'" />
</form>
</body>
</html>
