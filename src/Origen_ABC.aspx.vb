#Region " Información General "
' ********************************************************************************************************
' Pagina     : catalogos/Origen_ABC.aspx
' Tipo       : VB.Net source code 
' ********************************************************************************************************
#End Region

#Region " Directivas "
Imports System.Data.SqlClient
#End Region

#Region "Clase "
''' <summary>
''' Adds, edits, shows and deletes one Origen_Class record, with the mode set by the IDOrigen
''' query-string value: "0" means a new record, and any other value loads that record into the text
''' boxes. Page_Load checks permissions through Seguridad_Class on every request. On the first load
''' of an existing record it relabels the accept button, locks the key (and the whole form when
''' Detalle=SI) and fills the controls through refreshCampos and AsignaControles. The accept button
''' posts back to Actualiza, which copies the controls into a fresh Origen_Class and calls Agrega or
''' Modifica. The delete button calls Elimina. Each operation builds its own Origen_Class, reads its
''' Err and ErrorStr afterwards and reports through Common_Class.
''' </summary>
Public Class Origen_ABC
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "
    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtTelefono1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTelefono2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFax As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCorreoElectronico As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCodigoPostal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLada As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPais As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDelegacionMunicipio As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEstadoFederativo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRazonSocial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRFC As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCalleNumero As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The ID boxes for type, priority, zone and company are paired with name boxes; only the IDs
    ''' are sent back to Origen_Class, and the name boxes are only filled for display by
    ''' AsignaControles.
    ''' </summary>
    Protected WithEvents txtIDTipoOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDZona As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreZona As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtColoniaPoblacion As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' These lookup buttons have no server-side handler in this class; InhabilitaDetalle hides
    ''' cmdTipo, cmdPrioridad and cmdZona in detail mode.
    ''' </summary>
    Protected WithEvents cmdPrioridad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdZona As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtContacto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdCompania As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
#End Region

#Region " Declaraciones "
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub
#End Region

#Region " Metodos Generales "
    Private Sub Elimina()
        ' Declaraciones 
        Dim _Origen As New Origen_Class

        ' The key comes from the query string, not from txtIDOrigen, so the record deleted is the
        ' one the page was opened for.
        _Origen.IDOrigen = Trim(Request.QueryString.Get("IDOrigen"))
        ' Elimina información
        _Origen.Elimina()

        If _Origen.Err Then
            Common_Class.DisplayError(Me, _Origen.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' Response.Redirect ends the current response, so on success the reset of _Origen
            ' below does not run; on error the page stays put with the error shown.
            Response.Redirect("/LORSANIX/Catalogos/Origen.aspx")
        End If
        _Origen = Nothing
    End Sub
    ''' <summary>
    ''' Clears the text boxes after a successful add so the same page can take the next new record
    ''' without a redirect.
    ''' </summary>
    Private Sub Inicializa()
        txtIDOrigen.Text = Nothing
        txtIDTipoOrigen.Text = Nothing
        txtNombreTipo.Text = Nothing
        txtIDPrioridad.Text = Nothing
        txtNombrePrioridad.Text = Nothing
        txtIDZona.Text = Nothing
        txtNombreZona.Text = Nothing

        txtNombre.Text = Nothing
        txtRazonSocial.Text = Nothing
        txtRFC.Text = Nothing
        txtCalleNumero.Text = Nothing
        txtColoniaPoblacion.Text = Nothing
        txtDelegacionMunicipio.Text = Nothing
        txtEstadoFederativo.Text = Nothing
        txtPais.Text = Nothing
        txtCodigoPostal.Text = Nothing
        txtLada.Text = Nothing
        txtTelefono1.Text = Nothing
        txtTelefono2.Text = Nothing
        txtFax.Text = Nothing
        txtCorreoElectronico.Text = Nothing
        txtContacto.Text = Nothing

        txtObservacion.Text = Nothing
        txtNota1.Text = Nothing
        txtNota2.Text = Nothing

        txtIDCompania.Text = Nothing
        txtNombreCompania.Text = Nothing
    End Sub
    ''' <summary>
    ''' Reads the form into the given Origen_Class; Actualiza calls it before choosing add or
    ''' modify, so a bad value fails before Agrega or Modifica runs.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Origen As Origen_Class)
        ' CInt and CLng throw when the box is empty or not numeric, so type, priority, zone and
        ' company must hold numbers before the form is accepted.
        _Origen.IDTipoOrigen = CInt(txtIDTipoOrigen.Text)
        _Origen.IDPrioridad = CInt(txtIDPrioridad.Text)
        _Origen.IDZona = CLng(txtIDZona.Text)
        _Origen.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _Origen.RazonSocial = BuscaEliminaCadena("'", txtRazonSocial.Text.Trim)
        _Origen.RFC = BuscaEliminaCadena("'", txtRFC.Text.Trim)
        _Origen.CalleNumero = BuscaEliminaCadena("'", txtCalleNumero.Text.Trim)
        _Origen.ColoniaPoblacion = BuscaEliminaCadena("'", txtColoniaPoblacion.Text.Trim)
        _Origen.DelegacionMunicipio = BuscaEliminaCadena("'", txtDelegacionMunicipio.Text.Trim)
        _Origen.EstadoFederativo = BuscaEliminaCadena("'", txtEstadoFederativo.Text.Trim)
        _Origen.Pais = BuscaEliminaCadena("'", txtPais.Text.Trim)
        ' Unlike the other text fields, the postal code is passed through with only a Trim.
        _Origen.CodigoPostal = txtCodigoPostal.Text.Trim
        _Origen.Lada = BuscaEliminaCadena("'", txtLada.Text.Trim)
        _Origen.Telefono1 = BuscaEliminaCadena("'", txtTelefono1.Text.Trim)
        _Origen.Telefono2 = BuscaEliminaCadena("'", txtTelefono2.Text.Trim)
        _Origen.Fax = BuscaEliminaCadena("'", txtFax.Text.Trim)
        _Origen.CorreoElectronico = BuscaEliminaCadena("'", txtCorreoElectronico.Text.Trim)
        _Origen.Contacto = BuscaEliminaCadena("'", txtContacto.Text.Trim)
        _Origen.IDCompania = CLng(BuscaEliminaCadena("'", txtIDCompania.Text.Trim))

        ' Optional fields are assigned only when non-blank; otherwise the property keeps whatever
        ' value a new Origen_Class starts with.
        If txtObservacion.Text.Trim <> Nothing Then
            ' Mid keeps at most the first 200 characters, for example 250 typed characters become
            ' 200, and shorter text passes whole; the two notes are cut at 100.
            _Origen.Observacion = Mid(BuscaEliminaCadena("'", txtObservacion.Text.Trim), 1, 200)
        End If

        If txtNota1.Text.Trim <> Nothing Then
            _Origen.Nota1 = Mid(BuscaEliminaCadena("'", txtNota1.Text.Trim), 1, 100)
        End If

        If txtNota2.Text.Trim <> Nothing Then
            _Origen.Nota2 = Mid(BuscaEliminaCadena("'", txtNota2.Text.Trim), 1, 100)
        End If
    End Sub
    Private Sub Actualiza()
        ' Declaraciones
        Dim _Origen As New Origen_Class

        ' Asignar las propiedades 
        AsignaPropiedades(_Origen)

        ' A missing IDOrigen parameter gives Nothing, which does not equal "0" in VB, so it is
        ' handled as a modify of that key.
        If Request.QueryString.Get("IDOrigen") = "0" Then
            ' In add mode the key is taken from what the user typed in txtIDOrigen; in modify mode
            ' that box is read-only and the query string supplies the key.
            _Origen.IDOrigen = Trim(txtIDOrigen.Text)
            _Origen.Agrega()
        Else
            _Origen.IDOrigen = Trim(Request.QueryString.Get("IDOrigen"))
            _Origen.Modifica()
        End If

        If _Origen.Err Then
            Common_Class.DisplayError(Me, _Origen.ErrorStr, False)
        Else
            ' After an add the user stays on the page with cleared fields; after a modify they go
            ' back to the list page.
            If Request.QueryString.Get("IDOrigen") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                ' Inicializar Información
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Origen.aspx")
            End If
        End If
        _Origen = Nothing
    End Sub
    ''' <summary>
    ''' Numeric properties reach the Text properties through VB implicit conversion to String; the
    ''' display-only name fields are filled here as well.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Origen As Origen_Class)
        txtIDOrigen.Text = _Origen.IDOrigen
        txtIDTipoOrigen.Text = _Origen.IDTipoOrigen
        txtNombreTipo.Text = _Origen.NombreTipo
        txtIDPrioridad.Text = _Origen.IDPrioridad
        txtNombrePrioridad.Text = _Origen.NombrePrioridad
        txtIDZona.Text = _Origen.IDZona
        txtNombreZona.Text = _Origen.NombreZona
        txtNombre.Text = _Origen.Nombre
        txtRazonSocial.Text = _Origen.RazonSocial
        txtRFC.Text = _Origen.RFC
        txtCalleNumero.Text = _Origen.CalleNumero
        txtColoniaPoblacion.Text = _Origen.ColoniaPoblacion
        txtDelegacionMunicipio.Text = _Origen.DelegacionMunicipio
        txtEstadoFederativo.Text = _Origen.EstadoFederativo
        txtPais.Text = _Origen.Pais
        txtCodigoPostal.Text = _Origen.CodigoPostal
        txtLada.Text = _Origen.Lada
        txtTelefono1.Text = _Origen.Telefono1
        txtTelefono2.Text = _Origen.Telefono2
        txtFax.Text = _Origen.Fax
        txtCorreoElectronico.Text = _Origen.CorreoElectronico
        txtContacto.Text = _Origen.Contacto

        txtObservacion.Text = _Origen.Observacion
        txtNota1.Text = _Origen.Nota1
        txtNota2.Text = _Origen.Nota2

        txtIDCompania.Text = _Origen.IDCompania
        txtNombreCompania.Text = _Origen.NombreCompania
    End Sub
    ''' <summary>
    ''' Loads the record named by the query string; on error the controls are left as they were and
    ''' only the error is shown.
    ''' </summary>
    Private Sub refreshCampos()
        ' Declaraciones 
        Dim _Origen As New Origen_Class

        _Origen.IDOrigen = Trim(Request.QueryString.Get("IDOrigen"))
        ' Obtener información
        _Origen.SeleccionaProceso()

        If _Origen.Err Then
            Common_Class.DisplayError(Me, _Origen.ErrorStr, False)
        Else
            AsignaControles(_Origen)
        End If
        _Origen = Nothing
    End Sub
    ''' <summary>
    ''' Read-only mode for Detalle=SI: it hides the accept, delete and lookup buttons and passes
    ''' each listed text box to Common_Class.NoEditable.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtNombre)
        Common_Class.NoEditable(txtIDTipoOrigen)
        cmdTipo.Visible = False
        Common_Class.NoEditable(txtIDPrioridad)
        cmdPrioridad.Visible = False
        Common_Class.NoEditable(txtIDZona)
        cmdZona.Visible = False
        Common_Class.NoEditable(txtRazonSocial)
        Common_Class.NoEditable(txtRFC)
        Common_Class.NoEditable(txtCalleNumero)
        Common_Class.NoEditable(txtColoniaPoblacion)
        Common_Class.NoEditable(txtDelegacionMunicipio)
        Common_Class.NoEditable(txtEstadoFederativo)
        Common_Class.NoEditable(txtPais)
        Common_Class.NoEditable(txtCodigoPostal)
        Common_Class.NoEditable(txtLada)
        Common_Class.NoEditable(txtTelefono1)
        Common_Class.NoEditable(txtTelefono2)
        Common_Class.NoEditable(txtFax)
        Common_Class.NoEditable(txtCorreoElectronico)
        Common_Class.NoEditable(txtContacto)
        Common_Class.NoEditable(txtObservacion)
        Common_Class.NoEditable(txtNota1)
        Common_Class.NoEditable(txtNota2)
    End Sub
    ''' <summary>
    ''' Runs only for an existing record on first load, after ValidaPermisos, so the buttons hidden
    ''' here in detail mode stay hidden whatever the permission check set.
    ''' </summary>
    Private Sub InhabilitaModifica()
        ' Disabled = False leaves the delete button enabled; its visibility is still decided by
        ' ValidaPermisos.
        cmdBorrar.Disabled = False
        ' Locks the key so an edit cannot change which record is written.
        txtIDOrigen.ReadOnly = True
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included, so button visibility is worked out again on each
    ''' round trip.
    ''' </summary>
    Private Sub ValidaPermisos()
        ' Declaraciones
        Dim _Seguridad As New Seguridad_Class

        ' The cookie removal happens only on postbacks and before the permission check.
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        ' Failing the base check with the values 1, 5, 43 sends the user to the invalid-access
        ' page; the same values plus a fourth decide each button below.
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 43) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The fourth value differs by mode: 4 governs accept when editing, 2 when adding, and
            ' 3 governs delete in both modes.
            If Request.QueryString.Get("IDOrigen") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 43, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 43, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 43, 3)
        End If
        _Seguridad = Nothing
    End Sub
#End Region

#Region " Eventos de la Página "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Procedimiento que se ejecuta cada vez que se carga el formulario
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' Add mode skips all of this and leaves the form empty with the default button
            ' caption.
            If Request.QueryString.Get("IDOrigen") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Add or modify is decided inside Actualiza from the query string, not from the button
    ''' caption.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
#End Region

End Class
#End Region
