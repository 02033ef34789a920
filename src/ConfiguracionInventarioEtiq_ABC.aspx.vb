' Backs a web form that creates, edits or deletes one configuration record keyed by IDBodega,
' IDCompania and IDTipoInventario and holding an IDEtiqueta. The query string carries the three
' keys. When all three are "0" the form works in insert mode; otherwise Page_Load loads the record
' through ConfiguracionInventarioEtiq_Class and locks the key fields. Every request first passes
' ValidaPermisos, which may redirect away and decides which buttons show. The Accept and Delete
' clicks then call Actualiza or Elimina, which each build a fresh business object, check its Err
' flag and report through DisplayError or DisplayMsg.
Imports LORSANIX.Common_Class
Imports LORSANIX.Seguridad_Class

Public Class ConfiguracionInventarioEtiq_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Key text boxes are paired with name boxes for display, and the cmd controls are HTML input
    ''' buttons whose ServerClick, Visible and Disabled state the code below drives.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDEtiqueta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEtiqueta As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoEtiqueta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoInventario As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEtiqueta As System.Web.UI.HtmlControls.HtmlInputButton

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Deletes the record named by the IDBodega and IDTipoInventario query values together with the
    ''' session's company, not the IDCompania query value. On success the browser is sent to the
    ''' listing page; on failure the error text is shown and the page stays.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionInventarioEtiq As New ConfiguracionInventarioEtiq_Class

        _ConfiguracionInventarioEtiq.IDBodega = Request.QueryString.Get("IDBodega")
        _ConfiguracionInventarioEtiq.IDCompania = Session("Cia")
        _ConfiguracionInventarioEtiq.IDTipoInventario = Request.QueryString.Get("IDTipoInventario")

        'Elimina
        _ConfiguracionInventarioEtiq.Elimina()
        If _ConfiguracionInventarioEtiq.Err Then
            DisplayError(Me, _ConfiguracionInventarioEtiq.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionInventarioEtiq.aspx")

        End If

        _ConfiguracionInventarioEtiq = Nothing

    End Sub

    ''' <summary>
    ''' Clears the bodega, inventory type and label boxes after a successful insert so another can
    ''' be entered. The company boxes keep their session-filled values.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing

        txtIDTipoInventario.Text = Nothing
        txtNombreTipoInventario.Text = Nothing

        txtIDEtiqueta.Text = Nothing
        txtNombreEtiqueta.Text = Nothing

    End Sub

    ''' <summary>
    ''' Saves the form, and the record counts as new only when all three query keys are "0". For
    ''' example, IDBodega=0&amp;IDCompania=0&amp;IDTipoInventario=0 calls Agrega with the keys typed
    ''' into the text boxes. Any other combination, such as IDBodega=3 with the rest "0", calls
    ''' Modifica with keys from the query string and Session("Cia").
    ''' </summary>
    Private Sub Actualiza()
        Dim _ConfiguracionInventarioEtiq As New ConfiguracionInventarioEtiq_Class

        'Asignamos valores
        _ConfiguracionInventarioEtiq.IDEtiqueta = txtIDEtiqueta.Text

        'Checamos si es actualización ó inserción
        If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDTipoInventario") = "0" Then

            _ConfiguracionInventarioEtiq.IDBodega = txtIDBodega.Text
            _ConfiguracionInventarioEtiq.IDCompania = txtIDCompania.Text
            _ConfiguracionInventarioEtiq.IDTipoInventario = txtIDTipoInventario.Text

            _ConfiguracionInventarioEtiq.Agrega()
        Else

            _ConfiguracionInventarioEtiq.IDBodega = Request.QueryString.Get("IDBodega")
            _ConfiguracionInventarioEtiq.IDCompania = Session("Cia")
            _ConfiguracionInventarioEtiq.IDTipoInventario = Request.QueryString.Get("IDTipoInventario")

            _ConfiguracionInventarioEtiq.Modifica()
        End If


        ' The same all-"0" test is repeated to pick the message: inserts stay on the page with
        ' cleared fields, while updates return to the listing page.
        If _ConfiguracionInventarioEtiq.Err Then
            'Error
            DisplayError(Me, _ConfiguracionInventarioEtiq.ErrorStr, False)
        Else
            'Checamos si es actualización ó inserción
            If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDTipoInventario") = "0" Then
                DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()

            Else
                DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionInventarioEtiq.aspx")
            End If

        End If
        _ConfiguracionInventarioEtiq = Nothing


    End Sub


    ''' <summary>
    ''' Copies the loaded object's keys and names into the text boxes, and is called only after
    ''' refreshCampos loads without error.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionInventarioEtiq As ConfiguracionInventarioEtiq_Class)
        txtIDBodega.Text = _ConfiguracionInventarioEtiq.IDBodega
        txtNombreBodega.Text = _ConfiguracionInventarioEtiq.NombreBodega

        txtIDCompania.Text = _ConfiguracionInventarioEtiq.IDCompania
        txtNombreCompania.Text = _ConfiguracionInventarioEtiq.NombreCompania

        txtIDTipoInventario.Text = _ConfiguracionInventarioEtiq.IDTipoInventario
        txtNombreTipoInventario.Text = _ConfiguracionInventarioEtiq.NombreTipoInventario

        txtIDEtiqueta.Text = _ConfiguracionInventarioEtiq.IDEtiqueta
        txtNombreEtiqueta.Text = _ConfiguracionInventarioEtiq.NombreEtiqueta

    End Sub

    ''' <summary>
    ''' Loads the record for edit mode using all three keys from the query string, including
    ''' IDCompania, then fills the controls or shows the error.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionInventarioEtiq As New ConfiguracionInventarioEtiq_Class

        _ConfiguracionInventarioEtiq.IDBodega = Request.QueryString.Get("IDBodega")
        _ConfiguracionInventarioEtiq.IDCompania = Request.QueryString.Get("IDCompania")
        _ConfiguracionInventarioEtiq.IDTipoInventario = Request.QueryString.Get("IDTipoInventario")


        _ConfiguracionInventarioEtiq.SeleccionaProceso()

        If _ConfiguracionInventarioEtiq.Err Then
            DisplayError(Me, _ConfiguracionInventarioEtiq.ErrorStr, False)
        Else
            AsignaControles(_ConfiguracionInventarioEtiq)
        End If

        _ConfiguracionInventarioEtiq = Nothing

    End Sub

    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        txtIDEtiqueta.ReadOnly = True
        cmdEtiqueta.Visible = False
    End Sub

    ''' <summary>
    ''' Used in edit mode to make the key boxes read-only and hide the bodega and inventory type
    ''' lookup buttons, so the keys stay as given in the query string. It also enables the delete
    ''' button.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False


        txtIDCompania.ReadOnly = True

        txtIDTipoInventario.ReadOnly = True
        cmdTipoInventario.Visible = False

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. A failed base check with arguments 1, 5, 204
    ''' sends the user to the invalid-access page. Otherwise Accept's visibility is checked with an
    ''' extra argument of 4 in edit mode or 2 in insert mode, and Delete's with 3.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim ws As New Seguridad_Class

        If Page.IsPostBack Then
            ws.EliminaCookie(Page)
        End If


        If ws.Valida(User.Identity.Name, Session("Rol"), 1, 5, 204) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        Else

            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDTipoInventario") <> "0" Then
                Me.cmdAceptar.Visible = ws.Valida(User.Identity.Name, Session("Rol"), 1, 5, 204, 4)

            Else
                Me.cmdAceptar.Visible = ws.Valida(User.Identity.Name, Session("Rol"), 1, 5, 204, 2)
            End If

            Me.cmdBorrar.Visible = ws.Valida(User.Identity.Name, Session("Rol"), 1, 5, 204, 3)

        End If

        ws = Nothing

    End Sub

    ''' <summary>
    ''' Page_Load fires before the ServerClick handlers, so the permission check and button
    ''' visibility are applied before Actualiza or Elimina can run. Fields are filled only on the
    ''' first request, and on postbacks the text boxes keep their posted values.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name

            ' Edit mode needs all three keys to be non-"0". Mixed values fall to the insert
            ' defaults, which preset the company from the session.
            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDTipoInventario") <> "0" Then
                'Se quizo modificar un registro
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                'Se quizo insertar un nuevo registro

                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Both insert and update go through Actualiza, which chooses the path from the query string
    ''' rather than from the button caption.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        'Inserta o actualiza
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletion relies on the query-string keys, so in insert mode it works with the "0" keys
    ''' rather than anything typed into the form.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
