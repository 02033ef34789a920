<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.asg_AsignacionExistenciaDet" %>
<html>
<head><title>Detalle de asignación de existencias</title></head>
<body>
<form id="Form1" runat="server">
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
        </Columns>
    </asp:DataGrid>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Salidas/asg_AsignacionExistencia.aspx'" />
    Asignación <asp:DropDownList id="ddlTipo" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDTipoCubicacion" runat="server" Visible="False" />
</form>
</body>
</html>
