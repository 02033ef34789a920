<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.EstacionUbicacion_ABC" %>
<html>
<head><title>Ubicación de estación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" /><br />
    Estación: <asp:TextBox id="txtIDEstacion" runat="server" />
    <input type="button" value="Estación" id="cmdEstacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Estacion&IDBodega=' + document.getElementById('txtIDBodega').value)" />
    <asp:TextBox id="txtNombreEstacion" runat="server" ReadOnly="True" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.getElementById('txtIDBodega').value)" /><br />
    Nave: <asp:TextBox id="txtIDNave" runat="server" />
    Área: <asp:TextBox id="txtIDArea" runat="server" />
    Sector: <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo: <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado: <asp:TextBox id="txtIDLado" runat="server" /><br />
    Posición X: <asp:TextBox id="txtPosX" runat="server" />
    Posición Y: <asp:TextBox id="txtPosY" runat="server" />
    Capacidad: <asp:TextBox id="txtCapacidad" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/EstacionUbicacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/EstacionUbicacion.aspx'" />
</form>
</body>
</html>
