<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionCompania_ABC" %>
<html>
<head><title>Configuración de compañía</title></head>
<body>
<form id="Form1" runat="server">
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionCompania.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionCompania.aspx'" />
    Asigna existencias <asp:DropDownList id="ddlAsignaExistencias" runat="server" />
    Asigna sustitutos <asp:DropDownList id="ddlAsignaSustitutos" runat="server" />
    Tipo cubicación embarque <asp:DropDownList id="ddlTipoCubicacionEmbarque" runat="server" />
    Tipo cubicación empaque <asp:DropDownList id="ddlTipoCubicacionEmpaque" runat="server" />
    Empaca conjunto <asp:DropDownList id="ddlEmpacaConjunto" runat="server" />
    Empaca caja <asp:DropDownList id="ddlEmpacaCaja" runat="server" />
    Empaca pieza <asp:DropDownList id="ddlEmpacaPieza" runat="server" />
    Valida armado <asp:DropDownList id="ddlValidaArmado" runat="server" />
    Valida capacidad ubicación <asp:DropDownList id="ddlValidaCapacidadUbicacion" runat="server" />
    Consolidado surtido <asp:DropDownList id="ddlConsolidadoSurtido" runat="server" />
    Etiqueta producto <asp:TextBox id="txtIDEtiquetaProducto" runat="server" />
    Nombre etiqueta <asp:TextBox id="txtNombreEtiqueta" runat="server" ReadOnly="True" />
    Multiple empaque <asp:DropDownList id="ddlMultipleEmpaque" runat="server" />
    Empaca fraccion <asp:DropDownList id="ddlEmpacaFraccion" runat="server" />
    Edicion traspaso <asp:DropDownList id="ddlEdicionTraspaso" runat="server" />
    Vinculado TMS <asp:DropDownList id="ddlVinculadoTMS" runat="server" />
    Tipo rotacion <asp:DropDownList id="ddlTipoRotacion" runat="server" />
    Empaque multiple docto salida <asp:DropDownList id="ddlEmpaqueMultipleDoctoSalida" runat="server" />
    Solicita estación origen <asp:DropDownList id="ddlSolicitaEstacionOrigen" runat="server" />
    Solicita tipo empaque <asp:DropDownList id="ddlSolicitaTipoEmpaque" runat="server" />
    Rellena PS <asp:DropDownList id="ddlRellenaPS" runat="server" />
    Producto interfaz <asp:DropDownList id="ddlProductoInterfaz" runat="server" />
</form>
</body>
</html>
