''' <summary>
''' The page adds, edits or deletes one label record through Etiqueta_Class, and the IDEtiqueta
''' query string picks the mode: "0" means a new record, and any other value names an existing one.
''' Every request first passes ValidaPermisos, which redirects users without access and sets which
''' buttons show. On the first load the form is either filled by refreshCampos or given a proposed
''' ID by Maximo. Aceptar runs Actualiza and Borrar runs Elimina. Each data operation builds its own
''' Etiqueta_Class, checks its Err flag, and reports ErrorStr or a message through Common_Class.
''' </summary>
Public Class Etiqueta_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDServidor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreServidor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDirectorioArchivo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDirectorioArchivo As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdServidor As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDirectorioArchivo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ImgEtiqueta As System.Web.UI.WebControls.Image
    Protected WithEvents txtNombreTipoEtiqueta As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoEtiqueta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoEtiqueta As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDetalles As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtExtension As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLineasDetalle As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Deletes the record named by the query string and returns to the list page only when Err is
    ''' false, so on failure the user stays on the form with the error shown.
    ''' </summary>
    Private Sub Elimina()
        Dim _Etiqueta As New LORSANIX.Etiqueta_Class

        _Etiqueta.IDEtiqueta = CInt(Me.Request.QueryString.Get("IDEtiqueta"))
        _Etiqueta.Elimina()
        If _Etiqueta.Err = True Then
            Common_Class.DisplayError(Me, _Etiqueta.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/Etiqueta.aspx")
        End If
        _Etiqueta = Nothing
    End Sub
    Private Sub Inicializa()
        Me.txtID.Text = Nothing
        Me.txtNombre.Text = Nothing
        Me.txtIDTipoEtiqueta.Text = Nothing
        Me.txtNombreTipoEtiqueta.Text = Nothing
        Me.txtIDServidor.Text = Nothing
        Me.txtNombreServidor.Text = Nothing
        Me.txtIDDirectorioArchivo.Text = Nothing
        Me.txtNombreDirectorioArchivo.Text = Nothing
        Me.txtExtension.Text = Nothing
    End Sub
    ''' <summary>
    ''' Copies the form into the entity; the caller must have checked that txtIDTipoEtiqueta and
    ''' txtLineasDetalle are numeric, because the CInt calls here would otherwise throw.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Etiqueta As Etiqueta_Class)
        ' The trimmed name goes through BuscaEliminaCadena with an apostrophe before it is stored.
        _Etiqueta.Nombre = BuscaEliminaCadena("'", Me.txtNombre.Text.Trim)
        _Etiqueta.IDTipoEtiqueta = CInt(Me.txtIDTipoEtiqueta.Text)
        _Etiqueta.IDServidor = SSi(Me.txtIDServidor.Text, Nothing, Me.txtIDServidor.Text)
        _Etiqueta.IDDirectorioArchivo = SSi(Me.txtIDDirectorioArchivo.Text, Nothing, Me.txtIDDirectorioArchivo.Text)
        _Etiqueta.Extension = Me.txtExtension.Text
        _Etiqueta.LineasDetalle = CInt(Me.txtLineasDetalle.Text)
    End Sub
    ''' <summary>
    ''' Saves the form: it adds a record when the query string ID is "0" and modifies the record
    ''' otherwise.
    ''' </summary>
    Private Sub Actualiza()
        ' Non-numeric text, such as "abc" in the detail lines box, stops here with a message
        ' before any entity is built, so nothing is saved.
        If Not IsNumeric(Me.txtIDTipoEtiqueta.Text) OrElse Not IsNumeric(Me.txtLineasDetalle.Text) Then
            Common_Class.DisplayError(Me, "El tipo de etiqueta y las líneas de detalle deben ser numéricos")
            Exit Sub
        End If
        Dim _Etiqueta As New Etiqueta_Class
        AsignaPropiedades(_Etiqueta)
        If Me.Request.QueryString.Get("IDEtiqueta") = "0" Then
            ' For a new record the key comes from txtID, which Maximo filled with the proposed
            ' next value.
            _Etiqueta.IDEtiqueta = Me.txtID.Text
            _Etiqueta.Agrega()
        Else
            ' In edit mode the key comes from the query string, not the read-only text box.
            _Etiqueta.IDEtiqueta = Me.Request.QueryString.Get("IDEtiqueta")
            _Etiqueta.Modifica()
        End If
        If _Etiqueta.Err = True Then
            Common_Class.DisplayError(Me, _Etiqueta.ErrorStr)
        Else
            ' After a successful add, the form is cleared and a fresh ID is proposed, so another
            ' record can be entered without leaving the page.
            If Me.Request.QueryString.Get("IDEtiqueta") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/Etiqueta.aspx")
                Me.cmdDetalles.Disabled = False
            End If

        End If
        _Etiqueta = Nothing
    End Sub
    Private Sub Maximo()
        Dim _Etiqueta As New Etiqueta_Class

        ' Maximo returns the current highest ID, and the result is used only if Err stays false.
        Dim _Max As Long = _Etiqueta.Maximo()

        If _Etiqueta.Err = True Then
            Common_Class.DisplayError(Me, _Etiqueta.ErrorStr)
        Else
            ' A maximum of 41, for example, shows 42 as the proposed ID.
            Me.txtID.Text = _Max + 1
        End If

        _Etiqueta = Nothing
    End Sub
    ''' <summary>
    ''' The inverse of AsignaPropiedades: it loads the entity's values into the controls after
    ''' SeleccionaProceso.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Etiqueta As Etiqueta_Class)
        Me.txtID.Text = _Etiqueta.IDEtiqueta
        Me.txtNombre.Text = _Etiqueta.Nombre
        Me.txtIDTipoEtiqueta.Text = _Etiqueta.IDTipoEtiqueta
        Me.txtNombreTipoEtiqueta.Text = _Etiqueta.NombreTipoEtiqueta
        ' A zero server ID shows as an empty box, and the same rule applies to the directory ID
        ' below.
        Me.txtIDServidor.Text = IIf(_Etiqueta.IDServidor = 0, Nothing, _Etiqueta.IDServidor)
        Me.txtNombreServidor.Text = _Etiqueta.NombreServidor
        Me.txtIDDirectorioArchivo.Text = IIf(_Etiqueta.IDDirectorioArchivo = 0, Nothing, _Etiqueta.IDDirectorioArchivo)
        Me.txtNombreDirectorioArchivo.Text = _Etiqueta.NombreDirectorioArchivo
        ' The preview image URL is the trimmed server name followed directly by the trimmed
        ' directory name, with no separator added.
        ImgEtiqueta.ImageUrl = Me.txtNombreServidor.Text.Trim & Me.txtNombreDirectorioArchivo.Text.Trim
        Me.txtExtension.Text = _Etiqueta.Extension
        Me.txtLineasDetalle.Text = _Etiqueta.LineasDetalle
    End Sub
    Private Sub refreshCampos()
        Dim _Etiqueta As New Etiqueta_Class
        _Etiqueta.IDEtiqueta = CInt(Me.Request.QueryString.Get("IDEtiqueta"))
        _Etiqueta.SeleccionaProceso()
        If _Etiqueta.Err = True Then
            Common_Class.DisplayError(Me, _Etiqueta.ErrorStr)
        Else
            AsignaControles(_Etiqueta)
            ' The ID box is locked in edit mode because Actualiza takes the key from the query
            ' string there.
            Me.txtID.ReadOnly = True
            Me.cmdDetalles.Disabled = False
        End If
        _Etiqueta = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim ok As Boolean
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack = True Then
            _Seguridad.EliminaCookie(Page)
        End If

        ' The failure check uses five arguments; the button checks below add a sixth.
        ok = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203)

        If ok = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The Aceptar button depends on the mode: the check uses 4 when editing and 2 when
            ' adding. The delete button always uses 3.
            If Me.Request.QueryString.Get("IDEtiqueta") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 203, 3)
            cmdDetalles.Visible = True
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs before the IsPostBack test, so button postbacks are checked too, and a denied user
        ' is redirected before any handler runs.
        ValidaPermisos()

        If Not IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            ' In edit mode the accept button's caption becomes "Modificar" and delete is enabled
            ' before the fields load.
            If Me.Request.QueryString.Get("IDEtiqueta") <> "0" Then
                Me.cmdAceptar.Value = "Modificar"
                Me.cmdBorrar.Disabled = False
                refreshCampos()
            Else
                ' In add mode the only setup is proposing the next ID.
                Maximo()
            End If
        End If

    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    Private Sub LlenaCombos()
    End Sub

End Class
