<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ProductoSustituto_ABC" %>
<html>
<head><title>Producto sustituto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino')" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto base <asp:TextBox id="txtIDProductoBase" runat="server" />
    <input type="button" value="Producto base" id="cmdProductoBase" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProductoBase" runat="server" ReadOnly="True" />
    Producto sustituto <asp:TextBox id="txtIDProductoSustituto" runat="server" />
    <input type="button" value="Producto sustituto" id="cmdProductoSustituto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProductoSustituto" runat="server" ReadOnly="True" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    Factor de sustitución A <asp:TextBox id="txtFactorSustitucionA" runat="server" />
    Factor de sustitución B <asp:TextBox id="txtFactorSustitucionB" runat="server" />
    Fecha inicio <asp:TextBox id="txtFechaInicio" runat="server" />
    <input type="button" value="..." id="cmdFechaInicio" runat="server" />
    Fecha fin <asp:TextBox id="txtFechaFin" runat="server" />
    <input type="button" value="..." id="cmdFechaFin" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Borrar en bloque" id="cmdBorrarBloque" runat="server" disabled="disabled" onclick="location.href='/LORSANIX/Catalogos/ProductoSustituto_ABCBloque.aspx' + location.search" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoSustituto.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoSustituto.aspx'" />
</form>
</body>
</html>
