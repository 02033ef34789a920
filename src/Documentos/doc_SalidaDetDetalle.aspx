<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_SalidaDetDetalle" %>
<html>
<head><title>Detalle de la partida de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtUrl" runat="server" Visible="True" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    Tipo de salida <asp:TextBox id="txtTipoSalidaID" runat="server" />
    Detalle <asp:TextBox id="txtDetalleSalida" runat="server" />
    Subdetalle <asp:TextBox id="txtSubdetalleSalida" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" /> <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Producto <asp:TextBox id="txtProductoID" runat="server" /> <asp:TextBox id="txtProductoDesc" runat="server" />
    Estado de calidad <asp:TextBox id="txtEstadoCalidadID" runat="server" /> <asp:TextBox id="txtEstadoCalidadDesc" runat="server" />
    <asp:Label id="lblTipoContenedor" runat="server" Text="Tipo de contenedor" /> <asp:TextBox id="txtTipoContenedorID" runat="server" /> <asp:TextBox id="txtTipoContenedorDesc" runat="server" />
    <asp:Label id="lblTipoLote" runat="server" Text="Tipo de lote" /> <asp:DropDownList id="ddlTipoLote" runat="server" />
    <asp:Label id="lblLote" runat="server" Text="Lote" /> <asp:TextBox id="txtLote" runat="server" />
    <asp:Label id="lblCajaXConjunto" runat="server" Text="Cajas por conjunto" /> <asp:TextBox id="txtCajaXConjunto" runat="server" />
    <asp:Label id="lblUnidadXCaja" runat="server" Text="Unidades por caja" /> <asp:TextBox id="txtUnidadXCaja" runat="server" />
    <asp:Label id="lblMotivoCancelacion" runat="server" Text="Motivo de cancelación" /> <asp:TextBox id="txtIDMotivoCancelacion" runat="server" /> <asp:TextBox id="txtMotivoCancelacionDesc" runat="server" />
    Cantidad requerida <asp:TextBox id="txtCantidadRequerida" runat="server" />
    Cantidad importada <asp:TextBox id="txtCantidadImportada" runat="server" />
    Cantidad asignada <asp:TextBox id="txtCantidadAsignada" runat="server" />
    Cantidad por presurtir <asp:TextBox id="txtCantidadXPresurtir" runat="server" />
    Cantidad presurtida <asp:TextBox id="txtCantidadPresurtida" runat="server" />
    Cantidad surtida <asp:TextBox id="txtCantidadSurtida" runat="server" />
    Cantidad empacada <asp:TextBox id="txtCantidadEmpacada" runat="server" />
    Cantidad cargada <asp:TextBox id="txtCantidadCargada" runat="server" />
    Estado de asignación <asp:TextBox id="txtEstadoAsignacion" runat="server" /> <asp:TextBox id="txtNombreEstadoAsignacion" runat="server" />
    Estado de surtido <asp:TextBox id="txtEstadoSurtido" runat="server" /> <asp:TextBox id="txtNombreEstadoSurtido" runat="server" />
    Estado de empaque <asp:TextBox id="txtEstadoEmpaque" runat="server" /> <asp:TextBox id="txtNombreEstadoEmpaque" runat="server" />
    Estado de carga <asp:TextBox id="txtEstadoCarga" runat="server" /> <asp:TextBox id="txtNombreEstadoCarga" runat="server" />
    Procedencia <asp:TextBox id="txtIDProcedencia" runat="server" /> <asp:TextBox id="txtNombreProcedencia" runat="server" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    Secuencia de carga <asp:TextBox id="txtSecuenciaCarga" runat="server" />
    Etiqueta maestra <asp:TextBox id="txtEtiquetaMaestra" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" /> <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" /> <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" /> <asp:TextBox id="txtNota2" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
</form>
</body>
</html>
