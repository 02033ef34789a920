<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_CancelaDoctosEntrada" %>
<html>
<head><title>Cancela Documentos de Entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="..." id="cmdFechaInicial" runat="server" />
    <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="..." id="cmdFechaFinal" runat="server" />
    <asp:TextBox id="txtFechaInicio" runat="server" />
    <input type="button" value="..." id="cmdFechaInicio" runat="server" />
    <asp:TextBox id="txtFechaFin" runat="server" />
    <input type="button" value="..." id="cmdFechaFin" runat="server" />
    <asp:TextBox id="txtOpcion" runat="server" Visible="False" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True">
        <asp:ListItem Value="1" Selected="True">Por recibir y recibidos parcialmente</asp:ListItem>
        <asp:ListItem Value="2">Por recibir</asp:ListItem>
        <asp:ListItem Value="3">Recibidos parcialmente</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginacion" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento" SortExpression="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="Referencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="Tipo Ingreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="Origen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="Fecha" SortExpression="FechaDocumento" />
            <asp:TemplateColumn HeaderText="Cancelar">
                <ItemTemplate> <asp:CheckBox id="chkCancela" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Cancelar documentos" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
