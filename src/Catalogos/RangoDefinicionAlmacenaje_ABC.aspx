<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RangoDefinicionAlmacenaje_ABC" %>
<html>
<head><title>Rango de definición de almacenaje</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" /><br />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" /><br />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" /><br />
    Definición de almacenaje <asp:TextBox id="txtIDDefinicionAlmacenaje" runat="server" />
    <input type="button" value="Definición de almacenaje" id="cmdDefinicionAlmacenaje" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DefinicionAlmacenaje')" />
    <asp:TextBox id="txtNombreDefinicionAlmacenaje" runat="server" ReadOnly="True" /><br />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx')" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" /><br />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <input type="button" value="Nave" id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.getElementById('txtIDBodega').value)" />
    <asp:TextBox id="txtNombreNave" runat="server" ReadOnly="True" /><br />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    <input type="button" value="Área" id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area&IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value)" />
    <asp:TextBox id="txtNombreArea" runat="server" ReadOnly="True" /><br />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    <input type="button" value="Sector" id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector&IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value + '&IDArea=' + document.getElementById('txtIDArea').value)" />
    <asp:TextBox id="txtNombreSector" runat="server" ReadOnly="True" /><br />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    <input type="button" value="Pasillo" id="cmdPasillo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value + '&IDArea=' + document.getElementById('txtIDArea').value + '&IDSector=' + document.getElementById('txtIDSector').value)" />
    <asp:TextBox id="txtNombrePasillo" runat="server" ReadOnly="True" /><br />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    <input type="button" value="Lado" id="cmdLado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.getElementById('txtIDBodega').value + '&IDNave=' + document.getElementById('txtIDNave').value + '&IDArea=' + document.getElementById('txtIDArea').value + '&IDSector=' + document.getElementById('txtIDSector').value + '&IDPasillo=' + document.getElementById('txtIDPasillo').value)" /><br />
    Posición X inicial <asp:TextBox id="txtPosXi" runat="server" />
    Posición X final <asp:TextBox id="txtPosXf" runat="server" /><br />
    Posición Y inicial <asp:TextBox id="txtPosYi" runat="server" />
    Posición Y final <asp:TextBox id="txtPosYf" runat="server" /><br />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/RangoDefinicionAlmacenaje.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/RangoDefinicionAlmacenaje.aspx'" />
</form>
</body>
</html>
