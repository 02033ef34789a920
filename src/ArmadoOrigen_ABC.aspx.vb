' ASP.NET page that adds, shows or deletes a pairing of an Armado id with an Origen id. Page_Load
' checks permissions first, then picks edit mode when neither the IDArmado nor the IDOrigen query
' value is "0", and add mode otherwise. In edit mode the record is loaded by those keys and the
' key fields are locked. In add mode the fields are prefilled from the session and from query
' values whose names start with an underscore. The Aceptar button inserts through Actualiza and
' the Borrar button deletes through Elimina. txtURL holds the caller's address and, together with
' chkArmado, decides whether a save resets the form or sends the browser back to another catalog
' page.
Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Partial Public Class ArmadoOrigen_ABC
    Inherits System.Web.UI.Page

#Region " "

    ''' <summary>
    ''' Takes the keys from the query string rather than the text boxes, so it deletes the record
    ''' the page was opened with; CLng throws if IDArmado is not numeric. On success it redirects to
    ''' the list page.
    ''' </summary>
    Private Sub Elimina()

        Dim obj As New ArmadoOrigen_Class

        obj.IDArmado = CLng(Request.QueryString.Get("IDArmado"))
        obj.IDOrigen = Trim(Request.QueryString.Get("IDOrigen"))
        obj.Elimina()

        If (obj.Err) Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ArmadoOrigen.aspx")
        End If

        obj = Nothing

    End Sub

    Private Sub Inicializa()

        ' In VB a string compared "= Nothing" is true for both a missing and an empty value. With
        ' no preset product, the Armado and product fields are cleared; with one, IDArmado is kept
        ' and the product name is looked up again using the company already in txtIDCompania.
        If (Request.QueryString.Get("_IDProducto") = Nothing) Then
            txtIDArmado.Text = Nothing
            txtIDProducto.Text = Nothing
            txtNombreProducto.Text = Nothing
        Else
            txtIDProducto.Text = Request.QueryString.Get("_IDProducto")
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text)
        End If

        ' The quantity and Origen fields are cleared in every case, so the next entry starts from
        ' them.
        txtCajaXConjunto.Text = Nothing
        txtUnidadXCaja.Text = Nothing

        txtIDOrigen.Text = Nothing
        txtNombreOrigen.Text = Nothing

    End Sub

    ''' <summary>
    ''' Always inserts the pair typed into the text boxes through Agrega; an empty or non-numeric
    ''' txtIDArmado makes CLng throw before the call.
    ''' </summary>
    Private Sub Actualiza()

        Dim obj As New ArmadoOrigen_Class

        obj.IDArmado = CLng(txtIDArmado.Text)
        obj.IDOrigen = Trim(txtIDOrigen.Text)

        obj.Agrega()

        If (obj.Err) Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            ' Unchecked: the form resets for another entry. Checked: a caller that was the list
            ' page also resets, an Armado form caller is redirected to a new Armado form, and any
            ' other caller goes to a new Producto form.
            If Not (chkArmado.Checked) Then
                Inicializa()
            Else
                If (txtURL.Text = "/LORSANIX/Catalogos/ArmadoOrigen.aspx") Then
                    Inicializa()
                Else
                    If (txtURL.Text = "/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=0") Then
                        Response.Redirect("/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=0")
                    Else
                        Response.Redirect("/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=0&IDProducto=0")
                    End If
                End If
            End If
        End If

        obj = Nothing

    End Sub

    ''' <summary>
    ''' Copies every display field of a loaded record into the text boxes, converting numeric values
    ''' implicitly to text.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ArmadoOrigen As ArmadoOrigen_Class)

        txtIDArmado.Text = _ArmadoOrigen.IDArmado
        txtIDCompania.Text = _ArmadoOrigen.IDCompania
        txtNombreCompania.Text = _ArmadoOrigen.NombreCompania
        txtIDProducto.Text = _ArmadoOrigen.IDProducto
        txtNombreProducto.Text = _ArmadoOrigen.NombreProducto
        txtCajaXConjunto.Text = _ArmadoOrigen.CajaXConjunto
        txtUnidadXCaja.Text = _ArmadoOrigen.UnidadXCaja
        txtIDOrigen.Text = _ArmadoOrigen.IDOrigen
        txtNombreOrigen.Text = _ArmadoOrigen.NombreOrigen

    End Sub

    ''' <summary>
    ''' Edit-mode loader: SeleccionaProceso fills obj from the query-string keys, and the controls
    ''' are set only when no error was flagged.
    ''' </summary>
    Private Sub refreshCampos()

        Dim obj As New ArmadoOrigen_Class

        obj.IDArmado = CLng(Request.QueryString.Get("IDArmado"))
        obj.IDOrigen = Trim(Request.QueryString.Get("IDOrigen"))

        obj.SeleccionaProceso()

        If (obj.Err) Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            AsignaControles(obj)
        End If
        obj = Nothing

    End Sub

    ''' <summary>
    ''' Add-mode prefill. The company is set from the session first because readIndex reads
    ''' txtIDCompania; each underscore-prefixed query value overrides its field only when present.
    ''' </summary>
    Private Sub refreshCampos(ByVal bAlta As Boolean)

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        chkArmado.Enabled = True
        Common_Class.IniciaIrURL(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkArmado)

        If Not (Request.QueryString.Get("_IDArmado") = Nothing) Then
            txtIDArmado.Text = Request.QueryString.Get("_IDArmado")
        End If

        If Not (Request.QueryString.Get("_CajaXConjunto") = Nothing) Then
            txtCajaXConjunto.Text = Request.QueryString.Get("_CajaXConjunto")
        End If

        If Not (Request.QueryString.Get("_UnidadXCaja") = Nothing) Then
            txtUnidadXCaja.Text = Request.QueryString.Get("_UnidadXCaja")
        End If

        If Not (Request.QueryString.Get("_IDProducto") = Nothing) Then
            txtIDProducto.Text = Request.QueryString.Get("_IDProducto")
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text)
        End If

    End Sub

    ''' <summary>
    ''' Locks the key fields and hides their lookup buttons so the pair being viewed cannot change;
    ''' Aceptar is disabled and only Borrar stays active.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(Me.txtIDArmado)
        cmdArmado.Visible = False

        Common_Class.NoEditable(Me.txtIDCompania)
        Common_Class.NoEditable(Me.txtIDProducto)
        cmdProducto.Visible = False

        Common_Class.NoEditable(Me.txtIDOrigen)
        cmdOrigen.Visible = False

    End Sub

    ''' <summary>
    ''' Looks up a stored value keyed by the user name and this page's path plus ".Url"; lblUsuario
    ''' must already be set, which Page_Load does before calling this.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim obj As New VariablesPC_Class

        txtURL.Text = obj.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Url")

        obj = Nothing

    End Sub

    ''' <summary>
    ''' Any failed base check redirects away. Otherwise Aceptar needs Cambios rights in edit mode
    ''' and Altas rights in add mode, and Borrar needs Bajas rights, using the same mode test as
    ''' Page_Load.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim obj As New Seguridad_Class

        If (Me.Page.IsPostBack) Then
            obj.EliminaCookie(Me.Page)
        End If

        If Not (obj.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, iPermisos_Ctte.Catalogo_ArmadoOrigen)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If (Request.QueryString.Get("IDArmado") <> "0") And (Request.QueryString.Get("IDOrigen") <> "0") Then
                cmdAceptar.Visible = obj.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, iPermisos_Ctte.Catalogo_ArmadoOrigen, iTipoPermiso_Ctte.Cambios)
            Else
                cmdAceptar.Visible = obj.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, iPermisos_Ctte.Catalogo_ArmadoOrigen, iTipoPermiso_Ctte.Altas)
            End If
            cmdBorrar.Visible = obj.Valida(Me.User.Identity.Name, Session("Rol"), 1, 5, iPermisos_Ctte.Catalogo_ArmadoOrigen, iTipoPermiso_Ctte.Bajas)
        End If

        obj = Nothing

    End Sub

