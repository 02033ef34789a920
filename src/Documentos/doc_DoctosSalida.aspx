<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_DoctosSalida" %>
<html>
<head><title>Documentos de Salida</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="Bodega" id="cmdBodegaID" runat="server" />
    <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginacion" />
    <input type="button" value="Nuevo" id="cmdNew" runat="server" onclick="location.href='doc_SalidaHea.aspx?IDDocumentoSalida=0'" />
    <input type="submit" value="Exportar a TMS" id="cmdExportaTMS" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:TemplateColumn>
                <ItemTemplate><asp:CheckBox id="Ckb" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Documento" SortExpression="IDDocumentoSalida">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDocumentoSalida") %>' NavigateUrl='<%# "doc_SalidaHea.aspx?IDDocumentoSalida=" + DataBinder.Eval(Container.DataItem, "IDDocumentoSalida") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="Referencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="IDTipoSalida" HeaderText="Tipo Salida" SortExpression="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="Destino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="Nombre Destino" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="Fecha" SortExpression="FechaDocumento" />
            <asp:BoundColumn DataField="Nota2" HeaderText="Nota" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
