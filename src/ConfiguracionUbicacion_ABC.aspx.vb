' Drives an add, edit or view screen for one location-configuration rule, choosing the mode from
' the seven query-string keys on every request. Page_Load runs ValidaPermisos first, then on first
' load either fills and locks the key fields (edit) or seeds the company from the session (add).
' The accept and delete buttons re-check permissions before calling Actualiza or Elimina, which
' pass the values to ConfiguracionUbicacion_Class and read its Err and ErrorStr. Fields not in the
' query string (range type, priority) always come from the text boxes.
Imports System.Web.UI.WebControls
Imports System.Web.UI

''' <summary>
''' Add/edit/delete page for one location-configuration rule. The seven query-string keys
''' (warehouse, company, receipt type, container type, assembly state, quality state, location use)
''' identify the rule. Any of the seven equal to "0" means add mode.
''' </summary>
Public Class ConfiguracionUbicacion_ABC
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Deletes the rule named by the query-string keys and the range type it shows (the eighth key
    ''' of the rule). CLng and CInt throw on non-numeric values, so each numeric key must be a whole
    ''' number.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionUbicacion As New ConfiguracionUbicacion_Class
        _ConfiguracionUbicacion.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        _ConfiguracionUbicacion.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        _ConfiguracionUbicacion.IDTipoIngreso = CInt(Request.QueryString.Get("IDTipoIngreso"))
        _ConfiguracionUbicacion.IDTipoContenedor = CInt(Request.QueryString.Get("IDTipoContenedor"))
        _ConfiguracionUbicacion.IDEstadoArmado = CInt(Request.QueryString.Get("IDEstadoArmado"))
        _ConfiguracionUbicacion.IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))
        _ConfiguracionUbicacion.IDUsoUbicacion = CInt(Request.QueryString.Get("IDUsoUbicacion"))
        ' The range type is not in the query string, so it is read from the text box that
        ' AsignaControles filled on first load; an empty box makes CInt throw.
        _ConfiguracionUbicacion.IDTipoRangoUbicacion = CInt(txtIDTipoRangoUbicacion.Text)
        _ConfiguracionUbicacion.Elimina()
        If _ConfiguracionUbicacion.Err Then
            Common_Class.DisplayError(Me, (_ConfiguracionUbicacion.ErrorStr),)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada",)
            ' Only reached on success; on error the user stays on the page with the message from
            ' ErrorStr.
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionUbicacion.aspx")
        End If
        _ConfiguracionUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another rule can be entered. The company fields
    ''' are left alone, so the company seeded from the session in Page_Load carries over to the next
    ''' entry.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDTipoIngreso.Text = Nothing
        txtNombreTipoIngreso.Text = Nothing
        txtIDTipoContenedor.Text = Nothing
        txtNombreTipoContenedor.Text = Nothing
        txtIDEstadoArmado.Text = Nothing
        txtNombreEstadoArmado.Text = Nothing
        txtIDEstadoCalidad.Text = Nothing
        txtNombreEstadoCalidad.Text = Nothing
        txtIDUsoUbicacion.Text = Nothing
        txtNombreUsoUbicacion.Text = Nothing
        txtIDTipoRangoUbicacion.Text = Nothing
        txtNombreTipoRangoUbicacion.Text = Nothing
        txtPrioridad.Text = Nothing
    End Sub

    ''' <summary>
    ''' Copies the two non-key values, range type and priority, which both add and edit send. CInt
    ''' throws on empty or non-numeric text, so both boxes must hold whole numbers before Actualiza
    ''' runs.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionUbicacion As ConfiguracionUbicacion_Class)
        _ConfiguracionUbicacion.IDTipoRangoUbicacion = CInt(txtIDTipoRangoUbicacion.Text)
        _ConfiguracionUbicacion.Prioridad = CInt(txtPrioridad.Text)
    End Sub

    Private Sub Actualiza()
        Dim _ConfiguracionUbicacion As New ConfiguracionUbicacion_Class
        ' Called before the mode branch so Agrega and Modifica both receive range type and
        ' priority.
        AsignaPropiedades(_ConfiguracionUbicacion)

        ' Same add-mode test as the class comment: one "0" among the seven keys is enough. For
        ' example, IDEstadoCalidad=0 with the other six non-zero still selects Agrega. VB's Or
        ' evaluates every operand here.
        If Request.QueryString.Get("IDBodega") = "0" Or Request.QueryString.Get("IDCompania") = "0" Or
            Request.QueryString.Get("IDTipoIngreso") = "0" Or Request.QueryString.Get("IDTipoContenedor") = "0" Or
            Request.QueryString.Get("IDEstadoArmado") = "0" Or Request.QueryString.Get("IDEstadoCalidad") = "0" Or
            Request.QueryString.Get("IDUsoUbicacion") = "0" Then

            ' In add mode the key comes from what the user typed or picked, not from the query
            ' string.
            _ConfiguracionUbicacion.IDBodega = CLng(txtIDBodega.Text)
            _ConfiguracionUbicacion.IDCompania = CLng(txtIDCompania.Text)
            _ConfiguracionUbicacion.IDTipoIngreso = CInt(txtIDTipoIngreso.Text)
            _ConfiguracionUbicacion.IDTipoContenedor = CInt(txtIDTipoContenedor.Text)
            _ConfiguracionUbicacion.IDEstadoArmado = CInt(txtIDEstadoArmado.Text)
            ' The quality state is trimmed and upper-cased only here, so " a1 " is stored as "A1".
            ' The edit branch only trims the query-string value.
            _ConfiguracionUbicacion.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
            _ConfiguracionUbicacion.IDUsoUbicacion = CInt(txtIDUsoUbicacion.Text)
            _ConfiguracionUbicacion.Agrega()

        Else
            ' In edit mode the key comes from the query string, because InhabilitaModifica locked
            ' the key boxes. Modifica therefore changes only range type and priority of the
            ' existing rule.
            _ConfiguracionUbicacion.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
            _ConfiguracionUbicacion.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
            _ConfiguracionUbicacion.IDTipoIngreso = CInt(Request.QueryString.Get("IDTipoIngreso"))
            _ConfiguracionUbicacion.IDTipoContenedor = CInt(Request.QueryString.Get("IDTipoContenedor"))
            _ConfiguracionUbicacion.IDEstadoArmado = CInt(Request.QueryString.Get("IDEstadoArmado"))
            _ConfiguracionUbicacion.IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))
            _ConfiguracionUbicacion.IDUsoUbicacion = CInt(Request.QueryString.Get("IDUsoUbicacion"))
            _ConfiguracionUbicacion.Modifica()
        End If
        If _ConfiguracionUbicacion.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionUbicacion.ErrorStr)
        Else
            ' Repeats the mode test to choose the follow-up: add clears the form and stays on the
            ' page, while edit returns to the list.
            If Request.QueryString.Get("IDBodega") = "0" Or Request.QueryString.Get("IDCompania") = "0" Or
            Request.QueryString.Get("IDTipoIngreso") = "0" Or Request.QueryString.Get("IDTipoContenedor") = "0" Or
            Request.QueryString.Get("IDEstadoArmado") = "0" Or Request.QueryString.Get("IDEstadoCalidad") = "0" Or
            Request.QueryString.Get("IDUsoUbicacion") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionUbicacion.aspx")
            End If
        End If

        _ConfiguracionUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Fills every ID and name box from the loaded object. Numeric properties become text through
    ''' VB's implicit conversion.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionUbicacion As ConfiguracionUbicacion_Class)
        txtIDBodega.Text = _ConfiguracionUbicacion.IDBodega
        txtNombreBodega.Text = _ConfiguracionUbicacion.NombreBodega
        txtIDCompania.Text = _ConfiguracionUbicacion.IDCompania
        txtNombreCompania.Text = _ConfiguracionUbicacion.NombreCompania
        txtIDTipoIngreso.Text = _ConfiguracionUbicacion.IDTipoIngreso
        txtNombreTipoIngreso.Text = _ConfiguracionUbicacion.NombreTipoIngreso
        txtIDTipoContenedor.Text = _ConfiguracionUbicacion.IDTipoContenedor
        txtNombreTipoContenedor.Text = _ConfiguracionUbicacion.NombreTipoContenedor
        txtIDEstadoArmado.Text = _ConfiguracionUbicacion.IDEstadoArmado
        txtNombreEstadoArmado.Text = _ConfiguracionUbicacion.NombreEstadoArmado
        txtIDEstadoCalidad.Text = _ConfiguracionUbicacion.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _ConfiguracionUbicacion.NombreEstadoCalidad
        txtIDUsoUbicacion.Text = _ConfiguracionUbicacion.IDUsoUbicacion
        txtNombreUsoUbicacion.Text = _ConfiguracionUbicacion.NombreUsoUbicacion
        txtIDTipoRangoUbicacion.Text = _ConfiguracionUbicacion.IDTipoRangoUbicacion
        txtNombreTipoRangoUbicacion.Text = _ConfiguracionUbicacion.NombreTipoRangoUbicacion
        txtPrioridad.Text = _ConfiguracionUbicacion.Prioridad
    End Sub

    ''' <summary>
    ''' Loads the rule named by the seven query-string keys through SeleccionaProceso. Only when Err
    ''' is false are the controls filled, so a failed load leaves the boxes empty and shows
    ''' ErrorStr.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionUbicacion As New ConfiguracionUbicacion_Class
        _ConfiguracionUbicacion.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        _ConfiguracionUbicacion.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        _ConfiguracionUbicacion.IDTipoIngreso = CInt(Request.QueryString.Get("IDTipoIngreso"))
        _ConfiguracionUbicacion.IDTipoContenedor = CInt(Request.QueryString.Get("IDTipoContenedor"))
        _ConfiguracionUbicacion.IDEstadoArmado = CInt(Request.QueryString.Get("IDEstadoArmado"))
        _ConfiguracionUbicacion.IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))
        _ConfiguracionUbicacion.IDUsoUbicacion = CInt(Request.QueryString.Get("IDUsoUbicacion"))
        _ConfiguracionUbicacion.SeleccionaProceso()
        If _ConfiguracionUbicacion.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionUbicacion.ErrorStr)
        Else
            AsignaControles(_ConfiguracionUbicacion)
        End If
        _ConfiguracionUbicacion = Nothing
    End Sub
    ''' <summary>
    ''' Read-only view: hides both action buttons and locks the two fields that edit mode would
    ''' still allow to change.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtIDTipoRangoUbicacion)
        cmdTipoRangoUbicacion.Visible = False
        Common_Class.NoEditable(txtPrioridad)
    End Sub
    ''' <summary>
    ''' Edit mode: the seven key fields are locked and their lookup buttons hidden, because changing
    ''' a key would name a different rule. Only range type and priority stay editable.
    ''' </summary>
    Private Sub InhabilitaModifica()
        ' Sets Disabled to False, which enables delete in edit mode.
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        Common_Class.NoEditable(txtIDCompania)

        Common_Class.NoEditable(txtIDTipoIngreso)
        cmdTipoIngreso.Visible = False

        Common_Class.NoEditable(txtIDTipoContenedor)
        cmdTipoContenedor.Visible = False

        Common_Class.NoEditable(txtIDEstadoArmado)
        cmdEstadoArmado.Visible = False

        Common_Class.NoEditable(txtIDEstadoCalidad)
        cmdEstadoCalidad.Visible = False

        Common_Class.NoEditable(txtIDUsoUbicacion)
        cmdUsoUbicacion.Visible = False

        ' Detalle=SI on top of edit mode turns the page fully read-only. This runs after
        ' ValidaPermisos has set the button visibility, so it hides buttons even for users with
        ' permission.
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included. It first checks page-level access, then shows
    ''' accept and delete according to the per-option permission for the current mode.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' EliminaCookie is called only on postbacks, before the access check.
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), _ModuloSeguridadEnum.Almacenes, _ArbolModulosSeguridadEnum.Catalogos, _PaginasSeguridadEnum.ConfiguracionUbicacion) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Edit mode needs all seven keys to differ from "0", the exact complement of the
            ' add-mode test, so accept is checked against Modifica here and against Agrega
            ' otherwise.
            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And
            Request.QueryString.Get("IDTipoIngreso") <> "0" And Request.QueryString.Get("IDTipoContenedor") <> "0" And
            Request.QueryString.Get("IDEstadoArmado") <> "0" And Request.QueryString.Get("IDEstadoCalidad") <> "0" And
            Request.QueryString.Get("IDUsoUbicacion") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), _ModuloSeguridadEnum.Almacenes, _ArbolModulosSeguridadEnum.Catalogos, _PaginasSeguridadEnum.ConfiguracionUbicacion, _OpcionesSeguridadEnum.Modifica)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), _ModuloSeguridadEnum.Almacenes, _ArbolModulosSeguridadEnum.Catalogos, _PaginasSeguridadEnum.ConfiguracionUbicacion, _OpcionesSeguridadEnum.Agrega)
            End If
            ' Delete visibility depends only on the Elimina permission, whatever the mode.
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), _ModuloSeguridadEnum.Almacenes, _ArbolModulosSeguridadEnum.Catalogos, _PaginasSeguridadEnum.ConfiguracionUbicacion, _OpcionesSeguridadEnum.Elimina)
        End If

        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Must run before anything else so an unauthorised user is redirected before any data is
        ' loaded.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And
            Request.QueryString.Get("IDTipoIngreso") <> "0" And Request.QueryString.Get("IDTipoContenedor") <> "0" And
            Request.QueryString.Get("IDEstadoArmado") <> "0" And Request.QueryString.Get("IDEstadoCalidad") <> "0" And
            Request.QueryString.Get("IDUsoUbicacion") <> "0" Then
                ' Order matters: InhabilitaModifica locks fields before refreshCampos fills them,
                ' and the button caption marks the page as editing.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' In add mode the company is prefilled from the session, while the other keys
                ' start empty for the user to choose.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim _Seguridad As New Seguridad_Class
        Dim _Permitido As Boolean
        ' Permission is checked again on the server at click time, with the option that matches
        ' the mode, so hiding the button is not the only guard before Actualiza writes data.
        If Request.QueryString.Get("IDBodega") = "0" Or Request.QueryString.Get("IDCompania") = "0" Or
            Request.QueryString.Get("IDTipoIngreso") = "0" Or Request.QueryString.Get("IDTipoContenedor") = "0" Or
            Request.QueryString.Get("IDEstadoArmado") = "0" Or Request.QueryString.Get("IDEstadoCalidad") = "0" Or
            Request.QueryString.Get("IDUsoUbicacion") = "0" Then
            _Permitido = _Seguridad.Valida(User.Identity.Name, Session("Rol"), _ModuloSeguridadEnum.Almacenes, _ArbolModulosSeguridadEnum.Catalogos, _PaginasSeguridadEnum.ConfiguracionUbicacion, _OpcionesSeguridadEnum.Agrega)
        Else
            _Permitido = _Seguridad.Valida(User.Identity.Name, Session("Rol"), _ModuloSeguridadEnum.Almacenes, _ArbolModulosSeguridadEnum.Catalogos, _PaginasSeguridadEnum.ConfiguracionUbicacion, _OpcionesSeguridadEnum.Modifica)
        End If
        _Seguridad = Nothing
        If Not _Permitido Then
            ' Response.Redirect with only a URL ends the response, so Actualiza is not reached.
            ' The Return keeps that true if the redirect call changes.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Return
        End If
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Dim _Seguridad As New Seguridad_Class
        ' Deletion requires the Elimina permission, checked on every click and not only through
        ' the button's visibility.
        Dim _Permitido As Boolean = _Seguridad.Valida(User.Identity.Name, Session("Rol"), _ModuloSeguridadEnum.Almacenes, _ArbolModulosSeguridadEnum.Catalogos, _PaginasSeguridadEnum.ConfiguracionUbicacion, _OpcionesSeguridadEnum.Elimina)
        _Seguridad = Nothing
        If Not _Permitido Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Return
        End If
        Elimina()
    End Sub
End Class
