<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_DetalleContenedorSalida" %>
<html>
<head><title>Contenido del contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Contenedor <asp:Label id="lblContenedor" runat="server" />
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
</form>
</body>
</html>
