<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_ReimpresionAcuseReciboRecepcion" %>
<html>
<head><title>Reimpresión de acuses de recibo por recepción</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    Busqueda <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:CheckBox id="chkPDF" runat="server" Text="PDF" />
    Tipo reporte <asp:RadioButtonList id="rblTipoReporte" runat="server" RepeatDirection="Horizontal">
        <asp:ListItem Value="General" Selected="True">General</asp:ListItem>
        <asp:ListItem Value="LoteProveedor">Lote proveedor</asp:ListItem>
    </asp:RadioButtonList>
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDRecepcionTransporte" SortExpression="IDRecepcionTransporte">
                <ItemTemplate><asp:HyperLink id="lnkRecepcion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDRecepcionTransporte") %>' NavigateUrl='<%# "/LORSANIX/Entradas/ent_ReporteAcuseReciboXRecepcion.aspx?IDRecepcion=" + DataBinder.Eval(Container.DataItem, "IDRecepcionTransporte") + "&Tipo=" + ddlTipo.SelectedValue + "&PDF=" + chkPDF.Checked + "&TipoReporte=" + rblTipoReporte.SelectedValue %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDTipoRecepcion" HeaderText="IDTipoRecepcion" SortExpression="IDTipoRecepcion" />
            <asp:BoundColumn DataField="NombreTipoRecepcion" HeaderText="NombreTipoRecepcion" />
            <asp:BoundColumn DataField="IDEstadoRecepcion" HeaderText="IDEstadoRecepcion" />
            <asp:BoundColumn DataField="NombreEstadoRecepcion" HeaderText="NombreEstadoRecepcion" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Tipo <asp:DropDownList id="ddlTipo" runat="server" AutoPostBack="True" />
    <input type="submit" value="Recepcion" id="cmdRecepcion" runat="server" />
    Documento ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
</form>
</body>
</html>
