<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_DocumentoReferenciaDMI" %>
<html>
<head><title>Selección de documentos de movimiento interno</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtDocumentoReferencia', 'txtIDDocumentoMovimientoInterno'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de documentos de movimiento interno</h3>
    Documento de referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("DocumentoReferencia").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDDocumentoMovimientoInterno").ToString(), true) %>)'><%# Eval("DocumentoReferencia") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDocumentoMovimientoInterno" HeaderText="IDDocumentoMovimientoInterno" SortExpression="IDDocumentoMovimientoInterno" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="NombreMotivoAjuste" HeaderText="NombreMotivoAjuste" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" SortExpression="FechaDocumento" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
