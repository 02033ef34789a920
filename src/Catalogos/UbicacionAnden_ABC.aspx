<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UbicacionAnden_ABC" %>
<html>
<head><title>Ubicación de andén</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.getElementById('txtIDBodega').value)" />
    Nave <asp:TextBox id="txtIDNave" runat="server" ReadOnly="True" />
    Área <asp:TextBox id="txtIDArea" runat="server" ReadOnly="True" />
    Sector <asp:TextBox id="txtIDSector" runat="server" ReadOnly="True" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" ReadOnly="True" />
    Lado <asp:TextBox id="txtIDLado" runat="server" ReadOnly="True" />
    PosX <asp:TextBox id="txtPosX" runat="server" ReadOnly="True" />
    PosY <asp:TextBox id="txtPosY" runat="server" ReadOnly="True" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.getElementById('txtIDBodega').value)" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/UbicacionAnden.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/UbicacionAnden.aspx'" />
</form>
</body>
</html>
