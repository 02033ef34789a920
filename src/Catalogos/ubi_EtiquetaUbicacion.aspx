<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ubi_EtiquetaUbicacion" %>
<html>
<head><title>Etiquetas de ubicación</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreArea" runat="server" />
    Area <asp:TextBox id="txtIDArea" runat="server" />
    <input type="button" value="Area" id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombrePasillo" runat="server" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    <input type="button" value="Pasillo" id="cmdPasillo" runat="server" />
    <asp:TextBox id="txtNombreUso" runat="server" />
    Uso <asp:TextBox id="txtIDUsoUbicacion" runat="server" />
    <input type="button" value="Uso" id="cmdUso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UsoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Imprimir" id="cmdImprimir" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="Ubicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDNave" HeaderText="Nave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="Area" SortExpression="IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="Sector" SortExpression="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="Pasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="Lado" SortExpression="IDLado" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="Estado" />
            <asp:BoundColumn DataField="IDUsoUbicacion" HeaderText="Uso" SortExpression="IDUsoUbicacion" />
            <asp:BoundColumn DataField="NombreUso" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDTipoUbicacion" HeaderText="Tipo" SortExpression="IDTipoUbicacion" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="Nombre" />
            <asp:TemplateColumn HeaderText="Imprimir">
                <ItemTemplate> <asp:CheckBox id="chkImprime" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    Ubicacion <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    Tipo <asp:TextBox id="txtIDTipoUbicacion" runat="server" />
    <input type="button" value="Tipo" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    <asp:TextBox id="txtNombreSector" runat="server" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    <input type="button" value="Sector" id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreNave" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <input type="button" value="Nave" id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <input type="button" value="Lado" id="cmdLado" runat="server" />
</form>
</body>
</html>
