''' <summary>
''' Walks a user through attaching a container to every set (Conjunto) stored at a location, using
''' the query string as the page state. With no parameters the location form shows. With one
''' parameter (IDUbicacion) the container form shows. With Mensaje a message panel shows. The
''' location button counts the sets at the location before moving on. The container button validates
''' the container, associates it with each set, then redirects with a success or error message. The
''' strError field carries the first validation error or the association failures through one
''' postback and decides which redirect follows.
''' </summary>
Public Class ra_AsociaContenedorUbicacion
    Inherits System.Web.UI.Page

    Dim strError As String

    Private Sub GoBack()
        ' These client handlers navigate without a postback. The message button goes back in
        ' history by default, and CargaForm may replace that handler for success messages.
        cmdCancelarContenedor.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarUbicacion.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdAceptarMensaje.Attributes.Add("onclick", "javascript:history.back(); return false;")

        ' The button is disabled against double submits. Since a disabled button no longer posts,
        ' the explicit postback reference is what still raises the server Click event.
        cmdAceptarContenedor.Attributes.Add("onclick", " this.disabled = true; " & ClientScript.GetPostBackEventReference(cmdAceptarContenedor, ""))
    End Sub

    ''' <summary>
    ''' All three panels are hidden first, so at most one is visible per request.
    ''' </summary>
    Private Sub CargaForm()
        frmSolicitaUbicacion.Visible = False
        frmSolicitaContenedor.Visible = False
        frmMuestraMensaje.Visible = False

        If Not IsNothing(Request("Mensaje")) Then
            frmMuestraMensaje.Visible = True
            lblMensaje.Text = Server.HtmlEncode(Me.Page.Request.QueryString("Mensaje").Trim)
            If Not IsNothing(Request("Error")) Then
                ' Error=NO marks success. Its OK button returns to the parameterless page, which
                ' is the location form, instead of going back to the filled container form.
                If Me.Page.Request.QueryString("Error").Trim = "NO" Then
                    cmdAceptarMensaje.Attributes.Add("onclick", "javascript:location.href='ra_AsociaContenedorUbicacion.aspx'; return false;")
                    Exit Sub
                End If
            End If
        Else
            ' Every key is counted, so "?IDUbicacion=5" gives case 1 and shows the container form.
            ' Any other count leaves all panels hidden.
            Select Case Me.Page.Request.QueryString.Count
                Case 0
                    frmSolicitaUbicacion.Visible = True
                    Exit Sub
                Case 1
                    'Solicita contenedor
                    txtIDUbicacion.Text = Me.Page.Request.QueryString("IDUbicacion").Trim
                    frmSolicitaContenedor.Visible = True
            End Select
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' GoBack must run first, because the later Attributes.Add in CargaForm replaces its
        ' default message handler.
        GoBack()
        CargaForm()
    End Sub

    Protected Sub cmdAceptarContenedor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarContenedor.Click
        _ValidaContenedor()
        ' Association runs only when validation left strError empty.
        If strError = vbNullString Then
            _AsociaContenedor()
        End If
        If strError = vbNullString Then
            Response.Redirect("ra_AsociaContenedorUbicacion.aspx?Mensaje=Contenedor asociado con exito&Error=NO")
        Else
            ' The error text is URL-encoded so it survives as a query value and shows in the
            ' message panel.
            Response.Redirect("ra_AsociaContenedorUbicacion.aspx?Mensaje=" & Server.UrlEncode(strError))
        End If
    End Sub

    ''' <summary>
    ''' The trimmed container ID is checked through AsociaContenedor_Class. A blank ID sets a
    ''' message without calling it. A failed lookup copies its ErrorStr into strError.
    ''' </summary>
    Private Function _ValidaContenedor() As Boolean
        Dim obj As New AsociaContenedor_Class
        _ValidaContenedor = False

        If (Trim(txtIDContenedor.Text) <> vbNullString) Then
            obj.ConsultaContenedor(Trim(txtIDContenedor.Text))

            If obj.Err = False Then
                _ValidaContenedor = True
            Else
                strError = obj.ErrorStr
            End If

        Else
            strError = "No ha indicado el contenedor"
        End If

        obj = Nothing
    End Function

    Private Function _AsociaContenedor() As Boolean
        Dim obj As New DBNew_Class
        Dim objDS As New DataSet
        Dim objDT As New DataTable
        Dim i As Integer
        Dim strquery As String
        Dim tmpIDConjunto As String
        Dim strConjuntosAsociados As String = ""
        Dim lngIDUbicacion As Long

        ' A non-numeric location such as "abc" is reported like a location without sets.
        If Not Long.TryParse(txtIDUbicacion.Text, lngIDUbicacion) Then
            strError = "No hay conjuntos en la ubicacion."
            obj.Dispose()
            Return False
        End If

        ' The query is limited to the company held in Session("Cia") and the parsed location.
        strquery = "SELECT IDConjunto " & _
        "FROM Conjunto(NOLOCK)" & _
        "WHERE IDCompania=" & Session("Cia") & " AND IDUbicacion=" & lngIDUbicacion

        objDS = obj.ObtienConsulta(strquery)
        objDT = objDS.Tables(0)

        ' Each set is associated in turn. A failure does not stop the loop, so strError ends up
        ' holding the last failing set's message.
        If (objDT.Rows.Count >= 1) Then
            For Each objDR As DataRow In objDT.Rows
                tmpIDConjunto = objDR.Item("IDConjunto").ToString
                _AsociaConjunto(tmpIDConjunto)
                If strError <> vbNullString Then
                    strConjuntosAsociados = strConjuntosAsociados & tmpIDConjunto & ", "
                End If
            Next
        Else
            strError = "No hay conjuntos en la ubicacion."
        End If

        objDS.Dispose()
        objDT.Dispose()
        obj.Dispose()

        objDS = Nothing
        objDT = Nothing
        obj = Nothing
    End Function

    ''' <summary>
    ''' The container text, set ID, signed-in user name and session role are passed to
    ''' AsociarConjunto. A failure overwrites strError.
    ''' </summary>
    Private Function _AsociaConjunto(ByRef _IDConjunto As String) As Boolean
        Dim obj As New AsociaContenedor_Class
        _AsociaConjunto = False
        Dim strIDContenedor As String = txtIDContenedor.Text
        Dim intIDRol As Integer = Session("Rol")
        obj.AsociarConjunto(strIDContenedor, _IDConjunto, User.Identity.Name, intIDRol)

        If obj.Err = False Then
            _AsociaConjunto = True
        Else
            strError = obj.ErrorStr
        End If

        obj = Nothing
    End Function

    Protected Sub cmdAceptarUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarUbicacion.Click
        Dim obj As New DBNew_Class
        Dim strquery As String
        Dim strResult As String = ""
        Dim lngIDUbicacion As Long

        ' An unparseable ID clears the box and shows the no-sets message.
        If Not Long.TryParse(txtIDUbicacion.Text, lngIDUbicacion) Then
            obj.Dispose()
            txtIDUbicacion.Text = vbNullString
            Response.Redirect("ra_AsociaContenedorUbicacion.aspx?Mensaje=No hay conjuntos en la ubicacion.")
            Exit Sub
        End If

        strquery = "SELECT Count(*)" & _
        "FROM Conjunto(NOLOCK)" & _
        "WHERE IDCompania=" & Session("Cia") & " AND IDUbicacion=" & lngIDUbicacion

        strResult = obj.ObtienePrimerDato(strquery)
        obj.Dispose()

        ' A numeric count above zero, e.g. "3", moves on to the container form. "0" shows the
        ' no-sets message. A non-numeric result is shown as the message text itself.
        If IsNumeric(strResult) Then
            If CInt(strResult) > 0 Then
                Response.Redirect("ra_AsociaContenedorUbicacion.aspx?IDUbicacion=" & txtIDUbicacion.Text)
            Else
                txtIDUbicacion.Text = vbNullString
                Response.Redirect("ra_AsociaContenedorUbicacion.aspx?Mensaje=No hay conjuntos en la ubicacion.")
            End If
        Else
            txtIDUbicacion.Text = vbNullString
            Response.Redirect("ra_AsociaContenedorUbicacion.aspx?Mensaje=" & Server.UrlEncode(strResult))
        End If
    End Sub
End Class
