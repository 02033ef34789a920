' This code runs a step-by-step handheld workflow for recording stock taken by hand from a set
' (pallet) as an inventory adjustment. The user enters a location, picks a product stored there,
' picks a set holding that product, and enters the quantity taken. The page then reserves the set,
' adjusts it, and exports the resulting internal movement document. The current step and the
' chosen set are kept per user in VariablesRF_Class keys (URL, FormaActual, Pallet, ProductoID,
' ProductoDesc, Cantidad, IDBodega, IDRol), not in view state, so each handler first checks with
' _ValidaForma that the posted form matches FormaActual. Errors are reported by writing to the
' shared lblErrorMsg label, and callers test whether it is empty to decide between continuing and
' showing frmError.
Imports System.Web.UI.MobileControls
Imports System.Data
Public Class ra_SurtidoAjuste
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Reason code passed to both AjustaConjunto calls in _AceptaSurtido.
    ''' </summary>
    Private Enum MotivoAjuste
        AjustePorSurtido = -4
    End Enum

    ''' <summary>
    ''' Reason class passed alongside MotivoAjuste to AjustaConjunto.
    ''' </summary>
    Private Enum ClaseMotivoAjuste
        Ajuste = 1
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse usando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Walks the request parameter keys in order and joins every key that begins with "_ctl". The
    ''' loop ends after it reaches the session cookie key or runs out of keys. Returns Nothing when
    ''' no key matches.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim contenidos As Double = 0
        Dim contenido As String = Nothing, contenidoDeFlujo As String = Nothing
        Do
            contenido = Page.Request.Params.Keys(CInt(contenidos))
            If InStr(contenido, "_ctl") = 1 Then contenidoDeFlujo = contenidoDeFlujo & contenido
            contenidos = contenidos + 1
        Loop While (contenidos < Page.Request.Params.Count) And contenido <> "ASP.NET_SessionId"
        Return contenidoDeFlujo
    End Function

    ''' <summary>
    ''' Exports the internal movement document created by a successful adjustment, using the
    ''' exportation exchange type. _Ajuste calls it only on the success branch.
    ''' </summary>
    Private Sub _Interfaz(ByVal _idDocumemtoMovimientoInterno As String)
        Dim loInterfaz As New Interfaz_Class
        loInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _idDocumemtoMovimientoInterno, Nothing)
    End Sub

    ''' <summary>
    ''' Releases the set reserved by ApartaConjuntoParaAjuste in _SolicitaCantidad, using the Pallet
    ''' value stored for the user. An error is appended rather than assigned, so an adjustment error
    ''' already written by _Ajuste stays visible.
    ''' </summary>
    Private Sub _RechazaConjuntoParaAjuste()
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim loAjuste As New Ajuste_Class
        Dim strIDConjunto As String = loVarRF.ObtieneValor(User.Identity.Name, "Pallet")
        Dim strIDUsuario As String = User.Identity.Name
        loAjuste.RechazaConjuntoParaAjuste(strIDConjunto, strIDUsuario)
        If loAjuste.Err Then lblNotificacionMsg.Text = lblNotificacionMsg.Text & loAjuste.ErrorStr
        loAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Finishes a surtido after AjustaConjunto has run, based on the adjustment's Err flag. In both
    ''' branches FormaActual goes back to frmSeleccionUbicacion, and the label is left non-empty. As
    ''' a result, cmdAceptaSurtido_Click shows frmError as a confirmation or error screen, and
    ''' cmdErrorAceptar_Click then resumes at location selection.
    ''' </summary>
    Private Sub _Ajuste(ByVal _Ajuste As Ajuste_Class)
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        If Not _Ajuste.Err Then
            ' Clears the chosen set's keys so the next pass cannot reuse the previous pallet or
            ' quantity.
            loVarRF.Elimina(User.Identity.Name, "Pallet")
            loVarRF.Elimina(User.Identity.Name, "ProductoID")
            loVarRF.Elimina(User.Identity.Name, "ProductoDesc")
            loVarRF.Elimina(User.Identity.Name, "Cantidad")
            lblNotificacionMsg.Text = "Exito en el surtido del producto"
            loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            ' Export happens only after the stored values are cleared and uses the document id
            ' produced by this adjustment.
            _Interfaz(_Ajuste.IDDocumentoMovimientoInterno)
        Else
            lblNotificacionMsg.Text = _Ajuste.ErrorStr
            ' On failure, the reservation made in _SolicitaCantidad is released so the set is not
            ' left held by this user.
            _RechazaConjuntoParaAjuste()
            loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        End If
        loVarRF = Nothing
    End Sub
    ''' <summary>
    ''' Chooses the adjustment type by comparing the entered quantity with the set's stored
    ''' quantity. Example: stored 10 and entered 10 gives AjusteACero (the whole set is taken),
    ''' while entered 4 gives AjusteAMenos. The entered quantity is passed in both cases.
    ''' _ValidaCantidad must have passed first, because the Double conversions below assume numeric
    ''' text.
    ''' </summary>
    Private Sub _AceptaSurtido()
        Dim txtCantidad As TextBox = PanelRegistraSurtido.Content.FindControl("txtCantidad")
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim loAjuste As New Ajuste_Class
        Dim strObserva As String = "Ajuste por Registrar Salida Manual"
        Dim strIDConjunto As String = loVarRF.ObtieneValor(User.Identity.Name, "Pallet")
        Dim strIDUsuario As String = User.Identity.Name
        ' IDRol is written by _UsuarioBodega during the first load of the workflow.
        Dim intRolID As Integer = loVarRF.ObtieneValor(User.Identity.Name, "IDRol")
        ' Cantidad was stored by _SolicitaCantidad from the list row the user chose.
        Dim dblCantidad As Double = Trim(loVarRF.ObtieneValor(User.Identity.Name, "Cantidad"))
        Dim dblNuevaCantidad As Double = Trim(txtCantidad.Text)
        If dblNuevaCantidad = dblCantidad Then
            loAjuste.AjustaConjunto(strIDConjunto, strIDUsuario, MotivoAjuste.AjustePorSurtido, ClaseMotivoAjuste.Ajuste, Ajuste_Class.TipoDeAjuste.AjusteACero, dblNuevaCantidad, intRolID, strObserva, Nothing, Nothing)
        Else
            loAjuste.AjustaConjunto(strIDConjunto, strIDUsuario, MotivoAjuste.AjustePorSurtido, ClaseMotivoAjuste.Ajuste, Ajuste_Class.TipoDeAjuste.AjusteAMenos, dblNuevaCantidad, intRolID, strObserva, Nothing, Nothing)
        End If
        _Ajuste(loAjuste)
        loAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure: text present, numeric,
    ''' greater than zero, not above the stored set quantity, and no comma. Example with stored
    ''' quantity 12: "5" passes, "0" fails as not greater than zero, and "13" fails as too large.
    ''' Because the comma test comes last, text containing a comma gets that message only if it has
    ''' already passed the numeric and range checks. On success the label is cleared, so callers
    ''' that test for empty text will proceed.
    ''' </summary>
    Private Function _ValidaCantidad() As Boolean
        Dim txtCantidad As TextBox = PanelRegistraSurtido.Content.FindControl("txtCantidad")
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim bolEsValida As Boolean = False
        ' Comparing a string with Nothing in Visual Basic treats an empty string as equal, so
        ' blank input takes the "Falta la cantidad" branch.
        If txtCantidad.Text.Trim <> Nothing Then
            If IsNumeric(txtCantidad.Text.Trim) Then
                Dim dblCantidadPallet As Double = Trim(loVarRF.ObtieneValor(User.Identity.Name, "Cantidad"))
                Dim dblCantidad As Double = txtCantidad.Text.Trim
                If dblCantidad > 0 Then
                    If dblCantidad <= dblCantidadPallet Then
                        Dim posicion As Int32 = 0
                        ' Searching from position 0 covers the whole trimmed text.
                        If txtCantidad.Text.Trim.IndexOf(",", posicion) = -1 Then
                            bolEsValida = True
                            lblNotificacionMsg.Text = Nothing
                        Else
                            lblNotificacionMsg.Text = "La cantidad solo acepta numeros y punto"
                        End If
                    Else
                        lblNotificacionMsg.Text = "La cantidad debe ser menor o igual a la cantidad del pallet"
                    End If
                Else
                    lblNotificacionMsg.Text = "La cantidad debe ser mayor a cero"
                End If
            Else
                lblNotificacionMsg.Text = "La cantidad debe ser numerica"
            End If
        Else
            lblNotificacionMsg.Text = "Falta la cantidad"
        End If
        loVarRF = Nothing
        Return bolEsValida
    End Function

    ''' <summary>
    ''' Reserves the chosen set for this user before asking for a quantity. Only when the
    ''' reservation succeeds does it fill the registration form, store the set's values for later
    ''' postbacks, and advance FormaActual. On failure it only writes the label, and
    ''' olConjuntos_command then shows frmError.
    ''' </summary>
    Private Sub _SolicitaCantidad(ByVal _IDConjunto As String, ByVal _IDProducto As String, ByVal _NombreProducto As String, ByVal _Cantidad As Double)
        Dim txtCantidad As TextBox = PanelRegistraSurtido.Content.FindControl("txtCantidad")
        Dim lblPallet As Label = PanelRegistraSurtido.Content.FindControl("lblPallet")
        Dim lblProductoID As Label = PanelRegistraSurtido.Content.FindControl("lblProductoID")
        Dim lblProductoDesc As Label = PanelRegistraSurtido.Content.FindControl("lblProductoDesc")
        Dim lblCantidad As Label = PanelRegistraSurtido.Content.FindControl("lblCantidad")
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim loAjuste As New Ajuste_Class
        loAjuste.ApartaConjuntoParaAjuste(_IDConjunto, User.Identity.Name)
        If Not loAjuste.Err Then
            txtCantidad.Text = Nothing
            lblPallet.Text = _IDConjunto
            lblProductoID.Text = _IDProducto
            lblProductoDesc.Text = _NombreProducto
            lblCantidad.Text = _Cantidad
            ' These stored values are what _ActivafrmRegistraSurtido, _ValidaCantidad,
            ' _AceptaSurtido and _RechazaConjuntoParaAjuste read on later requests.
            loVarRF.Escribe(User.Identity.Name, "Pallet", _IDConjunto)
            loVarRF.Escribe(User.Identity.Name, "ProductoID", _IDProducto)
            loVarRF.Escribe(User.Identity.Name, "ProductoDesc", _NombreProducto)
            loVarRF.Escribe(User.Identity.Name, "Cantidad", _Cantidad)
            loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmRegistraSurtido")
            _ActivaForma("frmRegistraSurtido")
        Else
            lblNotificacionMsg.Text = loAjuste.ErrorStr
        End If
        loAjuste = Nothing
        loVarRF = Nothing
    End Sub

    ''' <summary>
    ''' Loads the sets at the entered location that hold the chosen product, for the user's
    ''' warehouse and the company in Session("Cia"). Results are bound to olConjuntos. FormaActual
    ''' advances only when at least one row comes back; an empty result, an Err flag or an exception
    ''' each leave a message in the label instead.
    ''' </summary>
    Private Sub _ConsultaConjunto(ByVal _IDProducto As String)
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim olConsulta As ObjectList = PanelConsultaTarima.Content.FindControl("olConjuntos")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim loConjunto As New Conjunto_Class
        loVarRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        Dim rstDatos As DataSet = Nothing
        ' Because And evaluates both sides, Valor is checked even when Err is set. A Valor equal
        ' to an empty string also counts as missing.
        If Not loVarRF.Err And loVarRF.Valor <> Nothing Then
            Dim lngIDBodega As Long = loVarRF.Valor
            loConjunto.IDBodega = lngIDBodega
            loConjunto.IDCompania = CLng(Session("Cia"))
            loConjunto.IDUbicacion = txtUbicacionID.Text
            loConjunto.IDProducto = _IDProducto
            loConjunto.IDUsuario = User.Identity.Name
            Try
                rstDatos = loConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaParaRegistroSalida)
                If Not loConjunto.Err Then
                    If rstDatos.Tables(0).Rows.Count > 0 Then
                        olConsulta.DataSource = rstDatos
                        olConsulta.DataBind()
                        loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmConsultaConjunto")
                    Else
                        lblErrorMsg.Text = "La ubicación no contiene inventario en la bodega"
                    End If
                Else
                    lblErrorMsg.Text = loConjunto.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        ' The DataSet is disposed after binding, so the list keeps only what DataBind already
        ' copied into its items.
        loConjunto = Nothing
        loVarRF = Nothing
        If rstDatos IsNot Nothing Then
            rstDatos.Dispose()
            rstDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Loads the products stored at the entered location into olProductos. Returns True only when
    ''' rows were bound; every other outcome writes a message to the label and returns False.
    ''' </summary>
    Private Function _ConsultaProducto() As Boolean
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim olConsulta As ObjectList = PanelConsultaProducto.Content.FindControl("olProductos")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim loConjunto As New Conjunto_Class
        Dim rstDatos As DataSet = Nothing
        Dim lngIDBodega As Long
        Dim _Tiene_Inventario As Boolean = False
        loVarRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        If Not loVarRF.Err And loVarRF.Valor <> Nothing Then
            lngIDBodega = loVarRF.Valor
            loConjunto.IDBodega = lngIDBodega
            loConjunto.IDCompania = CLng(Session("Cia"))
            loConjunto.IDUbicacion = txtUbicacionID.Text.Trim
            Try
                rstDatos = loConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadProducto)
                If Not loConjunto.Err Then
                    If rstDatos.Tables(0).Rows.Count > 0 Then
                        olConsulta.DataSource = rstDatos
                        olConsulta.DataBind()
                        _Tiene_Inventario = True
                    Else
                        lblErrorMsg.Text = "La ubicación no contiene inventario en la bodega"
                    End If
                Else
                    lblErrorMsg.Text = loConjunto.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        loConjunto = Nothing
        loVarRF = Nothing
        If rstDatos IsNot Nothing Then
            rstDatos.Dispose()
            rstDatos = Nothing
        End If
        Return _Tiene_Inventario
    End Function

    ''' <summary>
    ''' First confirms that the location exists in the user's warehouse, which is signalled by no
    ''' Err after SeleccionaProceso, and then loads its products. The page moves to
    ''' frmConsultaProducto only when products were found and no message was written along the way.
    ''' </summary>
    Private Sub _ConsultaUbicacion()
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim loUbicacion As New Ubicacion_Class
        loVarRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        If Not loVarRF.Err And loVarRF.Valor <> Nothing Then
            Dim lngIDBodega As Long = loVarRF.Valor
            loUbicacion.IDBodega = lngIDBodega
            loUbicacion.IDUbicacion = txtUbicacionID.Text.Trim
            loUbicacion.SeleccionaProceso()
            If Not loUbicacion.Err Then
                If _ConsultaProducto() Then
                    If lblNotificacionMsg.Text = Nothing Then
                        loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmConsultaProducto")
                        _ActivaForma("frmConsultaProducto")
                    End If
                End If
            Else
                lblNotificacionMsg.Text = loUbicacion.ErrorStr
            End If
        Else
            lblNotificacionMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        loUbicacion = Nothing
        loVarRF = Nothing
    End Sub

    ''' <summary>
    ''' Accepts only non-empty numeric location text and stores it as IDUbicacion for the user. Each
    ''' rejection writes its own message for the error form.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim bolEsValida As Boolean = False
        If Trim(txtUbicacionID.Text) <> Nothing Then
            If IsNumeric(Trim(txtUbicacionID.Text)) Then
                bolEsValida = True
                loVarRF.Escribe(User.Identity.Name, "IDUbicacion", Trim(txtUbicacionID.Text))
            Else
                lblNotificacionMsg.Text = "La ubicación debe ser un valor numérico"
            End If
        Else
            lblNotificacionMsg.Text = "Falta la ubicación"
        End If
        loVarRF = Nothing
        Return bolEsValida
    End Function
    ''' <summary>
    ''' Guards against browser back or refresh. It returns True only when the stored URL is this
    ''' page and the stored FormaActual equals the form the posting control belongs to. Example: the
    ''' user is on frmRegistraSurtido, goes back to the location form and submits.
    ''' cmdAceptaUbicacion_Click passes "frmSeleccionUbicacion", which differs from FormaActual, so
    ''' frmError is shown, and its accept button resumes at frmRegistraSurtido.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim loVarRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bolEsValida As Boolean
        If loVarRF.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/SalidaManual/ra_SurtidoAjuste.aspx" Then
            loVarRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> loVarRF.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                bolEsValida = False
            Else
                bolEsValida = True
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            bolEsValida = False
        End If
        loVarRF = Nothing
        Return bolEsValida
    End Function

    ''' <summary>
    ''' Runs when frmError is accepted. If this page owns the workflow, it reactivates the step
    ''' stored in FormaActual; otherwise it redirects to the page stored in URL.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim loVarRF As New VariablesRF_Class
        Dim strURL As String = loVarRF.ObtieneValor(User.Identity.Name, "URL")
        If strURL = "/LORSANIX/Radio/SalidaManual/ra_SurtidoAjuste.aspx" Then
            loVarRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(loVarRF.Valor)
        Else
            RedirectToMobilePage(strURL)
        End If
        loVarRF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every per-user variable before leaving. On the next entry FormaActual is therefore
    ''' missing, and Page_Load re-runs the warehouse and role setup.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim loVarRFLimpia As New VariablesRF_Class With {.IDUsuario = User.Identity.Name}
        loVarRFLimpia.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        loVarRFLimpia = Nothing
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub
    ''' <summary>
    ''' Public entry point that forwards to the private form dispatcher.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    ''' <summary>
    ''' Rebuilds the registration form from the stored per-user values rather than view state. This
    ''' lets it render correctly when reached through _ErrorResume or a fresh load.
    ''' </summary>
    Private Sub _ActivafrmRegistraSurtido()
        Dim txtCantidad As TextBox = PanelRegistraSurtido.Content.FindControl("txtCantidad")
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblPallet As Label = PanelRegistraSurtido.Content.FindControl("lblPallet")
        Dim lblProductoID As Label = PanelRegistraSurtido.Content.FindControl("lblProductoID")
        Dim lblProductoDesc As Label = PanelRegistraSurtido.Content.FindControl("lblProductoDesc")
        Dim lblCantidad As Label = PanelRegistraSurtido.Content.FindControl("lblCantidad")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        txtCantidad.Text = Nothing
        txtUbicacionID.Text = Nothing
        lblPallet.Text = loVarRF.ObtieneValor(User.Identity.Name, "Pallet")
        lblProductoID.Text = loVarRF.ObtieneValor(User.Identity.Name, "ProductoID")
        lblProductoDesc.Text = loVarRF.ObtieneValor(User.Identity.Name, "ProductoDesc")
        lblCantidad.Text = loVarRF.ObtieneValor(User.Identity.Name, "Cantidad")
        lblError.Text = Nothing
        loVarRF = Nothing
        ActiveForm = frmRegistraSurtido
    End Sub

    ''' <summary>
    ''' Clears the message and shows the set list; the list content comes from the binding done in
    ''' _ConsultaConjunto.
    ''' </summary>
    Private Sub _ActivafrmDatosConjunto()
        Dim olDatos As ObjectList = PanelConsultaProducto.Content.FindControl("olConjuntos")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        lblError.Text = Nothing
        ActiveForm = frmConsultaConjunto
    End Sub

    ''' <summary>
    ''' Clears the message and shows the product list bound by _ConsultaProducto.
    ''' </summary>
    Private Sub _ActivafrmDatosProducto()
        Dim olDatos As ObjectList = PanelConsultaProducto.Content.FindControl("olProductos")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        lblError.Text = Nothing
        ActiveForm = frmConsultaProducto
    End Sub

    ''' <summary>
    ''' Resets the location entry and message so each pass starts empty.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        txtUbicacionID.Text = Nothing
        lblError.Text = Nothing
        ActiveForm = frmSeleccionUbicacion
    End Sub

    ''' <summary>
    ''' Maps a stored form name to its activation routine. Any unrecognised value, including
    ''' Nothing, falls back to location selection. "frmMenu" clears the user's state and leaves the
    ''' page.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmConsultaProducto"
                _ActivafrmDatosProducto()
            Case "frmConsultaConjunto"
                _ActivafrmDatosConjunto()
            Case "frmRegistraSurtido"
                _ActivafrmRegistraSurtido()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                ActiveForm = frmError
            Case "frmNoAcceso"
                ActiveForm = frmNoAcceso
            Case Else
                _ActivafrmSeleccionUbicacion()
        End Select
    End Sub

    ''' <summary>
    ''' Requires the user to have exactly one warehouse and stores its id as IDBodega, which every
    ''' query on this page reads. Any row count other than 1, including zero, takes the
    ''' configuration-error branch. It also keeps the role consistent in both directions between
    ''' Session("Rol") and the stored IDRol.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        Dim losUsuarioBodega As New UsuarioBodegaCompania_Class
        Dim strusuario As String = User.Identity.Name
        Dim bolResult As Boolean = True
        Dim rstDatos As DataSet
        lblError.Text = Nothing
        losUsuarioBodega.IDUsuario = strusuario
        rstDatos = losUsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not losUsuarioBodega.Err Then
            If rstDatos.Tables(0).Rows.Count = 1 Then
                Dim PBodegaID As Long = rstDatos.Tables(0).Rows(0)("IDBodega")
                loVarRF.Escribe(User.Identity.Name, "IDBodega", PBodegaID.ToString)
                ' If the session lost its role, it is restored from IDRol; otherwise the session
                ' role is written to IDRol, which _AceptaSurtido reads later.
                If Session("Rol") = Nothing Then
                    loVarRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not loVarRF.Err Then
                        Session("Rol") = CLng(loVarRF.Valor)
                    Else
                        bolResult = False
                    End If
                Else
                    loVarRF.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                If Not bolResult Then lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
            Else
                bolResult = False
                lblError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            bolResult = False
            lblError.Text = losUsuarioBodega.ErrorStr
        End If
        losUsuarioBodega = Nothing
        loVarRF = Nothing
        If rstDatos IsNot Nothing Then
            rstDatos.Dispose()
            rstDatos = Nothing
        End If
        Return bolResult
    End Function

    ''' <summary>
    ''' Checks module access for the user and session role, and records the outcome as PermisoModulo
    ''' SI or NO. When InicioProceso is False, the message adds role and user details. Page_Load
    ''' calls it with True.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim loValidaPermisos As New Seguridad_Class
        Dim lblNoAcceso As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim loVarRF As New VariablesRF_Class
        Dim bolTienePermiso As Boolean = False
        If Not loValidaPermisos.Valida(User.Identity.Name, Session("Rol"), 1, 8, 33, 5) Then
            lblNoAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblNoAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblNoAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblNoAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            loVarRF.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            loVarRF.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            bolTienePermiso = True
        End If
        loVarRF = Nothing
        Return bolTienePermiso
    End Function

