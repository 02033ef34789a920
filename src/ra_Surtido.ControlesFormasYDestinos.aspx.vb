' Handles screen navigation and data loading for the picking workflow on a mobile radio page. The
' current screen name is kept per user in the "FormaActual" variable through VariablesRF_Class.
' _ActivaForma maps a screen name to an activation routine, and most of those routines clear their
' inputs with _LimpiaControles before setting ActiveForm. _ValidaForma checks an incoming screen
' against that same stored name, and _errorResume uses it to return to the correct screen. The
' routines share the _DatosSurtir, _ctColaTarea and _nDestinos fields, so values loaded by one
' routine are seen by the next.
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.MobileControls

Partial Public Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Every control is looked up before the Select, whatever form is named, and only the matching
    ''' form's controls are cleared. A form name with no Case changes nothing.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim txtEquipoID As MobileControls.TextBox = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        Dim txtEstacionID As MobileControls.TextBox = PanelSeleccionEstacion.Content.FindControl("txtEstacion")
        Dim txtAndenID As MobileControls.TextBox = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim cmdVistaSorter As MobileControls.Command = PanelSeleccionAnden.Content.FindControl("cmdVistaSorter")
        Dim txtEtiquetaM As MobileControls.TextBox = PanelEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        Dim lblLocSector As MobileControls.Label = PanelLocalidadInicial.Content.FindControl("lblSector")
        Dim lblLocPasillo As MobileControls.Label = PanelLocalidadInicial.Content.FindControl("lblPasillo")
        Dim lblLocLado As MobileControls.Label = PanelLocalidadInicial.Content.FindControl("lblLado")
        Dim lblLocXY As MobileControls.Label = PanelLocalidadInicial.Content.FindControl("lblXY")
        Dim lblNombre As MobileControls.Label = PanelLocalidadInicial.Content.FindControl("lblNombreUbicacion")
        Dim txtLocalidadConfirma As MobileControls.TextBox = PanelLocalidadInicial.Content.FindControl("txtLocalidadConfirma")
        Dim lblValProdDesc As MobileControls.Label = PanelValidaProducto.Content.FindControl("lblValProdDesc")
        Dim lblValProdCod As MobileControls.Label = PanelValidaProducto.Content.FindControl("lblValProdCod")
        Dim txtValProducto As MobileControls.TextBox = PanelValidaProducto.Content.FindControl("txtValProducto")
        Dim lblAndenDesc As MobileControls.Label = PanelConfirmacionAnden.Content.FindControl("lblAndenDesc")
        Dim txtAndenConf As MobileControls.TextBox = PanelConfirmacionAnden.Content.FindControl("txtAndenConf")
        Dim txtIDDocumento As MobileControls.TextBox = PanelSolicitaDocumento.Content.FindControl("txtIDDocumento")

        Select Case NombreForma
            Case "frmSeleccionEquipo" : txtEquipoID.Text = Nothing
            Case "frmSeleccionEstacion" : txtEstacionID.Text = Nothing
            Case "frmSeleccionAnden"
                txtAndenID.Text = Nothing
                ' The sorter view command is shown only when the company in the session belongs to
                ' the "GALVAREL" subproject. It is re-evaluated every time the dock form is reset.
                Select Case Common_Class.ObtieneSubProyecto(CType(Me.Context.Session("Cia"), String))
                    Case "GALVAREL"
                        cmdVistaSorter.Visible = True
                    Case Else
                        cmdVistaSorter.Visible = False
                End Select
            Case "frmEtiquetaMaestra" : txtEtiquetaM.Text = Nothing
            Case "frmLocalidadInicial"
                lblLocSector.Text = Nothing
                lblLocPasillo.Text = Nothing
                lblLocLado.Text = Nothing
                lblLocXY.Text = Nothing
                lblNombre.Text = Nothing
                txtLocalidadConfirma.Text = Nothing
            Case "frmValidaProducto"
                lblValProdDesc.Text = Nothing
                lblValProdCod.Text = Nothing
                txtValProducto.Text = Nothing
            Case "frmConfirmacionAnden"
                lblAndenDesc.Text = Nothing
                txtAndenConf.Text = Nothing
            Case "frmSolicitaDocumento" : txtIDDocumento.Text = Nothing
        End Select

    End Sub


    ''' <summary>
    ''' If the location is a picking-aisle location (use 2) and the task requires forced restock, a
    ''' priority restock is requested for the task's origin location and product. The task is then
    ''' released so the operator can move on to another task.
    ''' </summary>
    Private Sub _ProcesaNoHayProductoEnLocalidad()
        Dim lblErrorMsg As MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim vrf As New VariablesRF_Class
        Dim dts As New DesgloseDetalleTareaSurtido_Class
        Dim dt As New DetalleTareaSurtido_Class
        Dim u As New Ubicacion_Class
        Dim rsz As New Resurtido_Class

        Dim liLiberaTareaParaProcesar As Integer = 1

        ' The warehouse and location come from the user's RF variables, so they must be written
        ' before this screen is reached.
        u.IDBodega = CInt(CLng(vrf.ObtieneValor(Me.User.Identity.Name, "IDBodega")))
        u.IDUbicacion = vrf.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        u.SeleccionaProceso()
        If Not u.Err Then
            If u.IDUsoUbicacion = 2 Then 'Ubicación de pasillo se surtido
                dts.IDTarea = vrf.ObtieneValor(Me.User.Identity.Name, "IDTarea")

                If dts.TieneForzarReabastoEnSurtido Then
                    dt.IDTarea = dts.IDTarea
                    dt.SeleccionaProceso()
                    If Not dt.Err Then
                        Dim strIDResurtido As String

                        ' RellenaPS is set to "SI" before the request, so the restock call sees
                        ' it. The returned restock ID is received into strIDResurtido.
                        rsz.RellenaPS = "SI"
                        rsz.SolicitaResurtidoConPrioridad(Nothing, dt.IDBodega, _
                            dt.IDUbicacionOrigen, dt.IDCompania, dt.IDProducto, _
                            strIDResurtido)
                        ' The aisle priority is stored per user so later requests in the flow can
                        ' read it.
                        vrf.Escribe(Me.User.Identity.Name, "PrioridadPasilloSurtido", dt.PrioridadPasilloSurtido.ToString)
                    End If
                End If
            End If
        End If

        If liLiberaTareaParaProcesar = 1 Then
            ' If the task is released, the flow continues with another task. If not, the error
            ' form is shown.
            If _LiberaTareaParaProcesar() = True Then
                _SurteOtraTarea()
            Else
                ActiveForm = frmError
            End If

        Else  'la localidad de origen es de pasillo de surtido
            LiberaUbicacion(u.IDBodega, u.IDUbicacion)
            vrf.Elimina(Me.User.Identity.Name, "IDUbicacionAnterior")
            vrf.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
            lblErrorMsg.Text = "Solicite que resurtan la ubicación de pasillo se surtido para el producto " & dt.IDProducto & " para continuar"
            ActiveForm = frmError
        End If

        vrf = Nothing
        dts = Nothing
        dt = Nothing
        u = Nothing
        rsz = Nothing
    End Sub
    ''' <summary>
    ''' Routes a stored or requested screen name to its activation routine. Any name without a Case
    ''' goes to dock selection.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Dim vrf As New VariablesRF_Class
        Select Case NombreForma
            Case "frmConfirmaUbicacionEmpaque" : ActiveForm = frmConfirmaUbicacionEmpaque
            Case "frmSeleccionAnden" : Call _ActivafrmSeleccionAnden()
            Case "frmSeleccionEquipo" : Call _ActivafrmSeleccionEquipo()
            Case "frmSeleccionEstacion" : Call _ActivafrmSeleccionEstacion()
            Case "frmEtiquetaMaestra" : Call _ActivafrmEtiquetaMaestra()
            Case "frmLocalidadInicial" : Call _ActivafrmLocalidadInicial()
            Case "frmValidaProducto" : Call _ActivafrmValidaProducto()
            ' When there are no more tasks, or the weight and volume limit is reached, the next
            ' step depends on whether anything was picked. If "YaSurtio" is "SI", the dock
            ' confirmation is shown. Otherwise the RF equipment is released and the process type
            ' decides the next step: "Emb" goes to dock selection, "Doc" goes to document request,
            ' and anything else returns to the menu.
            Case "NoHayTareas", "PesoVolumenCompleto"
                _DatosSurtir.YaSurtio = vrf.ObtieneValor(Me.User.Identity.Name, "YaSurtio")
                If _DatosSurtir.YaSurtio = "SI" Then
                    ' FormaActual is written before the form is activated so the next postback
                    ' passes _ValidaForma for that screen.
                    vrf.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
                    Call _ActivafrmConfirmacionAnden()
                Else
                    LiberaEquipoRF(Me.User.Identity.Name)
                    Dim strTipoProceso As String
                    strTipoProceso = vrf.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
                    Select Case strTipoProceso
                        Case "Emb"
                            vrf.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                            Call _ActivafrmSeleccionAnden()
                        Case "Doc"
                            vrf.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaDocumento")
                            Call _ActivafrmSolicitaDocumento()
                        Case Else
                            _goBack()
                    End Select
                End If

            Case "frmSeleccionProducto" : Call _ActivafrmSeleccionProducto()
            Case "frmConfirmacionAnden" : Call _ActivafrmConfirmacionAnden()
            ' This screen name is stored by _ActivafrmSolicitaPallet when the task queue reports
            ' an error, so resuming from that error runs the restock and release logic.
            Case "NoHayProductoEnLocalidad" : Call _ProcesaNoHayProductoEnLocalidad()
            Case "frmConfirmaCierreTarea" : Call _ActivafrmConfirmaCierreTarea()
            Case "frmSeleccionaDestino" : Call _ActivafrmSeleccionaDestino()
            Case "frmSeleccionDestinoVista" : Call _ActivafrmSeleccionDestinoVista()
            Case "frmDetalleSurtido" : _ActivafrmDetalleSurtido()
            Case "frmSeleccionEstacionVista" : _ActivafrmSeleccionEstacionVista()
            Case "frmConfirmaSalirSurtido" : ActiveForm = frmConfirmaSalirSurtido
            Case "frmSolicitaDocumento" : Call _ActivafrmSolicitaDocumento()
            Case "frmSolicitaPallet" : Call _ActivafrmSolicitaPallet()
            Case "frmVistaDocumento" : Call _ActivafrmVistaDocumento()
            Case "frmTareasReprocesando" : _ActivafrmTareasReprocesando()
            Case "Menu"
                _goBack()
            Case Else : Call _ActivafrmSeleccionAnden()
        End Select
    End Sub


    ''' <summary>
    ''' Lists the released, unclosed outgoing documents for the user's warehouse and the session
    ''' company. If the list is empty, FormaActual is set back to the document request so the error
    ''' screen resumes there.
    ''' </summary>
    Private Sub _ActivafrmVistaDocumento()
        Dim vrf As New VariablesRF_Class
        Dim lblErrorMsg As MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim olVistas As MobileControls.ObjectList = _
            PnlVistaDocumento.Content.FindControl("olVistaDocumentos")

        Dim ds As DataSet
        Dim docSalida As DocumentoSalida_Class

        docSalida = _
            New DocumentoSalida_Class With _
                {.IDBodega = CLng(vrf.ObtieneValor(Me.User.Identity.Name, "IDBodega")), _
                .IDCompania = CLng(Me.Session("Cia"))}
        ds = docSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosEnEmbarqueLiberadosSinCerrar)

        ' This line reads the first table of the returned DataSet, so the query must return at
        ' least one table.
        If ds.Tables(0).Rows.Count > 0 Then
            olVistas.DataSource = ds
            olVistas.DataBind()
            ActiveForm = frmVistaDocumento
        Else
            lblErrorMsg.Text = "No existen documentos por surtir."
            vrf.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaDocumento")
            ActiveForm = frmError
        End If
        ds = Nothing
        vrf = Nothing
    End Sub

    ''' <summary>
    ''' FormaSubMenu is read before all of the user's RF variables are deleted, because deleting
    ''' first would lose the submenu to return to.
    ''' </summary>
    Private Sub _goBack()
        Const cnSubMenu As String = "SubMenu"
        Dim vrf As New VariablesRF_Class With {.IDUsuario = Me.User.Identity.Name}
        Dim strFormaSubMenu As String
        strFormaSubMenu = vrf.ObtieneValor(Me.User.Identity.Name, "FormaSubMenu")
        vrf.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        ' In VB a string compared with Nothing is also equal when it is empty. A missing or empty
        ' submenu therefore falls back to the "TareaAutomatica" submenu.
        If strFormaSubMenu = Nothing Then
            Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx" & "?" & cnSubMenu & "=" & "TareaAutomatica")
        Else
            Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx" & "?" & cnSubMenu & "=" & strFormaSubMenu)
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the user's stored URL is this page and the stored FormaActual equals
    ''' the given screen name. For example, if a browser Back posts frmSeleccionAnden while
    ''' FormaActual is frmValidaProducto, the result is False and the sequence message is set on the
    ''' error label.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim vrf As New VariablesRF_Class
        Dim lblErrorMsg As MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim boOK As Boolean

        If vrf.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx" Then
            vrf.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> vrf.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                boOK = False
            Else
                boOK = True
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            boOK = False
        End If

        vrf = Nothing

        Return boOK
    End Function

    ''' <summary>
    ''' The user must map to exactly one warehouse. That warehouse is stored in _DatosSurtir and in
    ''' the "IDBodega" RF variable, which later routines read.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblErrorMsg As MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim strUsuario As String = Me.User.Identity.Name
        Dim boOK As Boolean = True
        Dim ds As DataSet
        Dim usrBodegaCia As New UsuarioBodegaCompania_Class
        Dim vrf As New VariablesRF_Class

        ' The message is cleared first so that only this check's outcome is left on the error
        ' label.
        lblErrorMsg.Text = Nothing

        With usrBodegaCia
            .IDUsuario = strUsuario
            ds = .Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

            If Not .Err Then
                ' Any row count other than one, including zero, fails with the configuration
                ' message.
                If ds.Tables(0).Rows.Count = 1 Then
                    _DatosSurtir.IDBodega = CType(ds.Tables(0).Rows(0).Item("IDBodega"), Long)
                    vrf.Escribe(Me.User.Identity.Name, "IDBodega", _DatosSurtir.IDBodega.ToString)

                    ' The role is kept in both the session and the RF variables. An empty session
                    ' role is restored from the RF variable, and a role that cannot be read fails
                    ' the check. When the session already holds a role, the RF variable "IDRol" is
                    ' written from the session's "Rol" entry.
                    If Me.Session("IDRol") = Nothing Then
                        vrf.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                        If Not vrf.Err Then
                            Me.Session("IDRol") = CType(vrf.Valor, Long)
                        Else
                            boOK = False
                        End If
                    Else
                        vrf.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                    End If

                    If boOK = False Then
                        lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    End If
                Else
                    boOK = False
                    lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                End If
            Else
                boOK = False
                lblErrorMsg.Text = .ErrorStr
            End If
        End With

        usrBodegaCia = Nothing
        vrf = Nothing

        ' The DataSet is disposed only after the warehouse value has been copied out of it.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        Return boOK
    End Function

    ''' <summary>
    ''' After its controls are cleared, the equipment form is activated directly, with no lookup or
    ''' check.
    ''' </summary>
    Private Sub _ActivafrmSeleccionEquipo()
        Const cnNomForma As String = "frmSeleccionEquipo"
        _LimpiaControles(cnNomForma)
        Dim txt As MobileControls.TextBox = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        Dim lblError As MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim ctCnf As ConfiguracionSurtido_Class
        Dim ctEqu As Equipo_Class
        Dim vrf As VariablesRF_Class

        ctCnf = New ConfiguracionSurtido_Class
        ctEqu = New Equipo_Class
        vrf = New VariablesRF_Class

        'Deshabilita la obligatoriedad de equipo
        ActiveForm = frmSeleccionEquipo
    End Sub
    Private Sub _ActivafrmSeleccionEstacion()
        Const cnNomForma As String = "frmSeleccionEstacion"
        _LimpiaControles(cnNomForma)
        ActiveForm = frmSeleccionEstacion
    End Sub
    Private Sub _ActivafrmSeleccionAnden()
        Const cnNomForma As String = "frmSeleccionAnden"
        _LimpiaControles(cnNomForma)
        ActiveForm = frmSeleccionAnden
    End Sub
    Private Sub _ActivafrmSolicitaDocumento()
        Const cnNomForma As String = "frmSolicitaDocumento"
        _LimpiaControles(cnNomForma)
        ActiveForm = frmSolicitaDocumento
    End Sub
    ''' <summary>
    ''' The task ID and the task queue object are loaded only when they are not already set. Because
    ''' _ctColaTarea is a field, it and its product data are reused on later calls.
    ''' </summary>
    Private Sub _ActivafrmSolicitaPallet()
        Dim lblSPIDProducto As MobileControls.Label = PanelSolicitaPallet.Content.FindControl("lblIDProductoSP")
        Dim lblSPProductoDesc As MobileControls.Label = PanelSolicitaPallet.Content.FindControl("lblNombreProductoSP")
        Dim lblSPCantidadAtomar As MobileControls.Label = PanelSolicitaPallet.Content.FindControl("LblCantidadSP")
        Dim txtSPID As MobileControls.TextBox = PanelSolicitaPallet.Content.FindControl("txtIDConjuntoSP")
        Dim vrf As New VariablesRF_Class
        Dim lblErrorMsg As MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")

        If _DatosSurtir.IDTarea = Nothing Then
            _DatosSurtir.IDTarea = vrf.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If
        If _ctColaTarea Is Nothing Then
            _ctColaTarea = New ColaTarea_Class
            _ctColaTarea.AsignaProductoSurtido(Me.User.Identity.Name, _DatosSurtir.IDTarea)
        End If
        If Not _ctColaTarea.Err Then
            lblSPIDProducto.Text = _ctColaTarea.DatosSurtido.IDProducto
            lblSPProductoDesc.Text = _ctColaTarea.DatosSurtido.NombreProducto
            lblSPCantidadAtomar.Text = CStr(_ctColaTarea.DatosSurtido.CantidadATomar)
            txtSPID.Text = Nothing
            ActiveForm = frmSolicitaPallet
        Else
            ' Storing "NoHayProductoEnLocalidad" makes _errorResume send the user to
            ' _ProcesaNoHayProductoEnLocalidad after this error.
            vrf.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
            lblErrorMsg.Text = _ctColaTarea.ErrorStr
            ActiveForm = frmError
        End If
        vrf = Nothing
    End Sub
    ''' <summary>
    ''' Resumes the flow after an error or a fresh request. If the stored URL is another page, the
    ''' user is redirected there. Otherwise the stored FormaActual is reactivated, and "Menu" leaves
    ''' the page.
    ''' </summary>
    Private Sub _errorResume()
        Dim vrf As New VariablesRF_Class
        Dim strLocURL As String

        strLocURL = vrf.ObtieneValor(Me.User.Identity.Name, "URL") 'Localización de la URL
        If strLocURL = "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx" Then
            vrf.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If vrf.Valor = "Menu" Then
                _goBack()
            Else
                ' The stored product IDs are removed before product validation is resumed, so the
                ' operator has to scan the product again.
                If vrf.Valor = "frmValidaProducto" Then
                    vrf.Elimina(Me.User.Identity.Name, "IDProductoAnterior")
                    vrf.Elimina(Me.User.Identity.Name, "IDProducto")
                End If
                Call _ActivaForma(vrf.Valor)
            End If
        Else
            Me.RedirectToMobilePage(strLocURL)
        End If
        vrf = Nothing
    End Sub

    ''' <summary>
    ''' Returns the destination ID in column 4 of the first pending-destination row and stores the
    ''' row count in _nDestinos. For example, with 3 rows, _nDestinos becomes 3 and the first row's
    ''' column 4 is returned. With no rows or an error, the result is 0, so callers can check
    ''' _nDestinos to tell whether any destination exists.
    ''' </summary>
    Private Function _AsignaDestinoAutomatico() As Integer
        Dim ds As DataSet
        Dim dt As DetalleSalida_Class
        Dim ctVrf As VariablesRF_Class
        Dim iIDDestino As Integer

        dt = New DetalleSalida_Class
        ctVrf = New VariablesRF_Class
        ' _nDestinos is reset first so that it reads 0 if the query fails.
        _nDestinos = 0

        dt.IDEmbarque = _DatosSurtir.IDEmbarque
        dt.IDDetalleEmbarque = _DatosSurtir.IDDetalleEmbarque
        ds = dt.Selecciona(DetalleSalida_Class.TipoConsulta.SecuenciasPorSurtirDestino)
        If Not dt.Err Then
            _nDestinos = ds.Tables(0).Rows.Count
            If _nDestinos > 0 Then
                iIDDestino = CInt(ds.Tables(0).Rows(0).Item(4))
            Else
                iIDDestino = 0
            End If
        Else
            If Not ds Is Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
        End If
        Return iIDDestino
    End Function
    ''' <summary>
    ''' Runs the same pending-destination query as _AsignaDestinoAutomatico, but binds all rows to
    ''' the destination list instead of picking the first one. The shipment and shipment detail must
    ''' already be set in _DatosSurtir.
    ''' </summary>
    Private Sub _CargaDestinos()
        Dim olDestinos As MobileControls.ObjectList = PanelSeleccionaDestino.Content.FindControl("olDestinos")
        Dim lblErrorMsg As MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim ds As DataSet
        Dim dt As DetalleSalida_Class
        Dim ctVrf As VariablesRF_Class

        dt = New DetalleSalida_Class
        ctVrf = New VariablesRF_Class
        _nDestinos = 0

        dt.IDEmbarque = _DatosSurtir.IDEmbarque
        dt.IDDetalleEmbarque = _DatosSurtir.IDDetalleEmbarque
        ds = dt.Selecciona(DetalleSalida_Class.TipoConsulta.SecuenciasPorSurtirDestino)
        If Not dt.Err Then
            _nDestinos = ds.Tables(0).Rows.Count
            If _nDestinos > 0 Then
                olDestinos.DataSource = ds
                olDestinos.DataBind()
            Else
                lblErrorMsg.Text = "No existen tareas listas para surtir en el anden"
            End If
        Else
            lblErrorMsg.Text = dt.ErrorStr
        End If

        dt = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Finds the most recent shipment detail at the dock, then binds its destination-view sequences
    ''' to the list. Each of the three failure points sets its own message on the error label.
    ''' </summary>
    Private Sub _CargaDestinosVista()
        Dim lblErrorMsg As MobileControls.Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtAndenActual As MobileControls.TextBox = _
            PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim olVistas As MobileControls.ObjectList = _
            PanelSeleccionDestinoVista.Content.FindControl("olDestinosVista")
        Dim ds As DataSet
        Dim dt As DetalleSalida_Class
        Dim vrf As VariablesRF_Class
        Dim dtDet As DetalleEmbarque_Class

        dt = New DetalleSalida_Class
        vrf = New VariablesRF_Class
        dtDet = New DetalleEmbarque_Class
        _nDestinos = 0

        ' The warehouse is always reloaded from the RF variables. The dock is reloaded only when
        ' _DatosSurtir has none, so a dock already chosen on this request is kept.
        _DatosSurtir.IDBodega = _
            CLng(vrf.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        If _DatosSurtir.IDAnden = 0 Then
            _DatosSurtir.IDAnden = _
                CInt(vrf.ObtieneValor(Me.User.Identity.Name, "IDAnden"))
        End If
        dtDet.IDBodega = _DatosSurtir.IDBodega
        dtDet.IDAnden = _DatosSurtir.IDAnden
        dtDet.SeleccionaProceso(DetalleEmbarque_Class.TipoConsulta.MasRecienteEnAnden)
        If Not dtDet.Err Then
            dt.IDEmbarque = dtDet.IDEmbarque
            dt.IDDetalleEmbarque = CInt(dtDet.IDDetalleEmbarque)
            ds = dt.Selecciona(DetalleSalida_Class.TipoConsulta.SecuenciasPorSurtirDestinoVista)
            If Not dt.Err Then
                _nDestinos = ds.Tables(0).Rows.Count
                If _nDestinos > 0 Then
                    ' The shipment and shipment detail are saved per user only when destinations
                    ' exist, so that later postbacks can continue with the same shipment.
                    vrf.Escribe(Me.User.Identity.Name, "IDEmbarque", dtDet.IDEmbarque)
                    vrf.Escribe(Me.User.Identity.Name, "IDDetalleEmbarque", dtDet.IDDetalleEmbarque.ToString)
                    olVistas.DataSource = ds
                    olVistas.DataBind()
                Else
                    lblErrorMsg.Text = "No existen destinos por visualizar en el anden"
                End If
            Else
                lblErrorMsg.Text = dt.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "No existe registrado algun embarque para el anden indicado"
        End If

        ' If the shipment lookup fails, ds is never assigned, so the disposal is guarded against
        ' Nothing.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        vrf = Nothing
        dt = Nothing
        dtDet = Nothing
    End Sub

End Class