#End Region

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included, before any field is touched.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' Fields are filled only on the first request; on postbacks the values typed by the user
        ' are kept.
        If Not (Me.Page.IsPostBack) Then
            ' Configurando el lblUsuario que se usa en la validacion de credenciales
            lblUsuario.Text = Me.User.Identity.Name

            If (Request.QueryString.Get("IDArmado") <> "0") And (Request.QueryString.Get("IDOrigen") <> "0") Then ' Modificando
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else ' Agregando
                refreshCampos(True)
            End If

            ' A Url query value takes priority, and the stored per-user value is used only when
            ' that is empty.
            txtURL.Text = Request.QueryString.Get("Url")
            If (txtURL.Text = Nothing) Then
                ObtieneValores()
            End If
            ' The label chosen here matches the redirect Actualiza performs for the same txtURL
            ' value.
            If (txtURL.Text = "/LORSANIX/Catalogos/ArmadoOrigen.aspx") Then
                chkArmado.Visible = False
            Else
                chkArmado.Visible = True
                If (txtURL.Text = "/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=0") Then
                    chkArmado.Text = "Regresa Armado"
                Else
                    chkArmado.Text = "Regresa Producto"
                End If
            End If

        End If

    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick

        Elimina()
    End Sub

    Private Sub chkArmado_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkArmado.CheckedChanged

        ' Passes the new checkbox state, keyed by user and page path, to
        ' Common_Class.EscribeIrURL.
        Common_Class.EscribeIrURL(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkArmado.Checked)
    End Sub

End Class