#Region "Listeners"
    ''' <summary>
    ''' Goes back to the menu without deleting the stored variables, unlike _MenuPrincipal.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' Handles the Surtir command on a product row, where column 1 holds the product id. An empty
    ''' label after _ConsultaConjunto means rows were bound and FormaActual already advanced.
    ''' </summary>
    Public Sub olProductos_command(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmConsultaProducto") Then
            If e.CommandName = "Surtir" Then
                Dim _IDProducto As String = e.ListItem.Item(1)
                _ConsultaConjunto(_IDProducto)
                If lblError.Text = Nothing Then
                    _ActivaForma("frmConsultaConjunto")
                Else
                    _ActivaForma("frmError")
                End If
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Handles Registrar on a set row. Columns 0 to 3 hold set id, product id, product name and
    ''' quantity. On success _SolicitaCantidad has already activated the registration form, so only
    ''' the failure case needs a form change here.
    ''' </summary>
    Public Sub olConjuntos_command(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmConsultaConjunto") Then
            If e.CommandName = "Registrar" Then
                Dim _idConjunto As String = e.ListItem.Item(0)
                Dim _idProducto As String = e.ListItem.Item(1)
                Dim _nombreProducto As String = e.ListItem.Item(2)
                Dim _Cantidad As Double = e.ListItem.Item(3)
                _SolicitaCantidad(_idConjunto, _idProducto, _nombreProducto, _Cantidad)
                If lblError.Text <> Nothing Then _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Adds the Surtir command when the product list shows its commands. The IndexOf check keeps
    ''' repeated calls from adding it twice.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olProductos As ObjectList = PanelConsultaProducto.Content.FindControl("olProductos")
        If olProductos.Commands.IndexOf(cmdSurtir.Name) = -1 Then olProductos.Commands.Add(cmdSurtir)
    End Sub

    ''' <summary>
    ''' Same single-add pattern for the Registrar command on the set list.
    ''' </summary>
    Public Sub addCommandRegistro(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olTarimas As ObjectList = PanelConsultaTarima.Content.FindControl("olConjuntos")
        If olTarimas.Commands.IndexOf(cmdRegistro.Name) = -1 Then olTarimas.Commands.Add(cmdRegistro)
    End Sub


    ''' <summary>
    ''' Validates the location and then looks it up. Any text left in the label at the end sends the
    ''' user to frmError.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmSeleccionUbicacion") Then
            If _ValidaUbicacion() Then
                _ConsultaUbicacion()
                If lblNotificacionMsg.Text <> Nothing Then _ActivaForma("frmError")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Leaving from the first step goes through frmMenu, which clears all stored state.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSeleccionUbicacion") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Resets the workflow to location selection without the sequence check that the other handlers
    ''' apply.
    ''' </summary>
    Public Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim loVarRF As New VariablesRF_Class
        loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        _ActivaForma("frmSeleccionUbicacion")
    End Sub
    ''' <summary>
    ''' Any label text after _AceptaSurtido, including the success message written by _Ajuste, shows
    ''' frmError. That form therefore doubles as the confirmation screen.
    ''' </summary>
    Public Sub cmdAceptaSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loAjuste As New Ajuste_Class
        If _ValidaForma("frmRegistraSurtido") Then
            If _ValidaCantidad() Then
                _AceptaSurtido()
                If lblNotificacionMsg.Text <> Nothing Then _ActivaForma("frmError")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Cancelling releases the reserved set. The page returns to location selection only if the
    ''' release reported no error.
    ''' </summary>
    Public Sub cmdCancelaSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblNotificacionMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loVarRF As New VariablesRF_Class
        If _ValidaForma("frmRegistraSurtido") Then
            _RechazaConjuntoParaAjuste()
            If lblNotificacionMsg.Text = Nothing Then
                loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivaForma("frmSeleccionUbicacion")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        loVarRF = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' These commands are recreated on every load so the ShowCommands handlers always have
    ''' instances to add.
    ''' </summary>
    Public cmdSurtir As ObjectListCommand
    Public cmdRegistro As ObjectListCommand
    ''' <summary>
    ''' Setup runs only on the first GET; postbacks go straight to the handlers. On that first GET
    ''' it checks permission, redirects if another page owns the user's workflow, claims the
    ''' workflow for this page, and then either resumes at the stored step or, when FormaActual is
    ''' missing, sets up the warehouse and role and starts at location selection. Styling is applied
    ''' to whichever form ends up active.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim loVarRF As New VariablesRF_Class
        cmdSurtir = New ObjectListCommand("Surtir", "Surtir")
        cmdRegistro = New ObjectListCommand("Registrar", "Registrar")
        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                loVarRF.SeleccionaProceso(User.Identity.Name, "URL")
                If Not loVarRF.Err And loVarRF.Valor <> Nothing Then
                    If loVarRF.Valor <> "/LORSANIX/Radio/SalidaManual/ra_SurtidoAjuste.aspx" Then
                        RedirectToMobilePage(loVarRF.Valor)
                    End If
                End If
                loVarRF.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/SalidaManual/ra_SurtidoAjuste.aspx")
                loVarRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
                ' An Err while reading FormaActual is taken to mean the workflow is new for this
                ' user.
                If Not loVarRF.Err Then
                    _ActivaForma(loVarRF.Valor)
                Else
                    If Not _UsuarioBodega() Then
                        ' FormaActual is set to frmMenu so that accepting the error form goes
                        ' through _ErrorResume to _MenuPrincipal, which clears state and leaves.
                        loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        loVarRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        _ActivaForma("frmSeleccionUbicacion")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If
        loVarRF = Nothing
        AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' When view state has expired, the user is sent to the timeout page instead of the postback
    ''' being processed.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
