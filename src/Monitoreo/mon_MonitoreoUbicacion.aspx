<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoUbicacion" %>
<html>
<head><title>Monitoreo de ubicaciones</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Monitoreo de ubicaciones</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <asp:TextBox id="txtNombreNave" runat="server" ReadOnly="True" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    <asp:TextBox id="txtNombreArea" runat="server" ReadOnly="True" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    <asp:TextBox id="txtNombreSector" runat="server" ReadOnly="True" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    <asp:TextBox id="txtNombrePasillo" runat="server" ReadOnly="True" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Nave <asp:TextBox id="txtIDNaveU" runat="server" ReadOnly="True" />
    Área <asp:TextBox id="txtIDAreaU" runat="server" ReadOnly="True" />
    Sector <asp:TextBox id="txtIDSectorU" runat="server" ReadOnly="True" />
    Pasillo <asp:TextBox id="txtIDPasilloU" runat="server" ReadOnly="True" />
    Lado <asp:TextBox id="txtIDLadoU" runat="server" ReadOnly="True" />
    Posición X <asp:TextBox id="txtPosX" runat="server" ReadOnly="True" />
    Posición Y <asp:TextBox id="txtPosY" runat="server" ReadOnly="True" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDUbicacion" SortExpression="IDUbicacion">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("IDUbicacion") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoUbicacionDet.aspx?IDBodega=" + Eval("IDBodega") + "&IDCompania=" + Session["Cia"] + "&IDUbicacion=" + Eval("IDUbicacion") + "&IDNave=" + Eval("IDNave") + "&IDArea=" + Eval("IDArea") + "&IDSector=" + Eval("IDSector") + "&IDPasillo=" + Server.UrlEncode(Eval("IDPasillo").ToString()) + "&IDLado=" + Eval("IDLado") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" SortExpression="IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" SortExpression="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" SortExpression="IDLado" />
            <asp:BoundColumn DataField="NombreUso" HeaderText="NombreUso" SortExpression="IDUsoUbicacion" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" SortExpression="IDTipoUbicacion" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="NombreEstado" SortExpression="IDEstadoUbicacion" />
            <asp:BoundColumn DataField="Capacidad" HeaderText="Capacidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Nave" id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave' + '&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Área" id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area' + '&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Sector" id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector' + '&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Pasillo" id="cmdPasillo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Lado" id="cmdLado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
