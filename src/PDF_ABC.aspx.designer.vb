Partial Public Class PDF_ABC
    Inherits System.Web.UI.Page

    '''<summary>
    '''Control txtIDPDF.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtIDPDF As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombre.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txtNombre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control lblUsuario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control cmdAceptar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdBorrar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdRegresar3.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtConsulta.
    '''</summary>
    Protected WithEvents txtConsulta As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control ImgEtiqueta.
    '''</summary>
    Protected WithEvents ImgEtiqueta As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Control txtIDBodega.
    '''</summary>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdBodega.
    '''</summary>
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtNombreBodega.
    '''</summary>
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreCompania.
    '''</summary>
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdCompania.
    '''</summary>
    Protected WithEvents cmdCompania As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtIDCompania.
    '''</summary>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtNombreTipoPDF.
    '''</summary>
    Protected WithEvents txtNombreTipoPDF As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdTipoPDF.
    '''</summary>
    Protected WithEvents cmdTipoPDF As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtIDTipoPDF.
    '''</summary>
    Protected WithEvents txtIDTipoPDF As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdDetalles.
    '''</summary>
    Protected WithEvents cmdDetalles As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control txtCopiasX.
    '''</summary>
    Protected WithEvents txtCopiasX As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtCopiasY.
    '''</summary>
    Protected WithEvents txtCopiasY As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control txtLineasDetalle.
    '''</summary>
    Protected WithEvents txtLineasDetalle As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control cmdArmar.
    '''</summary>
    Protected WithEvents cmdArmar As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Control cmdLimpiar.
    '''</summary>
    Protected WithEvents cmdLimpiar As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Control Seleciona.
    '''</summary>
    Protected WithEvents Seleciona As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control From.
    '''</summary>
    Protected WithEvents From As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control Where.
    '''</summary>
    Protected WithEvents Where As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control Group.
    '''</summary>
    Protected WithEvents Group As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control lblCampos.
    '''</summary>
    Protected WithEvents lblCampos As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Control chkIDDI.
    '''</summary>
    Protected WithEvents chkIDDI As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkidBodega.
    '''</summary>
    Protected WithEvents chkidBodega As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chknombodega.
    '''</summary>
    Protected WithEvents chknombodega As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkidcompania.
    '''</summary>
    Protected WithEvents chkidcompania As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chknombrecompania.
    '''</summary>
    Protected WithEvents chknombrecompania As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkidtipoingreso.
    '''</summary>
    Protected WithEvents chkidtipoingreso As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNombretipoingreso.
    '''</summary>
    Protected WithEvents chkNombretipoingreso As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkOrigen.
    '''</summary>
    Protected WithEvents chkOrigen As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNombreOrigen.
    '''</summary>
    Protected WithEvents chkNombreOrigen As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkDoctoRef.
    '''</summary>
    Protected WithEvents chkDoctoRef As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkDoctoAlt.
    '''</summary>
    Protected WithEvents chkDoctoAlt As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkFechaDocto.
    '''</summary>
    Protected WithEvents chkFechaDocto As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkFechaFin.
    '''</summary>
    Protected WithEvents chkFechaFin As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkObsCab.
    '''</summary>
    Protected WithEvents chkObsCab As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota1Cab.
    '''</summary>
    Protected WithEvents chkNota1Cab As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota2Cab.
    '''</summary>
    Protected WithEvents chkNota2Cab As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDDetDI.
    '''</summary>
    Protected WithEvents chkIDDetDI As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDProducto.
    '''</summary>
    Protected WithEvents chkIDProducto As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNombreProd.
    '''</summary>
    Protected WithEvents chkNombreProd As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLFab.
    '''</summary>
    Protected WithEvents chkLFab As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLProv.
    '''</summary>
    Protected WithEvents chkLProv As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkCantPedida.
    '''</summary>
    Protected WithEvents chkCantPedida As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkCantRec.
    '''</summary>
    Protected WithEvents chkCantRec As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkObsDet.
    '''</summary>
    Protected WithEvents chkObsDet As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota1Det.
    '''</summary>
    Protected WithEvents chkNota1Det As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota2Det.
    '''</summary>
    Protected WithEvents chkNota2Det As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDEdoCal.
    '''</summary>
    Protected WithEvents chkIDEdoCal As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNombreEdoCal.
    '''</summary>
    Protected WithEvents chkNombreEdoCal As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkConjunto.
    '''</summary>
    Protected WithEvents chkConjunto As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkFechaHora.
    '''</summary>
    Protected WithEvents chkFechaHora As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDUsuario.
    '''</summary>
    Protected WithEvents chkIDUsuario As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDEstadoCalidadTC.
    '''</summary>
    Protected WithEvents chkIDEstadoCalidadTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDProductoTC.
    '''</summary>
    Protected WithEvents chkIDProductoTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLoteInternoTC.
    '''</summary>
    Protected WithEvents chkLoteInternoTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLoteFabricanteTC.
    '''</summary>
    Protected WithEvents chkLoteFabricanteTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLoteProveedorTC.
    '''</summary>
    Protected WithEvents chkLoteProveedorTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkCantidadTC.
    '''</summary>
    Protected WithEvents chkCantidadTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkObservacionTC.
    '''</summary>
    Protected WithEvents chkObservacionTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota1TC.
    '''</summary>
    Protected WithEvents chkNota1TC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota2TC.
    '''</summary>
    Protected WithEvents chkNota2TC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkPedimento.
    '''</summary>
    Protected WithEvents chkPedimento As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkFechaPedimento.
    '''</summary>
    Protected WithEvents chkFechaPedimento As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control pnlIngreso.
    '''</summary>
    Protected WithEvents pnlIngreso As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Control pnlSalida.
    '''</summary>
    Protected WithEvents pnlSalida As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Control ddlDocumento.
    '''</summary>
    Protected WithEvents ddlDocumento As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Control cmdArmarDS.
    '''</summary>
    Protected WithEvents cmdArmarDS As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Control cmdLimpiarDS.
    '''</summary>
    Protected WithEvents cmdLimpiarDS As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Control chkIDDS.
    '''</summary>
    Protected WithEvents chkIDDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDBodegaDs.
    '''</summary>
    Protected WithEvents chkIDBodegaDs As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNomBodegaDS.
    '''</summary>
    Protected WithEvents chkNomBodegaDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDCompDS.
    '''</summary>
    Protected WithEvents chkIDCompDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNomCompaniaDs.
    '''</summary>
    Protected WithEvents chkNomCompaniaDs As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkTipoSalidaDS.
    '''</summary>
    Protected WithEvents chkTipoSalidaDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNombreSalDS.
    '''</summary>
    Protected WithEvents chkNombreSalDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDDestDS.
    '''</summary>
    Protected WithEvents chkIDDestDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNomDest.
    '''</summary>
    Protected WithEvents chkNomDest As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkDocRefDS.
    '''</summary>
    Protected WithEvents chkDocRefDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkDocAltDS.
    '''</summary>
    Protected WithEvents chkDocAltDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkFechaDocDS.
    '''</summary>
    Protected WithEvents chkFechaDocDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkFecFinDS.
    '''</summary>
    Protected WithEvents chkFecFinDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkObsDS.
    '''</summary>
    Protected WithEvents chkObsDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota1DS.
    '''</summary>
    Protected WithEvents chkNota1DS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota2DS.
    '''</summary>
    Protected WithEvents chkNota2DS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkDetDS.
    '''</summary>
    Protected WithEvents chkDetDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDProductoDS.
    '''</summary>
    Protected WithEvents chkIDProductoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNomProductoDS.
    '''</summary>
    Protected WithEvents chkNomProductoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkTipoLoteDS.
    '''</summary>
    Protected WithEvents chkTipoLoteDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLoteDS.
    '''</summary>
    Protected WithEvents chkLoteDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkCantReqDS.
    '''</summary>
    Protected WithEvents chkCantReqDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkCantSurtDS.
    '''</summary>
    Protected WithEvents chkCantSurtDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkObsDetDS.
    '''</summary>
    Protected WithEvents chkObsDetDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota1DetDS.
    '''</summary>
    Protected WithEvents chkNota1DetDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota2DetDS.
    '''</summary>
    Protected WithEvents chkNota2DetDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDEdoCalDS.
    '''</summary>
    Protected WithEvents chkIDEdoCalDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNombreEdoCalDS.
    '''</summary>
    Protected WithEvents chkNombreEdoCalDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDEmbarqueDS.
    '''</summary>
    Protected WithEvents chkIDEmbarqueDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkConjuntoDS.
    '''</summary>
    Protected WithEvents chkConjuntoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkFechaHoraDS.
    '''</summary>
    Protected WithEvents chkFechaHoraDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkUsuarioDS.
    '''</summary>
    Protected WithEvents chkUsuarioDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkEdoCalDS.
    '''</summary>
    Protected WithEvents chkEdoCalDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkIDProdDS.
    '''</summary>
    Protected WithEvents chkIDProdDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLIntDS.
    '''</summary>
    Protected WithEvents chkLIntDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLFabDSTC.
    '''</summary>
    Protected WithEvents chkLFabDSTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkLProvDSTC.
    '''</summary>
    Protected WithEvents chkLProvDSTC As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkCantidadDS.
    '''</summary>
    Protected WithEvents chkCantidadDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkObsTCDS.
    '''</summary>
    Protected WithEvents chkObsTCDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota1TCDS.
    '''</summary>
    Protected WithEvents chkNota1TCDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkNota2TCDS.
    '''</summary>
    Protected WithEvents chkNota2TCDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkPedimentoDS.
    '''</summary>
    Protected WithEvents chkPedimentoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control chkFechaPedimentoDS.
    '''</summary>
    Protected WithEvents chkFechaPedimentoDS As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Control rblDocto.
    '''</summary>
    Protected WithEvents rblDocto As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''Control lnkIng.
    '''</summary>
    Protected WithEvents lnkIng As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Control lnkSal.
    '''</summary>
    Protected WithEvents lnkSal As Global.System.Web.UI.WebControls.LinkButton

    Private designerPlaceholderDeclaration As System.Object

    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

End Class
