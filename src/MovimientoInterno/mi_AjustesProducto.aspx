<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_AjustesProducto" %>
<html>
<head><title>Ajustes de inventario por producto</title></head>
<body>
<form id="Form1" runat="server">
    Nombre bodega: <asp:TextBox id="txtBodegaDesc" runat="server" />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" />
    Total inventario: <asp:TextBox id="txtTotalInventario" runat="server" />
    Total asignado: <asp:TextBox id="txtTotalAsignado" runat="server" />
    Total disponible: <asp:TextBox id="txtTotalDisponible" runat="server" />
    Tipo de producto: <asp:TextBox id="txtIDTipoProducto" runat="server" />
    Nombre tipo: <asp:TextBox id="txtNombreTipo" runat="server" />
    División: <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    Nombre división: <asp:TextBox id="txtNombreDivision" runat="server" />
    Grupo: <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    Nombre grupo: <asp:TextBox id="txtNombreGrupo" runat="server" />
    Familia: <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    Nombre familia: <asp:TextBox id="txtNombreFamilia" runat="server" />
    Línea de venta: <asp:TextBox id="txtIDLineaVenta" runat="server" />
    Nombre línea de venta: <asp:TextBox id="txtNombreLineaVenta" runat="server" />
    Estado de calidad: <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Nombre estado de calidad: <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    Producto: <asp:TextBox id="txtIDProducto" runat="server" />
    Nombre producto: <asp:TextBox id="txtNombreProducto" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Tipo de producto" id="cmdTipo" runat="server" />
    <input type="button" value="División" id="cmdDivision" runat="server" />
    <input type="button" value="Grupo" id="cmdGrupo" runat="server" />
    <input type="button" value="Familia" id="cmdFamilia" runat="server" />
    <input type="button" value="Línea de venta" id="cmdLinea" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Regresar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Asignado: <asp:RadioButtonList id="rblOpcionAsignado" runat="server">
        <asp:ListItem Value="1" Selected="True">Todos los productos</asp:ListItem>
        <asp:ListItem Value="2">Con asignado</asp:ListItem>
        <asp:ListItem Value="3">Sin asignado</asp:ListItem>
    </asp:RadioButtonList>
    Clase motivo ajuste: <asp:DropDownList id="ddlClaseMotivoAjuste" runat="server" AutoPostBack="True" />
    Nombre motivo: <asp:TextBox id="txtNombreMotivoAjuste" runat="server" />
    Motivo de ajuste: <asp:TextBox id="txtIDMotivoAjuste" runat="server" />
    <input type="button" value="Motivo de ajuste" id="cmdMotivoAjuste" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=MotivoAjuste&amp;IDClaseMotivoAjuste=' + document.Form1.ddlClaseMotivoAjuste.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" />
            <asp:BoundColumn DataField="NombreB" HeaderText="Nombre bodega" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreP" HeaderText="Nombre producto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="Estado de calidad" />
            <asp:BoundColumn DataField="NombreEC" HeaderText="Nombre estado de calidad" />
            <asp:BoundColumn DataField="Inventario" HeaderText="Inventario" />
            <asp:BoundColumn DataField="Asignado" HeaderText="Asignado" />
            <asp:BoundColumn DataField="Disponible" HeaderText="Disponible" />
            <asp:TemplateColumn HeaderText="Seleccionar"><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Regresar" id="cmdRegresar" runat="server" />
    Bodega: <asp:TextBox id="txtBodegaID" runat="server" />
    <input type="submit" value="Seleccionar" id="cmdSelecciona" runat="server" />
    <input type="submit" value="Quitar selección" id="cmdDesSelecciona" runat="server" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="Nombre bodega" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre producto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="Estado de calidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="Nombre estado de calidad" />
            <asp:BoundColumn DataField="Inventario" HeaderText="Inventario" />
            <asp:BoundColumn DataField="Asignado" HeaderText="Asignado" />
            <asp:BoundColumn DataField="Disponible" HeaderText="Disponible" />
            <asp:TemplateColumn HeaderText="Cantidad a ajustar"><ItemTemplate> <asp:TextBox id="txtCantidadAjustar" runat="server" /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Quitar"><ItemTemplate> <asp:CheckBox id="chkAsig1" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="submit" value="Ajustar" id="cmdAjustar" runat="server" />
    Observación: <asp:TextBox id="txtObservacion" runat="server" />
    <input type="button" value="Observación" id="cmdObservacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Texto.aspx?campoID=txtObservacion&amp;campoDesc=' + encodeURIComponent(document.Form1.txtObservacion.value), 'Texto', 'width=500,height=400')" />
    Centro de costo: <asp:TextBox id="txtIDCentroCosto" runat="server" />
    Nombre centro de costo: <asp:TextBox id="txtNombreCentroCosto" runat="server" />
    Filial: <asp:TextBox id="txtIDFilial" runat="server" />
    Nombre filial: <asp:TextBox id="txtNombreFilial" runat="server" />
    <input type="button" value="Centro de costo" id="cmdCentroCosto" runat="server" />
    <input type="button" value="Filial" id="cmdFilial" runat="server" />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
</form>
</body>
</html>
