<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PasilloSurtido_ABC" %>
<html>
<head><title>Pasillo de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.getElementById('txtIDBodega').value)" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" ReadOnly="True" />
    Nave <asp:TextBox id="txtIDNave" runat="server" ReadOnly="True" />
    Área <asp:TextBox id="txtIDArea" runat="server" ReadOnly="True" />
    Sector <asp:TextBox id="txtIDSector" runat="server" ReadOnly="True" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" ReadOnly="True" />
    Lado <asp:TextBox id="txtIDLado" runat="server" ReadOnly="True" />
    Posición X <asp:TextBox id="txtPosX" runat="server" ReadOnly="True" />
    Posición Y <asp:TextBox id="txtPosY" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <input type="button" value="Compañía" id="cmdCompania" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Compania', 'Compania')" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto')" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Tipo de reposición <asp:TextBox id="txtIDTipoReposicion" runat="server" />
    <input type="button" value="Tipo de reposición" id="cmdTipoReposicion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoReposicion', 'TipoReposicion')" />
    <asp:TextBox id="txtNombreTipoReposicion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDTipoReposicionAnt" runat="server" style="display:none" />
    Mínimo <asp:TextBox id="txtMinimo" runat="server" />
    Reordenar <asp:TextBox id="txtReordenar" runat="server" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    Disponible para surtido <asp:DropDownList id="ddlDisponibleSurtido" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/PasilloSurtido.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/PasilloSurtido.aspx'" />
</form>
</body>
</html>
