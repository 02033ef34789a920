<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_CancelaDoctosEntrada" %>
<html>
<head><title>Cancelación de documentos de entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Fecha de documento inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="..." id="cmdFechaInicial" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    Fecha de documento final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="..." id="cmdFechaFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    Fecha de inicio <asp:TextBox id="txtFechaInicio" runat="server" />
    <input type="button" value="..." id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicio', 'Calendario', 'width=400,height=300')" />
    Fecha fin <asp:TextBox id="txtFechaFin" runat="server" />
    <input type="button" value="..." id="cmdFechaFin" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFin', 'Calendario', 'width=400,height=300')" />
    <asp:TextBox id="txtOpcion" runat="server" Visible="False" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True">
        <asp:ListItem Value="1" Selected="True">Por recibir y recibidos parcialmente</asp:ListItem>
        <asp:ListItem Value="2">Por recibir</asp:ListItem>
        <asp:ListItem Value="3">Recibidos parcialmente</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" SortExpression="FechaDocumento" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "doc_CancelaDoctosEntradaDet.aspx?IDDocumentoIngreso=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") + "&BodegaID=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&TipoIngresoID=" + DataBinder.Eval(Container.DataItem, "IDTipoIngreso") + "&CompaniaID=" + DataBinder.Eval(Container.DataItem, "IDCompania") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Cancelar">
                <ItemTemplate> <asp:CheckBox id="chkCancela" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
