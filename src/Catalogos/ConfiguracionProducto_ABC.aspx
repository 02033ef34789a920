<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionProducto_ABC" %>
<html>
<head><title>ConfiguracionProducto_ABC</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDEtiqueta" runat="server" />
    <asp:TextBox id="txtNombreEtiqueta" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdEtiqueta" id="cmdEtiqueta" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdBorrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <asp:TextBox id="txtDiasInventarioSeguro" runat="server" />
    <asp:TextBox id="txtDiasEntregaProveedor" runat="server" />
    <asp:TextBox id="txtURL" runat="server" />
    <asp:CheckBox id="chkCriterioSurtido" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    <input type="submit" value="cmdOrigen" id="cmdOrigen" runat="server" />
    <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label4" runat="server" />
</form>
</body>
</html>
