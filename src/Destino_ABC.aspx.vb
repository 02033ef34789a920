''' <summary>
''' Code-behind for a Web Forms page that adds, edits, views or deletes one destination record. The
''' IDDestino query string value drives every step: "0" means a new record, and any other value is
''' the key of an existing one. Page_Load checks permissions first. On the first request for an
''' existing record it fills the controls through refreshCampos and AsignaControles. The accept
''' button copies the controls into a Destino_Class through AsignaPropiedades and then calls Agrega
''' or Modifica. The delete button calls Elimina. Failures are reported through the object's Err
''' flag and ErrorStr and shown with Common_Class.DisplayError.
''' </summary>
Public Class Destino_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRazonSocial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDZona As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreZona As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRFC As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCalleNumero As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtColoniaPoblacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDelegacionMunicipio As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEstadoFederativo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPais As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCodigoPostal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLada As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTelefono1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTelefono2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFax As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCorreoElectronico As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPrioridad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdZona As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtContacto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClienteDestinoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClienteDestinoDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDiasCaducidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdCompania As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "- Métodos genéricos"
    ''' <summary>
    ''' Deletes the record named by the query string key rather than by txtIDDestino, so it works
    ''' even though that box is read-only when editing. On success the page goes back to the catalog
    ''' list, and on failure it stays with the error shown.
    ''' </summary>
    Private Sub Elimina()
        Dim myDestino As Destino_Class
        myDestino = New Destino_Class
        myDestino.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
        myDestino.Elimina()
        If Not myDestino.Err Then
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' Response.Redirect ends the current response, so the catalog list replaces this page
            ' after a successful delete.
            Response.Redirect("/LORSANIX/Catalogos/Destino.aspx")
        Else
            Common_Class.DisplayError(Me, myDestino.ErrorStr, False)
        End If
        myDestino = Nothing
    End Sub
    ''' <summary>
    ''' Clears every input and display box, including the looked-up names. It is called only after a
    ''' successful add, so the form is empty and ready for the next new record.
    ''' </summary>
    Private Sub Inicializa()
        txtIDDestino.Text = Nothing
        txtIDTipoDestino.Text = Nothing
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
        txtClienteDestinoID.Text = Nothing
        txtClienteDestinoDesc.Text = Nothing
        txtDiasCaducidad.Text = Nothing
        txtIDCompania.Text = Nothing
        txtNombreCompania.Text = Nothing
    End Sub
    ''' <summary>
    ''' Copies the form into the business object, the opposite of AsignaControles. Most text fields
    ''' are trimmed and passed through BuscaEliminaCadena with a single quote. The type, priority
    ''' and zone IDs are copied untouched, and the postal code is only trimmed.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Destino As Destino_Class)
        _Destino.IDTipoDestino = txtIDTipoDestino.Text
        _Destino.IDPrioridad = txtIDPrioridad.Text
        _Destino.IDZona = txtIDZona.Text
        _Destino.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _Destino.RazonSocial = BuscaEliminaCadena("'", txtRazonSocial.Text.Trim)
        _Destino.RFC = BuscaEliminaCadena("'", txtRFC.Text.Trim)
        _Destino.CalleNumero = BuscaEliminaCadena("'", txtCalleNumero.Text.Trim)
        _Destino.ColoniaPoblacion = BuscaEliminaCadena("'", txtColoniaPoblacion.Text.Trim)
        _Destino.DelegacionMunicipio = BuscaEliminaCadena("'", txtDelegacionMunicipio.Text.Trim)
        _Destino.EstadoFederativo = BuscaEliminaCadena("'", txtEstadoFederativo.Text.Trim)
        _Destino.Pais = BuscaEliminaCadena("'", txtPais.Text.Trim)
        _Destino.CodigoPostal = txtCodigoPostal.Text.Trim
        _Destino.Lada = BuscaEliminaCadena("'", txtLada.Text.Trim)
        _Destino.Telefono1 = BuscaEliminaCadena("'", txtTelefono1.Text.Trim)
        _Destino.Telefono2 = BuscaEliminaCadena("'", txtTelefono2.Text.Trim)
        _Destino.Fax = BuscaEliminaCadena("'", txtFax.Text.Trim)
        _Destino.CorreoElectronico = BuscaEliminaCadena("'", txtCorreoElectronico.Text.Trim)
        _Destino.Contacto = BuscaEliminaCadena("'", txtContacto.Text.Trim)
        ' The value set here does not last, because the last line of this method replaces
        ' IDCompania with the session's company.
        _Destino.IDCompania = BuscaEliminaCadena("'", txtIDCompania.Text.Trim)
        ' Optional fields are assigned only when they are not blank, so the object keeps its own
        ' default otherwise. Mid then truncates after quote handling: a 250-character observation
        ' keeps its first 200 characters, and each note keeps at most 100.
        If txtObservacion.Text.Trim <> Nothing Then _Destino.Observacion = Mid(BuscaEliminaCadena("'", txtObservacion.Text.Trim), 1, 200)
        If txtNota1.Text.Trim <> Nothing Then _Destino.Nota1 = Mid(BuscaEliminaCadena("'", txtNota1.Text.Trim), 1, 100)
        If txtNota2.Text.Trim <> Nothing Then _Destino.Nota2 = Mid(BuscaEliminaCadena("'", txtNota2.Text.Trim), 1, 100)
        If txtClienteDestinoID.Text <> Nothing Then _Destino.IDClienteDestino = txtClienteDestinoID.Text.Trim
        ' CLng converts the days text, so "7" becomes 7. Text that is not numeric makes CLng
        ' throw, and nothing in this method catches it.
        If txtDiasCaducidad.Text.Trim <> Nothing Then _Destino.DiasCaducidad = CLng(txtDiasCaducidad.Text)
        ' The company always comes from the session, not from the form. If Session("Cia") is
        ' absent, CLng(Nothing) yields 0.
        _Destino.IDCompania = CLng(Session("Cia"))
    End Sub
    ''' <summary>
    ''' Saves the form. The exact string "0" in the query string selects an add, which uses the key
    ''' the user typed in txtIDDestino. Any other value selects a modify, which uses the query
    ''' string key.
    ''' </summary>
    Private Sub Actualiza()
        Dim myDestino As Destino_Class
        myDestino = New Destino_Class
        AsignaPropiedades(myDestino)
        If Request.QueryString.Get("IDDestino") = "0" Then
            myDestino.IDDestino = Trim(txtIDDestino.Text)
            myDestino.Agrega()
        Else
            myDestino.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
            myDestino.Modifica()
        End If
        If Not myDestino.Err Then
            ' The query string is tested again to choose the follow-up. After an add the user
            ' stays on a cleared form to enter more records. After a modify the user returns to
            ' the catalog list.
            If Request.QueryString.Get("IDDestino") = "0" Then
                Inicializa()
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Destino.aspx")
            End If
        Else
            Common_Class.DisplayError(Me, myDestino.ErrorStr, False)
        End If
        myDestino = Nothing
    End Sub
    ''' <summary>
    ''' Fills the controls from a loaded object. It also shows the type, priority, zone and company
    ''' names, which AsignaPropiedades never sends back because they are display only.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Destino As Destino_Class)
        txtIDDestino.Text = _Destino.IDDestino
        txtIDTipoDestino.Text = _Destino.IDTipoDestino
        txtNombreTipo.Text = _Destino.NombreTipo
        txtIDPrioridad.Text = _Destino.IDPrioridad
        txtNombrePrioridad.Text = _Destino.NombrePrioridad
        txtIDZona.Text = _Destino.IDZona
        txtNombreZona.Text = _Destino.NombreZona
        txtNombre.Text = _Destino.Nombre
        txtRazonSocial.Text = _Destino.RazonSocial
        txtRFC.Text = _Destino.RFC
        txtCalleNumero.Text = _Destino.CalleNumero
        txtColoniaPoblacion.Text = _Destino.ColoniaPoblacion
        txtDelegacionMunicipio.Text = _Destino.DelegacionMunicipio
        txtEstadoFederativo.Text = _Destino.EstadoFederativo
        txtPais.Text = _Destino.Pais
        txtCodigoPostal.Text = _Destino.CodigoPostal
        txtLada.Text = _Destino.Lada
        txtTelefono1.Text = _Destino.Telefono1
        txtTelefono2.Text = _Destino.Telefono2
        txtFax.Text = _Destino.Fax
        txtCorreoElectronico.Text = _Destino.CorreoElectronico
        txtContacto.Text = _Destino.Contacto
        txtObservacion.Text = _Destino.Observacion
        txtNota1.Text = _Destino.Nota1
        txtNota2.Text = _Destino.Nota2
        txtClienteDestinoID.Text = _Destino.IDClienteDestino
        txtDiasCaducidad.Text = _Destino.DiasCaducidad
        txtIDCompania.Text = _Destino.IDCompania
        txtNombreCompania.Text = _Destino.NombreCompania
    End Sub
    ''' <summary>
    ''' Loads the record named by the query string through SeleccionaProceso. On error the controls
    ''' are left as they were and only the error message is shown.
    ''' </summary>
    Private Sub refreshCampos()
        Dim myDestino As Destino_Class
        myDestino = New Destino_Class
        myDestino.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
        myDestino.SeleccionaProceso()
        If myDestino.Err Then
            Common_Class.DisplayError(Me, myDestino.ErrorStr, False)
        Else
            AsignaControles(myDestino)
        End If
        myDestino = Nothing
    End Sub
    ''' <summary>
    ''' Read-only view mode. It hides the accept and delete buttons and the type, priority and zone
    ''' lookup buttons, and makes the data fields non-editable through Common_Class.NoEditable.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtNombre)
        Common_Class.NoEditable(txtIDTipoDestino)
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
        Common_Class.NoEditable(txtClienteDestinoID)
        Common_Class.NoEditable(txtDiasCaducidad)
    End Sub
    ''' <summary>
    ''' Existing-record mode. The key box becomes read-only so an edit cannot change the primary
    ''' key. A Detalle=SI query value switches to view-only mode, and because this runs after
    ''' ValidaPermisos, it hides the buttons even when the user has rights to them.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDDestino.ReadOnly = True
        If Request.QueryString.Get("Detalle") = "SI" Then InhabilitaDetalle()
    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included, so rights are checked again before any button
    ''' handler executes. Access to the page itself is checked with Valida(…, 1, 5, 45). The sixth
    ''' argument then gates each button.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim mySeg As Seguridad_Class
        mySeg = New Seguridad_Class
        ' On postback Seguridad_Class.EliminaCookie is called before validation.
        If Page.IsPostBack Then mySeg.EliminaCookie(Page)
        If Not mySeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45) Then
            ' Redirecting ends the response, so Page_Load never reaches the data loading for a
            ' user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDDestino") <> "0" Then
                ' When editing an existing record, the accept button is checked with 4. When
                ' adding, it is checked with 2. The delete button is always checked with 3.
                cmdAceptar.Visible = mySeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45, 4)
            Else
                cmdAceptar.Visible = mySeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45, 2)
            End If
            cmdBorrar.Visible = mySeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45, 3)
        End If
        mySeg = Nothing
    End Sub
#End Region

#Region " Métodos para controlar la página "
    ''' <summary>
    ''' Permissions come before anything else so unauthorized users leave before data is read.
    ''' Fields are loaded only on the first request, because on a postback they hold the user's
    ''' edits, and reloading from the database would overwrite them before Actualiza reads them. For
    ''' existing records the accept button is relabeled "Modificar".
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Request.QueryString.Get("IDDestino") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Button handlers run after Page_Load, so ValidaPermisos has already run for this postback
    ''' when the save starts.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub
    ''' <summary>
    ''' Deletes the record named by the query string. The button is shown only when ValidaPermisos
    ''' grants right 3 and view-only mode is off.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
#End Region

End Class
