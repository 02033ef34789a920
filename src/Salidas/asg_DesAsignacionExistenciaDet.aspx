<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.asg_DesAsignacionExistenciaDet" %>
<html>
<head><title>Detalle de desasignación de existencias</title></head>
<body>
<form id="Form1" runat="server">
    Documento de salida <asp:Label id="lblDocumentoSalida" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Salidas/asg_DesAsignacionExistencia.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreEstadoAsignacion" HeaderText="NombreEstadoAsignacion" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:TemplateColumn HeaderText="Desasignar">
                <ItemTemplate>
                    <input type="checkbox" id="chkDesasigna" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Desasigna" id="cmdDesasigna" runat="server" />
    <asp:TextBox id="txtIDTipoCubicacion" runat="server" Visible="False" />
</form>
</body>
</html>
