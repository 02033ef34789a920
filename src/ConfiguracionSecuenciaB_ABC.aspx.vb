' Web page that adds, edits or deletes one sequence configuration record, keyed by a warehouse ID
' and a sequence type taken from the query string. When both IDBodega and IDTipoSecuenciaB are "0"
' the page adds a record. When both are non-zero, the first load fills the drop-downs, locks the
' key fields and loads the stored record into the controls. Permissions are checked on every
' request before anything else runs. The buttons post back to Actualiza or Elimina, which build a
' ConfiguracionSecuenciaB_Class, call it, and test its Err flag before showing a message or
' redirecting.
Imports System.Security.Cryptography
Imports System.Web.HttpServerUtility

Public Class ConfiguracionSecuenciaB_ABC
    Inherits System.Web.UI.Page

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

#Region " Variables Locales "


#End Region

#Region " Funciones y Procedimientos Locales "

    ''' <summary>
    ''' Deletes the record named by the query string keys, not by the form fields. On success it
    ''' returns to the catalog list page.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionSecuenciaB As New ConfiguracionSecuenciaB_Class
        _ConfiguracionSecuenciaB.IDBodega = Page.Request.QueryString.Get("IDBodega")
        _ConfiguracionSecuenciaB.IDTipoSecuenciaB = Page.Request.QueryString.Get("IDTipoSecuenciaB")
        _ConfiguracionSecuenciaB.Elimina()
        If _ConfiguracionSecuenciaB.Err Then
            Common_Class.DisplayError((Me), _ConfiguracionSecuenciaB.ErrorStr)
        Else
            Common_Class.DisplayMsg((Me), "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionSecuenciaB.aspx")
        End If
        _ConfiguracionSecuenciaB = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered. NmonicoBodega
    ''' returns to index 1, while the other lists return to index 0.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        ddlTipoSecuenciaB.SelectedIndex = 0
        ddlAnio.SelectedIndex = 0
        ddlMes.SelectedIndex = 0
        ddlDia.SelectedIndex = 0
        ddlNmonicoBodega.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Copies only the four trimmed option values. The caller sets the keys, because where they
    ''' come from depends on the mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionSecuenciaB As ConfiguracionSecuenciaB_Class)
        _ConfiguracionSecuenciaB.Anio = Trim(ddlAnio.SelectedValue)
        _ConfiguracionSecuenciaB.Mes = Trim(ddlMes.SelectedValue)
        _ConfiguracionSecuenciaB.Dia = Trim(ddlDia.SelectedValue)
        _ConfiguracionSecuenciaB.NmonicoBodega = Trim(ddlNmonicoBodega.SelectedValue)
    End Sub

    Private Sub Actualiza()
        Dim _ConfiguracionSecuenciaB As New ConfiguracionSecuenciaB_Class
        AsignaPropiedades(_ConfiguracionSecuenciaB)
        ' Both keys "0" means add mode, so the keys come from the form. Otherwise the keys come
        ' from the query string, and the locked key controls are ignored.
        If (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDTipoSecuenciaB") = "0") Then
            _ConfiguracionSecuenciaB.IDBodega = txtIDBodega.Text
            _ConfiguracionSecuenciaB.IDTipoSecuenciaB = ddlTipoSecuenciaB.SelectedValue
            _ConfiguracionSecuenciaB.Agrega()
        Else
            _ConfiguracionSecuenciaB.IDBodega = Page.Request.QueryString.Get("IDBodega")
            _ConfiguracionSecuenciaB.IDTipoSecuenciaB = Page.Request.QueryString.Get("IDTipoSecuenciaB")
            _ConfiguracionSecuenciaB.Modifica()
        End If
        If _ConfiguracionSecuenciaB.Err Then
            Common_Class.DisplayError((Me), _ConfiguracionSecuenciaB.ErrorStr)
        Else
            ' Repeats the mode test to pick the follow-up. After an add the page stays open and is
            ' cleared; after an edit it goes back to the list.
            If (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDTipoSecuenciaB") = "0") Then
                Common_Class.DisplayMsg((Me), "Agrega", "Información agregada")
                Inicializa()
            Else
                Common_Class.DisplayMsg((Me), "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionSecuenciaB.aspx")
            End If
        End If
        _ConfiguracionSecuenciaB = Nothing
    End Sub

    ''' <summary>
    ''' Selects each list item by its stored value through BuscaEnCombo. The lists must already be
    ''' filled, which is why Page_Load calls LlenaCombos before refreshCampos.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionSecuenciaB As ConfiguracionSecuenciaB_Class)

        txtIDBodega.Text = (_ConfiguracionSecuenciaB.IDBodega)
        txtNombreBodega.Text = (_ConfiguracionSecuenciaB.NombreBodega)
        ddlTipoSecuenciaB.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoSecuenciaB, _ConfiguracionSecuenciaB.IDTipoSecuenciaB)
        ddlAnio.SelectedIndex = Common_Class.BuscaEnCombo(ddlAnio, _ConfiguracionSecuenciaB.Anio)
        ddlMes.SelectedIndex = Common_Class.BuscaEnCombo(ddlMes, _ConfiguracionSecuenciaB.Mes)
        ddlDia.SelectedIndex = Common_Class.BuscaEnCombo(ddlDia, _ConfiguracionSecuenciaB.Dia)
        ddlNmonicoBodega.SelectedIndex = Common_Class.BuscaEnCombo(ddlNmonicoBodega, _ConfiguracionSecuenciaB.NmonicoBodega)
    End Sub

    ''' <summary>
    ''' Loads the stored record with the query string keys. If the load fails, the error is shown
    ''' and the controls keep their defaults.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionSecuenciaB As New ConfiguracionSecuenciaB_Class
        _ConfiguracionSecuenciaB.IDBodega = Page.Request.QueryString.Get("IDBodega")
        _ConfiguracionSecuenciaB.IDTipoSecuenciaB = Page.Request.QueryString.Get("IDTipoSecuenciaB")
        _ConfiguracionSecuenciaB.SeleccionaProceso()
        If _ConfiguracionSecuenciaB.Err Then
            Common_Class.DisplayError((Me), _ConfiguracionSecuenciaB.ErrorStr)
        Else
            AsignaControles(_ConfiguracionSecuenciaB)
        End If
        _ConfiguracionSecuenciaB = Nothing
    End Sub

    ''' <summary>
    ''' Fills the sequence type list from the database through EntidadC_Class. A failure is shown
    ''' but does not stop the page.
    ''' </summary>
    Private Sub LlenaCombo()
        Dim _EntidadC As New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaB)
        _EntidadC.CargaComboDB(ddlTipoSecuenciaB)
        If _EntidadC.Err Then Common_Class.DisplayError((Me), _EntidadC.ErrorStr)
        _EntidadC = Nothing
    End Sub

    ''' <summary>
    ''' The year, month and day lists are filled with "SI" and the NmonicoBodega list with "NO". The
    ''' type list is filled last.
    ''' </summary>
    Private Sub LlenaCombos()
        Common_Class.LlenacomboSN(ddlAnio, "SI")
        Common_Class.LlenacomboSN(ddlMes, "SI")
        Common_Class.LlenacomboSN(ddlDia, "SI")
        Common_Class.LlenacomboSN(ddlNmonicoBodega, "NO")
        LlenaCombo()
    End Sub

    ''' <summary>
    ''' Edit mode: the key cannot change, so the warehouse text is made read-only, its picker button
    ''' is hidden and the type list is disabled. The delete button is enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        ddlTipoSecuenciaB.Enabled = False
    End Sub

    ''' <summary>
    ''' On postback a cookie is removed through EliminaCookie before the check. Without access to
    ''' this catalog option the user is redirected away. With access, the accept button shows only
    ''' with the add or modify right for the current mode, and the delete button only with the
    ''' delete right.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Sec As New Seguridad_Class
        If Page.IsPostBack Then Sec.EliminaCookie(Page)
        If Not Sec.Valida(User.Identity.Name, Session.Item("Rol"), 1, Common_Class.Fam.Catalogos, 226) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDTipoSecuenciaB") = "0") Then
                cmdAceptar.Visible = Sec.Valida(User.Identity.Name, Session.Item("Rol"), 1, Common_Class.Fam.Catalogos, 226, Common_Class.Ope.Agrega)
            Else
                cmdAceptar.Visible = Sec.Valida(User.Identity.Name, Session.Item("Rol"), 1, Common_Class.Fam.Catalogos, 226, Common_Class.Ope.Modifica)
            End If
            cmdBorrar.Visible = Sec.Valida(User.Identity.Name, Session.Item("Rol"), 1, Common_Class.Fam.Catalogos, 226, Common_Class.Ope.Elimina)

        End If
        Sec = Nothing
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Controls are filled only on the first request, so postbacks keep the values the user
        ' entered.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombos()
            ' Edit mode is entered only when both keys are non-zero.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDTipoSecuenciaB") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both add and modify go through Actualiza, which uses the query string to tell them apart.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
