''' <summary>
''' Serves a single page that adds, edits, views or deletes one transport-line record, with the
''' IDLineaTransporte query value choosing the mode: "0" means a new record, anything else an
''' existing one, and Detalle=SI makes it view-only. Each request first checks permissions; the
''' first load then either fills the form from the stored record or proposes the next identifier,
''' while a postback from the accept or delete button saves or removes the record. Every operation
''' builds a fresh LineaTransporte_Class, sets its fields, calls one method and checks its Err flag
''' before showing ErrorStr or a success message.
''' </summary>
Public Class LineaTransporte_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Returns the trimmed text only when it parses as a Long, otherwise an empty string; for
    ''' example " 42 " gives "42", while "4a" or a missing query value gives "".
    ''' </summary>
    Private Function IdentificadorNumerico(ByVal sValor As String) As String
        Dim lValor As Long
        Dim sTexto As String = Trim(sValor)

        If Long.TryParse(sTexto, lValor) Then
            Return sTexto
        End If
        Return String.Empty
    End Function

    Private Sub Elimina()
        Dim _LineaTransporte_Class As New LineaTransporte_Class

        ' The key comes from the query string, so any non-numeric value reaches the class as an
        ' empty identifier.
        _LineaTransporte_Class.IDLineaTransporte = IdentificadorNumerico(Request.QueryString.Get("IDLineaTransporte"))

        _LineaTransporte_Class.Elimina()

        ' On success the user is sent back to the catalog list; on failure the page stays so the
        ' error can be read.
        If _LineaTransporte_Class.Err Then
            Common_Class.DisplayError(Me, _LineaTransporte_Class.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/LineaTransporte.aspx")
        End If
        _LineaTransporte_Class = Nothing
    End Sub

    Private Sub Inicializa()
        ' Runs only after a successful add, so the form is empty before Maximo proposes the next
        ' identifier.
        txtIDLineaTransporte.Text = Nothing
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
    End Sub

    Private Sub AsignaPropiedades(ByVal _LineaTransporte As LineaTransporte_Class)
        ' Each value is trimmed and then passed through BuscaEliminaCadena with an apostrophe
        ' argument before it is stored on the record object.
        _LineaTransporte.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _LineaTransporte.RazonSocial = BuscaEliminaCadena("'", txtRazonSocial.Text.Trim)
        _LineaTransporte.RFC = BuscaEliminaCadena("'", txtRFC.Text.Trim)
        _LineaTransporte.CalleNumero = BuscaEliminaCadena("'", txtCalleNumero.Text.Trim)
        _LineaTransporte.ColoniaPoblacion = BuscaEliminaCadena("'", txtColoniaPoblacion.Text.Trim)
        _LineaTransporte.DelegacionMunicipio = BuscaEliminaCadena("'", txtDelegacionMunicipio.Text.Trim)
        _LineaTransporte.EstadoFederativo = BuscaEliminaCadena("'", txtEstadoFederativo.Text.Trim)
        _LineaTransporte.Pais = BuscaEliminaCadena("'", txtPais.Text.Trim)
        _LineaTransporte.CodigoPostal = BuscaEliminaCadena("'", txtCodigoPostal.Text.Trim)
        _LineaTransporte.Lada = BuscaEliminaCadena("'", txtLada.Text.Trim)
        _LineaTransporte.Telefono1 = BuscaEliminaCadena("'", txtTelefono1.Text.Trim)
        _LineaTransporte.Telefono2 = BuscaEliminaCadena("'", txtTelefono2.Text.Trim)
        _LineaTransporte.Fax = BuscaEliminaCadena("'", txtFax.Text.Trim)
        _LineaTransporte.CorreoElectronico = BuscaEliminaCadena("'", txtCorreoElectronico.Text.Trim)
        _LineaTransporte.Contacto = BuscaEliminaCadena("'", txtContacto.Text.Trim)
        ' Comparing a String with Nothing in VB treats "" as equal, so an empty box skips the
        ' assignment and the property keeps the new instance's value. Mid then keeps at most 200
        ' characters here and 100 for the notes; a 250-character observation is stored as its
        ' first 200.
        If txtObservacion.Text.Trim() <> Nothing Then
            _LineaTransporte.Observacion = Mid(BuscaEliminaCadena("'", txtObservacion.Text.Trim()), 1, 200)
        End If
        If txtNota1.Text.Trim() <> Nothing Then
            _LineaTransporte.Nota1 = Mid(BuscaEliminaCadena("'", txtNota1.Text.Trim()), 1, 100)
        End If
        If txtNota2.Text.Trim() <> Nothing Then
            _LineaTransporte.Nota2 = Mid(BuscaEliminaCadena("'", txtNota2.Text.Trim()), 1, 100)
        End If
    End Sub

    Private Sub Actualiza()
        Dim _LineaTransporte_Class As New LineaTransporte_Class

        AsignaPropiedades(_LineaTransporte_Class)

        ' In add mode the key is read from the text box, which Maximo prefilled. In edit mode it
        ' is read from the query string, because InhabilitaModifica makes that box read-only.
        If Request.QueryString.Get("IDLineaTransporte") = "0" Then
            _LineaTransporte_Class.IDLineaTransporte = IdentificadorNumerico(txtIDLineaTransporte.Text)
            _LineaTransporte_Class.Agrega()
        Else
            _LineaTransporte_Class.IDLineaTransporte = IdentificadorNumerico(Request.QueryString.Get("IDLineaTransporte"))
            _LineaTransporte_Class.Modifica()
        End If

        If _LineaTransporte_Class.Err Then
            Common_Class.DisplayError(Me, _LineaTransporte_Class.ErrorStr, False)
        Else
            ' After an add the page stays open for another entry; after a change it returns to the
            ' list.
            If Request.QueryString.Get("IDLineaTransporte") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/LineaTransporte.aspx")
            End If
        End If
        _LineaTransporte_Class = Nothing
    End Sub

    Private Sub AsignaControles(ByVal _LineaTransporte As LineaTransporte_Class)
        txtIDLineaTransporte.Text = (_LineaTransporte.IDLineaTransporte)
        txtNombre.Text = _LineaTransporte.Nombre
        txtRazonSocial.Text = _LineaTransporte.RazonSocial
        txtRFC.Text = _LineaTransporte.RFC
        txtCalleNumero.Text = _LineaTransporte.CalleNumero
        txtColoniaPoblacion.Text = _LineaTransporte.ColoniaPoblacion
        txtDelegacionMunicipio.Text = _LineaTransporte.DelegacionMunicipio
        txtEstadoFederativo.Text = _LineaTransporte.EstadoFederativo
        txtPais.Text = _LineaTransporte.Pais
        txtCodigoPostal.Text = _LineaTransporte.CodigoPostal
        txtLada.Text = _LineaTransporte.Lada
        txtTelefono1.Text = _LineaTransporte.Telefono1
        txtTelefono2.Text = _LineaTransporte.Telefono2
        txtFax.Text = _LineaTransporte.Fax
        txtCorreoElectronico.Text = _LineaTransporte.CorreoElectronico
        txtContacto.Text = _LineaTransporte.Contacto
        txtObservacion.Text = _LineaTransporte.Observacion
        txtNota1.Text = _LineaTransporte.Nota1
        txtNota2.Text = _LineaTransporte.Nota2
    End Sub

    ''' <summary>
    ''' Writes the highest stored identifier plus one into the key box; if Maximo returns 17, the
    ''' box shows 18. On error the box keeps its current text.
    ''' </summary>
    Private Sub Maximo()
        Dim _LineaTransporte_Class As New LineaTransporte_Class
        Dim lMaximo As Long

        lMaximo = _LineaTransporte_Class.Maximo
        If _LineaTransporte_Class.Err Then
            Common_Class.DisplayError(Me, _LineaTransporte_Class.ErrorStr, False)
        Else
            txtIDLineaTransporte.Text = (lMaximo + 1)
        End If
        _LineaTransporte_Class = Nothing
    End Sub

    ''' <summary>
    ''' Loads the record named in the query string through SeleccionaProceso and copies its values
    ''' into the controls only when no error was flagged.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _LineaTransporte_Class As New LineaTransporte_Class

        _LineaTransporte_Class.IDLineaTransporte = IdentificadorNumerico(Request.QueryString.Get("IDLineaTransporte"))

        _LineaTransporte_Class.SeleccionaProceso()
        If _LineaTransporte_Class.Err Then
            Common_Class.DisplayError(Me, _LineaTransporte_Class.ErrorStr, False)
        Else
            AsignaControles(_LineaTransporte_Class)
        End If
        _LineaTransporte_Class = Nothing
    End Sub

    ''' <summary>
    ''' In view-only mode both buttons are hidden and every data box is made non-editable; the key
    ''' box is already read-only through InhabilitaModifica.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        'Botones del detalle
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        Common_Class.NoEditable(txtNombre)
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

    Private Sub InhabilitaModifica()
        ' In edit mode the delete button is enabled, and the key is locked so an edit cannot
        ' change which record is targeted.
        cmdBorrar.Disabled = False
        txtIDLineaTransporte.ReadOnly = True

        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, so the button handlers never run without a fresh
    ''' check.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad_Class As New Seguridad_Class

        If Me.Page.IsPostBack Then
            ' On a postback the security cookie is removed before the checks below run.
            _Seguridad_Class.EliminaCookie(Me.Page)
        End If

        ' The five-argument check decides access to the page at all; a failure redirects the user
        ' to the invalid-access page.
        If Not _Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 120) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The accept button's visibility uses a different sixth argument for edit (4) than for
            ' add (2), and the delete button uses 3.
            If Request.QueryString.Get("IDLineaTransporte") <> "0" Then
                cmdAceptar.Visible = _Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 120, 4)
            Else
                cmdAceptar.Visible = _Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 120, 2)
            End If
            cmdBorrar.Visible = _Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 120, 3)
        End If
        _Seguridad_Class = Nothing
    End Sub

    ''' <summary>
    ''' ValidaPermisos runs before InhabilitaModifica, so in Detalle mode the buttons hidden there
    ''' stay hidden whatever the permissions allowed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Stored values are loaded only on the first request; on a postback, reloading them would
        ' overwrite the user's edits before the click handler reads them.
        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Request.QueryString.Get("IDLineaTransporte") <> "0" Then
                ' The caption marks an existing record; in add mode the button keeps its markup
                ' value.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires after Page_Load, so permissions have already been checked and the form holds the
    ''' posted values.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record whose key is in the query string, not the one shown in the key box.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
