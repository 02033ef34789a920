<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.con_Conjunto" %>
<html>
<head><title>Consulta de contenido de contenedores</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdConjunto" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdCerrar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    <input type="button" value="..." id="cmdContenedor" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdConfiguracion" runat="server" disabled="disabled" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerText) + '&amp;NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&amp;Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&amp;NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500')" />
    Nombre columnas <asp:TextBox id="txtNombreColumnas" runat="server" />
    Posiciones <asp:TextBox id="txtPosiciones" runat="server" />
    Nombre reporte <asp:TextBox id="txtNombreReporte" runat="server" />
    Nombre tipo contenedor <asp:TextBox id="txtNombreTipoContenedor" runat="server" />
    Tipo contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <input type="button" value="..." id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Nombre estado calidad <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    Estado calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <input type="button" value="..." id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDContenedor">
                <ItemTemplate><asp:HyperLink id="lnkContenedor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDContenedor") %>' NavigateUrl='<%# "/LORSANIX/Contenedor/con_ContenedorDet.aspx?IDContenedor=" + DataBinder.Eval(Container.DataItem, "IDContenedor") + "&UrlOrigen=/LORSANIX/Contenedor/con_Conjunto.aspx&NombreForma=con_Conjunto" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="IDConjunto">
                <ItemTemplate><asp:HyperLink id="lnkConjunto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDConjunto") %>' NavigateUrl='<%# "/LORSANIX/Contenedor/con_ConjuntoDet.aspx?IDConjunto=" + DataBinder.Eval(Container.DataItem, "IDConjunto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
