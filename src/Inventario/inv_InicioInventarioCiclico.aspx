<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_InicioInventarioCiclico" %>
<html>
<head><title>Inicio de inventario cíclico</title></head>
<body>
<form id="Form1" runat="server">
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /><br />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /><br />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    <asp:Label id="lblUsuario" runat="server" /><br />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Nave: <asp:TextBox id="txtIDNave" runat="server" /><br />
    Nombre nave: <asp:TextBox id="txtNombreNave" runat="server" /><br />
    Área: <asp:TextBox id="txtIDArea" runat="server" /><br />
    Nombre área: <asp:TextBox id="txtNombreArea" runat="server" /><br />
    Sector: <asp:TextBox id="txtIDSector" runat="server" /><br />
    Nombre sector: <asp:TextBox id="txtNombreSector" runat="server" /><br />
    Pasillo: <asp:TextBox id="txtIDPasillo" runat="server" /><br />
    Nombre pasillo: <asp:TextBox id="txtNombrePasillo" runat="server" /><br />
    Lado: <asp:TextBox id="txtIDLado" runat="server" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    Nave u: <asp:TextBox id="txtIDNaveU" runat="server" /><br />
    Area u: <asp:TextBox id="txtIDAreaU" runat="server" /><br />
    Sector u: <asp:TextBox id="txtIDSectorU" runat="server" /><br />
    Pasillo u: <asp:TextBox id="txtIDPasilloU" runat="server" /><br />
    Lado u: <asp:TextBox id="txtIDLadoU" runat="server" /><br />
    Pos x: <asp:TextBox id="txtPosX" runat="server" /><br />
    Pos y: <asp:TextBox id="txtPosY" runat="server" /><br />
    Capacidad: <asp:TextBox id="txtCapacidad" runat="server" /><br />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdPasillo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdLado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value + '&IDLado=' + document.Form1.txtIDLado.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:CheckBox id="chkAsigAll" runat="server" Text="Seleccionar todas" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="NombreNave" HeaderText="NombreNave" />
            <asp:BoundColumn DataField="NombreArea" HeaderText="NombreArea" />
            <asp:BoundColumn DataField="NombreSector" HeaderText="NombreSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" SortExpression="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="IDUsuario1" HeaderText="IDUsuario1" />
            <asp:TemplateColumn HeaderText="Seleccionar">
                <ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    Tipo de inicio: <asp:RadioButtonList id="rblTipoInicio" runat="server" AutoPostBack="True">
        <asp:ListItem Value="1" Selected="True">Ubicaciones con ajuste de inventario terminado</asp:ListItem>
        <asp:ListItem Value="2">Todas las ubicaciones</asp:ListItem>
    </asp:RadioButtonList>
</form>
</body>
</html>
