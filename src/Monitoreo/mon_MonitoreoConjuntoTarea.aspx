<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoConjuntoTarea" %>
<html>
<head><title>Pallets con tareas pendientes</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Pallets con tareas pendientes</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDConjunto" SortExpression="IDConjunto">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("IDConjunto") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoConjuntoTareaDet.aspx?IDConjunto=" + Server.UrlEncode(Eval("IDConjunto").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDContenedor" HeaderText="IDContenedor" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="IDTipoTarea" HeaderText="IDTipoTarea" SortExpression="IDTipoTarea" />
            <asp:BoundColumn DataField="NombreTipoTarea" HeaderText="NombreTipoTarea" />
            <asp:BoundColumn DataField="NombreEstadoTarea" HeaderText="NombreEstadoTarea" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Pallet" id="cmdConjunto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Contenedor" id="cmdContenedor" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    Documento de ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    Documento de referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Documento de referencia" id="cmdDocumentoReferencia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_DocumentoReferenciaDMI.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
</form>
</body>
</html>
