<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_RecepcionPartidaPeso" %>
<html>
<head><title>Recepción de partida por peso</title></head>
<body>
<form id="Form1" runat="server">
    Docto <asp:TextBox id="txtDocto" runat="server" />
    Detalle ingreso <asp:TextBox id="txtIDDetalleIngreso" runat="server" />
    Producto ID <asp:TextBox id="txtProductoID" runat="server" />
    Producto desc <asp:TextBox id="txtProductoDesc" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="Detalle" HeaderText="Detalle" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:TemplateColumn HeaderText="Seleccion">
                <ItemTemplate> <asp:CheckBox id="chkSeleccion" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    <input type="button" value="Pesar" id="cmdPesar" runat="server" />
    <input type="submit" value="Regresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="Imprimir" id="cmdImprimir" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    Compania <asp:TextBox id="txtIDCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="submit" value="Verificar" id="cmdVerificar" runat="server" />
    <asp:CheckBox id="chAceptarImprimir" runat="server" Text="Aceptar imprimir" />
    Tipo ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    Lote interno <asp:TextBox id="txtLoteInterno" runat="server" />
    Lote fabricante <asp:TextBox id="txtLoteFabricante" runat="server" />
    Lote proveedor <asp:TextBox id="txtLoteProveedor" runat="server" />
    Unidad x caja <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Caja x conjunto <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Estado calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Peso total <asp:TextBox id="txtPesoTotal" runat="server" />
    Conjunto <asp:DropDownList id="ddlIDConjunto" runat="server" AutoPostBack="True" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    Salir <asp:TextBox id="txtSalir" runat="server" />
    Ingreso <asp:TextBox id="txtIngreso" runat="server" />
    Porcentaje recibo adicional <asp:TextBox id="txtPorcentajeReciboAdicional" runat="server" />
    Fecha caducidad <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <input type="button" value="Imprimir 1" id="cmdImprimir1" runat="server" />
</form>
</body>
</html>
