<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Lado_ABC" %>
<html>
<head><title>Lado de pasillo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    Nombre de bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.getElementById('txtIDBodega').value + '', 'Nave')" />
    Nombre de nave <asp:TextBox id="txtNombreNave" runat="server" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    <input type="button" value="..." id="cmdArea" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Area&IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value + '', 'Area')" />
    Nombre de área <asp:TextBox id="txtNombreArea" runat="server" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    <input type="button" value="..." id="cmdSector" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Sector&IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value + '&IDArea=' + document.getElementById('txtIDArea').value + '', 'Sector')" />
    Nombre de sector <asp:TextBox id="txtNombreSector" runat="server" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    <input type="button" value="..." id="cmdPasillo" runat="server" onclick="window.open('comm_UbicacionDatos.aspx?IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value + '&IDArea=' + document.getElementById('txtIDArea').value + '&IDSector=' + document.getElementById('txtIDSector').value, 'Pasillo')" />
    Nombre de pasillo <asp:TextBox id="txtNombrePasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='Lado.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='Lado.aspx'" />
</form>
</body>
</html>
