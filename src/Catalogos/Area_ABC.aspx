<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Area_ABC" %>
<html>
<head><title>Área</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    Nombre de bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.getElementById('txtIDBodega').value + '', 'Nave')" />
    Nombre de nave <asp:TextBox id="txtNombreNave" runat="server" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='Area.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='Area.aspx'" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label4" runat="server" />
</form>
</body>
</html>
