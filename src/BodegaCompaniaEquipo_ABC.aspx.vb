''' <summary>
''' Web Forms page that adds, shows or deletes one Bodega–Compania–Equipo record through
''' BodegaCompaniaEquipo_Class. Every request first passes the permission check. On first load, the
''' page reads the IDBodega, IDCompania and IDEquipo query values. When none of them is "0", it is
''' in edit mode: it loads the record, fills the text boxes and locks the keys. The company key
''' always comes from Session("Cia") rather than from the form, and the accept and delete buttons
''' route to the add and delete methods.
''' </summary>
Public Class BodegaCompaniaEquipo_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEquipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEquipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEquipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record keyed by the two query-string IDs plus the session company. On success it
    ''' goes to the list page; on failure it stays and shows the class's ErrorStr.
    ''' </summary>
    Private Sub Elimina()
        Dim [MyBase] As BodegaCompaniaEquipo_Class
        [MyBase] = New BodegaCompaniaEquipo_Class
        With [MyBase]
            .IDBodega = Page.Request.QueryString.Get("IDBodega")
            .IDCompania = CStr(Session("Cia"))
            .IDEquipo = Page.Request.QueryString.Get("IDEquipo")
            .Elimina()

            If .Err Then
                DisplayError(Me, .ErrorStr)
            Else
                DisplayMsg(Me, "Elimina", "Información eliminada")
                Response.Redirect("/LORSANIX/Catalogos/BodegaCompaniaEquipo.aspx")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Clears only the Bodega and Equipo boxes after an add, so the company boxes keep the session
    ''' values for the next entry.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDEquipo.Text = Nothing
        txtNombreEquipo.Text = Nothing
    End Sub
    ''' <summary>
    ''' Adds a record only in new mode, using the typed IDs and the session company.
    ''' </summary>
    Private Sub Actualiza()
        Dim [MyBase] As BodegaCompaniaEquipo_Class
        [MyBase] = New BodegaCompaniaEquipo_Class
        With [MyBase]
            ' And evaluates every operand. A missing key returns Nothing, which VB compares as an
            ' empty string, so it does not count as "0".
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDEquipo") = "0" Then
                ' An empty or non-numeric box stops here with a message, and Agrega is never
                ' called.
                If Not IsNumeric(txtIDBodega.Text) Or Not IsNumeric(txtIDEquipo.Text) Then
                    DisplayError(Me, "Capture la bodega y el equipo")
                    Exit Sub
                End If
                .IDBodega = txtIDBodega.Text
                .IDCompania = CStr(Session("Cia"))
                .IDEquipo = txtIDEquipo.Text
                .Agrega()
                If .Err Then
                    DisplayError(Me, .ErrorStr)
                Else
                    DisplayMsg(Me, "Agrega", "Información agregada")
                    Inicializa()
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Copies every field of a loaded record, including the names the class returns, into the six
    ''' text boxes.
    ''' </summary>
    Private Sub AsignaControles( _
    ByVal _BodegaCompaniaEquipo As BodegaCompaniaEquipo_Class _
        )
        With _BodegaCompaniaEquipo
            txtIDBodega.Text = .IDBodega
            txtNombreBodega.Text = .NombreBodega
            txtIDCompania.Text = .IDCompania
            txtNombreCompania.Text = .NombreCompania
            txtIDEquipo.Text = .IDEquipo
            txtNombreEquipo.Text = .NombreEquipo
        End With
    End Sub
    ''' <summary>
    ''' SeleccionaProceso fills the object from the query IDs and the session company, and only a
    ''' result without Err reaches the form.
    ''' </summary>
    Private Sub refreshCampos()
        Dim [myBase] As BodegaCompaniaEquipo_Class
        [myBase] = New BodegaCompaniaEquipo_Class
        With [myBase]
            .IDBodega = Page.Request.QueryString.Get("IDBodega")
            .IDCompania = CStr(Session("Cia"))
            .IDEquipo = Page.Request.QueryString.Get("IDEquipo")
            .SeleccionaProceso()
            If .Err Then
                DisplayError(Me, .ErrorStr)
            Else
                AsignaControles([myBase])
            End If
        End With
    End Sub
    ''' <summary>
    ''' In edit mode the key boxes become read-only and their lookup buttons are hidden, so the
    ''' record's identity cannot change while it is shown.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        NoEditable(txtIDEquipo)
        cmdEquipo.Visible = False
    End Sub
    ''' <summary>
    ''' The five-argument Valida call decides whether the page may be used at all. The same call
    ''' with an extra last argument sets which buttons appear.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim MyValida As Seguridad_Class
        MyValida = New Seguridad_Class
        With MyValida
            ' On a postback the cookie is removed before validating again.
            If Page.IsPostBack Then .EliminaCookie(Page)
            If Not .Valida(User.Identity.Name, Session("Rol"), 1, 5, 113) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Else
                'Si el registro no es Nuevo
                If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDEquipo") <> "0" Then
                    ' Edit mode checks with 4 and new mode with 2, while cmdBorrar uses 3 in
                    ' either mode.
                    cmdAceptar.Visible = .Valida(User.Identity.Name, Session("Rol"), 1, 5, 113, 4)
                Else
                    cmdAceptar.Visible = .Valida(User.Identity.Name, Session("Rol"), 1, 5, 113, 2)

                End If
                cmdBorrar.Visible = .Valida(User.Identity.Name, Session("Rol"), 1, 5, 113, 3)
            End If
        End With
    End Sub
    ''' <summary>
    ''' ValidaPermisos runs on every request, postbacks included, before any mode logic.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            'Dejar sólo cuando se trate de Editar
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDEquipo") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' New mode shows the session company, the same value Actualiza saves as the key.
                txtIDCompania.Text = CStr(Session("Cia"))
                txtNombreCompania.Text = CStr(Session("CiaDesc"))
            End If
        End If
    End Sub


    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Removes the record named by the query string, not by the text boxes.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
