' Shows and saves the configuration for one warehouse and company pair in a web form, and can
' delete it. The IDBodega and IDCompania query-string values pick the mode: both "0" means a new
' record, otherwise they are the key of an existing one. Page_Load checks permissions, fills the
' lists on the first request, and then either loads the record (refreshCampos, then
' AsignaControles) or fills in the company from session. The accept button runs Actualiza, which
' copies the form into a ConfiguracionBodegaCompania_Class object through AsignaPropiedades and
' calls Agrega or Modifica. Every operation reports failure through the object's Err and ErrorStr
' and shows it with Common_Class.DisplayError.
Imports System.Data.SqlClient

Public Class ConfiguracionBodegaCompania_ABC
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	''' <summary>
	''' Server controls bound to the markup: the txt boxes hold key and name values, the ddl lists
	''' hold the per-warehouse options, and the cmd buttons post back to the handlers at the end of
	''' the class.
	''' </summary>
	Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
	Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
	Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
	Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
	Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
	Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
	Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
	Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
	Protected WithEvents ddlInventarioInicialAUnConteo As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlCancelarDoctoEnCierreEmbarque As System.Web.UI.WebControls.DropDownList
	Protected WithEvents txtDiasVigenciaDocumento As System.Web.UI.WebControls.TextBox
	Protected WithEvents ddlAplicaModuloCitas As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlProductoConversionTipoIngreso As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlAplicaModuloPatios As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlSurteCjPzaDeAlmacenGral As System.Web.UI.WebControls.DropDownList
	Protected WithEvents txtNombreTipoSalida As System.Web.UI.WebControls.TextBox
	Protected WithEvents cmdTipoSalida As System.Web.UI.HtmlControls.HtmlInputButton
	Protected WithEvents txtIDSurtidoSeleccion As System.Web.UI.WebControls.TextBox
	Protected WithEvents ddlCancelaDocumentosVencidos As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlEmpaque As System.Web.UI.WebControls.DropDownList
	Protected WithEvents txtIDEtiquetaEmpaque As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtNombreEtiqueta As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtIDEtiquetaEmpaqueReimpresion As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtNombreEtiquetaReimpresion As System.Web.UI.WebControls.TextBox
	Protected WithEvents ddlGeneraDoctoAlternativoSal As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlCambiaUbicacionTarea As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlCambiaUbicacionTareaProducto As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlLoteAsignaExistencia As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlCapacidadUbicacion As System.Web.UI.WebControls.DropDownList
	Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
	Protected WithEvents ddlDevolucionMultipleDestino As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlSolicitaPesoVolumen As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlCapacidadXPiezaUbicacion As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlPickingDinamico As System.Web.UI.WebControls.DropDownList
	Protected WithEvents txtPickingDinamicoSector As System.Web.UI.WebControls.TextBox
	Protected WithEvents ddlRelacionDetalleConjunto As System.Web.UI.WebControls.DropDownList
	Protected WithEvents ddlCargaParcial As System.Web.UI.WebControls.DropDownList
	Protected WithEvents txtUbicacionVirtual As System.Web.UI.WebControls.TextBox
	Protected WithEvents ddlCapturaDocumentoIngreso As System.Web.UI.WebControls.DropDownList
	Protected WithEvents txtIDTipoImpresion As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtNombreTipoImpresion As System.Web.UI.WebControls.TextBox
	Protected WithEvents cmdIDTipoImpresion As System.Web.UI.HtmlControls.HtmlInputButton
	Protected WithEvents ddlReabastoAutomatico1a1 As System.Web.UI.WebControls.DropDownList

	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		InitializeComponent()
	End Sub

#End Region

	''' <summary>
	''' Deletes the record named by the query-string keys, not by the text boxes, so it always
	''' targets the record the page was opened for.
	''' </summary>
	Private Sub Elimina()
		Dim _ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

		_ConfiguracionBodegaCompania.IDBodega = Page.Request.QueryString.Get("IDBodega")
		_ConfiguracionBodegaCompania.IDCompania = Page.Request.QueryString.Get("IDCompania")

		' Success or failure is read only from the object's Err flag after the call, not from an
		' exception.
		_ConfiguracionBodegaCompania.Elimina()
		If _ConfiguracionBodegaCompania.Err Then
			' On error the user stays on this page with the form as it was, so nothing is lost.
			Common_Class.DisplayError(Me, _ConfiguracionBodegaCompania.ErrorStr, False)
		Else
			Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
			' The redirect back to the list page happens only after a successful delete.
			Response.Redirect("/LORSANIX/Catalogos/ConfiguracionBodegaCompania.aspx")
		End If

		_ConfiguracionBodegaCompania = Nothing
	End Sub

	''' <summary>
	''' Resets the form after a successful add so another record can be entered. txtIDCompania and
	''' txtNombreCompania are not cleared here, so the company taken from session stays for the next
	''' entry.
	''' </summary>
	Private Sub Inicializa()
		txtIDBodega.Text = Nothing
		txtNombreBodega.Text = Nothing
		txtIDSurtidoSeleccion.Text = Nothing
		' SelectedIndex = 1 needs at least two items, so LlenaCombos must already have filled the
		' list. Otherwise ASP.NET throws ArgumentOutOfRangeException.
		ddlInventarioInicialAUnConteo.SelectedIndex = 1
		ddlCancelarDoctoEnCierreEmbarque.SelectedIndex = 1
		txtDiasVigenciaDocumento.Text = Nothing
		ddlAplicaModuloCitas.SelectedIndex = 1
		ddlAplicaModuloPatios.SelectedIndex = 1
		ddlSurteCjPzaDeAlmacenGral.SelectedIndex = 1
		' Unlike most lists, this one and ddlCapacidadUbicacion go back to their first item rather
		' than their second.
		ddlCancelaDocumentosVencidos.SelectedIndex = 0
		ddlEmpaque.SelectedIndex = 1
		txtIDEtiquetaEmpaque.Text = Nothing
		txtNombreEtiqueta.Text = Nothing
		txtIDEtiquetaEmpaqueReimpresion.Text = Nothing
		txtNombreEtiquetaReimpresion.Text = Nothing
		ddlGeneraDoctoAlternativoSal.SelectedIndex = 1
		ddlCambiaUbicacionTarea.SelectedIndex = 1
		ddlCambiaUbicacionTareaProducto.SelectedIndex = 1
		ddlLoteAsignaExistencia.SelectedIndex = 1
		ddlCapacidadUbicacion.SelectedIndex = 0
		txtIDEstadoCalidad.Text = Nothing
		ddlDevolucionMultipleDestino.SelectedIndex = 1
		ddlSolicitaPesoVolumen.SelectedIndex = 1
		ddlCapacidadXPiezaUbicacion.SelectedIndex = 1
		ddlPickingDinamico.SelectedIndex = 1
		ddlCargaParcial.SelectedIndex = 1
		ddlRelacionDetalleConjunto.SelectedIndex = 1
		ddlCapturaDocumentoIngreso.SelectedIndex = 1
		ddlReabastoAutomatico1a1.SelectedIndex = 1
		txtUbicacionVirtual.Text = Nothing
		txtIDTipoImpresion.Text = Nothing
		txtNombreTipoImpresion.Text = Nothing
		txtPickingDinamicoSector.Text = Nothing
		' ClearSelection is used here instead of an index because this list is filled from a data
		' query (CargaComboTipIngreso), not with a fixed set of items.
		ddlProductoConversionTipoIngreso.ClearSelection()
	End Sub

	''' <summary>
	''' Copies every editable option from the form onto the object. The key fields IDBodega and
	''' IDCompania are left for Actualiza to set, because their source depends on add or edit mode.
	''' </summary>
	Private Sub AsignaPropiedades(ByVal _ConfiguracionBodegaCompania As ConfiguracionBodegaCompania_Class)
		' Optional ID boxes go through SSi with the box text, Nothing and the text again. Plain
		' boxes such as txtDiasVigenciaDocumento are assigned as they are.
		_ConfiguracionBodegaCompania.IDSurtidoSeleccion = SSi(txtIDSurtidoSeleccion.Text, Nothing, txtIDSurtidoSeleccion.Text)
		' List values are trimmed before they are stored, so padding in an item value never
		' reaches the object.
		_ConfiguracionBodegaCompania.InventarioInicialAUnConteo = Trim(ddlInventarioInicialAUnConteo.SelectedValue)
		_ConfiguracionBodegaCompania.CancelarDoctoEnCierreEmbarque = Trim(ddlCancelarDoctoEnCierreEmbarque.SelectedValue)
		_ConfiguracionBodegaCompania.DiasVigenciaDocumento = txtDiasVigenciaDocumento.Text
		_ConfiguracionBodegaCompania.AplicaModuloCitas = Trim(ddlAplicaModuloCitas.SelectedValue)
		_ConfiguracionBodegaCompania.AplicaModuloPatios = Trim(ddlAplicaModuloPatios.SelectedValue)
		_ConfiguracionBodegaCompania.SurteCjPzaDeAlmacenGral = Trim(ddlSurteCjPzaDeAlmacenGral.SelectedValue)
		_ConfiguracionBodegaCompania.CancelaDocumentosVencidos = Trim(ddlCancelaDocumentosVencidos.SelectedValue)
		_ConfiguracionBodegaCompania.Empaque = Trim(ddlEmpaque.SelectedValue)
		_ConfiguracionBodegaCompania.IDEtiquetaEmpaque = SSi(txtIDEtiquetaEmpaque.Text, Nothing, txtIDEtiquetaEmpaque.Text)
		_ConfiguracionBodegaCompania.IDEtiquetaEmpaqueReimpresion = SSi(txtIDEtiquetaEmpaqueReimpresion.Text, Nothing, txtIDEtiquetaEmpaqueReimpresion.Text)
		_ConfiguracionBodegaCompania.GeneraDoctoAlternativoSal = Trim(ddlGeneraDoctoAlternativoSal.SelectedValue)
		_ConfiguracionBodegaCompania.CambiaUbicacionTarea = Trim(ddlCambiaUbicacionTarea.SelectedValue)
		_ConfiguracionBodegaCompania.CambiaUbicacionTareaProducto = Trim(ddlCambiaUbicacionTareaProducto.SelectedValue)
		_ConfiguracionBodegaCompania.LoteAsignaExistencia = Trim(ddlLoteAsignaExistencia.SelectedValue)
		' The quality-state ID is copied raw from its text box, without the SSi treatment the
		' other ID boxes get.
		_ConfiguracionBodegaCompania.EstadoCalidadAsignaExistencia = txtIDEstadoCalidad.Text
		_ConfiguracionBodegaCompania.CapacidadUbicacion = Trim(ddlCapacidadUbicacion.SelectedValue)
		_ConfiguracionBodegaCompania.DevolucionMultipleDestino = Trim(ddlDevolucionMultipleDestino.SelectedValue)
		_ConfiguracionBodegaCompania.ProductoConversionTipoIngreso = Trim(ddlProductoConversionTipoIngreso.SelectedValue)
		_ConfiguracionBodegaCompania.SolicitaPesoVolumen = Trim(ddlSolicitaPesoVolumen.SelectedValue)
		_ConfiguracionBodegaCompania.CapacidadXPiezaUbicacion = Trim(ddlCapacidadXPiezaUbicacion.SelectedValue)
		_ConfiguracionBodegaCompania.PickingDinamico = Trim(ddlPickingDinamico.SelectedValue)
		_ConfiguracionBodegaCompania.CargaParcial = Trim(ddlCargaParcial.SelectedValue)
		_ConfiguracionBodegaCompania.RelacionDetalleConjunto = Trim(ddlRelacionDetalleConjunto.SelectedValue)
		_ConfiguracionBodegaCompania.UbicacionVirtual = SSi(txtUbicacionVirtual.Text, Nothing, txtUbicacionVirtual.Text)
		_ConfiguracionBodegaCompania.CapturaDocumentoIngreso = Trim(ddlCapturaDocumentoIngreso.SelectedValue)
		_ConfiguracionBodegaCompania.IDTipoImpresion = SSi(txtIDTipoImpresion.Text, Nothing, txtIDTipoImpresion.Text)
		_ConfiguracionBodegaCompania.ReabastoAutomatico1a1 = Trim(ddlReabastoAutomatico1a1.SelectedValue)
		_ConfiguracionBodegaCompania.PickingDinamicoSector = SSi(txtPickingDinamicoSector.Text, Nothing, txtPickingDinamicoSector.Text)
	End Sub

	''' <summary>
	''' Saves the form as a new record or as changes to an existing one. Add mode applies only when
	''' both query keys are exactly "0"; every other combination calls Modifica.
	''' </summary>
	Private Sub Actualiza()
		Dim _ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

		Try
			' Properties are copied first so that either branch below only has to add the keys.
			AsignaPropiedades(_ConfiguracionBodegaCompania)

			If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" Then
				' In add mode the keys come from the text boxes. Non-numeric or empty text makes
				' CType throw, which lands in the Catch below and is shown as an error message.
				_ConfiguracionBodegaCompania.IDBodega = CType(txtIDBodega.Text, Long)
				_ConfiguracionBodegaCompania.IDCompania = CType(txtIDCompania.Text, Long)

				_ConfiguracionBodegaCompania.Agrega()
			Else
				' In edit mode the keys come from the query string. The ID text box is locked by
				' InhabilitaModifica, so the key being edited cannot change. For example,
				' IDBodega=3&IDCompania=1 updates record (3, 1).
				_ConfiguracionBodegaCompania.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
				_ConfiguracionBodegaCompania.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)

				_ConfiguracionBodegaCompania.Modifica()
			End If

			If _ConfiguracionBodegaCompania.Err Then
				Common_Class.DisplayError(Me, _ConfiguracionBodegaCompania.ErrorStr, False)
			Else
				' The mode is tested again so that an add clears the form for the next entry,
				' while an edit returns to the list page.
				If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" Then
					Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
					' After an add the page stays open and Inicializa clears the inputs, ready for
					' another record under the same company.
					Inicializa()
				Else
					Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
					Response.Redirect("/LORSANIX/Catalogos/ConfiguracionBodegaCompania.aspx")
				End If
			End If
		Catch ex As Exception
			' Catches conversion failures and anything else thrown during the save, showing the
			' message in the same way as a data-layer error.
			Common_Class.DisplayError(Me, ex.Message, False)
		Finally
			_ConfiguracionBodegaCompania = Nothing
		End Try
	End Sub

	''' <summary>
	''' Fills the form from a loaded object. It is the reverse of AsignaPropiedades and also fills
	''' the read-only name boxes that AsignaPropiedades does not send back.
	''' </summary>
	Private Sub AsignaControles(ByVal _ConfiguracionBodegaCompania As ConfiguracionBodegaCompania_Class)
		txtIDBodega.Text = _ConfiguracionBodegaCompania.IDBodega
		txtNombreBodega.Text = _ConfiguracionBodegaCompania.NombreBodega
		txtIDCompania.Text = _ConfiguracionBodegaCompania.IDCompania
		txtNombreCompania.Text = _ConfiguracionBodegaCompania.NombreCompania
		' A stored 0 shows as an empty box. For example, IDSurtidoSeleccion 0 gives "", and 12
		' gives "12". IIf evaluates both branches before it picks one.
		txtIDSurtidoSeleccion.Text = IIf(_ConfiguracionBodegaCompania.IDSurtidoSeleccion = 0, Nothing, _ConfiguracionBodegaCompania.IDSurtidoSeleccion)
		txtNombreTipoSalida.Text = _ConfiguracionBodegaCompania.NombreTipoSalida
		' BuscaEnCombo's result is used directly as the selected index, so the list must already
		' hold its items before this runs.
		ddlInventarioInicialAUnConteo.SelectedIndex = Common_Class.BuscaEnCombo(ddlInventarioInicialAUnConteo, _ConfiguracionBodegaCompania.InventarioInicialAUnConteo)
		ddlCancelarDoctoEnCierreEmbarque.SelectedIndex = Common_Class.BuscaEnCombo(ddlCancelarDoctoEnCierreEmbarque, _ConfiguracionBodegaCompania.CancelarDoctoEnCierreEmbarque)
		txtDiasVigenciaDocumento.Text = _ConfiguracionBodegaCompania.DiasVigenciaDocumento
		ddlAplicaModuloCitas.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaModuloCitas, _ConfiguracionBodegaCompania.AplicaModuloCitas)
		ddlAplicaModuloPatios.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaModuloPatios, _ConfiguracionBodegaCompania.AplicaModuloPatios)
		ddlSurteCjPzaDeAlmacenGral.SelectedIndex = Common_Class.BuscaEnCombo(ddlSurteCjPzaDeAlmacenGral, _ConfiguracionBodegaCompania.SurteCjPzaDeAlmacenGral)
		ddlCancelaDocumentosVencidos.SelectedIndex = Common_Class.BuscaEnCombo(ddlCancelaDocumentosVencidos, _ConfiguracionBodegaCompania.CancelaDocumentosVencidos)
		ddlEmpaque.SelectedIndex = Common_Class.BuscaEnCombo(ddlEmpaque, _ConfiguracionBodegaCompania.Empaque)
		txtIDEtiquetaEmpaque.Text = IIf(_ConfiguracionBodegaCompania.IDEtiquetaEmpaque = 0, Nothing, _ConfiguracionBodegaCompania.IDEtiquetaEmpaque)
		' Name-type values equal to Nothing, which also matches an empty string in VB comparison,
		' are shown as an empty box.
		txtNombreEtiqueta.Text = IIf(_ConfiguracionBodegaCompania.NombreEtiquetaEmpaque = Nothing, Nothing, _ConfiguracionBodegaCompania.NombreEtiquetaEmpaque)
		txtIDEtiquetaEmpaqueReimpresion.Text = IIf(_ConfiguracionBodegaCompania.IDEtiquetaEmpaqueReimpresion = 0, Nothing, _ConfiguracionBodegaCompania.IDEtiquetaEmpaqueReimpresion)
		ddlGeneraDoctoAlternativoSal.SelectedIndex = Common_Class.BuscaEnCombo(ddlGeneraDoctoAlternativoSal, _ConfiguracionBodegaCompania.GeneraDoctoAlternativoSal)
		ddlCambiaUbicacionTarea.SelectedIndex = Common_Class.BuscaEnCombo(ddlCambiaUbicacionTarea, _ConfiguracionBodegaCompania.CambiaUbicacionTarea)
		ddlLoteAsignaExistencia.SelectedIndex = Common_Class.BuscaEnCombo(ddlLoteAsignaExistencia, _ConfiguracionBodegaCompania.LoteAsignaExistencia)
		txtIDEstadoCalidad.Text = _ConfiguracionBodegaCompania.EstadoCalidadAsignaExistencia
		ddlDevolucionMultipleDestino.SelectedIndex = Common_Class.BuscaEnCombo(ddlDevolucionMultipleDestino, _ConfiguracionBodegaCompania.DevolucionMultipleDestino)
		ddlCapacidadUbicacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlCapacidadUbicacion, _ConfiguracionBodegaCompania.CapacidadUbicacion)
		' This list must already be filled from CargaComboTipIngreso, because the stored value is
		' looked up among the items loaded at that point.
		ddlProductoConversionTipoIngreso.SelectedIndex = Common_Class.BuscaEnCombo(ddlProductoConversionTipoIngreso, _ConfiguracionBodegaCompania.ProductoConversionTipoIngreso)
		ddlSolicitaPesoVolumen.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaPesoVolumen, _ConfiguracionBodegaCompania.SolicitaPesoVolumen)
		ddlCambiaUbicacionTareaProducto.SelectedIndex = Common_Class.BuscaEnCombo(ddlCambiaUbicacionTareaProducto, _ConfiguracionBodegaCompania.CambiaUbicacionTareaProducto)
		ddlCapacidadXPiezaUbicacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlCapacidadXPiezaUbicacion, _ConfiguracionBodegaCompania.CapacidadXPiezaUbicacion)
		ddlPickingDinamico.SelectedIndex = Common_Class.BuscaEnCombo(ddlPickingDinamico, _ConfiguracionBodegaCompania.PickingDinamico)
		ddlCargaParcial.SelectedIndex = Common_Class.BuscaEnCombo(ddlCargaParcial, _ConfiguracionBodegaCompania.CargaParcial)
		ddlRelacionDetalleConjunto.SelectedIndex = Common_Class.BuscaEnCombo(ddlRelacionDetalleConjunto, _ConfiguracionBodegaCompania.RelacionDetalleConjunto)
		txtUbicacionVirtual.Text = IIf(_ConfiguracionBodegaCompania.UbicacionVirtual = Nothing, Nothing, _ConfiguracionBodegaCompania.UbicacionVirtual)
		ddlCapturaDocumentoIngreso.SelectedIndex = Common_Class.BuscaEnCombo(ddlCapturaDocumentoIngreso, _ConfiguracionBodegaCompania.CapturaDocumentoIngreso)
		txtIDTipoImpresion.Text = _ConfiguracionBodegaCompania.IDTipoImpresion
		txtNombreTipoImpresion.Text = _ConfiguracionBodegaCompania.NombreTipoImpresion
		ddlReabastoAutomatico1a1.SelectedIndex = Common_Class.BuscaEnCombo(ddlReabastoAutomatico1a1, _ConfiguracionBodegaCompania.ReabastoAutomatico1a1)
		' Compared with 0 like the numeric IDs, so a sector of 0 shows as blank.
		txtPickingDinamicoSector.Text = IIf(_ConfiguracionBodegaCompania.PickingDinamicoSector = 0, Nothing, _ConfiguracionBodegaCompania.PickingDinamicoSector)
	End Sub

	''' <summary>
	''' Loads the record named by the query-string keys and shows it. It is only called on the first
	''' request in edit mode, after LlenaCombos.
	''' </summary>
	Private Sub refreshCampos()
		Dim _ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

		'Recuperamos las propiedades del Objeto de Configuracion_Proceso
		_ConfiguracionBodegaCompania.IDBodega = Page.Request.QueryString.Get("IDBodega")
		_ConfiguracionBodegaCompania.IDCompania = Page.Request.QueryString.Get("IDCompania")
		' SeleccionaProceso fills the object in place, and Err is checked afterwards instead of
		' relying on an exception.
		_ConfiguracionBodegaCompania.SeleccionaProceso()
		If _ConfiguracionBodegaCompania.Err Then
			Common_Class.DisplayError(Me, _ConfiguracionBodegaCompania.ErrorStr, False)
		Else
			'Desplegamos la información actualizada en los campos del formulario
			AsignaControles(_ConfiguracionBodegaCompania)
		End If
		_ConfiguracionBodegaCompania = Nothing
	End Sub

	'Llenamos los combos en sus respectivos Datasource y Valuemember
	Private Sub LlenaCombos()
		' The entry-type list is filled through ConfiguracionIngreso_Class; all other lists come
		' from Common_Class helpers.
		Dim _ConfiguracionIngreso As New ConfiguracionIngreso_Class

		_ConfiguracionIngreso.CargaComboTipIngreso(ddlProductoConversionTipoIngreso)
		' These helpers are called only on the first request. On postbacks the list items come
		' back from view state, so the user's selections are kept.
		Common_Class.LlenacomboSN(ddlInventarioInicialAUnConteo, "NO")
		Common_Class.LlenacomboSN(ddlCancelarDoctoEnCierreEmbarque, "NO")
		Common_Class.LlenacomboSN(ddlAplicaModuloCitas, "NO")
		Common_Class.LlenacomboSN(ddlAplicaModuloPatios, "NO")
		Common_Class.LlenacomboSN(ddlSurteCjPzaDeAlmacenGral, "NO")
		Common_Class.LlenacomboSN(ddlCancelaDocumentosVencidos, "NO")
		Common_Class.LlenacomboSN(ddlEmpaque, "NO")
		Common_Class.LlenacomboSN(ddlGeneraDoctoAlternativoSal, "NO")
		Common_Class.LlenacomboSN(ddlCambiaUbicacionTarea, "NO")
		Common_Class.LlenacomboSN(ddlDevolucionMultipleDestino, "NO")
		Common_Class.LlenacomboIDTipoLoteObligatorio(ddlLoteAsignaExistencia)
		' This list and ddlLoteAsignaExistencia use their own fill helpers instead of
		' LlenacomboSN, so their items differ from the other lists.
		Common_Class.LlenacomboCapacidadUbicacion(ddlCapacidadUbicacion, "CONJUNTO")
		Common_Class.LlenacomboSN(ddlSolicitaPesoVolumen, "NO")
		Common_Class.LlenacomboSN(ddlCambiaUbicacionTareaProducto, "NO")
		Common_Class.LlenacomboSN(ddlCapacidadXPiezaUbicacion, "NO")
		Common_Class.LlenacomboSN(ddlPickingDinamico, "NO")
		Common_Class.LlenacomboSN(ddlCargaParcial, "NO")
		Common_Class.LlenacomboSN(ddlRelacionDetalleConjunto, "NO")
		Common_Class.LlenacomboSN(ddlCapturaDocumentoIngreso, "NO")
		Common_Class.LlenacomboSN(ddlReabastoAutomatico1a1, "NO")
	End Sub

	''' <summary>
	''' Edit-mode setup: enables the delete button, makes the warehouse ID read-only and hides the
	''' warehouse picker, so the record key cannot be changed in the form.
	''' </summary>
	Private Sub InhabilitaModifica()
		cmdBorrar.Disabled = False
		Common_Class.NoEditable(txtIDBodega)
		cmdBodega.Visible = False
	End Sub

	''' <summary>
	''' Runs at the start of every request, postbacks included, before any data is loaded or saved.
	''' </summary>
	Private Sub ValidaPermisos()
		Dim _Seguridad As New Seguridad_Class

		If Page.IsPostBack = True Then
			' On a postback, EliminaCookie is called on Seguridad_Class before any access check.
			_Seguridad.EliminaCookie(Page)
		End If

		' Any user who fails the base check is sent to the invalid-access page before any other
		' work on the page.
		If _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 208) = False Then
			Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
		Else
			' The accept button is checked against a different extra argument in edit mode than in
			' add mode, so a user may be able to add records but not edit them, or the other way
			' round.
			If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" Then
				cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 208, 4)
			Else
				cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 208, 2)
			End If

			' The delete button's visibility has its own check, separate from the accept button's.
			cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 208, 3)
		End If

		_Seguridad = Nothing
	End Sub

	''' <summary>
	''' The order matters here: permissions first, then the lists, then either loading the record or
	''' seeding the company. AsignaControles needs the lists filled before it can select values in
	''' them.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
		ValidaPermisos()

		If Page.IsPostBack = False Then
			lblUsuario.Text = User.Identity.Name
			LlenaCombos()

			' Edit mode applies only when both keys differ from "0". For example,
			' IDBodega=3&IDCompania=1 loads record (3, 1), while IDBodega=0&IDCompania=0 opens an
			' empty form.
			If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" Then
				cmdAceptar.Value = "Modificar"
				InhabilitaModifica()
				refreshCampos()
			Else
				' For a new record the company is taken from the session values Cia and CiaDesc,
				' not from the query string.
				txtIDCompania.Text = Session.Item("Cia")
				txtNombreCompania.Text = Session.Item("CiaDesc")
			End If
		End If
	End Sub

	''' <summary>
	''' The accept button always goes through Actualiza, which decides again from the query string
	''' whether to add or modify.
	''' </summary>
	Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
		Actualiza()
	End Sub

	''' <summary>
	''' Delete uses only the query-string keys. Anything edited on the form is ignored.
	''' </summary>
	Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
		Elimina()
	End Sub

End Class
