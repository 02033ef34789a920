<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_DoctosSalida" %>
<html>
<head><title>Documentos de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="Bodega" id="cmdBodegaID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Nuevo" id="cmdNew" runat="server" onclick="location.href='/LORSANIX/Documentos/doc_SalidaHea.aspx?IDDocumentoSalida=0&amp;IDBodega=' + document.Form1.txtBodegaID.value" />
    <input type="submit" value="Exporta TMS" id="cmdExportaTMS" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:TemplateColumn>
                <ItemTemplate><asp:CheckBox id="Ckb" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDocumentoSalida") %>' NavigateUrl='<%# "/LORSANIX/Documentos/doc_SalidaHea.aspx?IDDocumentoSalida=" + DataBinder.Eval(Container.DataItem, "IDDocumentoSalida") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="IDTipoSalida" HeaderText="IDTipoSalida" SortExpression="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" SortExpression="FechaDocumento" />
            <asp:BoundColumn DataField="Nota2" HeaderText="Nota2" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
