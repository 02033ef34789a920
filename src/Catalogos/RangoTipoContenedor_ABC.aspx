<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RangoTipoContenedor_ABC" %>
<html>
<head><title>Rango de ubicación por tipo de contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <input type="button" value="Tipo de contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" ReadOnly="True" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <input type="button" value="Nave" id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave' + '&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreNave" runat="server" ReadOnly="True" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    <input type="button" value="Área" id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area' + '&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreArea" runat="server" ReadOnly="True" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    <input type="button" value="Sector" id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector' + '&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreSector" runat="server" ReadOnly="True" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    <input type="button" value="Pasillo" id="cmdPasillo" runat="server" />
    <asp:TextBox id="txtNombrePasillo" runat="server" ReadOnly="True" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    <input type="button" value="Lado" id="cmdLado" runat="server" />
    PosX inicial <asp:TextBox id="txtPosXi" runat="server" />
    PosX final <asp:TextBox id="txtPosXf" runat="server" />
    PosY inicial <asp:TextBox id="txtPosYi" runat="server" />
    PosY final <asp:TextBox id="txtPosYf" runat="server" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/RangoTipoContenedor.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/RangoTipoContenedor.aspx'" />
</form>
</body>
</html>
