<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_CierreInventarioCiclico" %>
<html>
<head><title>Cierre de inventario cíclico</title></head>
<body>
<form id="Form1" runat="server">
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /><br />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /><br />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" /><br />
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
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:CheckBox id="chkAsigAll" runat="server" Text="Seleccionar todas" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="U.IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="U.IDUbicacion" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:TemplateColumn HeaderText="Diferencias">
                <ItemTemplate><asp:HyperLink id="hlDiferencias" runat="server" Text="Diferencias" NavigateUrl='<%# "inv_CierreInventarioCiclicoDet.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + txtIDCompania.Text + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") + "&IDNave=" + DataBinder.Eval(Container.DataItem, "IDNave") + "&IDArea=" + DataBinder.Eval(Container.DataItem, "IDArea") + "&IDSector=" + DataBinder.Eval(Container.DataItem, "IDSector") + "&IDPasillo=" + DataBinder.Eval(Container.DataItem, "IDPasillo") + "&IDLado=" + DataBinder.Eval(Container.DataItem, "IDLado") + "&IDTipoIngreso=" + txtIDTipoIngreso.Text + "&IDOrigen=" + txtIDOrigen.Text %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Seleccionar">
                <ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:Label id="lblUsuario" runat="server" /><br />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdPasillo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdLado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value + '&IDLado=' + document.Form1.txtIDLado.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    Tipo de ingreso: <asp:TextBox id="txtIDTipoIngreso" runat="server" /><br />
    Nombre tipo de ingreso: <asp:TextBox id="txtNombreTipoIngreso" runat="server" /><br />
    Origen: <asp:TextBox id="txtIDOrigen" runat="server" /><br />
    Nombre origen: <asp:TextBox id="txtNombreOrigen" runat="server" /><br />
    <input type="button" value="..." id="cmdTipoIngreso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoIngreso', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:Button id="Button1" runat="server" Text="Interfaz" />
</form>
</body>
</html>
