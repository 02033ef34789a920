' Serves a web form for adding, editing and deleting one packaging criterion, keyed by packaging
' type, company and product, with three choices on whether product, lot and quality status may be
' mixed. Page_Load checks permissions on every request. On the first request it then fills the
' three lists and either loads an existing record, when the query-string keys are non-zero, or
' prefills the company from the session. The Aceptar and Borrar buttons post back to Actualiza and
' Elimina. These copy the keys from the query string or the text boxes into a
' CriterioEmpaque_Class object, call its data method and read its Err and ErrorStr to report the
' outcome.
Imports System.Web.UI.WebControls
Public Class CriterioEmpaque_ABC
    Inherits System.Web.UI.Page
#Region "Controles"
    'Marcador de posición requerido por el Diseñador de Web Forms
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

#Region "Funciones y Procedimientos"
    ''' <summary>
    ''' Deletes the record named entirely by the query-string keys rather than by the text boxes,
    ''' and on success sends the user back to the list page.
    ''' </summary>
    Private Sub Elimina()
        'Instancia a la clase
        Dim oCriterioEmpaque As New CriterioEmpaque_Class

        'Le asigna los valores a las propiedades
        oCriterioEmpaque.IDTipoEmpaque = CInt(Page.Request.QueryString.Get("IDTipoEmpaque"))
        oCriterioEmpaque.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        oCriterioEmpaque.IDProducto = Trim(Request.QueryString.Get("IDProducto"))

        'Elimina
        oCriterioEmpaque.Elimina()
        If oCriterioEmpaque.Err Then
            DisplayError(Me, oCriterioEmpaque.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/CriterioEmpaque.aspx")
        End If

        'Destruye el objeto
        oCriterioEmpaque = Nothing
    End Sub

    ''' <summary>
    ''' Resets the form for another entry after an add; the company text boxes are left untouched,
    ''' so the company prefilled from the session carries over.
    ''' </summary>
    Private Sub Inicializa()
        txtIDTipoEmpaque.Text = Nothing
        txtNombreTipoEmpaque.Text = Nothing
        txtIDProducto.Text = Nothing
        txtNombreProducto.Text = Nothing
        ddlMezclarProducto.SelectedIndex = 0
        ddlMezclarLote.SelectedIndex = 0
        ddlMezclarEstadoCalidad.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Only the three mixing flags are copied here; the keys are set separately by Actualiza,
    ''' depending on whether it adds or modifies.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _CriterioEmpaque As CriterioEmpaque_Class)
        'Asigna las propiedades necesarias
        _CriterioEmpaque.MezclarProducto = Trim(ddlMezclarProducto.SelectedValue)
        _CriterioEmpaque.MezclarLote = Trim(ddlMezclarLote.SelectedValue)
        _CriterioEmpaque.MezclarEstadoCalidad = Trim(ddlMezclarEstadoCalidad.SelectedValue)
    End Sub

    Private Sub Actualiza()
        'Instancia a la clase
        Dim oCriterioEmpaque As New CriterioEmpaque_Class

        AsignaPropiedades(oCriterioEmpaque)
        ' Add mode requires all five query-string values to be exactly "0"; for example
        ' IDTipoEmpaque=3 with the rest "0" is not add mode and goes to Modifica with those keys.
        ' VB's And evaluates every comparison, and a missing parameter compares as an empty
        ' string, so it never equals "0".
        If Page.Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDUsoUbicacion") = "0" And Request.QueryString.Get("IDTipoEmpaque") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
            ' The text boxes are checked only in add mode, because only there do the keys come
            ' from user input; Or evaluates both tests, and an empty box fails IsNumeric.
            If Not IsNumeric(txtIDTipoEmpaque.Text) Or Not IsNumeric(txtIDCompania.Text) Then
                DisplayError(Me, "Tipo de empaque y compañía deben ser numéricos", False)
                Exit Sub
            End If
            oCriterioEmpaque.IDTipoEmpaque = CInt(txtIDTipoEmpaque.Text)
            oCriterioEmpaque.IDCompania = CLng(txtIDCompania.Text)
            oCriterioEmpaque.IDProducto = Trim(txtIDProducto.Text)
            oCriterioEmpaque.Agrega()
        Else
            oCriterioEmpaque.IDTipoEmpaque = CInt(Page.Request.QueryString.Get("IDTipoEmpaque"))
            oCriterioEmpaque.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
            oCriterioEmpaque.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
            oCriterioEmpaque.Modifica()
        End If

        If oCriterioEmpaque.Err Then
            DisplayError(Me, oCriterioEmpaque.ErrorStr, False)
        Else
            ' The same five-key test decides what follows success: after an add the form is
            ' cleared and stays on the page, and after a modify the user returns to the list.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDUsoUbicacion") = "0" And Request.QueryString.Get("IDTipoEmpaque") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
                DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/CriterioEmpaque.aspx")
            End If
        End If

        'Destruye el objeto
        oCriterioEmpaque = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded record into the form; each list selection is set to the index BuscaEnCombo
    ''' returns for the stored value, so LlenaCombos must have filled the lists first, as Page_Load
    ''' does.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CriterioEmpaque As CriterioEmpaque_Class)
        txtIDTipoEmpaque.Text = CStr(_CriterioEmpaque.IDTipoEmpaque)
        txtNombreTipoEmpaque.Text = _CriterioEmpaque.NombreTipoEmpaque
        txtIDCompania.Text = CStr(_CriterioEmpaque.IDCompania)
        txtNombreCompania.Text = _CriterioEmpaque.NombreCompania
        txtIDProducto.Text = _CriterioEmpaque.IDProducto
        txtNombreProducto.Text = _CriterioEmpaque.NombreProducto
        ddlMezclarProducto.SelectedIndex = BuscaEnCombo(ddlMezclarProducto, _CriterioEmpaque.MezclarProducto)
        ddlMezclarLote.SelectedIndex = BuscaEnCombo(ddlMezclarLote, _CriterioEmpaque.MezclarLote)
        ddlMezclarEstadoCalidad.SelectedIndex = BuscaEnCombo(ddlMezclarEstadoCalidad, _CriterioEmpaque.MezclarEstadoCalidad)
    End Sub

    ''' <summary>
    ''' Loads the record named by the query-string keys through SeleccionaProceso and shows it, or
    ''' shows the error text when Err is set.
    ''' </summary>
    Private Sub refreshCampos()
        Dim oCriterioEmpaque As New CriterioEmpaque_Class

        'Pasa propiedades a la clase
        oCriterioEmpaque.IDTipoEmpaque = CInt(Page.Request.QueryString.Get("IDTipoEmpaque"))
        oCriterioEmpaque.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        oCriterioEmpaque.IDProducto = Trim(Request.QueryString.Get("IDProducto"))

        'Obtiene dataset
        oCriterioEmpaque.SeleccionaProceso()

        'Verifica si hubo algun error
        If oCriterioEmpaque.Err Then
            DisplayError(Me, oCriterioEmpaque.ErrorStr, False)
        Else
            'Asigna los valores obtenidos del dataset
            AsignaControles(oCriterioEmpaque)
        End If

        'Destruye el objeto
        oCriterioEmpaque = Nothing
    End Sub

    Private Sub LlenaCombos()
        LlenacomboSN(ddlMezclarProducto, "SI")
        LlenacomboSN(ddlMezclarLote, "SI")
        LlenacomboSN(ddlMezclarEstadoCalidad, "SI")
    End Sub

    ''' <summary>
    ''' Edit mode: the three key boxes become read-only and the lookup buttons are hidden so the
    ''' keys cannot change; the delete button is enabled, while its visibility is decided in
    ''' ValidaPermisos.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDTipoEmpaque.ReadOnly = True
        cmdTipoEmpaque.Visible = False
        txtIDCompania.ReadOnly = True
        txtIDProducto.ReadOnly = True
        cmdProducto.Visible = False
    End Sub

    Private Sub ValidaPermisos()
        'Crea instancia de la clase de seguridad
        Dim oSeguridad As New Seguridad_Class

        ' On postback the security cookie is removed before the permissions are validated.
        If Page.IsPostBack Then oSeguridad.EliminaCookie(Page)

        '1 para poder consultar el catalogo
        If Not oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 197) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Si es consulta entonces habilita el boton de aceptar
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDUsoUbicacion") <> "0" And Request.QueryString.Get("IDTipoEmpaque") <> "0" And Request.QueryString.Get("IDProducto") <> "0" Then
                ' The last argument selects the permission checked: 4 for an existing record here,
                ' 2 for a new one below, and 3 for delete; without the base permission the user is
                ' redirected before any button is set.
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 197, 4)
            Else
                'Si es nuevo entonces valida si puede insertar
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 197, 2)
            End If

            'Validacion para eliminar
            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 197, 3)
        End If

        'Destruye el objeto
        oSeguridad = Nothing
    End Sub
#End Region

#Region "Eventos"
    ''' <summary>
    ''' Permissions are checked first on every request, including postbacks, so a user without
    ''' access is redirected before any other work.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            LlenaCombos()

            ' Edit mode here tests three keys; for example IDTipoEmpaque=2, IDCompania=1,
            ' IDProducto=P01 sets the caption to Modificar, locks the keys and loads the record.
            If Page.Request.QueryString.Get("IDTipoEmpaque") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDProducto") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' For a new record the company comes from the session, and Actualiza later reads
                ' it back from txtIDCompania.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds or saves changes, depending on the query-string keys.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record given in the query string.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
#End Region
End Class
