<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.BodegaCompaniaEquipo_ABC" %>
<html>
<head><title>Equipo por bodega y compañía</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    Nombre de bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre de compañía <asp:TextBox id="txtNombreCompania" runat="server" />
    Equipo <asp:TextBox id="txtIDEquipo" runat="server" />
    <input type="button" value="..." id="cmdEquipo" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Equipo', 'Equipo')" />
    Nombre de equipo <asp:TextBox id="txtNombreEquipo" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='BodegaCompaniaEquipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='BodegaCompaniaEquipo.aspx'" />
</form>
</body>
</html>
