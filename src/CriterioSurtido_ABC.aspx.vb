' Maintains one picking-criteria record per company and product: the IDCompania and IDProducto
' query values decide whether the page adds (both "0") or edits, and on Aceptar every control is
' copied into a CriterioSurtido_Class object that is then added or modified. Page_Load checks
' permissions first, and on the first request fills the combos, then loads either the stored
' record or the session company, and takes the return URL from the query string or from the
' per-user stored value. Before saving, turning on piece movements is checked against the count of
' picking-aisle locations that use piece replenishment. After an add, the page either resets for
' another entry or, when chkArmado is shown and checked, stores a way back and moves on to
' Armado_ABC.
Imports System.Web.UI.WebControls

Public Class CriterioSurtido_ABC
  Inherits System.Web.UI.Page

  ''' <summary>
  ''' Replenishment types, assigned to PasilloSurtido_Class.IDTipoReposicion; only Pieza is used
  ''' here, to count piece-replenishment aisle locations for the product.
  ''' </summary>
  Private Enum TipoReposicion
    Conjunto = 1
    Caja = 2
    Pieza = 3
  End Enum

#Region " Código generado por el Diseñador de Web Forms "

  'El Diseñador de Web Forms requiere esta llamada.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

  End Sub

  'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
  Private designerPlaceholderDeclaration As System.Object

  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
    'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
    'No la modifique con el editor de código.
    InitializeComponent()
  End Sub

#End Region

