''' <summary>
''' Runs a two-step inventory scan in which a typed product code is resolved to a product ID, and
''' then a pallet (conjunto) ID is recorded against that product. Each click handler ends by
''' redirecting back to this page. The query string decides which of three panels CargaForm shows: a
''' message, product entry, or conjunto entry. The product ID found in step one travels in the URL
''' and is read back into txtProducto for step two.
''' </summary>
Public Class ra_InventarioConjunto
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Accept buttons disable themselves and then call the postback reference directly, because a
    ''' disabled button would not submit on its own; this blocks a double submission.
    ''' </summary>
    Private Sub GoBack()
        cmdCancelarProducto.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarConjunto.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdAceptarMensaje.Attributes.Add("onclick", "javascript:history.back(); return false;")
        cmdAceptarProducto.Attributes.Add("onclick", " this.disabled = true; " + ClientScript.GetPostBackEventReference(cmdAceptarProducto, ""))
        cmdAceptarConjunto.Attributes.Add("onclick", " this.disabled = true; " + ClientScript.GetPostBackEventReference(cmdAceptarConjunto, ""))
    End Sub

    Private Sub CargaForm()
        Dim Cont As Integer

        frmSolicitaProducto.Visible = False
        frmSolicitaConjunto.Visible = False
        frmMuestraMensaje.Visible = False

        ' A Mensaje key takes precedence over any other key, and its text is HTML-encoded before
        ' it is displayed.
        If Not IsNothing(Request("Mensaje")) Then
            frmMuestraMensaje.Visible = True
            lblMensaje.Text = Server.HtmlEncode(Page.Request.QueryString("Mensaje").Trim)
        Else
            ' With no keys the product panel is shown; with exactly one key it is read as
            ' IDProducto (for example ?IDProducto=123 fills txtProducto with "123"). With two or
            ' more keys no panel is shown.
            Cont = Page.Request.QueryString.Count
            Select Case Cont
                Case 0
                    frmSolicitaProducto.Visible = True
                Case 1
                    txtProducto.Text = Page.Request.QueryString("IDProducto").Trim
                    frmSolicitaConjunto.Visible = True
            End Select
        End If
    End Sub

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' The conjunto text box is configured per company from Session("Cia") only on the
            ' first request.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
        End If
        GoBack()
        CargaForm()
    End Sub

    Protected Sub cmdAceptarProducto_Click(sender As Object, e As EventArgs) Handles cmdAceptarProducto.Click
        Dim DBNew As DBNew_Class
        Dim SQL As String
        Dim IDProducto As String

        If Len(txtProducto.Text.Trim) = 0 Then
            Response.Redirect("ra_InventarioConjunto.aspx?Mensaje=No se ha especificado el Producto")
        Else
            DBNew = New DBNew_Class

            SQL = " SELECT IDProducto"
            SQL = SQL + " FROM Producto(NOLOCK)"
            ' The entered code may be the product ID or any of three barcode columns. Quotes are
            ' doubled for the SQL literal. An empty result means no row matched.
            SQL = SQL + " WHERE IDProducto='" + txtProducto.Text.Replace("'", "''") + "'"
            SQL = SQL + "    OR UPC128='" + txtProducto.Text.Replace("'", "''") + "'"
            SQL = SQL + "    OR EAN13='" + txtProducto.Text.Replace("'", "''") + "'"
            SQL = SQL + "    OR DUN14='" + txtProducto.Text.Replace("'", "''") + "'"
            IDProducto = DBNew.ObtienePrimerDato(SQL)

            DBNew.Dispose()

            If Len(IDProducto) > 0 Then
                Response.Redirect("ra_InventarioConjunto.aspx?IDProducto=" + IDProducto)
            Else
                Response.Redirect("ra_InventarioConjunto.aspx?Mensaje=El Producto no existe")
            End If
        End If
    End Sub

    Protected Sub cmdAceptarConjunto_Click(sender As Object, e As EventArgs) Handles cmdAceptarConjunto.Click
        Dim DBNew As DBNew_Class
        Dim SQL As String
        Dim Res As String

        If Len(txtIDConjunto.Text.Trim) = 0 Then
            Response.Redirect("ra_InventarioConjunto.aspx?Mensaje=No se ha especificado el Pallet.")
        Else
            DBNew = New DBNew_Class

            ' One batch either returns a message when this conjunto was already recorded, or
            ' inserts it and returns an empty string. An empty Res therefore means the insert ran,
            ' so each conjunto is stored at most once.
            SQL = " IF EXISTS(SELECT*FROM UbicacionConjuntoInventario(NOLOCK)WHERE IDConjunto='" + txtIDConjunto.Text.Replace("'", "''") + "')BEGIN"
            SQL = SQL + "    SELECT 'El Conjunto ya fue leido anteriormente.'"
            SQL = SQL + " END ELSE BEGIN"
            SQL = SQL + "    INSERT INTO UbicacionConjuntoInventario(IDProducto,IDConjunto)"
            SQL = SQL + "    VALUES('" + txtProducto.Text.Replace("'", "''") + "','" + txtIDConjunto.Text.Replace("'", "''") + "')"
            SQL = SQL + "    SELECT ''"
            SQL = SQL + " END"
            Res = DBNew.ObtienePrimerDato(SQL)

            DBNew.Dispose()
            DBNew = Nothing

            If Len(Res) = 0 Then
                ' After a successful insert, the redirect has no parameters, which returns the
                ' page to the product panel for the next scan.
                Response.Redirect("ra_InventarioConjunto.aspx")
            Else
                Response.Redirect("ra_InventarioConjunto.aspx?Mensaje=" + Res)
            End If
        End If
    End Sub
End Class
