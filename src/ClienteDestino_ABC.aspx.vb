' Serves one ASP.NET page for adding, viewing, editing and deleting a single destination-client
' record, whose target is chosen by the IDClienteDestino query-string value, where "0" means a new
' record. Each request runs ValidaPermisos first; on the first, non-postback load of an existing
' record, Page_Load locks the ID box and fills the textboxes through refreshCampos and
' AsignaControles. The accept button runs Actualiza, which copies the form into a
' ClienteDestino_Class through AsignaPropiedades and then calls Agrega or Modifica, while the
' delete button runs Elimina. Every operation reports failure through the object's Err flag and
' ErrorStr text, which the page shows with Common_Class.DisplayError.
Option Strict On
Option Explicit On

Public Class ClienteDestino_ABC
    Inherits System.Web.UI.Page

#Region "Custom Code"
    ''' <summary>
    ''' Deletes the record named by the query string rather than the ID textbox; on success it goes
    ''' back to the catalog list, and on failure it stays on the page showing ErrorStr.
    ''' </summary>
    Private Sub Elimina()

        Dim oClienteDestinoClass As ClienteDestino_Class

        oClienteDestinoClass = New ClienteDestino_Class
        oClienteDestinoClass.IDClienteDestino = Trim(Request.QueryString.Get("IDClienteDestino"))
        oClienteDestinoClass.Elimina()

        If oClienteDestinoClass.Err Then
            Common_Class.DisplayError(Me, oClienteDestinoClass.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ClienteDestino.aspx")
        End If

        oClienteDestinoClass = Nothing

    End Sub

    ''' <summary>
    ''' Clears every textbox, including the lookup name boxes, so that after a successful add the
    ''' form is empty for the next entry.
    ''' </summary>
    Private Sub Inicializa()

        txtIDClienteDestino.Text = vbNullString
        txtIDTipoDestino.Text = vbNullString
        txtNombreTipo.Text = vbNullString
        txtIDPrioridad.Text = vbNullString
        txtNombrePrioridad.Text = vbNullString
        txtIDZona.Text = vbNullString
        txtNombreZona.Text = vbNullString
        txtNombre.Text = vbNullString
        txtRazonSocial.Text = vbNullString
        txtRFC.Text = vbNullString
        txtCalleNumero.Text = vbNullString
        txtColoniaPoblacion.Text = vbNullString
        txtDelegacionMunicipio.Text = vbNullString
        txtEstadoFederativo.Text = vbNullString
        txtPais.Text = vbNullString
        txtCodigoPostal.Text = vbNullString
        txtLada.Text = vbNullString
        txtTelefono1.Text = vbNullString
        txtTelefono2.Text = vbNullString
        txtFax.Text = vbNullString
        txtCorreoElectronico.Text = vbNullString
        txtContacto.Text = vbNullString
        txtObservacion.Text = vbNullString
        txtNota1.Text = vbNullString
        txtNota2.Text = vbNullString

    End Sub

    ''' <summary>
    ''' The CInt and CLng calls throw on non-numeric text, which is why Actualiza checks IsNumeric
    ''' before calling this. Every free-text field except CodigoPostal goes through
    ''' BuscaEliminaCadena with a single quote.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ClienteDestino As ClienteDestino_Class)

        _ClienteDestino.IDTipoDestino = CInt(txtIDTipoDestino.Text)
        _ClienteDestino.IDPrioridad = CInt(txtIDPrioridad.Text)
        _ClienteDestino.IDZona = CLng(txtIDZona.Text)
        _ClienteDestino.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        _ClienteDestino.RazonSocial = BuscaEliminaCadena("'", txtRazonSocial.Text.Trim)
        _ClienteDestino.RFC = BuscaEliminaCadena("'", txtRFC.Text.Trim)
        _ClienteDestino.CalleNumero = BuscaEliminaCadena("'", txtCalleNumero.Text.Trim)
        _ClienteDestino.ColoniaPoblacion = BuscaEliminaCadena("'", txtColoniaPoblacion.Text.Trim)
        _ClienteDestino.DelegacionMunicipio = BuscaEliminaCadena("'", txtDelegacionMunicipio.Text.Trim)
        _ClienteDestino.EstadoFederativo = BuscaEliminaCadena("'", txtEstadoFederativo.Text.Trim)
        _ClienteDestino.Pais = BuscaEliminaCadena("'", txtPais.Text.Trim)
        _ClienteDestino.CodigoPostal = txtCodigoPostal.Text.Trim
        _ClienteDestino.Lada = BuscaEliminaCadena("'", txtLada.Text.Trim)
        _ClienteDestino.Telefono1 = BuscaEliminaCadena("'", txtTelefono1.Text.Trim)
        _ClienteDestino.Telefono2 = BuscaEliminaCadena("'", txtTelefono2.Text.Trim)
        _ClienteDestino.Fax = BuscaEliminaCadena("'", txtFax.Text.Trim)
        _ClienteDestino.CorreoElectronico = BuscaEliminaCadena("'", txtCorreoElectronico.Text.Trim)
        _ClienteDestino.Contacto = BuscaEliminaCadena("'", txtContacto.Text.Trim)
        ' Optional fields are assigned only when not blank, so a blank box leaves the property as
        ' the new object holds it. Mid keeps at most the first 200 characters of the processed
        ' text; for example, a 250-character observation is stored as its first 200.
        If txtObservacion.Text.Trim <> vbNullString Then
            _ClienteDestino.Observacion = Mid(BuscaEliminaCadena("'", txtObservacion.Text.Trim), 1, 200)
        End If
        If txtNota1.Text.Trim <> vbNullString Then
            _ClienteDestino.Nota1 = Mid(BuscaEliminaCadena("'", txtNota1.Text.Trim), 1, 100)
        End If
        If txtNota2.Text.Trim <> vbNullString Then
            _ClienteDestino.Nota2 = Mid(BuscaEliminaCadena("'", txtNota2.Text.Trim), 1, 100)
        End If
        ' The company comes from the session, not the form, and is turned into Long and then into
        ' text, so a stored 7 is sent as "7".
        _ClienteDestino.IDCompania = CStr(CLng(Session("Cia")))

    End Sub

    ''' <summary>
    ''' A query value of "0" adds a record using the ID typed in txtIDClienteDestino; any other
    ''' value modifies the record with that query ID, and the textbox is ignored.
    ''' </summary>
    Private Sub Actualiza()

        Dim oClienteDestinoClass As ClienteDestino_Class

        oClienteDestinoClass = New ClienteDestino_Class

        ' This check guards the conversions in AsignaPropiedades, but a numeric text beyond
        ' Integer range, such as 3000000000, passes here and still makes CInt throw an
        ' OverflowException.
        If Not (IsNumeric(txtIDTipoDestino.Text) AndAlso IsNumeric(txtIDPrioridad.Text) AndAlso IsNumeric(txtIDZona.Text)) Then
            Common_Class.DisplayError(Me, "Tipo, prioridad y zona deben ser valores numéricos", False)
            Exit Sub
        End If

        AsignaPropiedades(oClienteDestinoClass)

        ' The query string is read again here rather than stored, so the add-or-modify choice and
        ' the later redirect choice use the same test.
        If Request.QueryString.Get("IDClienteDestino") = "0" Then
            oClienteDestinoClass.IDClienteDestino = Trim(txtIDClienteDestino.Text)
            oClienteDestinoClass.Agrega()
        Else
            oClienteDestinoClass.IDClienteDestino = Trim(Request.QueryString.Get("IDClienteDestino"))
            oClienteDestinoClass.Modifica()
        End If

        If oClienteDestinoClass.Err Then

            Common_Class.DisplayError(Me, oClienteDestinoClass.ErrorStr, False)

        Else

            ' After an add the page clears itself and stays ready for another entry; after a
            ' modify it returns to the catalog list.
            If Request.QueryString.Get("IDClienteDestino") = "0" Then

                Inicializa()

                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)

            Else

                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ClienteDestino.aspx")

            End If

        End If

        oClienteDestinoClass = Nothing

    End Sub

    ''' <summary>
    ''' Reverses AsignaPropiedades and also fills the type, priority and zone name boxes, which are
    ''' shown to the user but never copied back on save.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ClienteDestino As ClienteDestino_Class)

        txtIDClienteDestino.Text = _ClienteDestino.IDClienteDestino
        txtIDTipoDestino.Text = CStr(_ClienteDestino.IDTipoDestino)
        txtNombreTipo.Text = _ClienteDestino.NombreTipo
        txtIDPrioridad.Text = CStr(_ClienteDestino.IDPrioridad)
        txtNombrePrioridad.Text = _ClienteDestino.NombrePrioridad
        txtIDZona.Text = CStr(_ClienteDestino.IDZona)
        txtNombreZona.Text = _ClienteDestino.NombreZona
        txtNombre.Text = _ClienteDestino.Nombre
        txtRazonSocial.Text = _ClienteDestino.RazonSocial
        txtRFC.Text = _ClienteDestino.RFC
        txtCalleNumero.Text = _ClienteDestino.CalleNumero
        txtColoniaPoblacion.Text = _ClienteDestino.ColoniaPoblacion
        txtDelegacionMunicipio.Text = _ClienteDestino.DelegacionMunicipio
        txtEstadoFederativo.Text = _ClienteDestino.EstadoFederativo
        txtPais.Text = _ClienteDestino.Pais
        txtCodigoPostal.Text = _ClienteDestino.CodigoPostal
        txtLada.Text = _ClienteDestino.Lada
        txtTelefono1.Text = _ClienteDestino.Telefono1
        txtTelefono2.Text = _ClienteDestino.Telefono2
        txtFax.Text = _ClienteDestino.Fax
        txtCorreoElectronico.Text = _ClienteDestino.CorreoElectronico
        txtContacto.Text = _ClienteDestino.Contacto
        txtObservacion.Text = _ClienteDestino.Observacion
        txtNota1.Text = _ClienteDestino.Nota1
        txtNota2.Text = _ClienteDestino.Nota2
        txtIDClienteDestino.Text = _ClienteDestino.IDClienteDestino

    End Sub

    ''' <summary>
    ''' Loads the record for the query ID through SeleccionaProceso; on error the controls keep
    ''' their empty markup values and only the message is shown.
    ''' </summary>
    Private Sub refreshCampos()

        Dim oClienteDestinoClass As ClienteDestino_Class
        oClienteDestinoClass = New ClienteDestino_Class

        oClienteDestinoClass.IDClienteDestino = Trim(Request.QueryString.Get("IDClienteDestino"))
        oClienteDestinoClass.SeleccionaProceso()

        If oClienteDestinoClass.Err Then
            Common_Class.DisplayError(Me, oClienteDestinoClass.ErrorStr, False)
        Else
            AsignaControles(oClienteDestinoClass)
        End If

        oClienteDestinoClass = Nothing

    End Sub

    ''' <summary>
    ''' In Detalle mode the page becomes read-only: the action and lookup buttons are hidden and
    ''' every data textbox is locked through Common_Class.NoEditable.
    ''' </summary>
    Private Sub InhabilitaDetalle()

        'Inhabilita controles para el modo Detalle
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
        Common_Class.NoEditable(txtIDClienteDestino)

    End Sub

    ''' <summary>
    ''' Called only for existing records, where the ID comes from the query string, so the ID box is
    ''' made read-only. The "SI" test is a case-sensitive string comparison.
    ''' </summary>
    Private Sub InhabilitaModifica()

        'Inhabilita botones para editar
        cmdBorrar.Disabled = False
        txtIDClienteDestino.ReadOnly = True

        If (Request.QueryString.Get("Detalle") = "SI") Then InhabilitaDetalle()

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so a user who loses permission is stopped on the
    ''' next click. On a postback EliminaCookie is called before any check.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim oSeguridadClass As Seguridad_Class

        oSeguridadClass = New Seguridad_Class

        If Page.IsPostBack Then oSeguridadClass.EliminaCookie(Page)

        ' The base check uses the same first three numbers as the per-action checks below; if it
        ' fails, Response.Redirect ends the response, so nothing after it runs.
        If Not oSeguridadClass.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 45) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Which action check drives cmdAceptar depends on the same query test that Actualiza
            ' uses to choose between Agrega and Modifica.
            If Request.QueryString.Get("IDClienteDestino") <> "0" Then   'La facultad de modificar el Destino
                cmdAceptar.Visible = oSeguridadClass.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 45, 4)
            Else  'La facultad de alta del Destino
                cmdAceptar.Visible = oSeguridadClass.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 45, 2)
            End If
            cmdBorrar.Visible = oSeguridadClass.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 45, 3)    'La facultad de eliminar el Destino
        End If

        oSeguridadClass = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Permissions come first so that a refused user is redirected before any data loads. Fields
    ''' are filled only on the first request, so on a postback the user's edits are kept and not
    ''' overwritten by the stored record.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Request.QueryString.Get("IDClienteDestino") <> "0" Then
                ' Only existing records get the "Modificar" label; a new record keeps the button
                ' text from the markup.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If

    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' This button can only be clicked when ValidaPermisos left it visible and Detalle mode did not
    ''' hide it.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
