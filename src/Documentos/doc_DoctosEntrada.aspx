<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_DoctosEntrada" %>
<html>
<head><title>Documentos de entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="..." id="cmdBodegaID" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    Tipo de ingreso <input type="text" id="txtIDTipoIngreso" name="txtIDTipoIngreso" />
    <input type="text" id="txtNombreTipoIngreso" name="txtNombreTipoIngreso" />
    <input type="button" value="..." id="cmdTipoIngreso" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoIngreso', 'TipoIngreso', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Nuevo" id="cmdNew" runat="server" onclick="location.href='doc_IngresoHea.aspx?IDDocumentoIngreso=0&IDBodega=' + document.Form1.txtBodegaID.value + '&IDTipoIngreso=' + document.Form1.txtIDTipoIngreso.value + '&NombreTipoIngreso=' + escape(document.Form1.txtNombreTipoIngreso.value)" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") %>' NavigateUrl='<%# "doc_IngresoHea.aspx?IDDocumentoIngreso=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") + "&IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoIngreso=" + DataBinder.Eval(Container.DataItem, "IDTipoIngreso") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" SortExpression="IDEstadoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" SortExpression="FechaDocumento" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
