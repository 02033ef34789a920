' Builds a read-only monitoring page for one warehouse (IDBodega from the query string) and one
' company (Cia from the session), filling text boxes with figures returned by business objects.
' Page_Load checks permissions on every request and, on the first request only, calls Inicializa,
' which runs refreshGrid when a warehouse id is present; the filter button reruns refreshGrid on
' postbacks. refreshGrid calls four section methods. Each one creates its own object, copies the
' warehouse and company ids into it and calls CuentaPorCondicion with a different option per box.
' Each section stops at the first error it sees and shows it.
Partial Public Class mon_MonitoreoGeneralTareas
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Numeric values assigned to RecepcionTransporte_Class.IDTipoRecepcion in AndenPatio, where
    ''' Carga is counted before Descarga.
    ''' </summary>
    Private Enum TipoRecepcion As Integer
        Descarga = 1
        Carga = 2
    End Enum
    ''' <summary>
    ''' Values passed as Short to ConjuntoTarea_Class.IDTipoTarea in Ingreso. Each stage is queried
    ''' once, in the order 1, 2, 3, 4.
    ''' </summary>
    Private Enum TipoTarea As Integer
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
        PorSubirUbicacion = 4
    End Enum


    ''' <summary>
    ''' Fills the four Reabasto boxes from one DetalleTareaResurtido_Class instance. Each call's Err
    ''' flag is checked before the next call, so the first failure shows its ErrorStr and leaves the
    ''' later boxes unchanged.
    ''' </summary>
    Private Sub Reabasto()
        Dim mObjDetalle As New DetalleTareaResurtido_Class


        mObjDetalle.IDBodega = CLng(txtIDBodega.Text)
        mObjDetalle.IDCompania = CLng(txtIDCompania.Text)

        ' The first result is written without a prior check. Its error is caught by the Else
        ' branch of the following If.
        txtTareasPorReabastecer.Text = CStr(mObjDetalle.CuentaPorCondicion(LORSANIX.DetalleTareaResurtido_Class.OpcionCuenta.CuentaTareasReabastecer))

        If Not mObjDetalle.Err Then
            txtUbicacionesPorReabastecer.Text = CStr(mObjDetalle.CuentaPorCondicion(LORSANIX.DetalleTareaResurtido_Class.OpcionCuenta.CuentaUbicacionesRebastecer))
        Else
            Common_Class.DisplayError(Me, mObjDetalle.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        If Not mObjDetalle.Err Then
            txtTareasProcesoReabasto.Text = CStr(mObjDetalle.CuentaPorCondicion(LORSANIX.DetalleTareaResurtido_Class.OpcionCuenta.CuentaTareasEnReabasto))
        Else
            Common_Class.DisplayError(Me, mObjDetalle.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        If Not mObjDetalle.Err Then
            txtUbicacionesProcesoReabasto.Text = CStr(mObjDetalle.CuentaPorCondicion(LORSANIX.DetalleTareaResurtido_Class.OpcionCuenta.CuentaUbicacionesEnReabasto))
        Else
            Common_Class.DisplayError(Me, mObjDetalle.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        ' Catches an error from the last call, which no later If would otherwise see.
        If mObjDetalle.Err Then
            Common_Class.DisplayError(Me, mObjDetalle.ErrorStr, False)
        End If
' Common exit for the normal path and every GoTo. It releases the object reference.
Liberamosmemoria:
        mObjDetalle = Nothing

    End Sub
    ''' <summary>
    ''' Has two phases: four boxes from DetalleTareaSurtido_Class, then four from
    ''' RegistroSurtido_Class. An error in the first phase jumps past the whole second phase, so the
    ''' Registro boxes keep their previous values.
    ''' </summary>
    Private Sub Surtido()
        '********************************************************************************
        'Surtido
        '********************************************************************************
        Dim mObjDetalle As New DetalleTareaSurtido_Class
        Dim mObjRegistro As New RegistroSurtido_Class


        mObjDetalle.IDBodega = CLng(txtIDBodega.Text)
        mObjDetalle.IDCompania = CLng(txtIDCompania.Text)

        txtTareasPorSurtir.Text = CStr(mObjDetalle.CuentaPorCondicion(LORSANIX.DetalleTareaSurtido_Class.OpcionCuenta.CuentaTareasPorSurtir))

        If Not mObjDetalle.Err Then
            txtAndenesPorSurtir.Text = CStr(mObjDetalle.CuentaPorCondicion(LORSANIX.DetalleTareaSurtido_Class.OpcionCuenta.CuentaAndenesPorSurtir))
        Else
            Common_Class.DisplayError(Me, mObjDetalle.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        If Not mObjDetalle.Err Then
            txtTareasProcesoSurtido.Text = CStr(mObjDetalle.CuentaPorCondicion(LORSANIX.DetalleTareaSurtido_Class.OpcionCuenta.CuentaTareasEnProcesoSurtido))
        Else
            Common_Class.DisplayError(Me, mObjDetalle.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        If Not mObjDetalle.Err Then
            txtAndenesProcesoSurtido.Text = CStr(mObjDetalle.CuentaPorCondicion(LORSANIX.DetalleTareaSurtido_Class.OpcionCuenta.CuentaAndenesEnProcesoSurtido))
        Else
            Common_Class.DisplayError(Me, mObjDetalle.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        ' Unlike the final checks in the other sections, this one also jumps. This keeps a failed
        ' Detalle phase from running into the Registro phase.
        If mObjDetalle.Err Then
            Common_Class.DisplayError(Me, mObjDetalle.ErrorStr, False)
            GoTo Liberamosmemoria
        End If


        ' The Registro object needs its own copy of the ids. Nothing set on mObjDetalle carries
        ' over.
        mObjRegistro.IDBodega = CLng(txtIDBodega.Text)
        mObjRegistro.IDCompania = CLng(txtIDCompania.Text)

        txtConjuntosPorCargar.Text = CStr(mObjRegistro.CuentaPorCondicion(LORSANIX.RegistroSurtido_Class.OpcionCuenta.CuentaTarMtrasEsperaDeCarga))

        If Not mObjRegistro.Err Then
            txtAndenesPorCargar.Text = CStr(mObjRegistro.CuentaPorCondicion(LORSANIX.RegistroSurtido_Class.OpcionCuenta.CuentaAndenesEsperaDeCarga))
        Else
            Common_Class.DisplayError(Me, mObjRegistro.ErrorStr, False)
            GoTo Liberamosmemoria
        End If


        If Not mObjRegistro.Err Then
            txtConjuntosCargados.Text = CStr(mObjRegistro.CuentaPorCondicion(LORSANIX.RegistroSurtido_Class.OpcionCuenta.CuentaTarMtrasCargadas))
        Else
            Common_Class.DisplayError(Me, mObjRegistro.ErrorStr, False)
            GoTo Liberamosmemoria
        End If


        If Not mObjRegistro.Err Then
            txtAndenesCargados.Text = CStr(mObjRegistro.CuentaPorCondicion(LORSANIX.RegistroSurtido_Class.OpcionCuenta.CuentaAndenesCargadas))
        Else
            Common_Class.DisplayError(Me, mObjRegistro.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        If mObjRegistro.Err Then
            Common_Class.DisplayError(Me, mObjRegistro.ErrorStr, False)
        End If

' Both references are cleared here, whichever phase failed.
Liberamosmemoria:
        mObjDetalle = Nothing
        mObjRegistro = Nothing

    End Sub


    ''' <summary>
    ''' Reuses one ConjuntoTarea_Class instance for four stages. Before each pair of calls it
    ''' changes IDTipoTarea, so both calls in a pair use the same stage. For example, the third pair
    ''' sets IDTipoTarea to 3 and then asks for conjuntos and for ubicaciones, not andenes.
    ''' </summary>
    Private Sub Ingreso()
        Dim mObjConjunto As New ConjuntoTarea_Class


        mObjConjunto.IDBodega = CLng(txtIDBodega.Text)
        mObjConjunto.IDCompania = CLng(txtIDCompania.Text)
        ' IDTipoTarea must be set before the pair's first call. Otherwise the pair would be
        ' computed with the previous stage's value.
        mObjConjunto.IDTipoTarea = CShort(TipoTarea.PorVerificarConjunto)

        txtConjuntosPorVerificar.Text = CStr(mObjConjunto.CuentaPorCondicion(LORSANIX.ConjuntoTarea_Class.OpcionCuenta.CuentaConjuntosEnTipoTarea))

        If Not mObjConjunto.Err Then
            txtAndenesPorVerificar.Text = CStr(mObjConjunto.CuentaPorCondicion(LORSANIX.ConjuntoTarea_Class.OpcionCuenta.CuentaAndenesEnTipoTarea))
        Else
            Common_Class.DisplayError(Me, mObjConjunto.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        ' Repeats the check after the second call of the pair, so an error there stops the next
        ' stage change.
        If mObjConjunto.Err Then
            Common_Class.DisplayError(Me, mObjConjunto.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        mObjConjunto.IDTipoTarea = CShort(TipoTarea.PorAsignarUbicacion)
        txtConjuntosPorUbicar.Text = CStr(mObjConjunto.CuentaPorCondicion(LORSANIX.ConjuntoTarea_Class.OpcionCuenta.CuentaConjuntosEnTipoTarea))

        If Not mObjConjunto.Err Then
            txtAndenesPorUbicar.Text = CStr(mObjConjunto.CuentaPorCondicion(LORSANIX.ConjuntoTarea_Class.OpcionCuenta.CuentaAndenesEnTipoTarea))
        Else
            Common_Class.DisplayError(Me, mObjConjunto.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        If mObjConjunto.Err Then
            Common_Class.DisplayError(Me, mObjConjunto.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        mObjConjunto.IDTipoTarea = CShort(TipoTarea.PorConfirmarUbicacion)
        txtConjuntosPorConfirmar.Text = CStr(mObjConjunto.CuentaPorCondicion(LORSANIX.ConjuntoTarea_Class.OpcionCuenta.CuentaConjuntosEnTipoTarea))

        If Not mObjConjunto.Err Then
            txtUbicacionesPorConfirmar.Text = CStr(mObjConjunto.CuentaPorCondicion(LORSANIX.ConjuntoTarea_Class.OpcionCuenta.CuentaUbicacionesEnTipoTarea))
        Else
            Common_Class.DisplayError(Me, mObjConjunto.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        If mObjConjunto.Err Then
            Common_Class.DisplayError(Me, mObjConjunto.ErrorStr, False)
            GoTo Liberamosmemoria
        End If


        mObjConjunto.IDTipoTarea = CShort(TipoTarea.PorSubirUbicacion)
        txtConjuntosPorSubir.Text = CStr(mObjConjunto.CuentaPorCondicion(LORSANIX.ConjuntoTarea_Class.OpcionCuenta.CuentaConjuntosEnTipoTarea))

        If Not mObjConjunto.Err Then
            txtUbicacionesPorSubir.Text = CStr(mObjConjunto.CuentaPorCondicion(LORSANIX.ConjuntoTarea_Class.OpcionCuenta.CuentaUbicacionesEnTipoTarea))
        Else
            Common_Class.DisplayError(Me, mObjConjunto.ErrorStr, False)
            GoTo Liberamosmemoria
        End If

        If mObjConjunto.Err Then
            Common_Class.DisplayError(Me, mObjConjunto.ErrorStr, False)
        End If

Liberamosmemoria:
        mObjConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Uses one RecepcionTransporte_Class instance twice: IDTipoRecepcion 2 (Carga) fills txtCarga
    ''' and txtAndenesCarga, then 1 (Descarga) fills the Descarga boxes.
    ''' </summary>
    Private Sub AndenPatio()

        Dim mObjRecep As New RecepcionTransporte_Class


        mObjRecep.IDBodega = CLng(txtIDBodega.Text)
        mObjRecep.IDCompania = CLng(txtIDCompania.Text)
        mObjRecep.IDTipoRecepcion = TipoRecepcion.Carga

        txtCarga.Text = CStr(mObjRecep.CuentaPorCondicion(LORSANIX.RecepcionTransporte_Class.OpcionCuenta.CuentaRecepcionPorTipoRecepcion))

        If Not mObjRecep.Err Then
            txtAndenesCarga.Text = CStr(mObjRecep.CuentaPorCondicion(LORSANIX.RecepcionTransporte_Class.OpcionCuenta.CuentaAndenPorTipoRecepcion))
        Else
            Common_Class.DisplayError(Me, mObjRecep.ErrorStr, False)
            GoTo LiberaMemoria
        End If

        If mObjRecep.Err Then
            Common_Class.DisplayError(Me, mObjRecep.ErrorStr, False)
            GoTo LiberaMemoria
        End If

        ' Changing the property on the same object is enough to switch both following queries to
        ' Descarga.
        mObjRecep.IDTipoRecepcion = TipoRecepcion.Descarga

        txtDescarga.Text = CStr(mObjRecep.CuentaPorCondicion(LORSANIX.RecepcionTransporte_Class.OpcionCuenta.CuentaRecepcionPorTipoRecepcion))

        If Not mObjRecep.Err Then
            txtAndenesDescarga.Text = CStr(mObjRecep.CuentaPorCondicion(LORSANIX.RecepcionTransporte_Class.OpcionCuenta.CuentaAndenPorTipoRecepcion))
        Else
            Common_Class.DisplayError(Me, mObjRecep.ErrorStr, False)
            GoTo LiberaMemoria
        End If

        If mObjRecep.Err Then
            Common_Class.DisplayError(Me, mObjRecep.ErrorStr, False)
        End If


LiberaMemoria:
        mObjRecep = Nothing

    End Sub


    ''' <summary>
    ''' Fixed order AndenPatio, Ingreso, Surtido, Reabasto. Each section handles its own errors, so
    ''' a failure in one still lets the following sections run.
    ''' </summary>
    Private Sub refreshGrid()
        AndenPatio()
        Ingreso()
        Surtido()
        Reabasto()
    End Sub


    ''' <summary>
    ''' The warehouse name and the figures are loaded only when the query string supplies IDBodega.
    ''' Without it, the page shows only the user and company fields.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        If txtIDBodega.Text <> Nothing Then
            ' Both this conversion and the ones in the sections read txtIDBodega.Text, which is
            ' how the id reaches later postbacks.
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            refreshGrid()
        End If

    End Sub

    ''' <summary>
    ''' On postbacks the cookie is removed through Seguridad_Class before Valida runs. When Valida
    ''' returns False, the user is redirected to the invalid-access page, so nothing further on this
    ''' page is meant to run for them.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim x As New Seguridad_Class
        If Page.IsPostBack = True Then
            x.EliminaCookie(Page)
        End If
        ' The role comes from Session("Rol") and the user name from the authenticated identity.
        ' The three numeric arguments are passed unchanged.
        If x.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 51) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        x = Nothing
    End Sub


    ''' <summary>
    ''' Permissions are checked on every request, including filter-button postbacks, before any data
    ''' is loaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ValidaPermisos()

        ' On postbacks the boxes keep their values from view state. Only the filter button
        ' triggers a new refresh.
        If Page.IsPostBack = False Then

            lblUsuario.Text = User.Identity.Name

            Inicializa()

        End If

    End Sub

    ''' <summary>
    ''' Reloads all four sections with the ids already in the text boxes. It does nothing when
    ''' txtIDBodega is empty.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If txtIDBodega.Text <> Nothing Then
            refreshGrid()
        End If

    End Sub

End Class
