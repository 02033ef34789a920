' Runs a step-by-step handheld screen that moves a quantity of one product from one warehouse
' location to another and, where needed, changes its quality state. Each step shows one panel, and
' the values already accepted travel in the query string, so the number of query parameters
' decides which panel appears. Each Accept button checks its input against the database and
' redirects with one more parameter, or redirects with a Mensaje parameter to show an error. The
' last step runs Traspaso, which walks the stock rows at the origin, splitting, moving and
' re-grading them through one transaction object shared by the helper classes.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Partial Class ra_TraspasosPiezaCalidad
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Error text set by TraspasoConjunto or DividirConjunto and read by Traspaso to build the
    ''' failure redirect; it lives only for the current request's page instance.
    ''' </summary>
    Dim MensajeError As String = ""

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, e.g. O'Brien becomes
    ''' O''Brien.
    ''' </summary>
    Private Function TextoSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Non-numeric input becomes the SQL literal NULL, so a comparison such as IDUbicacion=NULL
    ''' matches no rows and the ISNULL(SUM) queries return 0 instead of failing on bad text.
    ''' </summary>
    Private Function NumeroSQL(ByVal Valor As String) As String
        If IsNumeric(Valor) Then
            Return Valor
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Runs on every request, so the client-side handlers are attached no matter which panel is
    ''' shown.
    ''' </summary>
    Private Sub GoBack()
        cmdCancelarUbicacion.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarProducto.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarCantidad.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelaCalidad.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarUbicacionDestino.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdAceptarMensaje.Attributes.Add("onclick", "javascript:history.back(); return false;")
        ' The destination button disables itself in the browser and then posts back through the
        ' generated postback call, which still raises the server Click event and blocks a second
        ' submit of the final transfer.
        cmdAcptarUbicacionDestino.Attributes.Add("onclick", " this.disabled = true; " + ClientScript.GetPostBackEventReference(cmdAcptarUbicacionDestino, ""))
    End Sub

    ''' <summary>
    ''' Only one panel is left visible. A Mensaje parameter takes priority over every step;
    ''' otherwise the step comes from the query-string count. Hidden panels are not rendered, so
    ''' their text boxes do not post back, and this method refills them from the query string before
    ''' any click handler reads them.
    ''' </summary>
    Private Sub CargaForm()

        frmSolicitaUbicacion.Visible = False
        frmSolicitaProducto.Visible = False
        frmSolicitaCantidad.Visible = False
        frmSolicitaEstadoCalidad.Visible = False
        frmSolicitaUbicacionDestino.Visible = False
        frmMuestraMensaje.Visible = False

        If Not IsNothing(Request("Mensaje")) Then
            frmMuestraMensaje.Visible = True
            lblMensaje.Text = Server.HtmlEncode(Me.Page.Request.QueryString("Mensaje").Trim)

            ' Error=NO marks a success message, so Accept restarts the page with no parameters
            ' instead of going back in history to the failed step.
            If Not IsNothing(Request("Error")) Then
                If Me.Page.Request.QueryString("Error").Trim = "NO" Then
                    cmdAceptarMensaje.Attributes.Add("onclick", "javascript:location.href='ra_TraspasosPiezaCalidad.aspx'; return false;")
                End If
            End If

            Exit Sub
        End If

        ' Counts every query key, so the step sequence depends on each redirect adding exactly one
        ' parameter: IDUbicacion, then IDProducto, then Cantidad, then IDEstadoCalidad.
        Select Case Me.Page.Request.QueryString.Count
            Case Is = 0
                frmSolicitaUbicacion.Visible = True
            Case Is = 1
                txtIDUbicacion.Text = Me.Page.Request.QueryString("IDUbicacion").Trim
                frmSolicitaProducto.Visible = True
            Case Is = 2
                txtIDUbicacion.Text = Me.Page.Request.QueryString("IDUbicacion").Trim
                txtProducto.Text = Me.Page.Request.QueryString("IDProducto").Trim
                frmSolicitaCantidad.Visible = True

                ' On a postback the typed quantity is already in the box and is kept; only an
                ' empty or non-numeric box is prefilled with the full stock at the location.
                If Not IsNumeric(txtCantidad.Text) Then
                    Me.CantidadTotal()
                End If

            Case Is = 3
                txtIDUbicacion.Text = Me.Page.Request.QueryString("IDUbicacion").Trim
                txtProducto.Text = Me.Page.Request.QueryString("IDProducto").Trim
                txtCantidad.Text = Me.Page.Request.QueryString("Cantidad").Trim
                frmSolicitaEstadoCalidad.Visible = True
            Case Is = 4
                txtIDUbicacion.Text = Me.Page.Request.QueryString("IDUbicacion").Trim
                txtProducto.Text = Me.Page.Request.QueryString("IDProducto").Trim
                txtCantidad.Text = Me.Page.Request.QueryString("Cantidad").Trim
                txtIDEstadoCalidad.Text = Me.Page.Request.QueryString("IDEstadoCalidad").Trim
                frmSolicitaUbicacionDestino.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Fills the quantity box with the product's total stock at the origin location, limited to the
    ''' user's warehouse and the company held in Session("Cia").
    ''' </summary>
    Private Sub CantidadTotal()

        Dim DBTool As New DBNew_Class
        Dim strSQL As String = ""
        Dim IDBodega As String

        ' Takes the first warehouse linked to the signed-in user; the same lookup opens every
        ' validation step.
        strSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" + TextoSQL(User.Identity.Name) + "'"
        IDBodega = DBTool.ObtienePrimerDato(strSQL)

        strSQL = "  SELECT ISNULL(SUM(Cantidad),0)Cantidad FROM Conjunto(NOLOCK)WHERE IDBodega=" + IDBodega + " AND IDCompania=" & Session("Cia")
        strSQL = strSQL + "    AND IDUbicacion=" + NumeroSQL(txtIDUbicacion.Text) + " AND IDProducto='" + TextoSQL(txtProducto.Text) + "'"
        Dim Cantidad As String = DBTool.ObtienePrimerDato(strSQL)

        If IsNumeric(Cantidad) Then
            txtCantidad.Text = Cantidad.ToString
        End If

        DBTool.Dispose()
        DBTool = Nothing
    End Sub

    ''' <summary>
    ''' Step one: accepts the origin location only if it exists in the user's warehouse in state 1
    ''' and holds any stock, then redirects with IDUbicacion alone.
    ''' </summary>
    Private Sub UbicacionOrigen()

        If Not IsNumeric(txtIDUbicacion.Text) Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=Debe de ser numerico la Ubicacion.")
            Exit Sub
        End If

        Dim DBTool As New DBNew_Class
        Dim strSQL As String = ""
        Dim IDBodega As String
        Dim IDEstadoUbicacion As String
        Dim Cantidad As String

        strSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" + TextoSQL(User.Identity.Name) + "'"
        IDBodega = DBTool.ObtienePrimerDato(strSQL)

        ' The filter IDEstadoUbicacion=1 means a location in any other state returns no row, so it
        ' gets the "does not exist" message below.
        strSQL = "  SELECT IDEstadoUbicacion FROM Ubicacion(NOLOCK)WHERE IDBodega=" + IDBodega + " AND IDEstadoUbicacion=1 "
        strSQL = strSQL + " AND IDUbicacion = " + txtIDUbicacion.Text
        IDEstadoUbicacion = DBTool.ObtienePrimerDato(strSQL)

        ' Sums every product at the location, not only the one later chosen; the check below needs
        ' just a non-zero total.
        strSQL = "SELECT ISNULL(SUM(Cantidad),0)Cantidad FROM Conjunto(NOLOCK)WHERE IDBodega=" + IDBodega + " AND IDCompania=" & Session("Cia")
        strSQL = strSQL + " AND IDUbicacion=" + txtIDUbicacion.Text
        Cantidad = DBTool.ObtienePrimerDato(strSQL)

        DBTool.Dispose()

        If Not IsNumeric(IDEstadoUbicacion) Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La ubicacion no existe para la Bodega " & IDBodega)
            Exit Sub
        End If

        If IDEstadoUbicacion <> "1" Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La ubicacion se encuentra bloqueada.")
            Exit Sub
        End If

        ' The string result is converted for the comparison, e.g. "0" stops here with the
        ' no-inventory message.
        If Cantidad <= 0 Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La ubicacion no tiene inventario.")
            Exit Sub
        End If

        ' Response.Redirect ends the current response, so the Exit Sub lines after the earlier
        ' redirects are reached only if it returns.
        Response.Redirect("ra_TraspasosPiezaCalidad.aspx?IDUbicacion=" + txtIDUbicacion.Text)
    End Sub

    ''' <summary>
    ''' Step two: resolves the scanned code to an internal product id and requires stock of it at
    ''' the origin, then redirects with the resolved id rather than the scanned text.
    ''' </summary>
    Private Sub Producto()
        Dim strSQL As String = ""
        Dim IDBodega As String
        Dim IDProducto As String
        Dim CantidadTotal As String

        If Len(txtProducto.Text) = 0 Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=No se ha especificado el Producto")
            Exit Sub
        End If

        Dim DBTool As New DBNew_Class

        strSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" + TextoSQL(User.Identity.Name) + "'"
        IDBodega = DBTool.ObtienePrimerDato(strSQL)

        ' A scan may be the product id or a UPC128, EAN13 or DUN14 barcode; the first matching
        ' row's IDProducto is used.
        strSQL = "  SELECT IDProducto FROM Producto(NOLOCK)"
        strSQL = strSQL + " WHERE IDProducto='" + TextoSQL(txtProducto.Text) + "'"
        strSQL = strSQL + "    OR UPC128='" + TextoSQL(txtProducto.Text) + "'"
        strSQL = strSQL + "    OR EAN13='" + TextoSQL(txtProducto.Text) + "'"
        strSQL = strSQL + "    OR DUN14='" + TextoSQL(txtProducto.Text) + "'"
        IDProducto = DBTool.ObtienePrimerDato(strSQL)

        strSQL = "  SELECT ISNULL(SUM(Cantidad),0)Cantidad FROM Conjunto(NOLOCK)WHERE IDBodega=" + IDBodega + " AND IDCompania=" & Session("Cia")
        strSQL = strSQL + " AND IDUbicacion=" + NumeroSQL(txtIDUbicacion.Text) + " AND IDProducto='" + TextoSQL(IDProducto) + "'"
        CantidadTotal = DBTool.ObtienePrimerDato(strSQL)

        DBTool.Dispose()
        DBTool = Nothing

        ' An unknown code gives an empty id, so its stock sum above came back 0; this check runs
        ' first so the user sees the "product does not exist" message.
        If Len(IDProducto) = 0 Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=El producto no existe en la bodega " & IDBodega)
            Exit Sub
        End If

        If CantidadTotal <= 0 Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La ubicacion no tiene inventario para el producto " & IDProducto)
            Exit Sub
        End If

        Response.Redirect("ra_TraspasosPiezaCalidad.aspx?IDUbicacion=" & txtIDUbicacion.Text & "&IDProducto=" & IDProducto)
    End Sub

    ''' <summary>
    ''' Step three: accepts a positive quantity no larger than the stock of the product at the
    ''' origin, then adds Cantidad to the query string.
    ''' </summary>
    Private Sub Cantidad()
        Dim strSQL As String = ""
        Dim IDBodega As String
        Dim CantidadTotal As String

        If Not IsNumeric(txtCantidad.Text) Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=No se ha especificado la cantidad")
            Exit Sub
        End If

        ' The text is converted for the numeric comparison, which is safe to do only because
        ' IsNumeric passed above.
        If txtCantidad.Text <= 0 Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La cantidad debe de ser mayor a cero")
            Exit Sub
        End If

        Dim DBTool As New DBNew_Class

        strSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" + TextoSQL(User.Identity.Name) + "'"
        IDBodega = DBTool.ObtienePrimerDato(strSQL)

        strSQL = "  SELECT ISNULL(SUM(Cantidad),0)Cantidad FROM Conjunto(NOLOCK)WHERE IDBodega=" + IDBodega + " AND IDCompania=" & Session("Cia")
        strSQL = strSQL + "    AND IDUbicacion=" + NumeroSQL(txtIDUbicacion.Text) + " AND IDProducto='" + TextoSQL(txtProducto.Text) + "'"
        CantidadTotal = DBTool.ObtienePrimerDato(strSQL)

        DBTool.Dispose()
        DBTool = Nothing

        ' E.g. 10 units in stock and 12 requested redirects with the "quantity is larger" message;
        ' 10 requested passes.
        If CDbl(CantidadTotal) < CDbl(txtCantidad.Text) Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La cantidad es mayor a la que contiene la ubicacion")
            Exit Sub
        End If


        Response.Redirect("ra_TraspasosPiezaCalidad.aspx?IDUbicacion=" + txtIDUbicacion.Text + "&IDProducto=" + txtProducto.Text + "&Cantidad=" + txtCantidad.Text)
    End Sub

    ''' <summary>
    ''' Step four: repeats the quantity checks and then requires the typed quality state to exist
    ''' before adding IDEstadoCalidad.
    ''' </summary>
    Private Sub EstadoCalidad()
        Dim strSQL As String = ""
        Dim IDEstadoCalidadOrigen As String

        If Not IsNumeric(txtCantidad.Text) Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=No se ha especificado la cantidad")
            Exit Sub
        End If

        If txtCantidad.Text <= 0 Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La cantidad debe de ser mayor a cero")
            Exit Sub
        End If

        Dim DBTool As New DBNew_Class

        strSQL = "SELECT IDEstadoCalidad FROM EstadoCalidad(NOLOCK)WHERE IDEstadoCalidad='" & TextoSQL(txtIDEstadoCalidad.Text) & "'"
        IDEstadoCalidadOrigen = DBTool.ObtienePrimerDato(strSQL)

        DBTool.Dispose()

        ' When no row matches the result is empty and differs from the typed code, so the redirect
        ' shows the "does not exist" message.
        If IDEstadoCalidadOrigen <> txtIDEstadoCalidad.Text Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=El estado de calidad " & txtIDEstadoCalidad.Text & " no existe.")
            Exit Sub
        End If

        Response.Redirect("ra_TraspasosPiezaCalidad.aspx?IDUbicacion=" + txtIDUbicacion.Text + "&IDProducto=" + txtProducto.Text + "&Cantidad=" + txtCantidad.Text + "&IDEstadoCalidad=" & txtIDEstadoCalidad.Text)
    End Sub

    ''' <summary>
    ''' Final step: checks the destination location like the origin (numeric, in the user's
    ''' warehouse, state 1) but needs no stock there, then runs the transfer.
    ''' </summary>
    Private Sub UbicacionDestino()

        If Not IsNumeric(txtIDUbicacionDestino.Text) Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=Debe de ser numerico la Ubicacion.")
            Exit Sub
        End If

        Dim DBTool As New DBNew_Class
        Dim strSQL As String = ""
        Dim IDBodega As String
        Dim IDEstadoUbicacion As String

        strSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" + TextoSQL(User.Identity.Name) + "'"
        IDBodega = DBTool.ObtienePrimerDato(strSQL)

        strSQL = "  SELECT IDEstadoUbicacion FROM Ubicacion(NOLOCK)WHERE IDBodega=" + IDBodega + " AND IDEstadoUbicacion=1 "
        strSQL = strSQL + "    AND IDUbicacion = " + txtIDUbicacionDestino.Text
        IDEstadoUbicacion = DBTool.ObtienePrimerDato(strSQL)

        DBTool.Dispose()

        If Not IsNumeric(IDEstadoUbicacion) Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La ubicacion no existe para la Bodega " & IDBodega)
            Exit Sub
        End If

        If IDEstadoUbicacion <> "1" Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=La ubicacion se encuentra bloqueada.")
            Exit Sub
        End If

        ' The warehouse found here is handed on so Traspaso does not look it up again.
        Traspaso(IDBodega)

    End Sub

    ''' <summary>
    ''' Moves the requested quantity by walking the product's stock sets (Conjunto rows) at the
    ''' origin, smallest first, so small sets move whole and at most the last set is split.
    ''' </summary>
    Private Sub Traspaso(ByRef IDBodega As String)

        Dim DBTool As New DBNew_Class
        Dim dsTraspaso As New DataSet
        Dim dtTraspaso As New DataTable

        Dim IDConjunto As String
        Dim Cantidad As Double
        Dim CantidadOrigen As Double = txtCantidad.Text
        Dim strSQL As String
        Dim Flag As Boolean = False
        Dim IDEstadoCalidad As String
        Dim PrimerTransaccion As Double = 0
        Dim TransaccionDB As Object
        Dim IniciaTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"

        ' Rows come sorted by ascending Cantidad; that order keeps splitting to the final row.
        strSQL = " SELECT IDConjunto,Cantidad,IDEstadoCalidad FROM Conjunto(NOLOCK) "
        strSQL = strSQL + " WHERE IDBodega=" & IDBodega & " AND IDCompania=" & Session("Cia") & " AND IDProducto='" & TextoSQL(txtProducto.Text) & "' AND IDUbicacion=" & NumeroSQL(txtIDUbicacion.Text) & ""
        strSQL = strSQL & " ORDER BY Cantidad"

        dsTraspaso = DBTool.ObtienConsulta(strSQL)
        dtTraspaso = dsTraspaso.Tables(0)

        If dtTraspaso.Rows.Count < 1 Then
            Flag = True
            MensajeError = "La ubicacion no tiene inventario."
        End If

        If Not Flag Then

            ' Worked example: 15 requested, rows of 5, 8 and 20. The 5 and 8 move whole, leaving
            ' 2; the 20 exceeds 2, so 2 are split off and moved, the remainder becomes 2-20=-18
            ' and the loop ends.
            For Each dr As DataRow In dtTraspaso.Rows

                IDConjunto = dr.Item("IDConjunto").ToString
                Cantidad = dr.Item("Cantidad").ToString
                IDEstadoCalidad = dr.Item("IDEstadoCalidad").ToString

                ' Holds the quantity actually moved for this row: the whole row, or only the split
                ' amount when the row is larger than what remains.
                PrimerTransaccion = Cantidad

                ' The split takes the remaining requested amount and is the first call in the
                ' transaction when no earlier row moved, since IniciaTransaccion is still "SI".
                If Cantidad > CantidadOrigen Then
                    PrimerTransaccion = CantidadOrigen

                    Flag = DividirConjunto(IDConjunto, CantidadOrigen, IniciaTransaccion, FinTransaccion, TransaccionDB)
                    If Flag = True Then
                        Exit For
                    End If

                    IniciaTransaccion = "NO"

                    ' The piece split off is found as the newest set whose ConjuntoOrigen is the
                    ' original, taking the highest IDConjunto, and that piece is moved instead of
                    ' the original.
                    strSQL = "SELECT IDConjunto FROM Conjunto(NOLOCK)WHERE ConjuntoOrigen ='" & TextoSQL(IDConjunto) & "' ORDER BY IDConjunto DESC"
                    IDConjunto = DBTool.ObtienePrimerDato(strSQL)
                Else
                    ' Rows moved whole need the shared transaction object to exist before
                    ' TraspasoConjunto receives it.
                    If IsNothing(TransaccionDB) Then
                        TransaccionDB = TipoTransaccionDB("strConnSQL") 'Creamos la Transaccion
                    End If
                End If

                ' Subtracts the row's full quantity even when only part was split, so after a
                ' split the remainder drops to zero or below and the loop stops.
                CantidadOrigen = CantidadOrigen - Cantidad

                Flag = TraspasoConjunto(IDBodega, IDConjunto, IniciaTransaccion, FinTransaccion, TransaccionDB)
                If Flag = True Then
                    Exit For
                End If

                ' After the first successful call, the rest of the work is passed "NO" together
                ' with the same transaction object.
                IniciaTransaccion = "NO"

                ' The quality change runs only for sets whose current state differs from the
                ' target, using the quantity actually moved.
                If IDEstadoCalidad <> txtIDEstadoCalidad.Text Then

                    Flag = Calidad(IDConjunto, PrimerTransaccion, IniciaTransaccion, FinTransaccion, TransaccionDB)
                    If Flag = True Then
                        Exit For
                    End If

                End If


                If CantidadOrigen <= 0 Then
                    Exit For
                End If

            Next

            ' Commits only when no helper reported an error; it relies on a helper having filled
            ' TransaccionDB by this point.
            If Not Flag Then
                TransaccionDB.commit()
            End If

        End If

        dsTraspaso.Dispose()
        dtTraspaso.Dispose()
        DBTool.Dispose()

        dsTraspaso = Nothing
        dtTraspaso = Nothing
        DBTool = Nothing

        ' A failure redirects with the helper's error text; success redirects with Error=NO so the
        ' message screen restarts the flow.
        If Flag = True Then
            Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=" & MensajeError)
            Exit Sub
        End If

        Response.Redirect("ra_TraspasosPiezaCalidad.aspx?Mensaje=Traspaso efectuado con exito&Error=NO")

    End Sub

    ''' <summary>
    ''' Changes the quality state of one set through ControlCalidad_Class inside the caller's
    ''' transaction. It returns True on error and otherwise keeps the default False.
    ''' </summary>
    Private Function Calidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean

        Calidad = False

        Dim ClasControlCalidad As New ControlCalidad_Class
        Dim IDUsuario As String = User.Identity.Name
        Dim IDTipoMovimiento As Integer = 3
        ' Trimmed and upper-cased before passing, whereas the comparison in Traspaso uses the text
        ' as typed.
        Dim IDEstadoCalidad As String = txtIDEstadoCalidad.Text.Trim.ToUpper
        Dim IDRol As Integer = CInt(Session("Rol"))
        Dim Observaciones As String = "Traspaso de ubicacion y cambio de calidad."
        Dim IDSimulador As Integer = 1
        Dim IDPalletOut As String = ""
        Dim IDConjuntoCalidadOut As String = ""
        Dim IDDocumentoMovimientoInterno As String

        ClasControlCalidad.ControlCalidadConjunto(_IDConjunto, IDUsuario, IDTipoMovimiento, IDEstadoCalidad, _Cantidad, IDRol, Observaciones, _
                                                  IDSimulador, IDPalletOut, IDConjuntoCalidadOut, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If ClasControlCalidad.Err Then
            Return True
        End If

        IDDocumentoMovimientoInterno = ClasControlCalidad.IDDocumentoMovimientoInterno

        ' Only a non-empty movement document produced by the quality change is exported.
        If IDDocumentoMovimientoInterno <> vbNullString Then
            Interfaz(ClasControlCalidad.IDDocumentoMovimientoInterno)
        End If

        ClasControlCalidad = Nothing
    End Function

    ''' <summary>
    ''' Sends the internal movement document through the default interface exchange as an
    ''' internal-movement export.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim ClaseInterfaz As New Interfaz_Class

        ClaseInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)
    End Sub

    ''' <summary>
    ''' Moves one set to the destination location typed in the last step, passing the user,
    ''' warehouse, role and shared transaction; it returns True and sets MensajeError on failure.
    ''' </summary>
    Private Function TraspasoConjunto(ByRef IDBodega As String, ByRef IDConjunto As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean

        Dim ControlTraspasoInterno As New Traspaso_Class

        TraspasoConjunto = False

        ControlTraspasoInterno.TraspasoInterno(IDConjunto, User.Identity.Name, CLng(IDBodega), _
                                               CLng(txtIDUbicacionDestino.Text), CInt(Session("Rol")), _TransaccionDB, True)

        ' The helper class reports failure through its Err flag rather than an exception.
        If ControlTraspasoInterno.Err Then
            TraspasoConjunto = True
            MensajeError = ControlTraspasoInterno.ErrorStr.ToString
        End If

        ControlTraspasoInterno = Nothing

    End Function

    ''' <summary>
    ''' Splits the given amount off one set within the shared transaction; it returns True and
    ''' copies the class's error text into MensajeError on failure.
    ''' </summary>
    Private Function DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean

        Dim ClasesDivisionConjunto As New DivisionConjunto_Class
        Dim IDUsuario As String = User.Identity.Name
        Dim IDRol As Integer = CInt(Session("Rol"))
        Dim Observaciones As String = "Division de pallet, opcion traspaso pieza."
        Dim IDSimulador As Integer = 1

        DividirConjunto = False

        ClasesDivisionConjunto.ControlDivisionConjunto(_IDConjunto, IDUsuario, _Cantidad, IDRol, Observaciones, _
                                                       IDSimulador, Nothing, Nothing, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If ClasesDivisionConjunto.Err Then
            DividirConjunto = True
            MensajeError = ClasesDivisionConjunto.ErrorStr
        End If

        ClasesDivisionConjunto = Nothing

    End Function

    ''' <summary>
    ''' Runs before any button Click handler, so the panels and text boxes are restored from the
    ''' query string before validation reads them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        GoBack()
        CargaForm()
    End Sub

    ''' <summary>
    ''' Each Accept button runs one step's validation, and each step ends in a redirect.
    ''' </summary>
    Protected Sub cmdAceptarUbicacion_Click(sender As Object, e As EventArgs) Handles cmdAceptarUbicacion.Click
        UbicacionOrigen()
    End Sub

    Protected Sub cmdAceptarProducto_Click(sender As Object, e As EventArgs) Handles cmdAceptarProducto.Click
        Producto()
    End Sub

    Protected Sub cmdAceptarCantidad_Click(sender As Object, e As EventArgs) Handles cmdAceptarCantidad.Click
        Cantidad()
    End Sub

    Protected Sub cmdAceptaCalidad_Click(sender As Object, e As EventArgs) Handles cmdAceptaCalidad.Click
        EstadoCalidad()
    End Sub

    Protected Sub cmdAcptarUbicacionDestino_Click(sender As Object, e As EventArgs) Handles cmdAcptarUbicacionDestino.Click
        UbicacionDestino()
    End Sub

End Class
