<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_DoctoEntradaXDevolucion" %>
<html>
<head><title>Documento de entrada por devolución</title></head>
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
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida">
                <ItemTemplate><a href="#" onclick='<%# "location.href=\"doc_DoctoEntradaXDevolucionDet.aspx?IDDocumentoSalida=" + DataBinder.Eval(Container.DataItem, "IDDocumentoSalida") + "&IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoIngreso=\" + document.Form1.txtIDTipoIngreso.value + \"&NombreTipoIngreso=\" + escape(document.Form1.txtNombreTipoIngreso.value); return false;" %>'><%# DataBinder.Eval(Container.DataItem, "IDDocumentoSalida") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoSalida" HeaderText="IDTipoSalida" SortExpression="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" SortExpression="FechaDocumento" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
