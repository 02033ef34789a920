<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_AjustesBloque" %>
<html>
<head><title>Ajustes de inventario por bloque</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" />
    Pallet: <asp:TextBox id="txtIDConjunto" runat="server" />
    Documento de ingreso: <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    Nombre producto: <asp:TextBox id="txtNombreProducto" runat="server" />
    Producto: <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Lote interno: <asp:TextBox id="txtLoteInterno" runat="server" />
    Cantidad: <asp:TextBox id="txtCantidad" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Pallet a ajustar: <asp:TextBox id="txtIDConjuntoAjustar" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" ShowFooter="True" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Pallet" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="Compañía" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre producto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="Ubicación" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento de ingreso" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="Lote interno" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="Estado de calidad" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="Cajas por pallet" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="Unidades por caja" />
            <asp:BoundColumn DataField="IDUnidadMedida" HeaderText="Unidad de medida" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:TemplateColumn HeaderText="Ajustar"><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" HeaderText="Seleccionar" />
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Ajustar" id="cmdAjustar" runat="server" />
    Tipo de ajuste: <asp:RadioButtonList id="rblTipoAjuste" runat="server">
        <asp:ListItem Value="0" Selected="True">A cero</asp:ListItem>
        <asp:ListItem Value="1">A más</asp:ListItem>
        <asp:ListItem Value="2">A menos</asp:ListItem>
    </asp:RadioButtonList>
    Tipo de ajuste: <asp:TextBox id="txtTipoAjuste" runat="server" />
    Cantidad a ajustar: <asp:TextBox id="txtCantidadAjustar" runat="server" />
    <input type="button" value="Documento de referencia" id="cmdDocumentoReferencia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_DocumentoReferenciaDMI.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Documento de referencia: <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="button" value="Lote interno" id="cmdLoteInterno" runat="server" />
    <input type="button" value="Pallet" id="cmdConjunto" runat="server" />
    Confirma: <asp:TextBox id="txtConfirma" runat="server" />
    Nombre destino: <asp:TextBox id="txtNombreDestino" runat="server" />
    Destino: <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" />
    Observación: <asp:TextBox id="txtObservacion" runat="server" />
    <input type="button" value="Observación" id="cmdObservacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Texto.aspx?campoID=txtObservacion&amp;campoDesc=' + encodeURIComponent(document.Form1.txtObservacion.value), 'Texto', 'width=500,height=400')" />
    Motivo de ajuste: <asp:TextBox id="txtIDMotivoAjuste" runat="server" />
    Nombre motivo: <asp:TextBox id="txtNombreMotivoAjuste" runat="server" />
    <input type="button" value="Motivo de ajuste" id="cmdMotivoAjuste" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=MotivoAjuste&amp;IDClaseMotivoAjuste=' + document.Form1.ddlClaseMotivoAjuste.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Clase motivo ajuste: <asp:DropDownList id="ddlClaseMotivoAjuste" runat="server" AutoPostBack="True" />
    Total cantidad: <asp:TextBox id="txtTotalCantidad" runat="server" />
    Nombre centro de costo: <asp:TextBox id="txtNombreCentroCosto" runat="server" />
    Centro de costo: <asp:TextBox id="txtIDCentroCosto" runat="server" />
    <input type="button" value="Centro de costo" id="cmdCentroCosto" runat="server" />
    Nombre filial: <asp:TextBox id="txtNombreFilial" runat="server" />
    Filial: <asp:TextBox id="txtIDFilial" runat="server" />
    <input type="button" value="Filial" id="cmdFilial" runat="server" />
    Fecha inicial: <asp:TextBox id="txtFechaInicial" runat="server" />
    Fecha final: <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="Fecha inicio" id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    <input type="button" value="Fecha fin" id="cmdFechaFin" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
</form>
</body>
</html>
