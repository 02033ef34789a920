''' <summary>
''' Drives a handheld-terminal workflow that moves product between warehouse locations using
''' transfer tasks. Per-user values are kept in VariablesRF_Class under the user name, and
''' FormaActual is read back on later requests to reopen the same panel. The flow starts on the
''' filter panel, where the operator picks a destination location and/or sector. The origin panel
''' then claims a task in state 1 and sets it to state 5; the operator confirms the origin location
''' and product, and the stock set is split. The destination panel lists state-5 tasks, moves each
''' one to the scanned location, and deletes the finished tasks.
''' </summary>
Public Class ra_traspasoAutomaticoProducto
    Inherits System.Web.UI.Page

#Region " metodos auxiliares"
    ''' <summary>
    ''' Shows a further task for the operator to pick up next, from the origin-accept handler.
    ''' IDProducto is stored before the location lookup is checked, so it is updated even when the
    ''' lookup fails and the message panel is shown.
    ''' </summary>
    Private Sub _MuestraUbicacionRecolectar(ByVal _ProductoTarea As ProductoTarea_Class)
        Dim _Ubicacion As New Ubicacion_Class
        Dim _variablesRF As New VariablesRF_Class
        _Ubicacion.IDBodega = _ProductoTarea.IDBodega
        _Ubicacion.IDUbicacion = _ProductoTarea.IDUbicacionActual
        _Ubicacion.SeleccionaProceso()
        _variablesRF.Escribe(User.Identity.Name, "IDProducto", _ProductoTarea.IDProducto)
        ' The task quantity is stored here because _ValidaProductoUbicacionOrigen reads Cantidad
        ' back to decide how much to split off.
        If _Ubicacion.Err = False Then
            lblSector.Text = _Ubicacion.IDSector
            lblPasillo.Text = _Ubicacion.IDPasillo
            lblLado.Text = _Ubicacion.IDLado
            lblXY.Text = _Ubicacion.PosX & ", "
            lblXY.Text = lblXY.Text & _Ubicacion.PosY
            lblNombreUbicacion.Text = _Ubicacion.NombreUbicacion
            lblCantidad.Text = _ProductoTarea.CantidadTransito
            lblProducto.Text = _ProductoTarea.IDProducto
            _variablesRF.Escribe(User.Identity.Name, "Cantidad", _ProductoTarea.CantidadTransito)
            _variablesRF.Escribe(User.Identity.Name, "IDUbicacionActual", _ProductoTarea.IDUbicacionActual)
            ' The task is reserved and the origin form is shown directly, without the reload in
            ' _UbicacionOrigen, so the labels and stored values keep this task.
            _ApartaTarea(_ProductoTarea)
            _oculta()
            txtIDProducto.Text = Nothing
            txtIDUbicacionOrigen.Text = Nothing
            SetFocus(txtIDUbicacionOrigen)
            frmSolicitaUbicacionOrigen.Visible = True
        Else
            lblMensaje.Text = _Ubicacion.ErrorStr
            _ActivaPantalla("frmMuestraMensaje")
        End If
    End Sub

    ''' <summary>
    ''' Shows the drop-off location stored as IDUbicacionFinal and opens the destination panel.
    ''' Reaching that panel through _ActivaPantalla also runs _UbicacionDestino, which binds the
    ''' list of tasks to move.
    ''' </summary>
    Private Sub _MuestraUbicacionDestino()
        Dim _Ubicacion As New Ubicacion_Class
        Dim _variablesRF As New VariablesRF_Class
        _Ubicacion.IDBodega = _variablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _Ubicacion.IDUbicacion = _variablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionFinal")
        _Ubicacion.SeleccionaProceso()
        If _Ubicacion.Err = False Then
            lblSectorDest.Text = _Ubicacion.IDSector
            lblLadoDest.Text = _Ubicacion.IDLado
            lblPasilloDest.Text = _Ubicacion.IDPasillo
            lblXYDest.Text = _Ubicacion.PosX & ", "
            lblXYDest.Text = lblXYDest.Text & _Ubicacion.PosY
            lblNombreUbicacionDest.Text = _Ubicacion.NombreUbicacion

            ' FormaActual is written before the panel opens, so a reload or a message
            ' acknowledgement returns to the destination panel.
            _variablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacionDestino")
            txtIDUbicacionDestino.Text = Nothing
            _ActivaPantalla("frmSolicitaUbicacionDestino")
        Else
            lblMensaje.Text = _Ubicacion.ErrorStr
            _ActivaPantalla("frmMuestraMensaje")
        End If
        _variablesRF = Nothing
        _Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Lists the tasks in state 5 for the user's warehouse, the same state value _ApartaTarea
    ''' writes. The optional destination and sector filters stored by the filter panel narrow the
    ''' list, and filters with no stored value are not applied.
    ''' </summary>
    Private Sub _UbicacionDestino()
        Dim _ProductoTarea As New ProductoTarea_Class
        Dim _variablesRF As New VariablesRF_Class
        _variablesRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        _ProductoTarea.IDBodega = _variablesRF.Valor

        _variablesRF.SeleccionaProceso(User.Identity.Name, "FiltroUbicacionFinal")
        If _variablesRF.Valor <> Nothing Then
            _ProductoTarea.IDUbicacionFinal = _variablesRF.Valor
        End If
        _variablesRF.SeleccionaProceso(User.Identity.Name, "FiltroSector")
        If _variablesRF.Valor <> Nothing Then
            _ProductoTarea.IDSector = _variablesRF.Valor
        End If

        _ProductoTarea.IDEstadoTarea = 5
        Dim _Ds As DataSet = _ProductoTarea.SeleccionaTraspasoAutomatico()

        ' With no rows, the message panel is shown and FormaActual is left as it was, so accepting
        ' the message reruns this lookup.
        If _Ds.Tables(0).Rows.Count > 0 Then
            dlProductos.DataSource = _Ds
            dlProductos.DataBind()
            frmSolicitaUbicacionDestino.Visible = True
        Else
            lblMensaje.Text = "No hay mas tareas por procesar"
            _ActivaPantalla("frmMuestraMensaje")
        End If
        _variablesRF = Nothing
        _variablesRF = Nothing
    End Sub


    ''' <summary>
    ''' Opens the origin panel only when _ExisteProductosPendientes has found and claimed a task and
    ''' filled the origin labels.
    ''' </summary>
    Private Sub _UbicacionOrigen()
        Dim _VariablesRF As New VariablesRF_Class
        If _ExisteProductosPendientes() = True Then
            frmSolicitaUbicacionOrigen.Visible = True
        Else
            ' HayTarea is set to SI only by a successful earlier search. When it is set, this
            ' write replaces the FormaActual value that _ExisteProductosPendientes just set for
            ' the filter panel. Accepting the message then leads to the destination list instead
            ' of back to the filters.
            If _VariablesRF.ObtieneValor(User.Identity.Name, "HayTarea") = "SI" Then
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacionDestino")
            End If
            _ActivaPantalla("frmMuestraMensaje")
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Erases every stored value for this user before leaving. The next visit therefore starts with
    ''' no stored URL, FormaActual or filters.
    ''' </summary>
    Private Sub goBack()
        Dim _VariablesRF As New VariablesRF_Class With {.IDUsuario = User.Identity.Name}
        _VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Traspaso")
    End Sub
    ''' <summary>
    ''' Hides all four panels; _ActivaPantalla relies on this so that exactly one panel is visible
    ''' after it runs.
    ''' </summary>
    Private Sub _oculta()
        frmMuestraMensaje.Visible = False
        frmSolicitaUbicacion.Visible = False
        frmSolicitaUbicacionOrigen.Visible = False
        frmSolicitaUbicacionDestino.Visible = False

    End Sub

    ''' <summary>
    ''' Maps a stored panel name to the panel to show. The origin and destination cases do more than
    ''' switch visibility: they run _UbicacionOrigen and _UbicacionDestino, which query tasks and
    ''' may claim one. A name that matches no Case leaves all four panels hidden.
    ''' </summary>
    Private Sub _ActivaPantalla(ByVal _Pantalla As String)
        _oculta()

        Select Case _Pantalla
            Case "frmMuestraMensaje"
                frmMuestraMensaje.Visible = True
            Case "frmSolicitaUbicacion"
                SetFocus(txtIDUbicacion)
                frmSolicitaUbicacion.Visible = True
            Case "frmSolicitaUbicacionOrigen"
                txtIDProducto.Text = Nothing
                txtIDUbicacionOrigen.Text = Nothing
                SetFocus(txtIDUbicacionOrigen)
                _UbicacionOrigen()
            Case "frmSolicitaUbicacionDestino"
                SetFocus(txtIDUbicacionDestino)
                _UbicacionDestino()
            Case "frmMenu"
                goBack()
        End Select

    End Sub

    ''' <summary>
    ''' Claims a task by writing state 5 to it. It is called after the task is found and before the
    ''' operator confirms it, so other searches for state 1 no longer return this task.
    ''' </summary>
    Private Sub _ApartaTarea(ByVal _ProductoTarea As ProductoTarea_Class)
        _ProductoTarea.IDEstadoTarea = 5
        _ProductoTarea.Modifica()
    End Sub
    ''' <summary>
    ''' Checks the scanned product against the stock set recorded at the task's origin, then splits
    ''' that set by the task quantity. It links the task to the piece produced by the split. The
    ''' product is compared as text with txtIDProducto, so an empty box is rejected before any
    ''' lookup.
    ''' </summary>
    Private Function _ValidaProductoUbicacionOrigen() As Boolean
        Dim _VariablesRF As New VariablesRF_Class
        Dim _IDConjuntoOriginal As String
        Dim _Conjunto As New Conjunto_Class
        Dim _ProductoTarea As New ProductoTarea_Class
        If txtIDProducto.Text <> Nothing Then
            _Conjunto.IDUbicacion = _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionActual")
            _Conjunto.IDProducto = _VariablesRF.ObtieneValor(User.Identity.Name, "IDProducto")
            _Conjunto.IDCompania = _VariablesRF.ObtieneValor(User.Identity.Name, "IDCia")
            _Conjunto.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
            _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacion)
            If _Conjunto.Err = False Then
                If _Conjunto.IDProducto = txtIDProducto.Text Then
                    ' The message is cleared here so the check after DividirConjunto only detects
                    ' an error reported by the split.
                    lblMensaje.Text = Nothing
                    _IDConjuntoOriginal = _Conjunto.IDConjunto
                    _ProductoTarea.IDBodega = _Conjunto.IDBodega
                    _ProductoTarea.IDUbicacionActual = _Conjunto.IDUbicacion
                    _ProductoTarea.IDProducto = _Conjunto.IDProducto
                    _ProductoTarea.IDUbicacionFinal = _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionFinal")

                    Dim _Ds As DataSet
                    Dim _Cantidad As Double = _VariablesRF.ObtieneValor(User.Identity.Name, "Cantidad")
                    ' Splits off the stored Cantidad. For example, a set holding 10 and a task
                    ' quantity of 4 leaves a new set derived from the original, whose
                    ' ConjuntoOrigen points back to it.
                    DividirConjunto(_IDConjuntoOriginal, _Cantidad)
                    If lblMensaje.Text = Nothing Then
                        _Ds = Nothing
                        _Conjunto = Nothing
                        _Conjunto = New Conjunto_Class
                        ' Searches sets whose ConjuntoOrigen is the original, sorted by IDConjunto
                        ' descending, so row 0 holds the greatest ID among them. That row is
                        ' written into the task.
                        _Conjunto.ConjuntoOrigen = _IDConjuntoOriginal
                        _Conjunto.CampoOrdena = "IDConjunto"
                        _Conjunto.TipoOrdena = "DESC"
                        _Ds = _Conjunto.SeleccionaBuscaGeneral(False)

                        ' If no derived set is found, the task is not modified but the function
                        ' still returns True.
                        If _Ds.Tables(0).Rows.Count > 0 Then

                            _ProductoTarea.IDConjunto = _Ds.Tables(0).Rows(0).Item("IDConjunto")
                            _ProductoTarea.IDEstadoTarea = 5
                            _ProductoTarea.Modifica()

                        End If
                        _ValidaProductoUbicacionOrigen = True
                    Else
                        _ValidaProductoUbicacionOrigen = False
                    End If

                Else
                    _ValidaProductoUbicacionOrigen = False
                    lblMensaje.Text = "El producto no corresponde"
                End If
            Else
                _ValidaProductoUbicacionOrigen = False
                lblMensaje.Text = _Conjunto.ErrorStr
            End If
        Else
            _ValidaProductoUbicacionOrigen = False
            lblMensaje.Text = "Debe ingresar un producto valido"
        End If
        _ProductoTarea = Nothing
        _Conjunto = Nothing

        _VariablesRF = Nothing
    End Function

    ''' <summary>
    ''' Requires the scanned origin to be numeric and equal to IDUbicacionActual, which was stored
    ''' when the task was claimed. For example, stored 120 with input "120" passes, input "12A"
    ''' fails the IsNumeric test, and input "121" gets the mismatch message.
    ''' </summary>
    Private Function _ValidaUbicacionOrigen() As Boolean
        Dim _VariablesRF As New VariablesRF_Class


        If IsNumeric(txtIDUbicacionOrigen.Text) = False Then
            _ValidaUbicacionOrigen = False
            lblMensaje.Text = "Debe Ingresar una ubicacion valida"
        Else
            If CInt(_VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionActual")) = CDbl(txtIDUbicacionOrigen.Text) Then
                _ValidaUbicacionOrigen = True
            Else
                _ValidaUbicacionOrigen = False
                lblMensaje.Text = "La ubicacion no corresponde"
            End If
        End If

        _VariablesRF = Nothing
    End Function

    ''' <summary>
    ''' Wraps ControlDivisionConjunto for the quantity being moved. It returns True only when the
    ''' division reports an error, and it puts that error text in lblMensaje. Its caller ignores the
    ''' return value and checks lblMensaje instead.
    ''' </summary>
    Private Function DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean
        Dim _DivisionConjunto As New DivisionConjunto_Class
        Dim _VariablesRF As New VariablesRF_Class

        Dim _usuario As String = User.Identity.Name
        ' The stored IDRol value is what gets passed as _fecha.
        Dim _fecha As Integer = _VariablesRF.ObtieneValor(User.Identity.Name, "IDRol")
        Dim _Razon As String = "Division de pallet, opcion traspaso pieza."
        Dim _Tarea As Integer = 1
        DividirConjunto = False
        _DivisionConjunto.ControlDivisionConjunto(_IDConjunto, _usuario, _Cantidad, _fecha, _Razon, _Tarea, False)
        If _DivisionConjunto.Err Then
            DividirConjunto = True
            lblMensaje.Text = _DivisionConjunto.ErrorStr
        End If
        _DivisionConjunto = Nothing
    End Function
    ''' <summary>
    ''' Finds one task in state 1 that matches the user's warehouse and the optional destination and
    ''' sector filters. On success it stores the task's origin, destination, product and quantity
    ''' for the user, fills the origin labels and claims the task. On failure it points FormaActual
    ''' back to the filter panel, and _UbicacionOrigen may override that.
    ''' </summary>
    Private Function _ExisteProductosPendientes() As Boolean
        Dim _ProductoTarea As New ProductoTarea_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _Conjunto As New Conjunto_Class
        _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        _ProductoTarea.IDBodega = _VariablesRF.Valor
        _VariablesRF.SeleccionaProceso(User.Identity.Name, "FiltroUbicacionFinal")
        If _VariablesRF.Valor <> Nothing Then
            _ProductoTarea.IDUbicacionFinal = _VariablesRF.Valor
        End If
        _VariablesRF.SeleccionaProceso(User.Identity.Name, "FiltroSector")
        ' _IDSector becomes 0 when no sector filter is stored, but only a stored value is copied
        ' into the task filter.
        Dim _IDSector As Integer
        If _VariablesRF.Valor <> Nothing Then
            _IDSector = _VariablesRF.Valor
            _ProductoTarea.IDSector = _IDSector
        Else
            _IDSector = 0
        End If
        _ProductoTarea.IDEstadoTarea = 1

        _ProductoTarea.SeleccionaProceso()
        If _ProductoTarea.Err = False Then
            ' HayTarea is written as soon as a task matches, before the location lookup below is
            ' known to succeed.
            _VariablesRF.Escribe(User.Identity.Name, "HayTarea", "SI")
            _VariablesRF.Escribe(User.Identity.Name, "IDUbicacionActual", _ProductoTarea.IDUbicacionActual)
            _VariablesRF.Escribe(User.Identity.Name, "IDUbicacionFinal", _ProductoTarea.IDUbicacionFinal)
            _Ubicacion.IDBodega = _ProductoTarea.IDBodega
            _Ubicacion.IDUbicacion = _ProductoTarea.IDUbicacionActual
            _Ubicacion.SeleccionaProceso()
            _VariablesRF.Escribe(User.Identity.Name, "IDProducto", _ProductoTarea.IDProducto)
            If _Ubicacion.Err = False Then
                lblSector.Text = _Ubicacion.IDSector
                lblPasillo.Text = _Ubicacion.IDPasillo
                lblLado.Text = _Ubicacion.IDLado
                lblXY.Text = _Ubicacion.PosX & ", "
                lblXY.Text = lblXY.Text & _Ubicacion.PosY
                lblNombreUbicacion.Text = _Ubicacion.NombreUbicacion
                lblCantidad.Text = _ProductoTarea.CantidadTransito
                lblProducto.Text = _ProductoTarea.IDProducto
                _VariablesRF.Escribe(User.Identity.Name, "Cantidad", _ProductoTarea.CantidadTransito)
                _ApartaTarea(_ProductoTarea)
                _ExisteProductosPendientes = True
            Else
                lblMensaje.Text = _Ubicacion.ErrorStr
                _ExisteProductosPendientes = False
            End If
        Else
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
            lblMensaje.Text = "No hay tareas por procesar."
            _ExisteProductosPendientes = False
        End If

        _VariablesRF = Nothing
        _ProductoTarea = Nothing
    End Function

    ''' <summary>
    ''' Checks that the user has exactly one warehouse and records it as IDBodega. Any row count
    ''' other than one, including zero, takes the error branch. Company and role are kept in step in
    ''' both directions between the session and the stored values.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim _IDUsuario As String = User.Identity.Name
        Dim _IDBodega As Long = 0
        Dim _Bien As Boolean = True
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim _Ds As DataSet
        Dim _VariablesRF As New VariablesRF_Class
        lblMensaje.Text = Nothing


        _UsuarioBodegaCompania.IDUsuario = _IDUsuario
        _Ds = _UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If _UsuarioBodegaCompania.Err = False Then 'Si no hubo error       
            If _Ds.Tables(0).Rows.Count = 1 Then 'Si hay una bodega asignada

                _IDBodega = _Ds.Tables(0).Rows(0).Item("IDBodega")
                _VariablesRF.Escribe(User.Identity.Name, "IDBodega", _IDBodega.ToString)

                ' When the session has no company, it is restored from the stored IDCia; otherwise
                ' the session value is written to the store. Both routes leave the two sources
                ' matching, and the same applies to the role below.
                If Session("Cia") = Nothing Then 'Si no esta la sesión de la compañía capturada
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDCia")
                    If _VariablesRF.Err = False Then
                        Session("Cia") = CLng(_VariablesRF.Valor)
                    Else
                        _Bien = False
                    End If
                Else
                    _VariablesRF.Escribe(User.Identity.Name, "IDCia", Session("Cia").ToString)
                End If
                If Session("Rol") = Nothing Then 'Si no esta la sesión del rol capturada
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If _VariablesRF.Err = False Then
                        Session("Rol") = CLng(_VariablesRF.Valor)
                    Else
                        _Bien = False
                    End If
                Else
                    _VariablesRF.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                ' After an error, FormaActual is set so that acknowledging the message does not
                ' reopen a working panel.
                If _Bien = False Then
                    lblMensaje.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
                End If

            Else
                _Bien = False
                lblMensaje.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
            End If
        Else
            _Bien = False
            lblMensaje.Text = _UsuarioBodegaCompania.ErrorStr
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
        End If
        ' _Ds is checked for Nothing before Dispose because the Selecca call may not assign it
        ' when the lookup reports an error.
        If _Ds IsNot Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If

        Return _Bien
    End Function

    ''' <summary>
    ''' Checks the consult permission for this module against the session role and records the
    ''' result as PermisoModulo. When InicioProceso is False, the message adds text naming the role
    ''' and user.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim _Seguridad As New Seguridad_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Bien As Boolean = False

        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), LORSANIX.Enumerado.Modulos.Radio, LORSANIX.Enumerado.SubModulosRadio.Traspasos, LORSANIX.Enumerado.AccionesRadio.ControlTraspasoProducto, LORSANIX.Enumerado.PermisosRadio.Consulta) = False Then
            lblMensaje.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblMensaje.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMensaje.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMensaje.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            _VariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            _VariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            _Bien = True
        End If
        _VariablesRF = Nothing
        Return _Bien
    End Function

#End Region
    ''' <summary>
    ''' Runs only on the first request. Postbacks are handled by the button events, which rebuild
    ''' panel state from the stored values.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _VariablesRF As New VariablesRF_Class
        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) = True Then
                _VariablesRF.SeleccionaProceso(User.Identity.Name, "URL")
                If _VariablesRF.Err = False And _VariablesRF.Valor <> Nothing Then
                    ' The URL stored last is honoured first: if it names another page, the user is
                    ' sent there. Only after that is this page recorded as the current one.
                    If _VariablesRF.Valor <> "/Radio/Traspasos/ra_TraspasoAutomaticoProducto.aspx" Then
                        Response.Redirect(_VariablesRF.Valor)
                    End If
                End If
                _VariablesRF.Escribe(User.Identity.Name, "URL", "/Radio/Traspasos/ra_TraspasoAutomaticoProducto.aspx")

                ' Reopens the panel named in FormaActual. If none can be read, the filter panel is
                ' started and recorded.
                If _usuarioBodega() = True Then
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
                    If _VariablesRF.Err = False Then
                        _ActivaPantalla(_VariablesRF.Valor)
                    Else
                        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                        frmSolicitaUbicacion.Visible = True
                        SetFocus(txtIDUbicacion)
                    End If
                Else
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                    frmMuestraMensaje.Visible = True
                End If

            Else
                frmMuestraMensaje.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the filters and moves to the origin panel, which searches for and claims a task. A
    ''' box left empty writes nothing, so a filter stored earlier for this user stays in force.
    ''' </summary>
    Protected Sub cmdAceptarUbicacionSector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptarUbicacionSector.Click
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As String = txtIDUbicacion.Text

        If txtIDUbicacion.Text <> Nothing Then
            _VariablesRF.Escribe(User.Identity.Name, "FiltroUbicacionFinal", txtIDUbicacion.Text)
        End If
        If txtIDSector.Text <> Nothing Then
            _VariablesRF.Escribe(User.Identity.Name, "FiltroSector", txtIDSector.Text)
        End If
        ' FormaActual is recorded before activation so a reload during the origin step resumes
        ' there.
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacionOrigen")
        txtIDUbicacionOrigen.Text = Nothing
        txtIDProducto.Text = Nothing
        _ActivaPantalla("frmSolicitaUbicacionOrigen")
        ' The filter boxes are cleared only after _ActivaPantalla has run. The search uses the
        ' stored values, not these boxes.
        txtIDSector.Text = Nothing
        txtIDUbicacion.Text = Nothing
        _VariablesRF = Nothing


    End Sub

    Protected Sub cmdCancelarUbicacionSector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelarUbicacionSector.Click
        goBack()
    End Sub

    ''' <summary>
    ''' Returns from the message panel to the panel recorded in FormaActual. With nothing recorded
    ''' it goes back to the menu, which erases the user's stored values.
    ''' </summary>
    Protected Sub cmdAceptarMensaje_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptarMensaje.Click
        Dim _VariablesRF As New VariablesRF_Class
        frmMuestraMensaje.Visible = False
        _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
        If _VariablesRF.Valor = Nothing Then
            _ActivaPantalla("frmMenu")
        Else
            _ActivaPantalla(_VariablesRF.Valor)
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Returns to the filter panel and clears its boxes. Stored filters and the claimed task are
    ''' not changed here.
    ''' </summary>
    Protected Sub cmdCancelarUbicacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelarUbicacionOrigen.Click
        Dim _VariablesRF As New VariablesRF_Class
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
        txtIDUbicacion.Text = Nothing
        txtIDSector.Text = Nothing
        _ActivaPantalla("frmSolicitaUbicacion")
    End Sub

    ''' <summary>
    ''' Confirms the origin location, then the product. Each failure leaves its reason in lblMensaje
    ''' for the message panel. With a sector filter, the flow goes straight to the destination.
    ''' Without one, it looks for another state-1 task in the same warehouse with the same
    ''' destination, so several pieces can be gathered for one drop-off.
    ''' </summary>
    Protected Sub cmdAceptarUbicacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptarUbicacionOrigen.Click
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _ProductoTarea As New ProductoTarea_Class
        If _ValidaUbicacionOrigen() = True Then
            If _ValidaProductoUbicacionOrigen() Then
                _VariablesRF.SeleccionaProceso(User.Identity.Name, "FiltroSector")
                If _VariablesRF.Valor <> Nothing Then
                    _MuestraUbicacionDestino()
                Else


                    ' IDUbicacionFinal is read from the value stored when the current task was
                    ' claimed, so the extra task shares its destination.
                    _ProductoTarea.IDEstadoTarea = 1
                    _ProductoTarea.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
                    _ProductoTarea.IDUbicacionFinal = _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionFinal")

                    _ProductoTarea.SeleccionaProceso()
                    If _ProductoTarea.Err = False Then
                        'Ya hay un producto que tiene que recolectar
                        _MuestraUbicacionRecolectar(_ProductoTarea)
                    Else
                        _MuestraUbicacionDestino()
                    End If
                End If
            Else

                _ActivaPantalla("frmMuestraMensaje")
            End If
        Else

            _ActivaPantalla("frmMuestraMensaje")
        End If
        _ProductoTarea = Nothing
        _VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Leaves the destination step for the filter panel. Tasks already in state 5 remain and are
    ''' listed again by the destination panel.
    ''' </summary>
    Protected Sub cmdCancelarUbicacionDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelarUbicacionDestino.Click
        Dim _VariablesRF As New VariablesRF_Class
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
        txtIDUbicacion.Text = Nothing
        txtIDSector.Text = Nothing
        _ActivaPantalla("frmSolicitaUbicacion")

    End Sub

    ''' <summary>
    ''' Moves every task in state 5 that matches the warehouse, the stored origin, the scanned
    ''' destination and the optional sector. Each is moved to the scanned location with
    ''' TraspasoInterno, and its task is deleted by IDConjunto.
    ''' </summary>
    Protected Sub cmdAceptarUbicacionDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptarUbicacionDestino.Click
        Dim _ProductoTarea As New ProductoTarea_Class

        Dim _VariablesRF As New VariablesRF_Class
        Dim _traspaso As Traspaso_Class
        Dim _Ds As DataSet
        Dim _i As Integer
        Dim _Rolfecha As Integer
        Dim _conjunto As String
        Dim _HuboError As Boolean = False
        _ProductoTarea.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _ProductoTarea.IDUbicacionActual = _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionActual")
        _ProductoTarea.IDUbicacionFinal = txtIDUbicacionDestino.Text
        _VariablesRF.SeleccionaProceso(User.Identity.Name, "FiltroSector")
        If _VariablesRF.Valor <> Nothing Then
            _ProductoTarea.IDSector = _VariablesRF.Valor
        End If
        _ProductoTarea.IDEstadoTarea = 5

        _Ds = _ProductoTarea.SeleccionaTraspasoAutomatico()
        ' The loop stops at the first failed transfer. Tasks moved earlier in the loop stay
        ' deleted. For example, with three rows and a failure on the second, only the first is
        ' moved, and the message shows the error.
        For _i = 0 To _Ds.Tables(0).Rows.Count - 1
            _traspaso = New Traspaso_Class
            _conjunto = _Ds.Tables(0).Rows(_i).Item("IDConjunto")
            _Rolfecha = _VariablesRF.ObtieneValor(User.Identity.Name, "IDRol")
            _traspaso.EsTraspasoAutomatico = True
            _traspaso.TraspasoInterno(_conjunto, User.Identity.Name, _ProductoTarea.IDBodega, txtIDUbicacionDestino.Text, _Rolfecha)
            If _traspaso.Err = False Then
                ' Before Elimina, IDUbicacionActual is set to 0 and the set ID to the row's value.
                ' These changes stay on the object and are also used by the query repeated after
                ' the loop.
                _ProductoTarea.IDUbicacionActual = 0
                _ProductoTarea.IDConjunto = _conjunto
                _ProductoTarea.Elimina()
            Else
                lblMensaje.Text = _traspaso.ErrorStr
                _HuboError = True
                Exit For
            End If
            _traspaso = Nothing
        Next

        If _HuboError = False Then
            ' Runs the query again with the same object. If rows remain, the list is rebound and
            ' the destination box is cleared for another scan; otherwise the filter panel is
            ' recorded and a success message shown.
            _Ds = _ProductoTarea.SeleccionaTraspasoAutomatico()

            If _Ds.Tables(0).Rows.Count > 0 Then
                dlProductos.DataSource = _Ds
                dlProductos.DataBind()
                txtIDUbicacionDestino.Text = Nothing
                frmSolicitaUbicacionDestino.Visible = True
            Else
                txtIDUbicacion.Text = Nothing
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")

                lblMensaje.Text = "Traspaso realizado con exito"


                _ActivaPantalla("frmMuestraMensaje")
            End If
        Else
            _ActivaPantalla("frmMuestraMensaje")


        End If
        _VariablesRF = Nothing
        _ProductoTarea = Nothing
    End Sub

    ''' <summary>
    ''' Goes straight to the destination panel for the stored IDUbicacionFinal, skipping any further
    ''' pickups.
    ''' </summary>
    Protected Sub cmdDistribuir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDistribuir.Click
        _MuestraUbicacionDestino()
    End Sub
End Class
