' Implements a three-step page that changes a pallet's container type, choosing the panel from the
' query string. With no parameters it asks for the pallet ID. Accepting the pallet checks
' CriterioSurtido and redirects back with IDConjunto, which shows the container-type dropdown.
' Accepting the type runs the UPDATE and redirects to start over, or to a Mensaje URL that shows
' the message panel. Page_Load wires the client-side buttons before CargaForm picks the panel on
' every request.
Option Strict Off

Public Class ra_CambiaTipoContenedor
    Inherits System.Web.UI.Page
    Private Sub GoBack()
        cmdCancelarTipoContenedor.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarConjunto.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdAceptarMensaje.Attributes.Add("onclick", "javascript:history.back(); return false;")
        ' The button disables itself to block double submits. A disabled button no longer posts
        ' back, so the postback reference is appended to submit the form from script.
        cmdAceptarTipoContenedor.Attributes.Add("onclick", " this.disabled = true; " + ClientScript.GetPostBackEventReference(CType(Me.cmdAceptarTipoContenedor, Control), ""))
    End Sub
    Private Sub CargaForm()
        frmSolicitaTipoConetedor.Visible = False
        frmSolicitaConjunto.Visible = False
        frmMuestraMensaje.Visible = False

        ' Mensaje wins over every other parameter. With two or more query parameters and no
        ' Mensaje, all panels stay hidden.
        If Not IsNothing(Request("Mensaje")) Then
            frmMuestraMensaje.Visible = True
            lblMensaje.Text = Server.HtmlEncode(Me.Page.Request.QueryString("Mensaje").Trim)
            Exit Sub
        End If

        Select Case Me.Page.Request.QueryString.Count
            Case 0
                frmSolicitaConjunto.Visible = True
                Exit Sub
            Case 1
                txtIDConjunto.Text = Me.Page.Request.QueryString("IDConjunto").Trim
                frmSolicitaTipoConetedor.Visible = True
                ' The dropdown is filled only on first load, so the selected value survives the
                ' postback of the accept button.
                If Not Me.Page.IsPostBack Then
                    LlenaComboTipoContenedor()
                End If
                Exit Sub
        End Select
    End Sub
    Private Sub LlenaComboTipoContenedor()
        With New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
            .CargaComboDB(DDLIDTipoContenedor)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Me.Page.IsPostBack Then
            With Session
                ' Runs only on the first load and uses the company held in Session to size the
                ' pallet textbox.
                Common_Class.LongitudTextConjunto(.Item("Cia"), txtIDConjunto)
            End With
        End If

        GoBack()
        CargaForm()
    End Sub

    Protected Sub cmdAceptarConjunto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarConjunto.Click
        If Len(txtIDConjunto.Text.Trim) = 0 Then
            Response.Redirect("ra_CambiaTipoContenedor.aspx?Mensaje=No se ha especificado el Pallet")
            Exit Sub
        End If
        With New DBNew_Class
            Dim lcStr As String = "  SELECT ISNULL(CS.AplicaTipoContenedor,'SI')AplicaTipoContenedor"
            lcStr += " FROM Conjunto C(NOLOCK)"
            lcStr += "    LEFT JOIN CriterioSurtido CS(NOLOCK)ON CS.IDCompania=C.IDCompania AND C.IDProducto=CS.IDProducto"
            ' Single quotes are doubled to fit the SQL literal, so O'X becomes 'O''X'.
            lcStr += " WHERE C.IDConjunto='" + Replace(txtIDConjunto.Text, "'", "''") + "'"

            Dim lcAplicaTipoContenedor As String = .ObtienePrimerDato(lcStr)
            .Dispose()

            ' Only an explicit NO continues. A missing CriterioSurtido row yields 'SI' through
            ' ISNULL and gets the configuration message.
            If lcAplicaTipoContenedor = "NO" Then
                Response.Redirect("ra_CambiaTipoContenedor.aspx?IDConjunto=" + Server.UrlEncode(txtIDConjunto.Text.ToString))
            Else
                Response.Redirect("ra_CambiaTipoContenedor.aspx?Mensaje=Falta configuracion en CriterioSurtido, AplicaTipoContenedor=NO")
            End If
        End With
    End Sub
    Protected Sub cmdAceptarTipoContenedor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarTipoContenedor.Click
        With New DBNew_Class
            Dim lcStr As String = "  BEGIN TRY"
            lcStr += "    UPDATE Conjunto"
            lcStr += "    SET IDTipoContenedor=" + DDLIDTipoContenedor.SelectedValue
            lcStr += "    WHERE IDConjunto='" + Replace(txtIDConjunto.Text, "'", "''") + "'"
            ' The statement returns either the affected row count or the SQL error text. Any
            ' number, including 0 when no pallet matched, counts as success.
            lcStr += "    SELECT @@ROWCOUNT"
            lcStr += " END TRY"
            lcStr += " BEGIN CATCH"
            lcStr += "    SELECT ERROR_MESSAGE()"
            lcStr += " END CATCH;"

            Dim lcReturn As String = .ObtienePrimerDato(lcStr)
            .Dispose()

            If IsNumeric(lcReturn) Then
                Response.Redirect("ra_CambiaTipoContenedor.aspx")
            Else
                ' Error text is URL-encoded and later HTML-encoded by CargaForm for display.
                Response.Redirect("ra_CambiaTipoContenedor.aspx?Mensaje=" + Server.UrlEncode(lcReturn))
            End If
        End With
    End Sub
End Class
