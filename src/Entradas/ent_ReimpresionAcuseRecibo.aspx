<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_ReimpresionAcuseRecibo" %>
<html>
<head><title>Reimpresión de acuses de recibo</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    Busqueda <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso">
                <ItemTemplate><asp:HyperLink id="lnkDocumento" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") %>' NavigateUrl='<%# "/LORSANIX/Entradas/ent_ReporteAcuseReciboXDocto.aspx?IDDocumento=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") + "&Tipo=" + rblTipo.SelectedValue %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Transacciones">
                <ItemTemplate><asp:HyperLink id="lnkTransacciones" runat="server" Text="Transacciones" NavigateUrl='<%# "/LORSANIX/Entradas/ent_ReporteAcuseReciboXDoctoTrans.aspx?IDDocumento=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" SortExpression="IDEstadoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Tipo <asp:RadioButtonList id="rblTipo" runat="server" RepeatDirection="Horizontal">
        <asp:ListItem Value="0" Selected="True">Por recibo</asp:ListItem>
        <asp:ListItem Value="1">Por totalidad</asp:ListItem>
    </asp:RadioButtonList>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
