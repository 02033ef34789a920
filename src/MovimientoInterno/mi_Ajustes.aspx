<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_Ajustes" %>
<html>
<head><title>mi_Ajustes</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="submit" value="cmdUbicacion" id="cmdUbicacion" runat="server" />
    <asp:TextBox id="txtLoteInterno" runat="server" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:TextBox id="txtIDConjuntoAjustar" runat="server" />
    <asp:CheckBox id="chkAsigAll" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDCompania" />
            <asp:BoundColumn DataField="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="LoteInterno" />
            <asp:BoundColumn DataField="IDEstadoCalidad" />
            <asp:BoundColumn DataField="CajaXConjunto" />
            <asp:BoundColumn DataField="UnidadXCaja" />
            <asp:BoundColumn DataField="IDUnidadMedida" />
            <asp:BoundColumn DataField="Cantidad" />
            <asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdAjustar" id="cmdAjustar" runat="server" />
    <asp:RadioButtonList id="rblTipoAjuste" runat="server">
        <asp:ListItem Value="0">A cero</asp:ListItem>
        <asp:ListItem Value="1">A mas</asp:ListItem>
        <asp:ListItem Value="2">A menos</asp:ListItem>
    </asp:RadioButtonList>
    <asp:TextBox id="txtTipoAjuste" runat="server" />
    <asp:TextBox id="txtCantidadAjustar" runat="server" />
    <input type="submit" value="cmdDocumentoReferencia" id="cmdDocumentoReferencia" runat="server" />
    <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="submit" value="cmdLoteInterno" id="cmdLoteInterno" runat="server" />
    <input type="submit" value="cmdConjunto" id="cmdConjunto" runat="server" />
    <asp:TextBox id="txtConfirma" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="submit" value="cmdDestino" id="cmdDestino" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <input type="button" value="Observación" id="cmdObservacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Texto.aspx?campoID=txtObservacion&campoDesc=' + encodeURIComponent(document.Form1.txtObservacion.value), 'Texto', 'width=500,height=400')" />
    <asp:TextBox id="txtIDMotivoAjuste" runat="server" />
    <asp:TextBox id="txtNombreMotivoAjuste" runat="server" />
    <input type="submit" value="cmdMotivoAjuste" id="cmdMotivoAjuste" runat="server" />
    <asp:DropDownList id="ddlClaseMotivoAjuste" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtTotalCantidad" runat="server" />
    <asp:TextBox id="txtNombreCentroCosto" runat="server" />
    <asp:TextBox id="txtIDCentroCosto" runat="server" />
    <input type="submit" value="cmdCentroCosto" id="cmdCentroCosto" runat="server" />
    <asp:TextBox id="txtNombreFilial" runat="server" />
    <asp:TextBox id="txtIDFilial" runat="server" />
    <input type="submit" value="cmdFilial" id="cmdFilial" runat="server" />
    <asp:TextBox id="txtFechaInicial" runat="server" />
    <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="Fecha inicio" id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    <input type="button" value="Fecha fin" id="cmdFechaFin" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
</form>
</body>
</html>