#Region " Acciones "

  ''' <summary>
  ''' Deletes the record named by the query-string keys, not by the text boxes, so the page's own
  ''' URL decides which record goes; on success it returns to the criteria list.
  ''' </summary>
  Private Sub Elimina()
    Dim _CriterioSurtido As New CriterioSurtido_Class

    _CriterioSurtido.IDCompania = Request.QueryString.Get("IDCompania")
    _CriterioSurtido.IDProducto = Trim(Request.QueryString.Get("IDProducto"))

    _CriterioSurtido.Elimina()
    If _CriterioSurtido.Err Then
      Common_Class.DisplayError(Me, _CriterioSurtido.ErrorStr)
    Else
      Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
      Response.Redirect("/LORSANIX/Catalogos/CriterioSurtido.aspx") 'regresamos a la pagina principal
    End If

    _CriterioSurtido = Nothing
  End Sub

  ''' <summary>
  ''' Saves, for the user in lblUsuario, a return URL under the Armado_ABC path plus ".Url" (the
  ''' same key shape ObtieneValores reads for this page), pointing back to this page in add mode.
  ''' </summary>
  Private Sub EscribeValores()
    Dim _VariablesPC As New VariablesPC_Class

    _VariablesPC.Escribe(lblUsuario.Text, "/LORSANIX/Catalogos/Armado_ABC.aspx.Url", "/LORSANIX/Catalogos/CriterioSurtido_ABC.aspx?IDCompania=0&IDProducto=0")
    If _VariablesPC.Err Then
      Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
    End If

  End Sub

  ''' <summary>
  ''' Resets the form for another add after a successful save. A product passed as _IDProducto stays
  ''' filled in and its name is looked up again; otherwise the product boxes are cleared.
  ''' </summary>
  Private Sub Inicializa()

    If Request.QueryString.Get("_IDProducto") = Nothing Then
      txtIDProducto.Text = Nothing
      txtNombreProducto.Text = Nothing
    Else
      txtIDProducto.Text = Request.QueryString.Get("_IDProducto")
      txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text)
    End If


    ' Indexes here must match the order LlenaCombos loads, so reordering a combo's entries there
    ' changes these defaults.
    ddlAplicaTipoContenedor.SelectedIndex = 1
    ddlTipoContenedorObligatorio.SelectedIndex = 1
    ddlAplicaEstadoCalidad.SelectedIndex = 0

    ddlEstadoCalidadObligatorio.SelectedIndex = 0
    ddlAplicaLote.SelectedIndex = 1
    ddlLoteObligatorio.SelectedIndex = 1
    ddlTipoLote.SelectedIndex = 0

    ddlAplicaArmado.SelectedIndex = 1
    ddlArmadoObligatorio.SelectedIndex = 1
    ddlAplicaCaducidad.SelectedIndex = 1
    ddlCaducidadObligatoria.SelectedIndex = 1

    txtDiasCaducidad.Text = Nothing

    ddlGeneraMovPiezas.SelectedIndex = 1
    ddlVerificaProductoSurtido.SelectedIndex = 1
    ddlVerificaProductoCarga.SelectedIndex = 1

    ddlPesar.SelectedIndex = 1
    txtPorcentajeCancelacion.Text = Nothing
    txtPorcentajeSurtidoAdicional.Text = Nothing


    ddlSurtidoConCajas.SelectedIndex = 1
    ddlSeparaLoteSurtido.SelectedIndex = 0
    ddlSolictaLoteSurtido.SelectedIndex = 0
    ddlSeparaDoctoSurtido.SelectedIndex = 0

    ddlNumeroSerieEmpaque.SelectedIndex = 1


  End Sub

  ''' <summary>
  ''' Copies every control into the object for both add and modify; keys are set by the caller
  ''' afterwards, because they come from different places in each mode.
  ''' </summary>
  Private Sub AsignaPropiedades(ByVal _CriterioSurtido As CriterioSurtido_Class)

    _CriterioSurtido.AplicaTipoContenedor = Trim(ddlAplicaTipoContenedor.SelectedValue)
    _CriterioSurtido.TipoContenedorObligatorio = Trim(ddlTipoContenedorObligatorio.SelectedValue)
    _CriterioSurtido.AplicaEstadoCalidad = Trim(ddlAplicaEstadoCalidad.SelectedValue)
    _CriterioSurtido.EstadoCalidadObligatorio = Trim(ddlEstadoCalidadObligatorio.SelectedValue)

    _CriterioSurtido.AplicaLote = Trim(ddlAplicaLote.SelectedValue)
    _CriterioSurtido.LoteObligatorio = Trim(ddlLoteObligatorio.SelectedValue)

    ' The first entry of ddlTipoLote (listed first as "Ninguno" in LlenaCombos) is stored as no
    ' lot type instead of its text.
    _CriterioSurtido.IDTipoLote = IIf(ddlTipoLote.SelectedIndex = 0, Nothing, Trim(ddlTipoLote.SelectedValue))

    _CriterioSurtido.AplicaArmado = Trim(ddlAplicaArmado.SelectedValue)
    _CriterioSurtido.ArmadoObligatorio = Trim(ddlArmadoObligatorio.SelectedValue)
    _CriterioSurtido.AplicaCaducidad = Trim(ddlAplicaCaducidad.SelectedValue)
    _CriterioSurtido.CaducidadObligatoria = Trim(ddlCaducidadObligatoria.SelectedValue)

    _CriterioSurtido.DiasCaducidad = SSi(txtDiasCaducidad.Text, Nothing, txtDiasCaducidad.Text)

    _CriterioSurtido.GeneraMovPiezas = Trim(ddlGeneraMovPiezas.SelectedValue)
    _CriterioSurtido.VerificaProductoSurtido = Trim(ddlVerificaProductoSurtido.SelectedValue)
    _CriterioSurtido.VerificaProductoCarga = Trim(ddlVerificaProductoCarga.SelectedValue)

    _CriterioSurtido.Pesar = Trim(ddlPesar.SelectedValue)
    _CriterioSurtido.PorcentajeCancelacion = SSi(txtPorcentajeCancelacion.Text, Nothing, txtPorcentajeCancelacion.Text)
    _CriterioSurtido.PorcentajeSurtidoAdicional = SSi(txtPorcentajeSurtidoAdicional.Text, Nothing, txtPorcentajeSurtidoAdicional.Text)

    _CriterioSurtido.SurtidoConCajas = Trim(ddlSurtidoConCajas.SelectedValue)
    _CriterioSurtido.SeparaLoteSurtido = Trim(ddlSeparaLoteSurtido.SelectedValue)
    _CriterioSurtido.SolicitaLoteSurtido = Trim(ddlSolictaLoteSurtido.SelectedValue)
    _CriterioSurtido.SeparaDoctoSurtido = Trim(ddlSeparaDoctoSurtido.SelectedValue)
    _CriterioSurtido.SolicitaLoteEmpaque = Trim(ddlSolicitaLoteEmpaque.SelectedValue)
    _CriterioSurtido.CapturaSeriesCarga = Trim(ddlSeriesCarga.SelectedValue)
    _CriterioSurtido.NumeroSerieEmpaque = Trim(ddlNumeroSerieEmpaque.SelectedValue)
  End Sub

  ''' <summary>
  ''' For an edit, refuses to save GeneraMovPiezas = "SI" unless the product has at least one
  ''' picking-aisle location with piece replenishment; a failed count or a count of 0 shows an error
  ''' and returns False, so Actualiza does not call Modifica.
  ''' </summary>
  Private Function ValidaModifica() As Boolean
    Dim _PasilloSurtido As New PasilloSurtido_Class
    Dim _Numero As Long

    If ddlGeneraMovPiezas.SelectedValue = "SI" Then
      _PasilloSurtido.IDCompania = CLng(txtIDCompania.Text)
      _PasilloSurtido.IDProducto = Trim(txtIDProducto.Text)
      _PasilloSurtido.IDTipoReposicion = TipoReposicion.Pieza
      ' Counts aisle locations matching the company, product and replenishment type set just
      ' above; all three must be set before this call.
      _Numero = _PasilloSurtido.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorProductoTipoReposicion)
      If Not _PasilloSurtido.Err Then
        If _Numero > 0 Then
          Return (True)
        Else
          Common_Class.DisplayError(Me, "No se puede modificar el valor de genera movimiento de piezas a SI por no existir una ubicacion de pasillo de surtido con tipo de reposicion piezas")
          Return (False)
        End If
      Else
        Common_Class.DisplayError(Me, _PasilloSurtido.ErrorStr)
        Return (False)
      End If
    Else
      Return (True)
    End If

  End Function

  ''' <summary>
  ''' Same check as ValidaModifica, but for a new record it never blocks on a count of 0: it
  ''' switches the combo to "NO" and still returns True. Only a failed count stops the add.
  ''' </summary>
  Private Function ValidaAgrega() As Boolean
    Dim _PasilloSurtido As New PasilloSurtido_Class
    Dim _Numero As Long

    If ddlGeneraMovPiezas.SelectedValue = "SI" Then
      _PasilloSurtido.IDCompania = CLng(txtIDCompania.Text)
      _PasilloSurtido.IDProducto = Trim(txtIDProducto.Text)
      _PasilloSurtido.IDTipoReposicion = TipoReposicion.Pieza
      _Numero = _PasilloSurtido.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorProductoTipoReposicion)
      If Not _PasilloSurtido.Err Then
        If _Numero > 0 Then
          Return (True)
        Else
          ' Example: the user picks "SI" and the count returns 0, so the combo becomes "NO";
          ' Actualiza must then read the combo again, because AsignaPropiedades already copied
          ' "SI".
          ddlGeneraMovPiezas.SelectedValue = "NO"
          Return (True)
        End If
      Else
        Common_Class.DisplayError(Me, _PasilloSurtido.ErrorStr)
        Return (False)
      End If
    Else
      Return (True)
    End If

  End Function

  ''' <summary>
  ''' Runs on Aceptar: fills the object from the controls, validates for the current mode, saves,
  ''' and then decides where the user goes next. _Resultado stays False when validation fails, so no
  ''' message is shown and no redirect happens.
  ''' </summary>
  Private Sub Actualiza()
    Dim _CriterioSurtido As New CriterioSurtido_Class
    Dim _Resultado As Boolean = False

    ' Done before validation, so a value that ValidaAgrega changes is not reflected here and has
    ' to be copied again further down.
    AsignaPropiedades(_CriterioSurtido)
    If Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDProducto") = "0" Then 'alta
      _Resultado = ValidaAgrega()
      If _Resultado Then
        ' Picks up the "NO" that ValidaAgrega may have forced, overwriting the value copied by
        ' AsignaPropiedades.
        _CriterioSurtido.GeneraMovPiezas = Trim(ddlGeneraMovPiezas.SelectedValue)
        ' New records take their keys from the text boxes, which hold the session company and the
        ' chosen product.
        _CriterioSurtido.IDCompania = txtIDCompania.Text
        _CriterioSurtido.IDProducto = Trim(txtIDProducto.Text)
        _CriterioSurtido.Agrega()
      End If
    Else 'actualizacion
      _Resultado = ValidaModifica()
      If _Resultado Then
        ' Edits take the keys from the query string, since the key boxes were made read-only by
        ' InhabilitaModifica.
        _CriterioSurtido.IDCompania = Request.QueryString.Get("IDCompania")
        _CriterioSurtido.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
        _CriterioSurtido.Modifica()
      End If
    End If

    If _Resultado Then
      If _CriterioSurtido.Err Then
        Common_Class.DisplayError(Me, _CriterioSurtido.ErrorStr)
      Else
        If Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDProducto") = "0" Then 'Alta
          Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
          ' chkArmado is hidden when the return URL is the criteria list; then, and when the box
          ' is unchecked, the page stays and is cleared for the next add.
          If Not chkArmado.Visible Then
            Inicializa()
          Else
            If chkArmado.Checked Then
              ' The return URL must be stored before redirecting, so the Armado_ABC page can come
              ' back here in add mode.
              EscribeValores()
              Response.Redirect("/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=0&_IDProducto=" & txtIDProducto.Text)
            Else
              Inicializa()
            End If
          End If
        Else
          Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
          Response.Redirect("/LORSANIX/Catalogos/CriterioSurtido.aspx") 'regresamos a la pagina principal
        End If
      End If
    End If

    _CriterioSurtido = Nothing
  End Sub

  ''' <summary>
  ''' Loads the record into the controls; each combo is positioned by matching the stored value with
  ''' Common_Class.BuscaEnCombo.
  ''' </summary>
  Private Sub AsignaControles(ByVal _CriterioSurtido As CriterioSurtido_Class)

    txtIDCompania.Text = _CriterioSurtido.IDCompania
    txtNombreCompania.Text = _CriterioSurtido.NombreCompania
    txtIDProducto.Text = _CriterioSurtido.IDProducto
    txtNombreProducto.Text = _CriterioSurtido.NombreProducto

    ddlAplicaTipoContenedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaTipoContenedor, _CriterioSurtido.AplicaTipoContenedor)
    ddlTipoContenedorObligatorio.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoContenedorObligatorio, _CriterioSurtido.TipoContenedorObligatorio)

    ddlAplicaEstadoCalidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaEstadoCalidad, _CriterioSurtido.AplicaEstadoCalidad)
    ddlEstadoCalidadObligatorio.SelectedIndex = Common_Class.BuscaEnCombo(ddlEstadoCalidadObligatorio, _CriterioSurtido.EstadoCalidadObligatorio)

    ddlAplicaLote.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaLote, _CriterioSurtido.AplicaLote)
    ddlLoteObligatorio.SelectedIndex = Common_Class.BuscaEnCombo(ddlLoteObligatorio, _CriterioSurtido.LoteObligatorio)

    ddlTipoLote.SelectedIndex = IIf(_CriterioSurtido.IDTipoLote = Nothing, ddlTipoLote.SelectedIndex = 0, Common_Class.BuscaEnCombo(ddlTipoLote, _CriterioSurtido.IDTipoLote))

    ddlAplicaArmado.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaArmado, _CriterioSurtido.AplicaArmado)
    ddlArmadoObligatorio.SelectedIndex = Common_Class.BuscaEnCombo(ddlArmadoObligatorio, _CriterioSurtido.ArmadoObligatorio)
    ddlAplicaCaducidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlAplicaCaducidad, _CriterioSurtido.AplicaCaducidad)
    ddlCaducidadObligatoria.SelectedIndex = Common_Class.BuscaEnCombo(ddlCaducidadObligatoria, _CriterioSurtido.CaducidadObligatoria)

    ' A stored 0 shows as an empty box; the same applies to both percentages below.
    txtDiasCaducidad.Text = IIf(_CriterioSurtido.DiasCaducidad = 0, Nothing, _CriterioSurtido.DiasCaducidad)

    ddlGeneraMovPiezas.SelectedIndex = Common_Class.BuscaEnCombo(ddlGeneraMovPiezas, _CriterioSurtido.GeneraMovPiezas)
    ddlVerificaProductoSurtido.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaProductoSurtido, _CriterioSurtido.VerificaProductoSurtido)
    ddlVerificaProductoCarga.SelectedIndex = Common_Class.BuscaEnCombo(ddlVerificaProductoCarga, _CriterioSurtido.VerificaProductoCarga)

    ddlPesar.SelectedIndex = Common_Class.BuscaEnCombo(ddlPesar, _CriterioSurtido.Pesar)
    txtPorcentajeCancelacion.Text = IIf(_CriterioSurtido.PorcentajeCancelacion = 0, Nothing, _CriterioSurtido.PorcentajeCancelacion)
    txtPorcentajeSurtidoAdicional.Text = IIf(_CriterioSurtido.PorcentajeSurtidoAdicional = 0, Nothing, _CriterioSurtido.PorcentajeSurtidoAdicional)

    ddlSurtidoConCajas.SelectedIndex = Common_Class.BuscaEnCombo(ddlSurtidoConCajas, _CriterioSurtido.SurtidoConCajas)
    ddlSeparaLoteSurtido.SelectedIndex = IIf(_CriterioSurtido.SeparaLoteSurtido = Nothing, ddlSeparaLoteSurtido.SelectedIndex = 0, Common_Class.BuscaEnCombo(ddlSeparaLoteSurtido, _CriterioSurtido.SeparaLoteSurtido))
    ddlSolictaLoteSurtido.SelectedIndex = IIf(_CriterioSurtido.SolicitaLoteSurtido = Nothing, ddlSolictaLoteSurtido.SelectedIndex = 0, Common_Class.BuscaEnCombo(ddlSolictaLoteSurtido, _CriterioSurtido.SolicitaLoteSurtido))
    ddlSeparaDoctoSurtido.SelectedIndex = IIf(_CriterioSurtido.SeparaDoctoSurtido = Nothing, ddlSeparaDoctoSurtido.SelectedIndex = 0, Common_Class.BuscaEnCombo(ddlSeparaDoctoSurtido, _CriterioSurtido.SeparaDoctoSurtido))
    ddlSolicitaLoteEmpaque.SelectedIndex = IIf(_CriterioSurtido.SolicitaLoteEmpaque = Nothing, ddlSolicitaLoteEmpaque.SelectedIndex = 0, Common_Class.BuscaEnCombo(ddlSolicitaLoteEmpaque, _CriterioSurtido.SolicitaLoteEmpaque))
    ddlSeriesCarga.SelectedIndex = IIf(_CriterioSurtido.CapturaSeriesCarga = Nothing, ddlSeriesCarga.SelectedIndex = 0, Common_Class.BuscaEnCombo(ddlSeriesCarga, _CriterioSurtido.CapturaSeriesCarga))
    ' With no stored value, index 1 is selected, which is the same default Inicializa uses for
    ' this combo.
    ddlNumeroSerieEmpaque.SelectedIndex = IIf(_CriterioSurtido.NumeroSerieEmpaque = Nothing, 1, Common_Class.BuscaEnCombo(ddlNumeroSerieEmpaque, _CriterioSurtido.NumeroSerieEmpaque))

  End Sub

  ''' <summary>
  ''' Edit-mode load: reads the record for the query-string keys and fills the controls only when
  ''' the read reports no error.
  ''' </summary>
  Private Sub refreshCampos()
    Dim _CriterioSurtido As New CriterioSurtido_Class
    'Buscando la información solicitada en la Base de Datos

    _CriterioSurtido.IDCompania = Request.QueryString.Get("IDCompania")
    _CriterioSurtido.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
    _CriterioSurtido.SeleccionaProceso()
    If _CriterioSurtido.Err Then
      Common_Class.DisplayError(Me, _CriterioSurtido.ErrorStr)
    Else
      AsignaControles(_CriterioSurtido)
    End If

    _CriterioSurtido = Nothing

  End Sub

  ''' <summary>
  ''' Add-mode start: the company comes from Session("Cia") and Session("CiaDesc"), chkArmado's
  ''' state is set up for this user and page, and a product passed as _IDProducto is filled in
  ''' together with its name.
  ''' </summary>
  Private Sub refreshCampos(ByVal bAlta As Boolean)

    txtIDCompania.Text = Session("Cia")
    txtNombreCompania.Text = Session("CiaDesc")
    chkArmado.Enabled = True
    Common_Class.IniciaIrURL(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkArmado)

    If Request.QueryString.Get("_IDProducto") <> Nothing Then
      txtIDProducto.Text = Request.QueryString.Get("_IDProducto")
      txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text)
    End If

  End Sub

  ''' <summary>
  ''' Fills the combos, with one call for each; every combo here must be loaded before
  ''' AsignaControles or Inicializa set any index.
  ''' </summary>
  Private Sub LlenaCombos()
    Common_Class.LlenacomboSN(ddlAplicaTipoContenedor, "NO")
    Common_Class.LlenacomboSN(ddlTipoContenedorObligatorio, "NO")
    Common_Class.LlenacomboSN(ddlAplicaEstadoCalidad, "SI")
    Common_Class.LlenacomboSN(ddlEstadoCalidadObligatorio, "SI")
    Common_Class.LlenacomboSN(ddlAplicaLote, "NO")
    Common_Class.LlenacomboSN(ddlLoteObligatorio, "NO")
    ' The comma-separated order becomes the index order that AsignaPropiedades relies on when it
    ' treats index 0 as no lot type.
    Common_Class.LlenacomboGral(ddlTipoLote, "Ninguno,LoteFabricante,LoteProveedor,LoteInterno")
    Common_Class.LlenacomboSN(ddlAplicaArmado, "NO")
    Common_Class.LlenacomboSN(ddlArmadoObligatorio, "NO")
    Common_Class.LlenacomboSN(ddlAplicaCaducidad, "NO")
    Common_Class.LlenacomboSN(ddlCaducidadObligatoria, "NO")
    Common_Class.LlenacomboSN(ddlGeneraMovPiezas, "NO")
    Common_Class.LlenacomboSN(ddlVerificaProductoSurtido, "NO")
    Common_Class.LlenacomboSN(ddlVerificaProductoCarga, "NO")
    Common_Class.LlenacomboSN(ddlPesar, "NO")
    Common_Class.LlenacomboSN(ddlSurtidoConCajas, "NO")
    Common_Class.LlenacomboGral(ddlSeparaLoteSurtido, "NO,LoteFabricante,LoteProveedor,LoteInterno")
    Common_Class.LlenacomboSN(ddlSolictaLoteSurtido, "NO")
    Common_Class.LlenacomboSN(ddlSeparaDoctoSurtido, "NO")
    Common_Class.LlenacomboSN(ddlSolicitaLoteEmpaque, "NO")
    Common_Class.LlenacomboSN(ddlSeriesCarga, "NO")
    Common_Class.LlenacomboSN(ddlNumeroSerieEmpaque, "NO")

  End Sub

  ''' <summary>
  ''' Read-only view for Detalle=SI: hides both buttons and locks the option controls.
  ''' </summary>
  Private Sub InhabilitaDetalle()
    cmdAceptar.Visible = False
    cmdBorrar.Visible = False
    ddlAplicaTipoContenedor.Enabled = False
    ddlTipoContenedorObligatorio.Enabled = False
    ddlAplicaEstadoCalidad.Enabled = False
    ddlEstadoCalidadObligatorio.Enabled = False
    ddlAplicaLote.Enabled = False
    ddlLoteObligatorio.Enabled = False
    ddlTipoLote.Enabled = False
    ddlAplicaArmado.Enabled = False
    ddlArmadoObligatorio.Enabled = False
    ddlAplicaCaducidad.Enabled = False
    ddlCaducidadObligatoria.Enabled = False
    Common_Class.NoEditable(txtDiasCaducidad)
    ddlGeneraMovPiezas.Enabled = False
    ddlVerificaProductoSurtido.Enabled = False
    ddlVerificaProductoCarga.Enabled = False
    ddlPesar.Enabled = False
    Common_Class.NoEditable(txtPorcentajeCancelacion)
    Common_Class.NoEditable(txtPorcentajeSurtidoAdicional)
    ddlSurtidoConCajas.Enabled = False
    ddlSeparaLoteSurtido.Enabled = False
    ddlSolictaLoteSurtido.Enabled = False
    ddlSeparaDoctoSurtido.Enabled = False
    ddlSeriesCarga.Enabled = False
    ddlNumeroSerieEmpaque.Enabled = False
  End Sub

  ''' <summary>
  ''' In edit mode the keys are fixed, so the key boxes are locked and the product picker is hidden.
  ''' </summary>
  Private Sub InhabilitaModifica()
    cmdBorrar.Disabled = False
    Common_Class.NoEditable(txtIDCompania)
    Common_Class.NoEditable(txtIDProducto)
    cmdProducto.Visible = False
    If Request.QueryString.Get("Detalle") = "SI" Then
      InhabilitaDetalle()
    End If
  End Sub

  ''' <summary>
  ''' Falls back to the per-user value stored under this page's path plus ".Url", which another page
  ''' (for example through EscribeValores) can set before sending the user here.
  ''' </summary>
  Private Sub ObtieneValores()
    Dim _VariablesPC As New VariablesPC_Class

    txtURL.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".Url")
    _VariablesPC = Nothing
  End Sub


#End Region

  ''' <summary>
  ''' Runs on every request. Failing the base check sends the user to the invalid-access page;
  ''' otherwise each button's visibility depends on its own extra permission value.
  ''' </summary>
  Private Sub ValidaPermisos()
    Dim _Seguridad As New Seguridad_Class

    If Page.IsPostBack Then
      _Seguridad.EliminaCookie(Page)
    End If


    If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 85) Then
      Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
    Else
      ' Both keys must differ from "0" for the edit permission to apply; otherwise the add
      ' permission governs cmdAceptar.
      If Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDProducto") <> "0" Then
        cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 85, 4)
      Else
        cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 85, 2)
      End If
      cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 85, 3)
    End If

    _Seguridad = Nothing
  End Sub

  ''' <summary>
  ''' ValidaPermisos runs before InhabilitaModifica, so detail mode can still hide buttons that the
  ''' permission check has just made visible.
  ''' </summary>
  Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

    ValidaPermisos()

    If Not Page.IsPostBack Then
      lblUsuario.Text = User.Identity.Name
      LlenaCombos()

      ' Edit mode needs both query keys to differ from "0"; any other combination loads the page
      ' as an add.
      If Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDProducto") <> "0" Then
        cmdAceptar.Value = "Modificar"
        InhabilitaModifica()
        refreshCampos()
      Else
        refreshCampos(True)
      End If

      ' A Url passed in the query string takes precedence over the stored one.
      txtURL.Text = Request.QueryString.Get("Url")
      If txtURL.Text = Nothing Then
        ObtieneValores()
      End If

      ' Coming from the criteria list hides the option to go on to Armado_ABC after an add.
      If (txtURL.Text = "/LORSANIX/Catalogos/CriterioSurtido.aspx") Then
        chkArmado.Visible = False
      Else
        chkArmado.Visible = True
      End If

    End If

  End Sub

  Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
    Actualiza()
  End Sub

  Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
    Elimina()
  End Sub

  ''' <summary>
  ''' Saves the checkbox state for this user and page through Common_Class.EscribeIrURL.
  ''' </summary>
  Private Sub chkArmado_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkArmado.CheckedChanged
    Common_Class.EscribeIrURL(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkArmado.Checked)
  End Sub
End Class
