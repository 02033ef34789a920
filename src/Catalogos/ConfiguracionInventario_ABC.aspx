<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionInventario_ABC" %>
<html>
<head><title>Configuración de inventario</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionInventario.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionInventario.aspx'" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" AutoPostBack="True" />
    Nombre producto <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Tipo inventario <asp:TextBox id="txtIDTipoInventario" runat="server" />
    Nombre tipo inventario <asp:TextBox id="txtNombreTipoInventario" runat="server" ReadOnly="True" />
    Solicita estado calidad <asp:DropDownList id="ddlSolicitaEstadoCalidad" runat="server" />
    Estado calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Nombre estado calidad <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    Solicita tipo contenedor <asp:DropDownList id="ddlSolicitaTipoContenedor" runat="server" />
    Tipo contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    Nombre tipo contenedor <asp:TextBox id="txtNombreTipoContenedor" runat="server" ReadOnly="True" />
    Solicita lote fabricante <asp:DropDownList id="ddlSolicitaLoteFabricante" runat="server" />
    Lote fabricante <asp:TextBox id="txtLoteFabricante" runat="server" />
    Solicita lote proveedor <asp:DropDownList id="ddlSolicitaLoteProveedor" runat="server" />
    Lote proveedor <asp:TextBox id="txtLoteProveedor" runat="server" />
    Solicita armado <asp:DropDownList id="ddlSolicitaArmado" runat="server" />
    Caja xconjunto <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Unidad xcaja <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Solicita fecha caducidad <asp:DropDownList id="ddlSolicitaFechaCaducidad" runat="server" />
    Criterio fecha caducidad <asp:TextBox id="txtIDCriterioFechaCaducidad" runat="server" />
    Nombre criterio fecha caducidad <asp:TextBox id="txtNombreCriterioFechaCaducidad" runat="server" ReadOnly="True" />
    Fecha caducidad <asp:TextBox id="txtFechaCaducidad" runat="server" />
    Solicita fecha reanálisis <asp:DropDownList id="ddlSolicitaFechaReanalisis" runat="server" />
    Criterio fecha reanálisis <asp:TextBox id="txtIDCriterioFechaReanalisis" runat="server" />
    Nombre criterio fecha reanálisis <asp:TextBox id="txtNombreCriterioFechaReanalisis" runat="server" ReadOnly="True" />
    Fecha reanálisis <asp:TextBox id="txtFechaReanalisis" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx')" />
    <input type="button" value="Tipo inventario" id="cmdTipoInventario" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoInventario')" />
    <input type="button" value="Estado calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx')" />
    <input type="button" value="Tipo contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor')" />
    <input type="button" value="Criterio fecha caducidad" id="cmdCriterioFechaCaducidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=CriterioFechaInventario')" />
    <input type="button" value="Fecha caducidad" id="cmdFechaCaducidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.ascx')" />
    <input type="button" value="Criterio fecha reanálisis" id="cmdCriterioFechaReanalisis" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=CriterioFechaInventario')" />
    <input type="button" value="Fecha reanálisis" id="cmdFechaReanalisis" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.ascx')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <asp:Label id="lblLicencia" runat="server" />
    Inventario por pieza <asp:DropDownList id="ddlInventarioPorPieza" runat="server" />
    Segundo conteo <asp:DropDownList id="ddlSegConteo" runat="server" />
</form>
</body>
</html>
