<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.alm_Ubicacion" %>
<html>
<head><title>Consulta de ubicaciones</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <asp:TextBox id="txtNombreNave" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave' + '&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Area <asp:TextBox id="txtIDArea" runat="server" />
    <asp:TextBox id="txtNombreArea" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area' + '&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    <asp:TextBox id="txtNombreSector" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector' + '&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    <asp:TextBox id="txtNombrePasillo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdPasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    <input type="button" value="..." id="cmdLado" runat="server" />
    Ubicacion <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=700,height=500,scrollbars=yes')" />
    Bloqueo <asp:TextBox id="txtIDBloqueo" runat="server" />
    <asp:TextBox id="txtNombreBloqueo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBloqueo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bloqueo', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Estado <asp:TextBox id="txtIDEstadoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreEstadoUbicacion" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdEstadoUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Uso <asp:TextBox id="txtIDUsoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreUsoUbicacion" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdUsoUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UsoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Tipo <asp:TextBox id="txtIDTipoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreTipoUbicacion" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="Nombre bodega" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="Ubicacion" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDNave" HeaderText="Nave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="Area" />
            <asp:BoundColumn DataField="IDSector" HeaderText="Sector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="Pasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="Lado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="NombreBloqueo" HeaderText="Bloqueo" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="Estado" />
            <asp:BoundColumn DataField="NombreUso" HeaderText="Uso" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="Tipo" />
            <asp:BoundColumn DataField="Capacidad" HeaderText="Capacidad" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
