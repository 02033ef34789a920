' Runs a handheld stock-transfer wizard in four steps: origin location, product, quantity and
' destination location. Progress is carried entirely in the query string. On each load, CargaForm
' counts the query parameters to pick the one panel to show. Each Accept handler checks its input
' against the database and redirects with one more parameter, or with Mensaje to show the message
' panel instead. The origin location and the observation are kept per user through
' VariablesRF_Class between requests. The last step moves the product's stock records at the
' origin to the destination, splitting one record when only part of it is needed.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ra_TraspasosPieza
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set by TraspasoConjunto and DividirConjunto when their helper class reports an error, and
    ''' read by Traspaso to build the error redirect. A new page instance is created per request, so
    ''' it starts empty each time.
    ''' </summary>
    Dim MensajeError As String = ""

    ''' <summary>
    ''' Cancel buttons navigate entirely in the browser, and the trailing return false stops the
    ''' form from posting back. The destination Accept button disables itself against a double
    ''' submit. A disabled button no longer submits by itself, so the postback reference script is
    ''' appended to post back explicitly.
    ''' </summary>
    Private Sub GoBack()
        cmdCancelarUbicacion.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarProducto.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/Traspasos/ra_TraspasosPieza.aspx'; return false;")
        cmdCancelarCantidad.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdCancelarUbicacionDestino.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/ra_index.aspx'; return false;")
        cmdAceptarMensaje.Attributes.Add("onclick", "javascript:history.back(); return false;")
        cmdCancelarVistaProd.Attributes.Add("onclick", "javascript:location.href='/LORSANIX/Radio/Traspasos/ra_TraspasosPieza.aspx'; return false;")
        cmdAcptarUbicacionDestino.Attributes.Add("onclick", " this.disabled = true; " & ClientScript.GetPostBackEventReference(cmdAcptarUbicacionDestino, ""))
    End Sub

    ''' <summary>
    ''' All panels are hidden first so that exactly one ends up visible, chosen by the query string.
    ''' </summary>
    Private Sub CargaForm()

        frmSolicitaUbicacion.Visible = False
        frmSolicitaProducto.Visible = False
        frmSolicitaCantidad.Visible = False
        frmSolicitaUbicacionDestino.Visible = False
        frmMuestraMensaje.Visible = False
        frmVistaProducto.Visible = False

        ' A Mensaje parameter takes precedence over every wizard step, because Exit Sub skips the
        ' step selection below.
        If Not IsNothing(Request("Mensaje")) Then
            frmMuestraMensaje.Visible = True

            lblMensaje.Text = Server.HtmlEncode(Page.Request.QueryString("Mensaje").Trim)

            ' Error=NO marks a successful transfer. Accept then returns to the product step with
            ' the stored origin location, so another product can be moved from the same place. Any
            ' other case keeps the history.back set in GoBack.
            If Not IsNothing(Request("Error")) Then
                If Page.Request.QueryString("Error").Trim = "NO" Then
                    Dim oVar As New VariablesRF_Class
                    cmdAceptarMensaje.Attributes.Add("onclick", "javascript:location.href='ra_TraspasosPieza.aspx?IDUbicacion=" & oVar.ObtieneValor(User.Identity.Name, "IDUbicacionOrigen") & "'; return false;")
                    oVar = Nothing
                End If
            End If
            Exit Sub
        End If

        ' The number of query parameters selects the step: 0 origin, 1 product, 2 quantity, 3
        ' destination. For example ?IDUbicacion=12&IDProducto=A counts 2 and shows the quantity
        ' panel. Any extra parameter would shift the step.
        Select Case Page.Request.QueryString.Count

            Case 0
                frmSolicitaUbicacion.Visible = True
            Case 1
                ' This runs on postbacks too, before the click handlers, so the boxes of already
                ' confirmed steps are refilled from the query string rather than from posted
                ' values.
                txtIDUbicacion.Text = Page.Request.QueryString("IDUbicacion").Trim
                frmSolicitaProducto.Visible = True
            Case 2
                txtIDUbicacion.Text = Page.Request.QueryString("IDUbicacion").Trim

                txtProducto.Text = Page.Request.QueryString("IDProducto").Trim
                frmSolicitaCantidad.Visible = True
            Case 3

                txtIDUbicacion.Text = Page.Request.QueryString("IDUbicacion").Trim

                txtProducto.Text = Page.Request.QueryString("IDProducto").Trim
                txtCantidad.Text = Page.Request.QueryString("Cantidad").Trim


                ' Runs only when all three earlier values are present, because it reads them again
                ' from the query string.
                Call MuestraUbicacionDestinoDefault()

                frmSolicitaUbicacionDestino.Visible = True

        End Select
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a SQL string literal, and turns Nothing into
    ''' an empty string. For example, O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function TextoSql(ByVal valor As String) As String
        Return If(valor, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Checks the scanned origin location: it must be numeric, active (state 1) in the user's
    ''' warehouse, and hold a positive total quantity. Only then does the wizard advance to the
    ''' product step.
    ''' </summary>
    Private Sub UbicacionOrigen()
        Dim nIDUbicacion As Long
        If Not Long.TryParse(txtIDUbicacion.Text, nIDUbicacion) Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=Debe de ser numerico la Ubicacion.")
            Exit Sub
        End If

        Dim cSQL As String
        Dim oData As New DBNew_Class
        Dim cIDBodega As String
        Dim cIDEstadoUbicacion As String


        ' The user's warehouse is the first value returned for the user. Every later query is
        ' scoped to it.
        cSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name.Replace("'", "''") & "'"
        cIDBodega = oData.ObtienePrimerDato(cSQL)


        ' The filter already requires state 1, so an empty result covers both a missing location
        ' and an inactive one.
        cSQL = "  SELECT IDEstadoUbicacion FROM Ubicacion(NOLOCK)WHERE IDBodega=" & cIDBodega & " AND IDEstadoUbicacion=1 "
        cSQL += " AND IDUbicacion = " & nIDUbicacion.ToString(Globalization.CultureInfo.InvariantCulture)
        cIDEstadoUbicacion = oData.ObtienePrimerDato(cSQL)

        Dim SaldoInventario As String
        ' ISNULL turns "no records" into 0, so the CDbl below gets a number and the location is
        ' reported as empty.
        cSQL = "SELECT ISNULL(SUM(Cantidad),0)Cantidad FROM Conjunto WHERE IDBodega=" & cIDBodega & " AND IDCompania=" & Session("Cia")
        cSQL += " AND IDUbicacion=" & nIDUbicacion.ToString(Globalization.CultureInfo.InvariantCulture)
        SaldoInventario = oData.ObtienePrimerDato(cSQL)

        oData.Dispose()

        If Not IsNumeric(cIDEstadoUbicacion) Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La ubicacion no existe para la Bodega " & cIDBodega)
            Exit Sub
        ElseIf cIDEstadoUbicacion <> "1" Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La ubicacion se encuentra bloqueada.")
            Exit Sub
        ElseIf CDbl(SaldoInventario) <= 0 Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La ubicacion no tiene inventario.")
            Exit Sub
        Else

            ' The origin is saved so the success message can send the user back to the product
            ' step for the same location.
            Dim oVar As New VariablesRF_Class
            oVar.Escribe(User.Identity.Name, "IDUbicacionOrigen", txtIDUbicacion.Text)

            Response.Redirect("ra_TraspasosPieza.aspx?IDUbicacion=" & txtIDUbicacion.Text)

        End If
    End Sub

    ''' <summary>
    ''' Resolves the scanned text to a product code, matching the internal code or any of three
    ''' barcode columns. It then checks that the origin holds stock of that product. The redirect
    ''' carries the resolved IDProducto, not the scanned text.
    ''' </summary>
    Private Sub Producto()
        Dim cSQL As String
        Dim cIDBodega As String
        Dim cIDProducto As String
        Dim SaldoInventario As String

        If Len(txtProducto.Text) = 0 Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=No se ha especificado el Producto")
            Exit Sub
        End If

        Dim oData As New DBNew_Class

        cSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name.Replace("'", "''") & "'"
        cIDBodega = oData.ObtienePrimerDato(cSQL)

        cSQL = "  SELECT IDProducto FROM Producto(NOLOCK)"
        cSQL += " WHERE IDProducto='" & txtProducto.Text.Replace("'", "''") & "'"
        cSQL += "    OR UPC128='" & txtProducto.Text.Replace("'", "''") & "'"
        cSQL += "    OR EAN13='" & txtProducto.Text.Replace("'", "''") & "'"
        cSQL += "    OR DUN14='" & txtProducto.Text.Replace("'", "''") & "'"
        cIDProducto = oData.ObtienePrimerDato(cSQL)

        cSQL = "  SELECT ISNULL(SUM(Cantidad),0)Cantidad FROM Conjunto WHERE IDBodega=" & cIDBodega & " AND IDCompania=" & Session("Cia")
        cSQL += " AND IDUbicacion=" & Val(txtIDUbicacion.Text) & " AND IDProducto='" & TextoSql(cIDProducto) & "'"
        SaldoInventario = oData.ObtienePrimerDato(cSQL)

        oData.Dispose()
        oData = Nothing

        ' The lookup is checked before the stock: an unknown product gives an empty code and a
        ' balance of 0, and should get the "does not exist" message.
        If Len(cIDProducto) = 0 Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=El producto no existe en la bodega " & cIDBodega)
            Exit Sub
        ElseIf CDbl(SaldoInventario) <= 0 Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La ubicacion no tiene inventario para el producto " & cIDProducto)
            Exit Sub
        Else

            ' For one specific sub-project, when the IDUbicacion query value equals 40, the
            ' quantity is fixed at 1. The resulting three parameters skip the quantity step and go
            ' straight to destination.
            If Common_Class.ObtieneSubProyecto(Session("cia")) = "SolmeFen" Then
                If Page.Request.QueryString("IDUbicacion") = 40 Then
                    Response.Redirect("ra_TraspasosPieza.aspx?IDUbicacion=" & txtIDUbicacion.Text & "&IDProducto=" & cIDProducto & "&Cantidad=1")
                Else
                    Response.Redirect("ra_TraspasosPieza.aspx?IDUbicacion=" & txtIDUbicacion.Text & "&IDProducto=" & cIDProducto)
                End If
            Else
                Response.Redirect("ra_TraspasosPieza.aspx?IDUbicacion=" & txtIDUbicacion.Text & "&IDProducto=" & cIDProducto)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the quantity and, when the company configuration's EdicionTraspaso is "OB",
    ''' requires an observation. The quantity is then compared with the product's total at the
    ''' origin. For example, with a stock of 7, a request of 10 is refused and a request of 5 goes
    ''' on.
    ''' </summary>
    Private Sub Cantidad()

        Dim oCfg As New ConfiguracionCompania_Class


        If Not IsNumeric(txtCantidad.Text) Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=No se ha especificado la cantidad")
            Exit Sub
        ElseIf CDbl(txtCantidad.Text) <= 0 Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La cantidad debe de ser mayor a cero")
            Exit Sub
        Else

            oCfg.IDCompania = CType(Session("Cia"), Long)
            oCfg.SeleccionaProceso()
            ' If the company configuration cannot be loaded, the observation rule is not enforced.
            If oCfg.Err = False Then

                If oCfg.EdicionTraspaso = "OB" And txtObservacion.Text = Nothing Then
                    Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La observación no puede quedar vacía")
                    Exit Sub
                End If
            End If

            Dim cSQL As String
            Dim oData As New DBNew_Class
            Dim cIDBodega As String
            Dim SaldoInventario As String

            cSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name.Replace("'", "''") & "'"
            cIDBodega = oData.ObtienePrimerDato(cSQL)

            cSQL = "  SELECT ISNULL(SUM(Cantidad),0)Cantidad FROM Conjunto WHERE IDBodega=" & cIDBodega & " AND IDCompania=" & Session("Cia")
            cSQL += " AND IDUbicacion=" & Val(txtIDUbicacion.Text) & " AND IDProducto='" & txtProducto.Text.Replace("'", "''") & "'"
            SaldoInventario = oData.ObtienePrimerDato(cSQL)

            oData.Dispose()
            oData = Nothing

            If CDbl(SaldoInventario) < CDbl(txtCantidad.Text) Then
                Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La cantidad es mayor a la que contiene la ubicacion")
                Exit Sub
            Else
                Dim oVar As New VariablesRF_Class
                ' Apostrophes are removed before the observation is stored. Traspaso later reads
                ' it back and writes it onto each moved record.
                oVar.Escribe(User.Identity.Name, "Observacion", txtObservacion.Text.Replace("'", ""))

                Response.Redirect("ra_TraspasosPieza.aspx?IDUbicacion=" & txtIDUbicacion.Text & "&IDProducto=" & txtProducto.Text & "&Cantidad=" & txtCantidad.Text)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same existence and state checks as the origin, without a stock check, and on
    ''' success performs the whole transfer in the same request.
    ''' </summary>
    Private Sub UbicacionDestino()

        Dim nIDUbicacionDestino As Long
        If Not Long.TryParse(txtIDUbicacionDestino.Text, nIDUbicacionDestino) Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=Debe de ser numerico la Ubicacion.")
            Exit Sub
        End If

        Dim cSQL As String
        Dim oData As New DBNew_Class
        Dim cIDBodega As String
        Dim cIDEstadoUbicacion As String


        cSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name.Replace("'", "''") & "'"
        cIDBodega = oData.ObtienePrimerDato(cSQL)


        cSQL = "  SELECT IDEstadoUbicacion FROM Ubicacion(NOLOCK)WHERE IDBodega=" & cIDBodega & " AND IDEstadoUbicacion=1 "
        cSQL += "    AND IDUbicacion = " & nIDUbicacionDestino.ToString(Globalization.CultureInfo.InvariantCulture)
        cIDEstadoUbicacion = oData.ObtienePrimerDato(cSQL)

        oData.Dispose()

        If Not IsNumeric(cIDEstadoUbicacion) Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La ubicacion no existe para la Bodega " & cIDBodega)
            Exit Sub
        ElseIf cIDEstadoUbicacion <> "1" Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=La ubicacion se encuentra bloqueada.")
            Exit Sub
        Else
            Call Traspaso(cIDBodega)
        End If

    End Sub

    ''' <summary>
    ''' Moves the requested quantity by walking the product's records at the origin, smallest first.
    ''' A record fully needed is moved whole. A record larger than what remains is split first, and
    ''' the new piece is moved. Any failure stops the loop and redirects with MensajeError.
    ''' </summary>
    Private Sub Traspaso(ByRef IDBodega As String)

        Dim oVar As New VariablesRF_Class
        Dim oData As New DBNew_Class

        Dim oDs As New DataSet
        Dim oDt As New DataTable


        Dim cIDConjunto As String
        Dim CantidadConjunto As Double
        Dim cSQL As String
        ' txtCantidad was refilled from the query string by CargaForm during this request's load.
        Dim CantidadSolicitada As Double = CDbl(txtCantidad.Text)
        Dim bProcesoConError As Boolean = False
        Dim Observacion As String


        ''003 la cantidad de piezas por observación por ejemplo 5 piezas se observación abanico
        Observacion = oVar.ObtieneValor(User.Identity.Name, "Observacion")


        ' The ascending order uses up small records whole before any split is needed.
        cSQL = " SELECT IDConjunto,Cantidad FROM Conjunto(NOLOCK) "
        cSQL += " WHERE IDBodega=" & IDBodega & " AND IDCompania=" & Session("Cia") & " AND IDProducto='" & txtProducto.Text.Replace("'", "''") & "' AND IDUbicacion=" & Val(txtIDUbicacion.Text)
        cSQL += " ORDER BY Cantidad"
        oDs = oData.ObtienConsulta(cSQL)
        oDt = oDs.Tables(0)

        If oDt.Rows.Count < 1 Then
            bProcesoConError = True
            MensajeError = "No se encontro inventario del producto en la ubicacion."
        End If


        If Not bProcesoConError Then

            For Each oRow As DataRow In oDt.Rows
                cIDConjunto = oRow.Item("IDConjunto").ToString
                CantidadConjunto = CDbl(oRow.Item("Cantidad").ToString)

                ' Example: a request of 5 with records of 2 and 4. The 2 moves whole and 3 remain.
                ' The 4 is larger, so 3 are split off and moved, and the loop ends.
                If CantidadConjunto > CantidadSolicitada Then

                    bProcesoConError = DividirConjunto(cIDConjunto, CantidadSolicitada)

                    If bProcesoConError Then Exit For

                    ' Takes the newest record whose ConjuntoOrigen is the one just split, as the
                    ' piece to move.
                    cSQL = "SELECT IDConjunto FROM Conjunto(NOLOCK)WHERE ConjuntoOrigen ='" & TextoSql(cIDConjunto) & "'"
                    cSQL += " ORDER BY IDConjunto DESC"
                    cIDConjunto = oData.ObtienePrimerDato(cSQL)

                End If

                ' The full quantity of the original record is subtracted even after a split. In
                ' the example, 3 - 4 = -1, which ends the loop below.
                CantidadSolicitada -= CantidadConjunto

                'MetodoActualizaObservacionTraspaso ''003
                If Observacion <> Nothing Then
                    ' The observation is written before the move, so the moved record carries it.
                    cSQL = "UPDATE Conjunto SET Observacion='" & TextoSql(Observacion) & "' WHERE IDConjunto ='" & TextoSql(cIDConjunto) & "'"
                    oData.EjecutaQuery(cSQL)
                End If
                ''003 fin

                bProcesoConError = TraspasoConjunto(IDBodega, cIDConjunto)

                If bProcesoConError Then
                    Exit For
                End If

                If CantidadSolicitada <= 0 Then
                    Exit For
                End If

            Next

        End If

        oDs.Dispose()
        oDt.Dispose()
        oData.Dispose()

        oDs = Nothing
        oDt = Nothing
        oData = Nothing

        If bProcesoConError Then
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=" & MensajeError)
        Else
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=Traspaso efectuado con exito&Error=NO")
        End If

    End Sub

    ''' <summary>
    ''' Moves one record to the destination typed in the destination box. It returns True on
    ''' failure, not success, and then copies the helper's error text into MensajeError.
    ''' </summary>
    Private Function TraspasoConjunto(ByRef IDBodega As String, ByRef IDConjunto As String) As Boolean
        Dim oTras As New Traspaso_Class

        TraspasoConjunto = False

        ' CType to Long throws on non-numeric text. UbicacionDestino has already parsed the
        ' destination as Long before this runs.
        oTras.TraspasoInterno(IDConjunto, User.Identity.Name, CType(IDBodega, Long), CType(txtIDUbicacionDestino.Text, Long), CType(Session("Rol"), Integer))
        If oTras.Err Then
            TraspasoConjunto = True
            MensajeError = oTras.ErrorStr.ToString
        End If

        oTras = Nothing

    End Function

    ''' <summary>
    ''' Splits _Cantidad off a record and returns True on failure. The record, its entry document
    ''' and that document's entry configuration are looked up only to decide the
    ''' NuevoLoteArmadoIncompleto flag. If any lookup fails, the flag stays False and the split is
    ''' still attempted.
    ''' </summary>
    Private Function DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean

        '     @IDConjunto,
        '    @IDUsuario,
        '   @Cantidad,
        '  @IDRol,
        ' @MovInventario,
        '@IDMotivoMovInventario,
        '@TomaEnCuenta

        Dim oDiv As New DivisionConjunto_Class

        Dim cIDUsuario As String
        Dim nIDRol As Integer
        Dim cMovimientoInventario As String
        Dim nIDMotivoMovInventario As Integer
        Dim datOtionsNewLoteArmadoIncompleto As Boolean

        Dim oDocIng As New DocumentoIngreso_Class
        Dim oCnj As New Conjunto_Class
        Dim oCfg As New ConfiguracionIngreso_Class

        cIDUsuario = User.Identity.Name
        nIDRol = CType(Session("Rol"), Integer)

        ' Fixed description and motive 1 identify this movement as a split made from the piece
        ' transfer.
        cMovimientoInventario = "Division de pallet, opcion traspaso pieza."
        nIDMotivoMovInventario = 1

        oCnj.IDConjunto = _IDConjunto
        oCnj.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If Not oCnj.Err Then
            oDocIng.IDDocumentoIngreso = oCnj.IDDocumentoIngreso
            oDocIng.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

            If Not oDocIng.Err Then

                oCfg.IDBodega = oDocIng.IDBodega
                oCfg.IDCompania = oDocIng.IDCompania
                oCfg.IDTipoIngreso = oDocIng.IDTipoIngreso

                oCfg.SeleccionaProceso()

                If Not oCfg.Err Then
                    ' Only the exact text "SI" turns the flag on.
                    If oCfg.NuevoLoteArmadoIncompleto = "SI" Then
                        datOtionsNewLoteArmadoIncompleto = True
                    End If
                End If
            End If

        End If

        DividirConjunto = False

        oDiv.ControlDivisionConjunto(_IDConjunto,
                                     cIDUsuario,
                                     _Cantidad,
                                     nIDRol,
                                     cMovimientoInventario,
                                     nIDMotivoMovInventario,
                                     datOtionsNewLoteArmadoIncompleto)

        If oDiv.Err Then
            DividirConjunto = True
            MensajeError = oDiv.ErrorStr
        End If

        oDocIng = Nothing
        oCnj = Nothing
        oCfg = Nothing

        oDiv = Nothing

    End Function

    ''' <summary>
    ''' GoBack and CargaForm run on every request, including postbacks, and they run before the
    ''' click handlers below.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call GoBack()
        Call CargaForm()
    End Sub

    Protected Sub cmdAceptarUbicacion_Click(sender As Object, e As System.EventArgs) Handles cmdAceptarUbicacion.Click
        UbicacionOrigen()
    End Sub

    Protected Sub cmdAceptarProducto_Click(sender As Object, e As System.EventArgs) Handles cmdAceptarProducto.Click
        Call Producto()
    End Sub

    Protected Sub cmdAceptarCantidad_Click(sender As Object, e As System.EventArgs) Handles cmdAceptarCantidad.Click
        Call Cantidad()
    End Sub

    Protected Sub cmdAcptarUbicacionDestino_Click(sender As Object, e As System.EventArgs) Handles cmdAcptarUbicacionDestino.Click
        Call UbicacionDestino()
    End Sub

    ''' <summary>
    ''' Suggests a destination for the product. The user must map to exactly one warehouse. The
    ''' first row of the PorMenorInventario query gives the location, whose side, aisle, position
    ''' and sector are then shown. With no row, those labels are hidden and the user types a
    ''' destination freely.
    ''' </summary>
    Public Sub MuestraUbicacionDestinoDefault()
        Dim oPasSurtido As New PasilloSurtido_Class
        Dim oTmpBod As New UsuarioBodegaCompania_Class
        Dim cIDUbicacionOrigen As String
        Dim cIDProducto As String
        Dim cCantidad As String
        Dim myDsPasSurtido As DataSet
        Dim myDs As DataSet
        Dim cIDUbicacion As String

        cIDUbicacionOrigen = Page.Request.QueryString("IDUbicacion").Trim


        cIDProducto = Page.Request.QueryString("IDProducto").Trim
        cCantidad = Page.Request.QueryString("Cantidad").Trim

        oTmpBod.IDUsuario = User.Identity.Name

        myDs = oTmpBod.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not oTmpBod.Err Then
            ' Any count other than one, zero included, redirects with the configuration message.
            If myDs.Tables(0).Rows.Count = 1 Then
                oPasSurtido.IDBodega = CLng(myDs.Tables(0).Rows.Item(0).Item("IDBodega"))
            Else
                Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=Error en la configuración del usuario, el usuario contiene más de una bodega.")
                Exit Sub
            End If
        Else
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=" & oTmpBod.ErrorStr)
            Exit Sub
        End If

        oPasSurtido.IDCompania = CInt(Session("Cia"))
        oPasSurtido.IDProducto = cIDProducto


        myDs = oPasSurtido.Selecciona(PasilloSurtido_Class.TipoConsulta.PorMenorInventario)

        If Not oPasSurtido.Err Then

            If myDs.Tables(0).Rows.Count >= 1 Then

                oPasSurtido.IDUbicacion = CLng(myDs.Tables(0).Rows.Item(0).Item("IDUbicacion").ToString)
                cIDUbicacion = myDs.Tables(0).Rows.Item(0).Item("IDUbicacion").ToString
                myDsPasSurtido = oPasSurtido.SeleccionaLlave

                If Not oPasSurtido.Err Then

                    If myDsPasSurtido.Tables(0).Rows.Count > 0 Then

                        Call MuestraPasilloSurtido(True)

                        LblLadoUbicacionDestino.Text = myDsPasSurtido.Tables(0).Rows.Item(0).Item("IDLado")
                        LblpasilloUbicacionDestino.Text = myDsPasSurtido.Tables(0).Rows.Item(0).Item("IDPasillo")
                        LblPosXUbicacionDestino.Text = myDsPasSurtido.Tables(0).Rows.Item(0).Item("PosX")
                        LblPosYUbicacionDestino.Text = myDsPasSurtido.Tables(0).Rows.Item(0).Item("PosY")
                        LblSectorUbicacionDestino.Text = myDsPasSurtido.Tables(0).Rows.Item(0).Item("IDSector")
                        ' IsNull is checked so a database null shows as an empty label.
                        lblNombreUbicacionDestino.Text = IIf(myDsPasSurtido.Tables(0).Rows.Item(0).IsNull("NombreUbicacion") = True, Nothing, myDsPasSurtido.Tables(0).Rows.Item(0).Item("NombreUbicacion"))
                    Else
                        Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=No se ha encontrado informacion para la ubicacion " & cIDUbicacion)
                    End If
                Else
                    Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=" & oPasSurtido.ErrorStr)
                End If
            Else
                Call MuestraPasilloSurtido(False)
            End If
        Else
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=" & oPasSurtido.ErrorStr)
        End If

        oPasSurtido = Nothing
        oTmpBod = Nothing

    End Sub

    ''' <summary>
    ''' Captions and values are toggled together, so a suggestion is either shown complete or not at
    ''' all.
    ''' </summary>
    Private Sub MuestraPasilloSurtido(ByRef _Visible As Boolean)

        lblSector.Visible = _Visible
        lblPasillo.Visible = _Visible
        lblLado.Visible = _Visible
        lblPosX.Visible = _Visible
        lblPosY.Visible = _Visible

        LblLadoUbicacionDestino.Visible = _Visible
        LblpasilloUbicacionDestino.Visible = _Visible
        LblPosXUbicacionDestino.Visible = _Visible
        LblPosYUbicacionDestino.Visible = _Visible
        LblSectorUbicacionDestino.Visible = _Visible

    End Sub

    ''' <summary>
    ''' Lists the products at the origin with their summed quantity, skipping records that have a
    ''' task of type 8 or 9. It swaps the product panel for the list, or redirects with a message
    ''' when nothing is found.
    ''' </summary>
    Private Sub cmdVistaProducto_Click(sender As Object, e As System.EventArgs) Handles cmdVistaProducto.Click

        Dim oConj As New Conjunto_Class
        Dim myDt As DataSet
        Dim cSQL As String
        Dim oData As New DBNew_Class
        Dim cIDBodega As String


        cSQL = "SELECT IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name.Replace("'", "''") & "'"
        cIDBodega = oData.ObtienePrimerDato(cSQL)

        ' The display text joins code, name and total, for example "A1  |  Name  Cantidad  12".
        cSQL = " SELECT p.IDProducto, p.IDProducto + '  |  ' + P.Nombre + '  Cantidad  ' +  convert( varchar(100), sum (c.Cantidad)) Producto"
        cSQL += " FROM Producto P"
        cSQL += " INNER JOIN Conjunto C ON P.IDProducto =C.IDProducto "

        ' The location comes from the query string, so this works from the product step, where
        ' IDUbicacion is the only parameter.
        cSQL += "       WHERE C.IDBodega = " & cIDBodega & " And C.IDUbicacion = " & Val(Page.Request.QueryString("IDUbicacion").Trim) & " And C.IDConjunto"
        cSQL += "       NOT  IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea IN (8,9))"

        cSQL += " GROUP BY p.IDProducto, P.Nombre "
        cSQL += " Order by P.IDProducto "


        myDt = oData.ObtienConsulta(cSQL)
        oData.Dispose()

        dlProductos.DataSource = myDt
        If myDt.Tables(0).Rows.Count > 0 Then
            dlProductos.DataBind()
            frmSolicitaProducto.Visible = False
            frmVistaProducto.Visible = True
        Else
            Response.Redirect("ra_TraspasosPieza.aspx?Mensaje=No se encuentran productos en la ubicacion seleccionada.")
            Exit Sub
        End If


        oData = Nothing
        oConj = Nothing
        myDt = Nothing
    End Sub


    ''' <summary>
    ''' The clicked item's CommandArgument holds the product code. Routing matches Producto,
    ''' including the fixed quantity of 1 for the same sub-project and location 40. The code and
    ''' barcode lookup is skipped, because the list was built from existing records.
    ''' </summary>
    Private Sub dlProductos_ItemCommand(source As Object, e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlProductos.ItemCommand
        If Common_Class.ObtieneSubProyecto(Session("cia")) = "SolmeFen" Then
            If Page.Request.QueryString("IDUbicacion") = 40 Then
                Response.Redirect("ra_TraspasosPieza.aspx?IDUbicacion=" & txtIDUbicacion.Text & "&IDProducto=" & e.CommandArgument & "&Cantidad=1")
            Else
                Response.Redirect("ra_TraspasosPieza.aspx?IDUbicacion=" & txtIDUbicacion.Text & "&IDProducto=" & e.CommandArgument)
            End If
        Else
            Response.Redirect("ra_TraspasosPieza.aspx?IDUbicacion=" & txtIDUbicacion.Text & "&IDProducto=" & e.CommandArgument)
        End If
    End Sub

End Class
