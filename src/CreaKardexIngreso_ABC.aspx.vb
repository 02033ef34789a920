''' <summary>
''' Adds, edits or deletes one record identified by four IDs (bodega, compañía, tipo de ingreso,
''' tipo de transacción). The IDs come from the query string. When all four are "0" the page is in
''' add mode and reads the IDs from its text boxes. When all four are non-zero it is in edit mode:
''' it loads the record and locks the key fields. Page_Load checks permissions on every request.
''' Accept runs Actualiza and Delete runs Elimina. Each of these builds a fresh
''' CreaKardexIngreso_Class, calls one operation on it, then reports Err/ErrorStr through
''' Common_Class.
''' </summary>
Public Class CreaKardexIngreso_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No debe eliminarse o moverse.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Deletes the record whose key comes from the query string, not from the text boxes. On
    ''' success it returns to the catalog page.
    ''' </summary>
    Private Sub Elimina()
        Dim _CreaKardexIngreso As New CreaKardexIngreso_Class
        ' A non-numeric query-string value makes CLng/CInt throw before any data call is made.
        _CreaKardexIngreso.IDBodega = CLng(Me.Page.Request.QueryString.Get("IDBodega"))
        _CreaKardexIngreso.IDCompania = CLng(Me.Page.Request.QueryString.Get("IDCompania"))
        _CreaKardexIngreso.IDTipoIngreso = CInt(Me.Page.Request.QueryString.Get("IDTipoIngreso"))
        _CreaKardexIngreso.IDTipoTransaccion = CInt(Me.Page.Request.QueryString.Get("IDTipoTransaccion"))
        _CreaKardexIngreso.Elimina()
        ' Err is only checked after the data call, so any failure is shown on this page and the
        ' user stays here.
        If _CreaKardexIngreso.Err Then
            Common_Class.DisplayError(Me, _CreaKardexIngreso.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Me.Response.Redirect("/LORSANIX/Catalogos/CreaKardexIngreso.aspx")
        End If
        _CreaKardexIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered. The company fields
    ''' are left untouched, so the session company stays filled in.
    ''' </summary>
    Private Sub Inicializa()
        Me.txtIDBodega.Text = Nothing
        Me.txtNombreBodega.Text = Nothing
        Me.txtIDTipoIngreso.Text = Nothing
        Me.txtNombreTipoIngreso.Text = Nothing
        Me.txtIDTipoTransaccion.Text = Nothing
        Me.txtNombreTipoTransaccion.Text = Nothing
        Me.ddlTipo.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' Saves the form. The query string decides between insert (Agrega) and update (Modifica); Tipo
    ''' from the combo is sent in both cases.
    ''' </summary>
    Private Sub Actualiza()
        Dim _CreaKardexIngreso As New CreaKardexIngreso_Class
        
        _CreaKardexIngreso.Tipo = Trim(ddlTipo.SelectedValue)
        
        ' Only the exact "0,0,0,0" key counts as add mode here. A mix of zero and non-zero IDs
        ' takes the Modifica branch.
        If Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDCompania") = "0" And Me.Page.Request.QueryString.Get("IDTipoIngreso") = "0" And Me.Page.Request.QueryString.Get("IDTipoTransaccion") = "0" Then
            ' In add mode the key is typed by the user, so empty or non-numeric text makes
            ' CLng/CInt throw.
            _CreaKardexIngreso.IDBodega = CLng(Me.txtIDBodega.Text)
            _CreaKardexIngreso.IDCompania = CLng(Me.txtIDCompania.Text)
            _CreaKardexIngreso.IDTipoIngreso = CInt(Me.txtIDTipoIngreso.Text)
            _CreaKardexIngreso.IDTipoTransaccion = CInt(Me.txtIDTipoTransaccion.Text)
            _CreaKardexIngreso.Agrega()
        Else
            ' In edit mode the key fields are read-only, so the query-string key is used instead.
            _CreaKardexIngreso.IDBodega = CLng(Me.Page.Request.QueryString.Get("IDBodega"))
            _CreaKardexIngreso.IDCompania = CLng(Me.Page.Request.QueryString.Get("IDCompania"))
            _CreaKardexIngreso.IDTipoIngreso = CInt(Me.Page.Request.QueryString.Get("IDTipoIngreso"))
            _CreaKardexIngreso.IDTipoTransaccion = CInt(Me.Page.Request.QueryString.Get("IDTipoTransaccion"))
            _CreaKardexIngreso.Modifica()
        End If
        If _CreaKardexIngreso.Err Then
            Common_Class.DisplayError(Me, _CreaKardexIngreso.ErrorStr, False)
        Else
            ' Add mode stays on the page and clears the form for the next entry. Edit mode goes
            ' back to the catalog.
            If Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDCompania") = "0" And Me.Page.Request.QueryString.Get("IDTipoIngreso") = "0" And Me.Page.Request.QueryString.Get("IDTipoTransaccion") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Me.Response.Redirect("/LORSANIX/Catalogos/CreaKardexIngreso.aspx")
            End If
        End If
        _CreaKardexIngreso = Nothing
    End Sub


    ''' <summary>
    ''' Copies a loaded record into the form, showing each ID next to its name.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CreaKardexIngreso As CreaKardexIngreso_Class)
        Me.txtIDBodega.Text = CStr(_CreaKardexIngreso.IDBodega)
        Me.txtNombreBodega.Text = _CreaKardexIngreso.NombreBodega
        Me.txtIDCompania.Text = CStr(_CreaKardexIngreso.IDCompania)
        Me.txtNombreCompania.Text = _CreaKardexIngreso.NombreCompania
        Me.txtIDTipoIngreso.Text = CStr(_CreaKardexIngreso.IDTipoIngreso)
        Me.txtNombreTipoIngreso.Text = _CreaKardexIngreso.NombreTipoIngreso
        Me.txtIDTipoTransaccion.Text = CStr(_CreaKardexIngreso.IDTipoTransaccion)
        Me.txtNombreTipoTransaccion.Text = _CreaKardexIngreso.NombreTipoTransaccion
        ' Selects the combo entry matching the stored Tipo. This relies on ddlTipo already being
        ' filled by Page_Load.
        Me.ddlTipo.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipo, _CreaKardexIngreso.Tipo)
    End Sub


    ''' <summary>
    ''' Loads the record for the query-string key through SeleccionaProceso and shows it. On error
    ''' the form is left empty.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _CreaKardexIngreso As New CreaKardexIngreso_Class
        _CreaKardexIngreso.IDBodega = CLng(Me.Page.Request.QueryString.Get("IDBodega"))
        _CreaKardexIngreso.IDCompania = CLng(Me.Page.Request.QueryString.Get("IDCompania"))
        _CreaKardexIngreso.IDTipoIngreso = CInt(Me.Page.Request.QueryString.Get("IDTipoIngreso"))
        _CreaKardexIngreso.IDTipoTransaccion = CInt(Me.Page.Request.QueryString.Get("IDTipoTransaccion"))
        _CreaKardexIngreso.SeleccionaProceso()
        If _CreaKardexIngreso.Err Then
            Common_Class.DisplayError(Me, _CreaKardexIngreso.ErrorStr, False)
        Else
            AsignaControles(_CreaKardexIngreso)
        End If
        _CreaKardexIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Puts the form in edit mode. The key fields become read-only and the lookup buttons are
    ''' hidden, so the key cannot change after loading.
    ''' </summary>
    Private Sub InhabilitaModifica()
        Me.cmdBorrar.Disabled = False

        Me.txtIDBodega.ReadOnly = True
        Me.cmdBodega.Visible = False

        Me.txtIDCompania.ReadOnly = True


        Me.txtIDTipoIngreso.ReadOnly = True
        Me.cmdTipoIngreso.Visible = False

        Me.txtIDTipoTransaccion.ReadOnly = True
        Me.cmdTipoTransaccion.Visible = False

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. It redirects users without page access, then
    ''' shows each button only if the role has the matching right.
    ''' </summary>
    Private Sub ValidaPermisos()


        Dim _Seguridad As New Seguridad_Class
        ' Si parte de la página, elimina Cookie
        If Page.IsPostBack Then
            Call _Seguridad.EliminaCookie(Page)
        End If
        ' Valida permiso para esta página
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 191) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Edit mode checks right 4 for the Accept button, while any other key combination
            ' checks right 2.
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDCompania") <> "0" And Me.Page.Request.QueryString.Get("IDTipoIngreso") <> "0" And Me.Page.Request.QueryString.Get("IDTipoTransaccion") <> "0" Then
                Me.cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 191, 4)
            Else
                Me.cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 191, 2)
            End If

            ' Delete visibility is checked in both modes, separately from Accept.
            Me.cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 191, 3)
        End If
        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' ValidaPermisos runs before anything else, so a denied user is redirected before any data is
    ''' loaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            Common_Class.LlenacomboTipoOperacion(Me.ddlTipo)
            ' The combo is filled before refreshCampos so that AsignaControles can select the
            ' stored Tipo.
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDCompania") <> "0" And Me.Page.Request.QueryString.Get("IDTipoIngreso") <> "0" And Me.Page.Request.QueryString.Get("IDTipoTransaccion") <> "0" Then
                Me.cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' New records default to the company kept in the session.
                Me.txtIDCompania.Text = CStr(Session("Cia"))
                Me.txtNombreCompania.Text = CStr(Session("CiaDesc"))
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Call Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub


End Class
