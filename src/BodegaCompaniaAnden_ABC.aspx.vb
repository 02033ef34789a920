Public Class BodegaCompaniaAnden_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Form requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Elimina()
        'Creando objeto tipo BodegaCompaniaAnden
        Dim _BodegaCompaniaAnden As New BodegaCompaniaAnden_Class

        'Pasamos parametros a variables
        _BodegaCompaniaAnden.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
        _BodegaCompaniaAnden.IDCompania = Session("Cia")
        _BodegaCompaniaAnden.IDAnden = Me.Page.Request.QueryString.Get("IDAnden")

        _BodegaCompaniaAnden.Elimina()

        If _BodegaCompaniaAnden.Err Then
            Common_Class.DisplayError(Me, _BodegaCompaniaAnden.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/BodegaCompaniaAnden.aspx")
        End If

        _BodegaCompaniaAnden = Nothing
    End Sub

    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDAnden.Text = Nothing
        txtNombreAnden.Text = Nothing
        txtPrioridad.Text = Nothing
    End Sub

    Private Sub Actualiza()
        'Creando objeto tipo BodegaCompaniaAnden
        Dim _BodegaCompaniaAnden As New BodegaCompaniaAnden_Class

        'Pasamos parametros a variables
        _BodegaCompaniaAnden.Prioridad = txtPrioridad.Text

        If Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDCompania") = "0" And Me.Page.Request.QueryString.Get("IDAnden") = "0" Then

            _BodegaCompaniaAnden.IDBodega = txtIDBodega.Text
            _BodegaCompaniaAnden.IDCompania = Session("Cia")
            _BodegaCompaniaAnden.IDAnden = txtIDAnden.Text

            _BodegaCompaniaAnden.Agrega()
        Else

            _BodegaCompaniaAnden.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
            _BodegaCompaniaAnden.IDCompania = Session("Cia")
            _BodegaCompaniaAnden.IDAnden = Me.Page.Request.QueryString.Get("IDAnden")

            _BodegaCompaniaAnden.Modifica()
        End If

        If _BodegaCompaniaAnden.Err Then
            Common_Class.DisplayError(Me, _BodegaCompaniaAnden.ErrorStr)
        ElseIf Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDCompania") = "0" And Me.Page.Request.QueryString.Get("IDAnden") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
            Me.Inicializa()
        Else
            Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
            Response.Redirect("/LORSANIX/Catalogos/BodegaCompaniaAnden.aspx")
        End If

        _BodegaCompaniaAnden = Nothing
    End Sub


    Private Sub AsignaControles(ByVal _BodegaCompaniaAnden As BodegaCompaniaAnden_Class)
        txtIDBodega.Text = _BodegaCompaniaAnden.IDBodega
        txtNombreBodega.Text = _BodegaCompaniaAnden.NombreBodega

        txtIDCompania.Text = _BodegaCompaniaAnden.IDCompania
        txtNombreCompania.Text = _BodegaCompaniaAnden.NombreCompania

        txtIDAnden.Text = _BodegaCompaniaAnden.IDAnden
        txtNombreAnden.Text = _BodegaCompaniaAnden.NombreAnden

        txtPrioridad.Text = _BodegaCompaniaAnden.Prioridad
    End Sub


    Private Sub refreshCampos()
        'Creando objeto tipo BodegaCompaniaAnden
        Dim _BodegaCompaniaAnden As New BodegaCompaniaAnden_Class

        'Llenamos parámetros
        _BodegaCompaniaAnden.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
        _BodegaCompaniaAnden.IDCompania = Session("Cia")
        _BodegaCompaniaAnden.IDAnden = Me.Page.Request.QueryString.Get("IDAnden")

        'Llamando procedimiento para obtener proceso de la bodegaCompaniaAnden con un IDAnden en especifico
        _BodegaCompaniaAnden.SeleccionaProceso()

        'Revisamos las propiedades de error
        If _BodegaCompaniaAnden.Err Then
            Common_Class.DisplayError(Me, _BodegaCompaniaAnden.ErrorStr)
        Else
            Me.AsignaControles(_BodegaCompaniaAnden)
        End If

        _BodegaCompaniaAnden = Nothing
    End Sub


    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDAnden)
        cmdAnden.Visible = False
    End Sub

    Private Sub ValidaPermisos()
        'Creando el objeto de seguridad
        Dim _Seguridad As New Seguridad_Class

        'Eliminando la cookie
        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        'Validando si tiene acceso a la pagina
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 104) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Validando el tipo de acceso al formulario
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDCompania") <> "0" And Me.Page.Request.QueryString.Get("IDAnden") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 104, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 104, 2)
            End If

            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 104, 3)
        End If

        _Seguridad = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Agrega aquí el código de usuario para inicializar la página
        Me.ValidaPermisos()

        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name()

            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDCompania") <> "0" And Me.Page.Request.QueryString.Get("IDAnden") <> "0" Then
                cmdAceptar.Value = "Modificar"
                Me.InhabilitaModifica()
                Me.refreshCampos()
            Else
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Me.Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Me.Elimina()
    End Sub


End Class
