' Drives a multi-screen packing workflow on one ASP.NET page. The user scans one or more master
' labels (EtiquetaMaestra), picks an outbound document, scans a packing label, then enters
' quantity*product scans that move RegistroSurtido rows from state 2 to state 3 under the packing
' label, and finally closes the label. _ActivaPantalla decides which panel is visible. The current
' screen name and every value carried between postbacks (labels, document, quantities,
' confirmation flags) are persisted per user through VariablesRF_Class, keyed by
' User.Identity.Name. Data access mixes raw SQL strings run through DBNew_Class, with single
' quotes doubled by _EscapaSQL, and entity classes whose Err/ErrorStr properties report failures.
' Closing a label updates record states, prints a packing list, may mark the shipment detail ready
' for closing, and loops back to the document or master-label screen.
Partial Public Class ra_EmpaqueSurtido2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Members are cast to Integer and stored as shipment-detail state IDs (ValidaListoCierre
    ''' writes SurtidoCargandoListoCierre, i.e. 6), so each member must keep its exact value.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
        EnTransito = 8
        EntregaConfirmada = 9
        CanceladoPorDevolucion = 10
    End Enum

    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum

    ''' <summary>
    ''' Load states for a shipment detail; only Cargado (3) is written, by ValidaListoCierre when
    ''' the truck-loading flag is on and nothing remains unloaded.
    ''' </summary>
    Private Enum EstadoCarga
        PorCargar = 1
        EnProceso = 2
        Cargado = 3
    End Enum

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a '...'-delimited SQL literal, e.g. a'b
    ''' becomes a''b. Nothing is returned as Nothing, so a caller that chains .Replace on the result
    ''' throws; VisibleBotonVista catches exactly that case.
    ''' </summary>
    Private Function _EscapaSQL(ByVal _valor As String) As String
        If _valor Is Nothing Then
            Return Nothing
        End If
        Return _valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Splits _Cantidad off the conjunto _IDConjunto and copies its task row to the new child. The
    ''' return value is inverted relative to its use: False means the split succeeded
    ''' (EmpaqueProducto continues only on False). True means ControlDivisionConjuntoEmpaque
    ''' reported Err, and in that case the error text is already shown in frmMuestraMensaje.
    ''' </summary>
    Private Function DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean
        Dim objDivision As LORSANIX.DivisionConjunto_Class = New LORSANIX.DivisionConjunto_Class

        Dim _usuario As String = User.Identity.Name
        Dim _IDRol As Integer = CInt(Session("Rol"))

        Dim _Obs As String = "Division de pallet, opcion traspaso pieza."
        Dim _IDTipoTransaccion As Integer = 1
        Dim loDocIng As New DocumentoIngreso_Class
        Dim _generaNuevoLoteArmadoIncompleto As Boolean
        Dim loConjunto As New Conjunto_Class
        Dim loConjuntoTarea As New ConjuntoTarea_Class
        Dim loConjuntoTareaNuevo As New ConjuntoTarea_Class
        Dim loConfIng As New ConfiguracionIngreso_Class
        Dim query, resultado As String
        Dim _DBNew As New DBNew_Class()

        ' Walks conjunto, then ingress document, then ingress configuration to read
        ' NuevoLoteArmadoIncompleto; if any lookup in the chain fails, the flag stays False and
        ' the split still proceeds.
        loConjunto.IDConjunto = _IDConjunto
        loConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not loConjunto.Err Then
            loDocIng.IDDocumentoIngreso = loConjunto.IDDocumentoIngreso
            loDocIng.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If Not loDocIng.Err Then
                loConfIng.IDBodega = loDocIng.IDBodega
                loConfIng.IDCompania = loDocIng.IDCompania
                loConfIng.IDTipoIngreso = loDocIng.IDTipoIngreso
                loConfIng.SeleccionaProceso()

                If Not loConfIng.Err Then
                    If loConfIng.NuevoLoteArmadoIncompleto = "SI" Then
                        _generaNuevoLoteArmadoIncompleto = True
                    End If
                End If
            End If
        End If

        DividirConjunto = False
        ' Transaction type 1 and the fixed observation text are passed along with the user's role
        ' taken from Session("Rol").
        Call objDivision.ControlDivisionConjuntoEmpaque(_IDConjunto, _usuario, _Cantidad, _IDRol, _Obs, _IDTipoTransaccion, _generaNuevoLoteArmadoIncompleto)
        If objDivision.Err Then
            DividirConjunto = True
            lblMensaje.Text = objDivision.ErrorStr
            _ActivaPantalla("frmMuestraMensaje")
        Else

            loConjuntoTarea.IDConjunto = _IDConjunto
            loConjuntoTarea.SeleccionaProceso()
            If Not loConjuntoTarea.Err Then

                ' The original task row is copied into a fresh object, and only its IDConjunto is
                ' switched to the child before Agrega inserts it.
                loConjuntoTareaNuevo.Copia(loConjuntoTarea)

                ' The newest child is taken as the row with the highest IDConjunto whose
                ' ConjuntoOrigen is the split source. EmpaqueProducto repeats this same query to
                ' find the conjunto for its new RegistroSurtido, so both depend on the split
                ' creating the highest-numbered child.
                query = "SELECT IDConjunto FROM Conjunto(NOLOCK)WHERE ConjuntoOrigen ='" & _EscapaSQL(_IDConjunto) & "' ORDER BY IDConjunto DESC"
                resultado = _DBNew.ObtienePrimerDato(query)

                loConjuntoTareaNuevo.IDConjunto = resultado
                loConjuntoTareaNuevo.Agrega()
            End If
        End If

        loDocIng = Nothing
        loConjunto = Nothing
        loConfIng = Nothing
        objDivision = Nothing
    End Function

    ''' <summary>
    ''' Prints the packing list for the current packing label. The warehouse is the first one found
    ''' for the user in UsuarioBodegaCompania, the company comes from Session("Cia"), and the label
    ''' from the EtiquetaEmpaque variable. cmdCerrarEtiqueta calls this after the label's records
    ''' change state.
    ''' </summary>
    Private Sub ListaDeEmpaque()
        Dim loGeneraEtiqueta As New GeneraEtiqueta_Class
        Dim _DBNew As New DBNew_Class()
        Dim _IDBodega, _IDCompania As Long
        Dim _IDUsuario As String
        _IDCompania = CType(Session("Cia"), Long)
        _IDUsuario = User.Identity.Name
        Dim _variablesRF As New VariablesRF_Class
        _IDBodega = CLng(_DBNew.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name & "'"))
        loGeneraEtiqueta.ListaDeEmpaque(_IDBodega, _IDCompania, _IDUsuario, _variablesRF.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque"), 1, 1)
        _DBNew.Dispose()
        loGeneraEtiqueta = Nothing
        _variablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Fills the detail view with what is still waiting on the current master label for the chosen
    ''' document. Only state-2 records count, summed per product and shown as the quantity followed
    ''' by the product's output unit; e.g. two records of 3 and 2 pieces of one product show as 5
    ''' plus the unit.
    ''' </summary>
    Private Sub CargaDetEtiMaestra()
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String
        Dim _variablesRF As New VariablesRF_Class
        sSQL = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST((P.IDProducto+'/'+P.Nombre)AS CHAR(100))Descripcion,"
        sSQL &= "       CAST(sum(RS.CantidadSurtida) AS VARCHAR(18))+' '+UP.IDUnidadMedidaSalida Cantidad,P.IDProducto,P.Nombre"
        sSQL &= " FROM RegistroSurtido RS(NOLOCK)"
        sSQL &= "   INNER JOIN Producto P(NOLOCK)ON P.IDProducto=RS.IDProducto AND P.IDCompania=RS.IDCompania"
        sSQL &= "   INNER JOIN UnidadProducto UP(NOLOCK)ON P.IDUnidadProducto=UP.IDUnidadProducto"
        sSQL &= " WHERE RS.EtiquetaMaestra = '" & _EscapaSQL(_variablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")) & "'"
        sSQL &= "   AND RS.IDDocumentoSalida = '" & _EscapaSQL(_variablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
        sSQL &= "   AND RS.IDEstadoRegistroSurtido = 2"
        sSQL &= " Group by  RS.IDDocumentoSalida,P.IDProducto,P.Nombre,UP.IDUnidadMedidaSalida"
        dlDetEtiMaestra.DataSource = _DBNew.ObtienConsulta(sSQL)
        dlDetEtiMaestra.DataBind()
        _DBNew.Dispose()
        _variablesRF = Nothing
        _DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Lists what has already left the current master label. Packed records carry their origin
    ''' master label in the EtiquetaEmpaque column (EmpaqueProducto swaps the two columns), so
    ''' filtering that column on the master-label variable finds them in any post-packing state 3,
    ''' 4, 5 or 7.
    ''' </summary>
    Private Sub CargaDetEmpacado()
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String
        Dim _variablesRF As New VariablesRF_Class
        sSQL = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST((P.IDProducto+'/'+P.Nombre)AS CHAR(100))Descripcion,CAST(sum(RS.CantidadSurtida) AS VARCHAR(18))+' '+UP.IDUnidadMedidaSalida Cantidad, EtiquetaEmpaque,EtiquetaMaestra "
        sSQL &= " FROM RegistroSurtido RS(NOLOCK)"
        sSQL &= "   INNER JOIN Producto P(NOLOCK)ON P.IDProducto=RS.IDProducto AND P.IDCompania=RS.IDCompania"
        sSQL &= "   INNER JOIN UnidadProducto UP(NOLOCK)ON P.IDUnidadProducto=UP.IDUnidadProducto"
        sSQL &= " WHERE RS.etiquetaempaque = '" & _EscapaSQL(_variablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")) & "'"
        sSQL &= "   AND RS.IDDocumentoSalida = '" & _EscapaSQL(_variablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
        sSQL &= "   AND RS.IDEstadoRegistroSurtido in (3,4,5,7)"
        ' CantidadSurtida is part of the grouping, so records of one product with different
        ' quantities stay on separate rows, e.g. 2 and 3 appear as two lines rather than one line
        ' of 5. Equal quantities collapse into one summed row.
        sSQL &= "            group by RS.IDDocumentoSalida,P.IDProducto,P.Nombre,RS.CantidadSurtida,UP.IDUnidadMedidaSalida , EtiquetaEmpaque,EtiquetaMaestra "
        DlDetEmpacado.DataSource = _DBNew.ObtienConsulta(sSQL)
        DlDetEmpacado.DataBind()
        _DBNew.Dispose()
        _variablesRF = Nothing
        _DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Shows, per product, the quantity of the document not yet picked: required minus picked, with
    ''' a missing picked amount counted as 0, e.g. required 10 and picked NULL gives 10. HAVING
    ''' drops products whose balance is zero or negative.
    ''' </summary>
    Private Sub CargaPendienteSurtido()
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String
        Dim _variablesRF As New VariablesRF_Class
        sSQL = "  SELECT P.IDProducto, P.Nombre,CAST(SUM(DS.CantidadRequerida-ISNULL(DS.CantidadSurtida,0))AS Numeric(16,2))Cantidad"
        sSQL &= " FROM DetalleSalida DS(NOLOCK)"
        sSQL &= "   INNER JOIN Producto P(NOLOCK)ON P.IDProducto=DS.IDProducto AND P.IDCompania=DS.IDCompania"
        sSQL &= " WHERE DS.IDDocumentoSalida = '" & _EscapaSQL(_variablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
        sSQL &= " GROUP BY P.IDProducto, P.Nombre"
        sSQL &= " HAVING SUM(DS.CantidadRequerida-ISNULL(DS.CantidadSurtida,0))>0"
        DlPendienteSurtir.DataSource = _DBNew.ObtienConsulta(sSQL)
        DlPendienteSurtir.DataBind()
        _DBNew.Dispose()
        _variablesRF = Nothing
        _DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Returns the product name for the confirmation prompt. The company ID is concatenated without
    ''' quotes, so Session("Cia") must hold a number.
    ''' </summary>
    Private Function ObtieneNombreProducto(ByRef IDProducto As String) As String
        Dim query As String
        Dim _DBNew As New DBNew_Class()
        Dim resultado As String
        query = "SELECT NOMBRE FROM PRODUCTO WHERE IDCOMPANIA=" & Session("Cia") & " AND IDPRODUCTO='" & _EscapaSQL(IDProducto) & "'"
        resultado = _DBNew.ObtienePrimerDato(query)
        Return resultado
    End Function

    ''' <summary>
    ''' Handles one product scan from txtCantidadProducto, in the form quantity*product or just
    ''' product. It checks company permissions, the quantity, and that the product is on the master
    ''' labels for the document, then delegates to EmpaqueProducto. Success reloads the pending
    ''' packing label through EtiquetaPendiente, and any failure text goes to frmMuestraMensaje.
    ''' </summary>
    Private Sub AceptarCantProducto()
        Dim sSQL, strIDProducto, _error As String
        Dim strCantidadProducto As String
        Dim _arrCantidadProducto As Object
        Dim resultado As String
        Dim _DBNew As New DBNew_Class()
        Dim _VariablesRF As New VariablesRF_Class
        Dim _ConfiguracionCompania As New ConfiguracionCompania_Class
        Dim _Producto As New Producto_Class
        frmSolicitaCantidadProducto.Visible = False

        ' Splitting on '*': "ABC" yields one part, so the quantity defaults to 1 and the company
        ' permission checks are skipped; "3*ABC" yields quantity 3 and product ABC. Parts after
        ' the second are ignored.
        _arrCantidadProducto = txtCantidadProducto.Text.Split(New Char() {CChar("*")})
        If UBound(_arrCantidadProducto) = 0 Then
            strCantidadProducto = "1"
            strIDProducto = _arrCantidadProducto(0)
        Else
            _ConfiguracionCompania.IDCompania = Session("Cia")
            _ConfiguracionCompania.SeleccionaProceso()
            If Not _ConfiguracionCompania.Err Then
                strCantidadProducto = _arrCantidadProducto(0)
                strIDProducto = _arrCantidadProducto(1)

                If IsNumeric(strCantidadProducto) = True Then
                    ' With MultipleEmpaque = NO, any quantity above 1 is refused. With
                    ' EmpacaFraccion = NO, a value with a decimal point such as 2.5 is refused.
                    ' When both apply, the later message wins.
                    If _ConfiguracionCompania.MultipleEmpaque = "NO" And CDbl(strCantidadProducto) > 1 Then
                        _error = "La compania no tiene permiso para Multiple Empaque"
                    End If

                    If _ConfiguracionCompania.EmpacaFraccion = "NO" And _ValidaDecimal(strCantidadProducto) Then
                        _error = "La compania no tiene permiso para empacar fracciones"
                    End If
                Else
                    _error = "La cantidad debe ser numerica."
                End If
            Else
                _error = _ConfiguracionCompania.ErrorStr
            End If
        End If

        ' In Visual Basic a string equals Nothing when it is empty, so a scan like "3*" has an
        ' empty product and falls to the format error, unless a permission error was already set.
        If strIDProducto <> Nothing And _error = Nothing Then
            If IsNumeric(strCantidadProducto) Then
                If CDbl(strCantidadProducto) > 0 Then
                    If _Producto.ValidaProducto(CType(Session("Cia"), Long), strIDProducto, resultado, False) Then
                        ' The query looks up the code held in resultado after ValidaProducto. It
                        ' also requires that code to appear among state-2 records of the document
                        ' on any master label in EtiquetaMaestraMultiple; the comma list is
                        ' escaped and then turned into 'A','B' for the IN clause.
                        sSQL = "SELECT IDPRODUCTO FROM PRODUCTO(NOLOCK)WHERE IDCOMPANIA=" & Session("Cia") & " AND IDPRODUCTO='" & _EscapaSQL(resultado) & "'"
                        sSQL &= " AND IDPRODUCTO IN (SELECT IDPRODUCTO FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA IN ('" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple")).Replace(",", "','") & "' )"
                        sSQL &= " AND IDESTADOREGISTROSURTIDO=2 AND IDDOCUMENTOSALIDA='" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "')"
                        strIDProducto = _DBNew.ObtienePrimerDato(sSQL)

                        If Trim(strIDProducto) <> Nothing Then
                            If _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque") <> Nothing Then
                                ' The normalized quantity*product text is saved as TxtIDProducto
                                ' so that cmdAceptarCantidadMenor can replay the same scan after
                                ' the user confirms.
                                txtCantidadProducto.Text = strCantidadProducto.ToString & "*" & strIDProducto
                                _VariablesRF.Escribe(User.Identity.Name, "TxtIDProducto", txtCantidadProducto.Text)
                                _error = EmpaqueProducto(strIDProducto, strCantidadProducto)
                            Else
                                _error = "No se encuentra la etiqueta de empaque"
                            End If
                        Else
                            _error = "El producto no existe en la Etiqueta Maestra"
                        End If
                    Else
                        _error = "El producto no existe"
                    End If
                Else
                    _error = "La cantidad debe ser mayo a 0"
                End If
            Else
                _error = "La cantidad debe ser numerica."
            End If
        Else
            If _error = Nothing Then
                _error = "El formato es incorrecto."
            End If
        End If
        _ConfiguracionCompania = Nothing
        _DBNew.Dispose()
        _DBNew = Nothing
        _VariablesRF = Nothing
        _Producto = Nothing

        ' An empty _error means success; EmpaqueProducto returns concatenated ErrorStr values, so
        ' an empty string from it also counts as success.
        If _error = Nothing Then
            Call EtiquetaPendiente()
        Else
            lblMensaje.Text = _error
            Call _ActivaPantalla("frmMuestraMensaje")
        End If
    End Sub

    ''' <summary>
    ''' Runs both before and after the partial-quantity confirmation. It restores txtCargaCamion and
    ''' txtIDEstadoRegistroSurtido from the variables EmpaqueProducto stored before calling it, and
    ''' refreshes the label totals. It then either replays the scan (confirmation flag present) or
    ''' shows frmConfirmaCantidadMenor.
    ''' </summary>
    Private Sub ValidaCantidad()
        Dim _variablesRF As New VariablesRF_Class
        Dim cantidad, cantidadtotal, cantidadproducto As Double
        Dim idproducto, validaconfcantidad As String
        ' CantidadMenor is reset to NO on every call and set to SI only when the prompt is shown;
        ' Page_Load reads it so the pending-label screen does not replace the prompt.
        _variablesRF.Escribe(User.Identity.Name, "CantidadMenor", "NO")
        txtCargaCamion.Text = _variablesRF.ObtieneValor(User.Identity.Name, "CargaCamion")
        txtIDEstadoRegistroSurtido.Text = _variablesRF.ObtieneValor(User.Identity.Name, "IDEstadoRegistroSurtido")
        validaconfcantidad = _variablesRF.ObtieneValor(User.Identity.Name, "ConfirmaDatos")

        cantidadproducto = _variablesRF.ObtieneValor(User.Identity.Name, "CantidadProducto")
        cantidadtotal = _variablesRF.ObtieneValor(User.Identity.Name, "CantidadTotal")
        cantidad = _variablesRF.ObtieneValor(User.Identity.Name, "Cantidad")
        idproducto = _variablesRF.ObtieneValor(User.Identity.Name, "IDProducto")

        Call VisibleBotonVista()
        Call DatosEtiquetaEmpaque()

        ' ConfirmaDatos is written as 1 by cmdAceptarCantidadMenor; it is cleared here before
        ' AceptarCantProducto replays the saved scan.
        If Not IsNothing(validaconfcantidad) Then
            frmSolicitaCantidadProducto.Visible = True
            frmConfirmaCantidadMenor.Visible = False
            _variablesRF.Escribe(User.Identity.Name, "ConfirmaDatos", "")
            Call AceptarCantProducto()
        Else
            If Not IsNothing(cantidadproducto) Then
                ' Affects wording only: a request below the total on the master labels is called a
                ' partial. E.g. total 10 and request 8 gives the parcialidad text, while a request
                ' of 10 gives the plain text.
                If cantidadtotal > cantidad Then
                    lblConfirmaProductoCantidad.Text = "Está empacando una parcialidad para el producto: " & ObtieneNombreProducto(idproducto) & Chr(13) & Chr(10) & ". ¿Desea proceder?"
                Else
                    lblConfirmaProductoCantidad.Text = "Está empacando el producto: " & ObtieneNombreProducto(idproducto) & Chr(13) & Chr(10) & ". ¿Desea proceder?"
                End If

                txtCantidadProducto.Text = CStr(cantidadproducto)
                frmSolicitaCantidadProducto.Visible = False
                frmConfirmaCantidadMenor.Visible = True
                ' The prompt screen and the CantidadMenor flag are persisted before
                ' Response.Redirect, because the redirect ends processing of this request and the
                ' state has to survive in the stored variables.
                _variablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaCantidadMenor")
                _variablesRF.Escribe(User.Identity.Name, "CantidadMenor", "SI")
                Response.Redirect("ra_EmpaqueSurtido.aspx")
            Else
                frmSolicitaCantidadProducto.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the packing move of _Cantidad from conjunto _IDConjunto as transaction type 66 with
    ''' role 1, tied to the picking record's document, detail and subdetail. Both the transaction
    ''' and the conjunto get the packing label as container and EtiquetaMaestra. It returns True in
    ''' every case; a failed insert only leaves "Error Empaque:" plus the message in the conjunto's
    ''' Nota2.
    ''' </summary>
    Private Function AgregaTransConjunto(ByVal _IDConjunto As String, ByVal _Cantidad As Double,
                                         ByRef _registroSurtido As RegistroSurtido_Class) As Boolean
        Dim _Conjunto As New Conjunto_Class
        Dim _TransConjunto As New TransConjunto_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _DBNew As New DBNew_Class()
        Dim etiquetaempaque As String
        etiquetaempaque = _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
        _Conjunto.IDConjunto = _IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        _TransConjunto.CopiaConjunto(_Conjunto)
        _TransConjunto.FechaHora = Date.Now
        _TransConjunto.IDUsuario = User.Identity.Name
        _TransConjunto.IDTipoTransaccion = 66
        _TransConjunto.IDRol = 1
        _TransConjunto.Cantidad = _Cantidad
        _TransConjunto.IDDocumentoSalida = _registroSurtido.IDDocumentoSalida
        _TransConjunto.IDDetalleSalida = _registroSurtido.IDDetalleSalida
        _TransConjunto.IDSubdetalleSalida = _registroSurtido.IDSubDetalleSalida
        _TransConjunto.IDContenedor = etiquetaempaque
        _TransConjunto.EtiquetaMaestra = etiquetaempaque
        _Conjunto.IDContenedor = etiquetaempaque
        _Conjunto.EtiquetaMaestra = etiquetaempaque
        ' The conjunto is modified before the transaction insert, so its container change is kept
        ' even if Agrega then fails.
        _Conjunto.Modifica()
        _TransConjunto.Agrega()
        If _TransConjunto.Err Then
            _Conjunto.Nota2 = "Error Empaque: " & _TransConjunto.ErrorStr
            _Conjunto.Modifica()
        End If
        _Conjunto = Nothing
        _TransConjunto = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Moves the requested quantity of one product from the master labels to the packing label. It
    ''' first totals the product's state-2 stock on those labels for the document. It then walks the
    ''' matching records from the largest CantidadSurtida down, taking whole records while they fit
    ''' and splitting the conjunto of the first record larger than what is left. Returns the
    ''' accumulated error text, empty on success.
    ''' </summary>
    Private Function EmpaqueProducto(ByRef IDProducto As String, ByRef Cantidad As Double) As String
        Dim sSQL, sSQLInsert, resultado As String
        Dim _DBNew As New DBNew_Class()
        Dim _VariablesRF As New VariablesRF_Class
        Dim _RegistroSurtido, _NuevoRegistroSurtido As RegistroSurtido_Class
        Dim _DetalleEmbarque As DetalleEmbarque_Class
        Dim _error As String
        Dim _ds As System.Data.DataSet
        Dim CantidadTotal As Double
        Dim CantidadSurtido As Double
        Dim CantidadRestante As Double
        Dim contador As Integer
        CantidadRestante = 0
        CantidadSurtido = 0
        contador = 0
        sSQL = "  SELECT ISNULL(SUM(CantidadSurtida),0)Cantidad FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA IN ('" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple")).Replace(",", "','") & "' )"
        sSQL &= " AND IDESTADOREGISTROSURTIDO=2 AND IDPRODUCTO='" & _EscapaSQL(IDProducto) & "' AND IDDOCUMENTOSALIDA='" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"

        ' ISNULL makes the sum 0 when nothing matches, which maps to "Este producto no requiere
        ' ser empacado". A request above the sum is refused before any record is touched.
        CantidadTotal = _DBNew.ObtienePrimerDato(sSQL)

        If CantidadTotal > 0 Then
            If CantidadTotal >= Cantidad Then
                sSQL = "  SELECT RS.*,CS.CONFIRMAPRODUCTOEMPAQUE FROM REGISTROSURTIDO RS(NOLOCK)"
                sSQL &= "     INNER JOIN DOCUMENTOSALIDA DS(NOLOCK)ON DS.IDDOCUMENTOSALIDA=RS.IDDOCUMENTOSALIDA AND DS.IDCOMPANIA=RS.IDCOMPANIA"
                sSQL &= "     INNER JOIN CONFIGURACIONSURTIDO CS(NOLOCK)ON CS.IDBODEGA=DS.IDBODEGA AND CS.IDCOMPANIA=DS.IDCOMPANIA AND CS.IDTIPOSALIDA=DS.IDTIPOSALIDA"
                sSQL &= " WHERE RS.ETIQUETAMAESTRA IN ('" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple")).Replace(",", "','") & "' )"
                sSQL &= "     AND RS.IDESTADOREGISTROSURTIDO=2 AND RS.IDPRODUCTO='" & _EscapaSQL(IDProducto) & "' AND RS.IDDOCUMENTOSALIDA='" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
                ' Descending order means whole records are consumed first. With total 10 in
                ' records of 6 and 4 and a request of 8, the 6 is taken whole, leaving 2; then 2
                ' is split off the 4 and the loop stops.
                sSQL &= " ORDER BY RS.CantidadSurtida DESC"
                _ds = _DBNew.ObtienConsulta(sSQL)
                If _ds.Tables(0).Rows.Count > 0 Then
                    ' CantidadRestante keeps the original request for the whole loop; only
                    ' Cantidad is reduced as records are consumed.
                    CantidadRestante = Cantidad
                    For contador = 0 To _ds.Tables(0).Rows.Count - 1
                        CantidadSurtido = _ds.Tables(0).Rows(contador).Item("CantidadSurtida").ToString()
                        ' And binds tighter than Or, so this reads: (total exceeds the request, or
                        ' the configuration has CONFIRMAPRODUCTOEMPAQUE = SI and no such variable
                        ' is stored) and no ConfirmaDatos flag. When it holds, the state needed to
                        ' resume is written to the per-user variables and ValidaCantidad normally
                        ' shows the confirmation and redirects. In the example above, 10 > 8
                        ' triggers the prompt on the first pass.
                        If (CantidadTotal > CantidadRestante Or _
                            _ds.Tables(0).Rows(contador).Item("CONFIRMAPRODUCTOEMPAQUE").ToString() = "SI" And _
                            IsNothing(_VariablesRF.ObtieneValor(User.Identity.Name, "CONFIRMAPRODUCTOEMPAQUE"))) And _
                            IsNothing(_VariablesRF.ObtieneValor(User.Identity.Name, "ConfirmaDatos")) Then
                            _NuevoRegistroSurtido = Nothing
                            _RegistroSurtido = Nothing
                            _DBNew.Dispose()
                            _DBNew = Nothing
                            _VariablesRF.Escribe(User.Identity.Name, "CargaCamion", txtCargaCamion.Text)
                            _VariablesRF.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", txtIDEstadoRegistroSurtido.Text)
                            _VariablesRF.Escribe(User.Identity.Name, "CantidadProducto", Cantidad)
                            _VariablesRF.Escribe(User.Identity.Name, "ConfirmaProductoEmpaque", _ds.Tables(0).Rows(contador).Item("CONFIRMAPRODUCTOEMPAQUE").ToString())
                            _VariablesRF.Escribe(User.Identity.Name, "IDProducto", IDProducto)
                            _VariablesRF.Escribe(User.Identity.Name, "CantidadTotal", CantidadTotal.ToString)
                            _VariablesRF.Escribe(User.Identity.Name, "Cantidad", Cantidad.ToString)
                            ValidaCantidad()
                        End If
                        ' IDEmbarque and IDDetalleEmbarque of the current record are kept in the
                        ' user variables; cmdCerrarEtiqueta later reads them to check whether the
                        ' shipment detail is ready for closing.
                        _VariablesRF.Escribe(User.Identity.Name, "IDEmbarque", _ds.Tables(0).Rows(contador).Item("IDEmbarque").ToString())
                        _VariablesRF.Escribe(User.Identity.Name, "IDDetalleEmbarque", _ds.Tables(0).Rows(contador).Item("IDDetalleEmbarque").ToString())

                        _NuevoRegistroSurtido = New RegistroSurtido_Class()
                        _RegistroSurtido = New RegistroSurtido_Class()

                        ' txtCargaCamion and txtIDEstadoRegistroSurtido act as a per-request
                        ' cache: the first record fills them and later records reuse them.
                        If txtCargaCamion.Text = Nothing Then
                            _DetalleEmbarque = New DetalleEmbarque_Class()
                            _DetalleEmbarque.IDEmbarque = _ds.Tables(0).Rows(contador).Item("IDEmbarque").ToString()
                            _DetalleEmbarque.IDDetalleEmbarque = _ds.Tables(0).Rows(contador).Item("IDDetalleEmbarque").ToString()
                            _DetalleEmbarque.SeleccionaProceso()
                            txtCargaCamion.Text = _DetalleEmbarque.CargaCamion
                            _DetalleEmbarque = Nothing
                        End If

                        ' The state the records will get on closing is chosen once: 4 when the
                        ' product's CriterioSurtido has Pesar = SI, otherwise 5 when the shipment
                        ' detail loads the truck (CargaCamion = SI), otherwise 7.
                        ' cmdCerrarEtiqueta applies the same rule.
                        If txtIDEstadoRegistroSurtido.Text = Nothing Then
                            Dim criterio As New CriterioSurtido_Class
                            criterio.IDCompania = CType(Session("Cia"), Long)
                            criterio.IDProducto = IDProducto
                            criterio.SeleccionaProceso()
                            If criterio.Pesar = "SI" Then
                                txtIDEstadoRegistroSurtido.Text = CType(4, Integer) 'Surtido incompleto
                                _VariablesRF.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", CType(4, Integer)) 'Surtido incompleto
                            ElseIf txtCargaCamion.Text = "SI" Then
                                txtIDEstadoRegistroSurtido.Text = CType(5, Integer) 'surtido empacando
                                _VariablesRF.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", CType(5, Integer)) 'surtido empacando
                            Else
                                txtIDEstadoRegistroSurtido.Text = CType(7, Integer)
                                _VariablesRF.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", CType(7, Integer))
                            End If

                        End If

                        ' The record is reloaded by its full key (document, detail, subdetail and
                        ' pick timestamp) so the entity holds current values before it is changed.
                        _RegistroSurtido.IDDocumentoSalida = _ds.Tables(0).Rows(contador).Item("IDDocumentoSalida").ToString()
                        _RegistroSurtido.IDDetalleSalida = _ds.Tables(0).Rows(contador).Item("IDDetalleSalida").ToString()
                        _RegistroSurtido.IDSubDetalleSalida = _ds.Tables(0).Rows(contador).Item("IDSubDetalleSalida").ToString()
                        _RegistroSurtido.FechaHoraSurtido = _ds.Tables(0).Rows(contador).Item("FechaHoraSurtido").ToString()
                        _RegistroSurtido.SeleccionaProceso()
                        If Not _RegistroSurtido.Err Then
                            ' Record larger than what is still needed: split the conjunto and
                            ' create a new record for just the needed quantity.
                            If CantidadSurtido > Cantidad Then

                                If DividirConjunto(_RegistroSurtido.IDConjunto, Cantidad) = False Then
                                    sSQLInsert = "SELECT IDConjunto FROM Conjunto(NOLOCK)WHERE ConjuntoOrigen ='" & _EscapaSQL(_RegistroSurtido.IDConjunto) & "' ORDER BY IDConjunto DESC"
                                    resultado = _DBNew.ObtienePrimerDato(sSQLInsert)
                                    _NuevoRegistroSurtido.Copia(_RegistroSurtido)
                                    ' The two label columns are swapped for packed rows:
                                    ' EtiquetaEmpaque keeps the master label the goods came from,
                                    ' and EtiquetaMaestra becomes the packing label.
                                    ' CargaDetEmpacado, DatosEtiquetaEmpaque and EtiquetaPendiente
                                    ' all read the columns in this swapped sense.
                                    _NuevoRegistroSurtido.EtiquetaEmpaque = _RegistroSurtido.EtiquetaMaestra
                                    _NuevoRegistroSurtido.EtiquetaMaestra = _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
                                    _NuevoRegistroSurtido.FechaHoraSurtido = Now
                                    _NuevoRegistroSurtido.CantidadSurtida = Cantidad
                                    _NuevoRegistroSurtido.IDConjunto = resultado
                                    _NuevoRegistroSurtido.IDUsuario = User.Identity.Name
                                    ' State 3 marks the row as packed into an open packing label;
                                    ' EtiquetaPendiente looks for state 3 to resume unfinished
                                    ' work, and cmdCerrarEtiqueta changes it on closing.
                                    _NuevoRegistroSurtido.IDEstadoRegistroSurtido = CType(3, Integer)
                                    _NuevoRegistroSurtido.Agrega()
                                    If Not _NuevoRegistroSurtido.Err Then
                                        ' The original record keeps the remainder, e.g. 4 minus 2
                                        ' leaves 2 on the master label in state 2.
                                        _RegistroSurtido.CantidadSurtida = _RegistroSurtido.CantidadSurtida - Cantidad
                                        _RegistroSurtido.Modifica()
                                        If Not _RegistroSurtido.Err Then
                                            AgregaTransConjunto(resultado, Cantidad, _RegistroSurtido)
                                        Else
                                            _error = _RegistroSurtido.ErrorStr
                                        End If
                                        ' After a successful insert, the split covers all that was
                                        ' left of the request, so the loop stops here even if
                                        ' updating the original record failed.
                                        Exit For
                                    Else
                                        _error = _NuevoRegistroSurtido.ErrorStr
                                    End If
                                Else
                                    _error = "Error en la division del conjunto"
                                End If
                            ElseIf CantidadSurtido <= Cantidad Then
                                _RegistroSurtido.EtiquetaEmpaque = _RegistroSurtido.EtiquetaMaestra
                                _RegistroSurtido.EtiquetaMaestra = _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
                                _RegistroSurtido.IDUsuario = User.Identity.Name
                                _RegistroSurtido.IDEstadoRegistroSurtido = CType(3, Integer)
                                _RegistroSurtido.CantidadSurtida = CantidadSurtido
                                _RegistroSurtido.Modifica()
                                AgregaTransConjunto(_ds.Tables(0).Rows(contador).Item("IDConjunto").ToString(), CantidadSurtido, _RegistroSurtido)
                            End If
                            ' ErrorStr is appended after either branch, so messages from several
                            ' records can accumulate in one returned string.
                            _error = _error & _RegistroSurtido.ErrorStr
                        Else
                            _error = _RegistroSurtido.ErrorStr
                            Exit For
                        End If
                        ' Cantidad counts down by each record's full quantity; in the split branch
                        ' the loop has already exited, so this follows only whole-record moves,
                        ' e.g. 8 - 6 = 2 continues and 2 - 2 = 0 stops.
                        Cantidad = Cantidad - CantidadSurtido
                        If Cantidad <= 0 Then
                            Exit For
                        End If
                        _NuevoRegistroSurtido = Nothing
                        _RegistroSurtido = Nothing
                    Next contador
                Else
                    _error = "La etiqueta maestra no contiene producto para empacar."
                End If

            Else
                _error = "La cantidad es mayor a la del surtido."
            End If
        Else
            _error = "Este producto no requiere ser empacado."
        End If
        _NuevoRegistroSurtido = Nothing
        _RegistroSurtido = Nothing
        _VariablesRF = Nothing
        _DBNew = Nothing
        Return _error
    End Function

    ''' <summary>
    ''' Treats a numeric string as fractional when splitting on '.' changes it: "2.5" gives the part
    ''' "2", which differs, so True; "2" gives itself, so False. Non-numeric input returns False,
    ''' and only the period is considered here.
    ''' </summary>
    Private Function _ValidaDecimal(ByVal _numero As String) As Boolean
        Dim Parte As Object

        If IsNumeric(_numero) Then
            Parte = _numero.Split("."c)
            If Parte(0).ToString().Trim() = _numero Then
                Return False
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the comma-separated list of IDTipoSalida values whose surtido configuration for the
    ''' user's warehouse and company has EmpaqueMultipleEtiqueta = SI, e.g. rows 3 and 7 give "3,7".
    ''' The result is placed directly inside an IN (...) clause, so an empty list becomes "NULL",
    ''' and IN (NULL) matches no rows. On a lookup error, the message screen is shown and "NULL" is
    ''' still returned.
    ''' </summary>
    Private Function _validaTipoSalidaMultiplesEtiquetas() As String
        Dim _cnfSurtido As New ConfiguracionSurtido_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim ds As DataSet
        Dim resultado As String
        Dim contador As Integer
        resultado = Nothing
        _cnfSurtido.IDBodega = CType(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"), Long)
        _cnfSurtido.IDCompania = CType(Session("Cia"), Long)
        _cnfSurtido.ValorBusca = "SI"
        _cnfSurtido.CampoBusca = "EmpaqueMultipleEtiqueta"
        ds = _cnfSurtido.SeleccionaBusca
        If Not _cnfSurtido.Err Then
            For contador = 0 To ds.Tables(0).Rows.Count - 1
                resultado = resultado & ds.Tables(0).Rows(contador).Item("IDTipoSalida").ToString()
                If contador < ds.Tables(0).Rows.Count - 1 Then
                    resultado = resultado & ","
                End If
            Next
        Else
            lblMensaje.Text = "Falta configuracion de surtido para empaques de multiples etiquetas"
            Call _ActivaPantalla("frmMuestraMensaje")
        End If
        If resultado = Nothing Then
            resultado = "NULL"
        End If

        _VariablesRF = Nothing
        Return resultado
    End Function

    ''' <summary>
    ''' Rebinds the document list for the accumulated master labels only when at least one document
    ''' with state-2 records and a multi-label output type remains, and reports whether it did.
    ''' cmdCerrarEtiqueta uses the answer to choose between the document screen and restarting from
    ''' the master label.
    ''' </summary>
    Private Function ValidaCargaDoctoSalidaMultipleEtiqueta() As Boolean
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String
        Dim _VariablesRF As New VariablesRF_Class
        sSQL = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST(RS.IDDocumentoSalida AS CHAR(20))+Cast(TS.IDTipoSalida AS VARCHAR(4))+' '+TS.Nombre Descripcion"
        sSQL &= " FROM RegistroSurtido RS(NOLOCK)"
        sSQL &= "   INNER JOIN DocumentoSalida DS(NOLOCK)ON RS.IDDocumentoSalida=DS.IDDocumentoSalida AND RS.IDBodega=DS.IDBodega AND RS.IDCompania=DS.IDCompania"
        sSQL &= "   INNER JOIN TipoSalida TS(NOLOCK)ON TS.IDTipoSalida=DS.IDTipoSalida"

        sSQL &= " WHERE RS.EtiquetaMaestra IN ('" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple")).Replace(",", "','") & "' )"
        sSQL &= "   AND RS.IDEstadoRegistroSurtido=2 and DS.IDtiposalida in (" & _validaTipoSalidaMultiplesEtiquetas() & ")"

        Dim resultado As Boolean
        Dim ds As DataSet
        ds = _DBNew.ObtienConsulta(sSQL)
        If ds.Tables(0).Rows.Count > 0 Then
            dlIDDocumentoSalida.DataSource = ds
            dlIDDocumentoSalida.DataBind()
            resultado = True
        Else
            resultado = False
        End If
        _DBNew.Dispose()
        _VariablesRF = Nothing
        Return resultado
    End Function

    ''' <summary>
    ''' Runs the same query as ValidaCargaDoctoSalidaMultipleEtiqueta but always binds, even to an
    ''' empty result; used right after a master label is added to the list.
    ''' </summary>
    Private Sub CargaDoctoSalidaMultipleEtiqueta()
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String
        Dim _VariablesRF As New VariablesRF_Class
        sSQL = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST(RS.IDDocumentoSalida AS CHAR(20))+Cast(TS.IDTipoSalida AS VARCHAR(4))+' '+TS.Nombre Descripcion"
        sSQL &= " FROM RegistroSurtido RS(NOLOCK)"
        sSQL &= "   INNER JOIN DocumentoSalida DS(NOLOCK)ON RS.IDDocumentoSalida=DS.IDDocumentoSalida AND RS.IDBodega=DS.IDBodega AND RS.IDCompania=DS.IDCompania"
        sSQL &= "   INNER JOIN TipoSalida TS(NOLOCK)ON TS.IDTipoSalida=DS.IDTipoSalida"

        sSQL &= " WHERE RS.EtiquetaMaestra IN ('" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple")).Replace(",", "','") & "' )"
        sSQL &= "   AND RS.IDEstadoRegistroSurtido=2 and DS.IDtiposalida in (" & _validaTipoSalidaMultiplesEtiquetas() & ")"
        dlIDDocumentoSalida.DataSource = _DBNew.ObtienConsulta(sSQL)
        dlIDDocumentoSalida.DataBind()
        _DBNew.Dispose()
        _VariablesRF = Nothing
        _DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Single-label variant: lists the documents with state-2 records on the label typed in
    ''' txtEtiquetaMaestra, without filtering by output type. Descripcion pads the document ID to 20
    ''' characters before the type ID and name.
    ''' </summary>
    Private Sub CargaDoctoSalida()
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String
        sSQL = "  SELECT DISTINCT RS.IDDocumentoSalida,CAST(RS.IDDocumentoSalida AS CHAR(20))+Cast(TS.IDTipoSalida AS VARCHAR(4))+' '+TS.Nombre Descripcion "
        sSQL &= " FROM RegistroSurtido RS(NOLOCK)"
        sSQL &= "   INNER JOIN DocumentoSalida DS(NOLOCK)ON RS.IDDocumentoSalida=DS.IDDocumentoSalida AND RS.IDBodega=DS.IDBodega AND RS.IDCompania=DS.IDCompania"
        sSQL &= "   INNER JOIN TipoSalida TS(NOLOCK)ON TS.IDTipoSalida=DS.IDTipoSalida"
        sSQL &= " WHERE RS.EtiquetaMaestra IN ( '" & _EscapaSQL(txtEtiquetaMaestra.Text.Trim) & "')"
        sSQL &= "   AND RS.IDEstadoRegistroSurtido=2"

        dlIDDocumentoSalida.DataSource = _DBNew.ObtienConsulta(sSQL)
        dlIDDocumentoSalida.DataBind()
        _DBNew.Dispose()
        _DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every stored variable of the user, which discards the current screen, labels and
    ''' document, then leaves for the radio index page.
    ''' </summary>
    Private Sub goBack()
        Dim _VarRadioFrecuencia As New VariablesRF_Class
        _VarRadioFrecuencia.IDUsuario = User.Identity.Name
        _VarRadioFrecuencia.Elimina(LORSANIX.VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/LORSANIX/Radio/ra_Index.aspx")
    End Sub

    ''' <summary>
    ''' Shows the detail-view button only when the current master labels still hold state-2 records
    ''' for the document and VistaVisible does not return NO.
    ''' </summary>
    Private Sub VisibleBotonVista()
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String
        Dim _VariablesRF As New VariablesRF_Class
        Dim etiqueta As String
        Dim _RegistrosSurtido As Integer
        ' If EtiquetaMaestraMultiple comes back as Nothing, _EscapaSQL returns Nothing and Replace
        ' throws; the catch turns that into an empty label, so the count is simply 0.
        Try
            etiqueta = _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple")).Replace(",", "','")
        Catch ex As Exception
            etiqueta = ""
        End Try

        sSQL = "  SELECT COUNT(*)nRegistros"
        sSQL &= " FROM RegistroSurtido RS(NOLOCK)"
        sSQL &= " WHERE RS.EtiquetaMaestra in( '" & etiqueta & "')"
        sSQL &= "   AND RS.IDDocumentoSalida = '" & _EscapaSQL(_VariablesRF.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
        sSQL &= "   AND RS.IDEstadoRegistroSurtido=2"
        _RegistrosSurtido = CInt(_DBNew.ObtienePrimerDato(sSQL))
        cmdVistaEtiMaestra.Visible = True
        If _RegistrosSurtido = 0 Then
            cmdVistaEtiMaestra.Visible = False
        End If
        If VistaVisible() = "NO" Then
            cmdVistaEtiMaestra.Visible = False
        End If
        _DBNew.Dispose()
        _VariablesRF = Nothing
        _DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes the header of the quantity screen: both labels from the user variables, plus the
    ''' pieces and weight of the packing label. Packed rows hold the packing label in their
    ''' EtiquetaMaestra column, so the filter uses the EtiquetaEmpaque variable. Weight is quantity
    ''' times product weight, with missing weights counted as 0, e.g. 4 pieces of 1.25 give 5.00.
    ''' </summary>
    Private Sub DatosEtiquetaEmpaque()
        Dim _DBNew As New DBNew_Class()
        Dim SSQL As String
        Dim mdsRegistrosSurtido As DataTable
        Dim dr As DataRow
        Dim _variablesRF As New VariablesRF_Class
        SSQL = "  SELECT SUM(RS.CANTIDADSURTIDA)CANTIDAD,CAST(SUM(RS.CANTIDADSURTIDA*ISNULL(P.PESO,0))AS NUMERIC(16,2))PESO "
        SSQL &= " FROM REGISTROSURTIDO RS(NOLOCK)"
        SSQL &= "     INNER JOIN PRODUCTO P(NOLOCK)ON P.IDPRODUCTO=RS.IDPRODUCTO AND P.IDCOMPANIA=RS.IDCOMPANIA"
        SSQL &= " WHERE RS.ETIQUETAMAESTRA='" & _EscapaSQL(_variablesRF.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")) & "'"


        ' An aggregate without GROUP BY returns one row even when nothing matches, with NULL sums
        ' that show as empty text. An empty lblPiezas later makes cmdCerrarEtiqueta and
        ' cmdTipoEmpaque report the label as empty.
        mdsRegistrosSurtido = _DBNew.ObtienConsulta(SSQL).Tables(0)
        If mdsRegistrosSurtido.Rows.Count > 0 Then
            For Each dr In mdsRegistrosSurtido.Rows
                lblEtiquetaMaestra.Text = _variablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")
                lblEtiquetaEmpaque.Text = _variablesRF.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
                lblPeso.Text = dr.Item("PESO").ToString()
                lblPiezas.Text = dr.Item("CANTIDAD").ToString()
                Exit For
            Next
        End If

        _DBNew.Dispose()
        _DBNew = Nothing
        _variablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Resumes unfinished packing. It picks one state-3 record of this user and company (TOP 1
    ''' without ORDER BY, so any such row) and restores master label, document and packing label
    ''' from it before opening the quantity screen. When none exists nothing changes, and the
    ''' caller's screen stays.
    ''' </summary>
    Private Sub EtiquetaPendiente()
        Dim _DBNew As New DBNew_Class()
        Dim SSQL As String
        Dim mdsRegistrosSurtido As DataTable
        Dim dr As DataRow
        Dim _variablesRF As New VariablesRF_Class
        SSQL = "  SELECT TOP 1 * FROM REGISTROSURTIDO(NOLOCK)"
        SSQL &= " WHERE IDESTADOREGISTROSURTIDO=3 AND IDUsuario='" & User.Identity.Name & "'"
        SSQL = SSQL & " AND IDCompania=" & Session("Cia")

        mdsRegistrosSurtido = _DBNew.ObtienConsulta(SSQL).Tables(0)
        If mdsRegistrosSurtido.Rows.Count > 0 Then
            For Each dr In mdsRegistrosSurtido.Rows
                ' The columns are read crosswise because packed rows store the origin master label
                ' in EtiquetaEmpaque and the packing label in EtiquetaMaestra.
                _variablesRF.Escribe(User.Identity.Name, "EtiquetaMaestra", dr.Item("EtiquetaEmpaque").ToString())
                _variablesRF.Escribe(User.Identity.Name, "IDDocumentoSalida", dr.Item("IDDocumentoSalida").ToString())
                _variablesRF.Escribe(User.Identity.Name, "EtiquetaEmpaque", dr.Item("EtiquetaMaestra").ToString())
                _variablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidadProducto")
                DatosEtiquetaEmpaque()
                VisibleBotonVista()
                ' _ActivaPantalla refreshes the header and button again for this screen; the
                ' textbox is cleared afterwards so the next scan starts empty.
                _ActivaPantalla("frmSolicitaCantidadProducto")
                txtCantidadProducto.Text = Nothing
            Next
        End If

        _DBNew.Dispose()
        _DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Hides six of the forms; frmConfirmaCantidadMenor and frmVistaEtiMaestra are not in this list
    ''' and are toggled directly by the handlers that use them.
    ''' </summary>
    Private Sub OcultaFormas()
        frmSolicitaEtiquetaMaestra.Visible = False
        frmSolicitaDoctoSalida.Visible = False
        frmSolicitaEtiquetaEmpaque.Visible = False
        frmSolicitaCantidadProducto.Visible = False
        frmMuestraMensaje.Visible = False
        frmTipoEmpaque.Visible = False
    End Sub

    ''' <summary>
    ''' Shows exactly one screen by name after hiding the others. The names are the same strings
    ''' stored in the FormaActual variable, so a stored value that matches no case leaves every
    ''' listed form hidden. "frmMenu" clears the user's variables and redirects away through goBack.
    ''' </summary>
    Private Sub _ActivaPantalla(ByVal _Pantalla As String)
        OcultaFormas()

        Select Case _Pantalla
            Case "frmSolicitaEtiquetaMaestra"
                frmSolicitaEtiquetaMaestra.Visible = True
                txtEtiquetaMaestra.Text = Nothing
                SetFocus(txtEtiquetaMaestra)
            Case "frmMuestraMensaje"
                frmMuestraMensaje.Visible = True
            Case "frmSolicitaEtiquetaEmpaque"
                frmSolicitaEtiquetaEmpaque.Visible = True
                txtEtiquetaEmpaque.Text = Nothing
                SetFocus(txtEtiquetaEmpaque)
            Case "frmSolicitaDoctoSalida"
                frmSolicitaDoctoSalida.Visible = True
            ' The quantity screen refreshes the label totals and the detail-view button each time
            ' it opens, and shows the packing-type button only when the company configuration asks
            ' for it.
            Case "frmSolicitaCantidadProducto"
                Call DatosEtiquetaEmpaque()
                Call VisibleBotonVista()
                frmSolicitaCantidadProducto.Visible = True
                If SolicitaTipoEmpaque() Then
                    cmdTipoEmpaque.Visible = True
                End If

            Case "frmConfirmaCantidadMenor"

                frmConfirmaCantidadMenor.Visible = True
            Case "frmTipoEmpaque"
                Call CargaTipoEmpaque()
                frmTipoEmpaque.Visible = True
            Case "frmMenu"
                Call goBack()


        End Select
    End Sub

    ''' <summary>
    ''' Despite the _Error name, True means the user is usable. It requires exactly one warehouse: 0
    ''' or 2 rows both give the more-than-one-warehouse message. The warehouse is stored as
    ''' IDBodega, and company and role are synced between Session and the stored variables in
    ''' whichever direction is missing. Any failure sets lblMensaje and makes frmMenu the stored
    ''' screen.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim _Usuario As String = User.Identity.Name
        Dim _Bodega As Long = 0
        Dim _nBodegas As Integer
        Dim _Error As Boolean = True
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim _dtsUsuarioBodegaCompania As DataSet
        Dim _VariablesRF As New VariablesRF_Class
        lblMensaje.Text = Nothing
        _UsuarioBodegaCompania.IDUsuario = _Usuario
        _dtsUsuarioBodegaCompania = _UsuarioBodegaCompania.Selecciona(LORSANIX.UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not _UsuarioBodegaCompania.Err Then
            _nBodegas = _dtsUsuarioBodegaCompania.Tables(0).Rows.Count
            If _nBodegas = 1 Then
                With _dtsUsuarioBodegaCompania.Tables(0).Rows(0)
                    _Bodega = .Item("IDBodega")
                End With
                _VariablesRF.Escribe(User.Identity.Name, "IDBodega", _Bodega.ToString)
                ' When the session has lost Cia or Rol, they are restored from the IDCia and IDRol
                ' variables; when the session has them, they are written back so a later lost
                ' session can recover.
                If Session("Cia") = Nothing Then
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDCia")
                    If Not _VariablesRF.Err Then
                        Session("Cia") = CType(_VariablesRF.Valor, Long)
                    Else
                        _Error = False
                    End If
                Else
                    _VariablesRF.Escribe(User.Identity.Name, "IDCia", Session("Cia").ToString)
                End If

                If Session("Rol") = Nothing Then
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not _VariablesRF.Err Then
                        Session("Rol") = CType(_VariablesRF.Valor, Long)
                    Else
                        _Error = False
                    End If
                Else
                    _VariablesRF.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                If Not _Error Then
                    lblMensaje.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                End If
            Else
                _Error = False
                lblMensaje.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
            End If
        Else
            _Error = False
            lblMensaje.Text = _UsuarioBodegaCompania.ErrorStr
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
        End If
        If Not _dtsUsuarioBodegaCompania Is Nothing Then
            _dtsUsuarioBodegaCompania.Dispose()
            _dtsUsuarioBodegaCompania = Nothing
        End If
        Return _Error
    End Function

    ''' <summary>
    ''' Only the first GET builds the screen. After validating the user's warehouse and session, it
    ''' reopens the screen named in FormaActual; on first use it resumes any pending label and
    ''' starts at the master-label screen. Postbacks are left to the event handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim varFormaActual As New VariablesRF_Class
            If _usuarioBodega() Then
                varFormaActual.SeleccionaProceso(User.Identity.Name, "FormaActual")
                If Not varFormaActual.Err Then
                    Call _ActivaPantalla(varFormaActual.Valor)
                    ' When the partial-quantity prompt is pending (CantidadMenor = SI),
                    ' EtiquetaPendiente is skipped so it does not replace the prompt with the
                    ' quantity screen.
                    If varFormaActual.ObtieneValor(User.Identity.Name, "CantidadMenor") <> "SI" Then
                        Call EtiquetaPendiente()
                    End If
                Else
                    ' EtiquetaPendiente runs before FormaActual is written, so the master-label
                    ' screen written below is what gets stored and shown.
                    Call EtiquetaPendiente()
                    varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEtiquetaMaestra")
                    Call _ActivaPantalla("frmSolicitaEtiquetaMaestra")
                End If
            Else
                ' On a failed check, _usuarioBodega has already filled lblMensaje. The message
                ' form is shown directly and FormaActual becomes frmMenu, so accepting the message
                ' goes back to the index.
                varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                frmMuestraMensaje.Visible = True
            End If
            varFormaActual = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Accepts a master label only if it has state-2 records. In multi-label mode the label is
    ''' appended to EtiquetaMaestraMultiple, e.g. "A" plus B gives "A,B", and a repeated label just
    ''' repeats inside the IN list. Otherwise the mode is reset to NO and all three label variables
    ''' start from this label. The document screen follows either way, and cmdCerrarEtiqueta calls
    ''' this to reload documents for the same label.
    ''' </summary>
    Protected Sub cmdAceptarEtiqMaestra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarEtiqMaestra.Click
        Dim _tamaño As Integer
        Dim _confCompania As New ConfiguracionCompania_Class
        _tamaño = Len(txtEtiquetaMaestra.Text.Trim)
        If _tamaño > 0 Then
            Dim _DBNew As New DBNew_Class()
            Dim _VariablesRF As New VariablesRF_Class
            Dim strSQL, resultado, Etiqueta As String
            Etiqueta = Nothing
            _confCompania.IDCompania = CType(Session("Cia"), Long)
            _confCompania.SeleccionaProceso()

            strSQL = "  SELECT Count(*)"
            strSQL &= " FROM RegistroSurtido(NOLOCK)"
            strSQL &= " WHERE EtiquetaMaestra = '" & _EscapaSQL(txtEtiquetaMaestra.Text.Trim) & "'"
            strSQL &= "   AND IDEstadoRegistroSurtido=2"
            resultado = _DBNew.ObtienePrimerDato(strSQL)
            _DBNew.Dispose()
            ' A non-numeric count gets the same message as a zero count.
            If IsNumeric(resultado) Then
                If CInt(resultado) > 0 Then
                    ' EmpaqueMultipleDoctoSalida is copied from the company configuration here so
                    ' cmdAceptarEtiqEmpaque can later allow a packing label already tied to
                    ' another document.
                    _VariablesRF.Escribe(User.Identity.Name, "EmpaqueMultipleDoctoSalida", _confCompania.EmpaqueMultipleDoctoSalida)
                    If _VariablesRF.ObtieneValor(User.Identity.Name, "EmpaqueMultipleEtiqueta") = "SI" Then
                        Etiqueta = _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple") & ","
                        _VariablesRF.Escribe(User.Identity.Name, "EtiquetaMaestraMultiple", Etiqueta & txtEtiquetaMaestra.Text)
                        Call CargaDoctoSalidaMultipleEtiqueta()
                    Else
                        _VariablesRF.Escribe(User.Identity.Name, "EmpaqueMultipleEtiqueta", "NO")
                        _VariablesRF.Escribe(User.Identity.Name, "EtiquetaMaestraMultiple", txtEtiquetaMaestra.Text)
                        _VariablesRF.Escribe(User.Identity.Name, "EtiquetaMaestra", txtEtiquetaMaestra.Text)
                        Call CargaDoctoSalida()
                    End If
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaDoctoSalida")
                    Call _ActivaPantalla("frmSolicitaDoctoSalida")
                Else
                    lblMensaje.Text = "No tiene productos para empacar la etiqueta maestra."
                    Call _ActivaPantalla("frmMuestraMensaje")
                End If
            Else
                lblMensaje.Text = "No tiene productos para empacar la etiqueta maestra."
                Call _ActivaPantalla("frmMuestraMensaje")
            End If
            _VariablesRF = Nothing
        End If
        _confCompania = Nothing
    End Sub

    ''' <summary>
    ''' Closes the message and returns to the stored screen; with no stored screen it goes to the
    ''' menu, which clears the user's variables.
    ''' </summary>
    Protected Sub cmdAceptarMensaje_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarMensaje.Click
        Dim varFormaActual As New VariablesRF_Class
        frmMuestraMensaje.Visible = False
        varFormaActual.SeleccionaProceso(User.Identity.Name, "FormaActual")

        If varFormaActual.Valor = Nothing Then
            Call _ActivaPantalla("frmMenu")
        Else
            Call _ActivaPantalla(varFormaActual.Valor)
        End If
        varFormaActual = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling here leaves the module and discards all stored variables of the user.
    ''' </summary>
    Protected Sub cmdCancelarEtiqMaestra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarEtiqMaestra.Click
        goBack()
    End Sub

    ''' <summary>
    ''' Adds the scanned master label to the list and stays on the master-label screen for the next
    ''' one, switching EmpaqueMultipleEtiqueta to SI. A comma is added only when the list already
    ''' has a value, so the first label is stored alone.
    ''' </summary>
    Protected Sub cmdAgregaEtiqMaestra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAgregaEtiqMaestra.Click
        Dim _tamaño As Integer

        _tamaño = Len(txtEtiquetaMaestra.Text.Trim)
        If _tamaño > 0 Then
            Dim _DBNew As New DBNew_Class()
            Dim _VariablesRF As New VariablesRF_Class
            Dim strSQL, resultado, Etiqueta As String
            Etiqueta = ""
            strSQL = "  SELECT Count(*)"
            strSQL &= " FROM RegistroSurtido(NOLOCK)"
            strSQL &= " WHERE EtiquetaMaestra = '" & _EscapaSQL(txtEtiquetaMaestra.Text.Trim) & "'"
            strSQL &= "   AND IDEstadoRegistroSurtido=2"
            resultado = _DBNew.ObtienePrimerDato(strSQL)
            _DBNew.Dispose()
            If IsNumeric(resultado) Then
                If CInt(resultado) > 0 Then

                    If _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple") <> Nothing Then
                        Etiqueta = _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple") & ","
                    End If
                    _VariablesRF.Escribe(User.Identity.Name, "EmpaqueMultipleEtiqueta", "SI")
                    _VariablesRF.Escribe(User.Identity.Name, "EtiquetaMaestraMultiple", Etiqueta & txtEtiquetaMaestra.Text)
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEtiquetaMaestra")
                    Call _ActivaPantalla("frmSolicitaEtiquetaMaestra")
                Else
                    lblMensaje.Text = "Mensaje=No tiene productos para empacar la etiqueta maestra."
                    Call _ActivaPantalla("frmMuestraMensaje")
                End If
            Else
                lblMensaje.Text = "No tiene productos para empacar la etiqueta maestra."
                Call _ActivaPantalla("frmMuestraMensaje")
            End If
            _VariablesRF = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Backs out one step to the document list without changing any stored label.
    ''' </summary>
    Protected Sub cmdCancelarEtiqEmpaque_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarEtiqEmpaque.Click
        Dim varFormaActual As New VariablesRF_Class
        varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaDoctoSalida")
        Call _ActivaPantalla("frmSolicitaDoctoSalida")
    End Sub

    ''' <summary>
    ''' Validates the scanned packing label before quantities can be entered. It must exist in
    ''' EtiquetaEmpaque for the user's warehouse, or already be a packing label whose records are in
    ''' state 5 with truck loading SI or state 7 with loading NO, which reopens it. It must not
    ''' appear in HistTransConjunto. If it already has records, they must belong to the chosen
    ''' document unless multi-document packing or the reopen case applies.
    ''' </summary>
    Protected Sub cmdAceptarEtiqEmpaque_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarEtiqEmpaque.Click

        Dim _DBNew As New DBNew_Class()
        Dim sSQL, _error, IDBodega As String
        Dim arrEstado As Object
        Dim Estado As String
        Dim EtiquetaReferencia As String
        EtiquetaReferencia = Nothing

        Dim _VariablesRF As New VariablesRF_Class
        _error = Nothing

        If txtEtiquetaEmpaque.Text.Trim <> Nothing Then
            ' The warehouse is the first row for the user; a non-numeric result is reported as the
            ' user having no warehouse.
            IDBodega = _DBNew.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)WHERE IDUsuario='" & User.Identity.Name & "'")

            If IsNumeric(IDBodega) Then

                sSQL = "  SELECT EtiquetaEmpaque FROM EtiquetaEmpaque(NOLOCK)"
                sSQL &= " WHERE IDBodega = " & IDBodega
                sSQL &= " AND EtiquetaEmpaque='" & _EscapaSQL(txtEtiquetaEmpaque.Text) & "'"
                EtiquetaReferencia = _DBNew.ObtienePrimerDato(sSQL).Trim
                If EtiquetaReferencia = Nothing Then
                    sSQL = "SELECT TOP 1 CONVERT(VARCHAR(100),A.IDEstadoRegistroSurtido)+'|'+CONVERT(VARCHAR(2),B.CargaCamion) "
                    sSQL &= "FROM RegistroSurtido A (NOLOCK) LEFT JOIN DetalleEmbarque B (NOLOCK) ON A.IDEmbarque = B.IDEmbarque WHERE A.EtiquetaMaestra = '" & _EscapaSQL(txtEtiquetaEmpaque.Text.Trim) & "' "
                    Estado = _DBNew.ObtienePrimerDato(sSQL)
                    arrEstado = Estado.Split(New Char() {CChar("|")})
                    ' When the label is unknown in both places, EtiquetaReferencia stays empty and
                    ' the comparison below reports it as nonexistent. The reopen test groups as
                    ' (state 5 and SI) or (state 7 and NO), because And binds tighter than Or.
                    If Estado = Nothing Then


                    ElseIf arrEstado(0) = "5" And arrEstado(1) = "SI" Or _
                        arrEstado(0) = "7" And arrEstado(1) = "NO" Then
                        EtiquetaReferencia = txtEtiquetaEmpaque.Text.Trim
                    End If
                End If

                If txtEtiquetaEmpaque.Text.Trim = EtiquetaReferencia Then
                    sSQL = ""

                    'Valida que la etiqueta de empaque no haya sido utilizada
                    sSQL = sSQL & "SELECT COUNT(*) TOTAL FROM HistTransConjunto WHERE IDContenedor = '" & _EscapaSQL(txtEtiquetaEmpaque.Text.Trim) & "' "
                    sSQL = sSQL & "OR EtiquetaMaestra = '" & _EscapaSQL(txtEtiquetaEmpaque.Text.Trim) & "' "
                    ' COUNT(*) without GROUP BY always returns one row, so zero means neither the
                    ' container column nor the label column of the history mentions this label.
                    If Integer.Parse(_DBNew.ObtienePrimerDato(sSQL).Trim) = 0 Then

                        ' The pipe-joined string carries, in order: document, state, loaded
                        ' quantity (0 when NULL), state again and CargaCamion, read back as
                        ' arrEstado(0) to arrEstado(4), e.g. "D1|2|0|2|NO".
                        sSQL = "SELECT TOP 1 IDDocumentoSalida+'|'+Cast(IDEstadoRegistroSurtido As VarChar(4))+'|'+CAST(ISNULL(CantidadCargada,0)As VarChar(5))+'|'+CONVERT(VARCHAR(100),A.IDEstadoRegistroSurtido)+'|'+CONVERT(VARCHAR(2),B.CargaCamion) "
                        sSQL &= "FROM RegistroSurtido A (NOLOCK) LEFT JOIN DetalleEmbarque B (NOLOCK) ON A.IDEmbarque = B.IDEmbarque WHERE A.EtiquetaMaestra = '" & _EscapaSQL(txtEtiquetaEmpaque.Text.Trim) & "' "
                        Estado = _DBNew.ObtienePrimerDato(sSQL)


                        ' An empty result means the label has no records yet, so it is simply
                        ' taken as the packing label in the branch further below.
                        If Estado.Trim <> "" Then
                            arrEstado = Estado.Split(New Char() {CChar("|")})
                            Estado = arrEstado(0)
                            If txtIDDocumentoSalida.Text = Estado Or _
                                _VariablesRF.ObtieneValor(User.Identity.Name, "EmpaqueMultipleDoctoSalida") = "SI" Or _
                                (arrEstado(3) = "5" And arrEstado(4) = "SI") Or _
                                (arrEstado(3) = "7" And arrEstado(4) = "NO") Then


                                ' State 3 means the label is already open for packing; then
                                ' nothing is updated and no error is raised.
                                If CInt(arrEstado(1)) <> 3 Then
                                    ' With nothing loaded, all records of the label are set to
                                    ' state 3 so EtiquetaPendiente and closing treat it as open. A
                                    ' loaded label can be reopened only in the 5/SI or 7/NO cases,
                                    ' which also reset CargaCamion to NO on its shipment details.
                                    ' Any other loaded label is refused as closed.
                                    If CDbl(arrEstado(2)) = 0 Then
                                        sSQL = "UPDATE RegistroSurtido SET IDEstadoRegistroSurtido=3 WHERE EtiquetaMaestra='" & _EscapaSQL(txtEtiquetaEmpaque.Text.Trim) & "'"
                                        _DBNew.EjecutaQuery(sSQL)
                                        _VariablesRF.Escribe(User.Identity.Name, "EtiquetaEmpaque", txtEtiquetaEmpaque.Text)

                                    ElseIf (arrEstado(3) = "5" And arrEstado(4) = "SI") Or _
                                            (arrEstado(3) = "7" And arrEstado(4) = "NO") Then
                                        sSQL = "UPDATE RegistroSurtido SET IDEstadoRegistroSurtido=3 WHERE EtiquetaMaestra='" & _EscapaSQL(txtEtiquetaEmpaque.Text.Trim) & "'"
                                        _DBNew.EjecutaQuery(sSQL)
                                        sSQL = "UPDATE DetalleEmbarque SET CargaCamion = 'NO' WHERE IDEmbarque IN (SELECT IDEmbarque FROM RegistroSurtido WHERE EtiquetaMaestra='" & _EscapaSQL(txtEtiquetaEmpaque.Text.Trim) & "')"
                                        _DBNew.EjecutaQuery(sSQL)
                                        DatosEtiquetaEmpaque()
                                        _VariablesRF.Escribe(User.Identity.Name, "EtiquetaEmpaque", txtEtiquetaEmpaque.Text)

                                    Else
                                        _error = "La etiqueta de empaque se encuentra cerrada"
                                    End If
                                End If

                            Else
                                ' The message names the current master-label variable together
                                ' with the document this label already belongs to.
                                _error = "La etiqueta de empaque " & _VariablesRF.ObtieneValor(User.Identity.Name, "EtiquetaMaestra") & " ya se encuentra en el documento de salida " & Estado.Trim
                            End If
                        Else
                            _VariablesRF.Escribe(User.Identity.Name, "EtiquetaEmpaque", txtEtiquetaEmpaque.Text)
                        End If
                    Else
                        _error = "La etiqueta de empaque " & txtEtiquetaEmpaque.Text.Trim & " ya fue utilizada " & IDBodega
                    End If
                Else
                    _error = "La etiqueta de empaque " & txtEtiquetaEmpaque.Text.Trim & " no existe para la bodega " & IDBodega
                End If
            Else
                _error = "No tiene Bodega el usuario " & User.Identity.Name
            End If
        Else
            _error = "La etiqueta de empaque no puede estar vacía "
        End If
        _DBNew.Dispose()
        _DBNew = Nothing

        ' On success the quantity screen is stored and shown; an error keeps the previously stored
        ' screen, so accepting the message returns there.
        If _error <> Nothing Then
            lblMensaje.Text = _error
            Call _ActivaPantalla("frmMuestraMensaje")
        Else
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidadProducto")
            Call _ActivaPantalla("frmSolicitaCantidadProducto")
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Goes back to the master-label screen; the accumulated master-label list is not cleared.
    ''' </summary>
    Protected Sub cmdCancelarDoctoSalida_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarDoctoSalida.Click
        Dim varFormaActual As New VariablesRF_Class
        varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEtiquetaMaestra")
        Call _ActivaPantalla("frmSolicitaEtiquetaMaestra")
    End Sub

    ''' <summary>
    ''' CommandName carries the chosen IDDocumentoSalida. The label filter is sent pre-quoted, e.g.
    ''' A,B becomes 'A','B'. The EtiquetaMaestra of the first returned row becomes the current
    ''' master label, which matters in multi-label mode where several labels were scanned.
    ''' </summary>
    Private Sub dlIDDocumentoSalida_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlIDDocumentoSalida.ItemCommand
        Dim varFormaActual As New VariablesRF_Class
        Dim registro As RegistroSurtido_Class = New RegistroSurtido_Class
        registro.IDDocumentoSalida = e.CommandName
        If varFormaActual.ObtieneValor(User.Identity.Name, "EmpaqueMultipleEtiqueta") = "SI" Then
            registro.EtiquetaMaestra = "'" & _EscapaSQL(varFormaActual.ObtieneValor(User.Identity.Name, "EtiquetaMaestraMultiple")).Replace(",", "','") & "'"
        Else
            registro.EtiquetaMaestra = "'" & _EscapaSQL(varFormaActual.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")) & "'"

        End If
        Dim mdsEstructura As DataSet
        mdsEstructura = registro.Selecciona(RegistroSurtido_Class.TipoConsulta.DocumentosSalidaDeEtiquetasMaestras)
        If mdsEstructura.Tables(0).Rows.Count > 0 Then
            varFormaActual.Escribe(User.Identity.Name, "EtiquetaMaestra", CStr(mdsEstructura.Tables(0).Rows(0).Item("EtiquetaMaestra")))
        End If
        txtIDDocumentoSalida.Text = e.CommandName
        varFormaActual.Escribe(User.Identity.Name, "IDDocumentoSalida", e.CommandName)
        varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEtiquetaEmpaque")
        registro = Nothing
        varFormaActual = Nothing

        Call _ActivaPantalla("frmSolicitaEtiquetaEmpaque")
    End Sub

    ''' <summary>
    ''' Returns to the packing-label prompt, leaving records already packed in state 3.
    ''' </summary>
    Protected Sub cmdCancelarCantProducto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarCantProducto.Click
        Dim varFormaActual As New VariablesRF_Class
        varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEtiquetaEmpaque")
        Call _ActivaPantalla("frmSolicitaEtiquetaEmpaque")
    End Sub

    Protected Sub cmdAceptarCantProducto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarCantProducto.Click
        Call AceptarCantProducto()
    End Sub


    ''' <summary>
    ''' Confirms a partial or flagged quantity. It restores the original scan text saved by
    ''' AceptarCantProducto and sets the ConfirmaDatos flag, which sends ValidaCantidad down its
    ''' replay branch.
    ''' </summary>
    Protected Sub cmdAceptarCantidadMenor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarCantidadMenor.Click
        Dim varFormaActual As New VariablesRF_Class
        txtCantidadProducto.Text = varFormaActual.ObtieneValor(User.Identity.Name, "TxtIDProducto")
        varFormaActual.Escribe(User.Identity.Name, "ConfirmaDatos", 1)
        ValidaCantidad()
        varFormaActual = Nothing
    End Sub

    ''' <summary>
    ''' Declining only swaps the visible forms; the stored CantidadMenor and FormaActual values are
    ''' left as they were.
    ''' </summary>
    Protected Sub cmdCancelarCantidadMenor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarCantidadMenor.Click
        Dim varFormaActual As New VariablesRF_Class
        frmConfirmaCantidadMenor.Visible = False
        frmSolicitaCantidadProducto.Visible = True
    End Sub

    ''' <summary>
    ''' Replaces the quantity form with three lists: what is still on the master label, what has
    ''' been packed from it, and what the document still lacks.
    ''' </summary>
    Protected Sub cmdVistaEtiMaestra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdVistaEtiMaestra.Click
        frmSolicitaCantidadProducto.Visible = False
        frmVistaEtiMaestra.Visible = True
        Call CargaDetEtiMaestra()
        Call CargaDetEmpacado()
        Call CargaPendienteSurtido()
    End Sub

    ''' <summary>
    ''' True only when the company configuration loads without error and its SolicitaTipoEmpaque is
    ''' SI.
    ''' </summary>
    Private Function SolicitaTipoEmpaque() As Boolean
        Dim configuracion As New ConfiguracionCompania_Class
        SolicitaTipoEmpaque = False
        configuracion.IDCompania = Session("Cia")
        configuracion.SeleccionaProceso()
        If Not configuracion.Err Then

            If configuracion.SolicitaTipoEmpaque = "SI" Then
                SolicitaTipoEmpaque = True
            End If
        End If
        configuracion = Nothing
    End Function

    ''' <summary>
    ''' Decides whether closing may continue, and may mark the shipment detail ready to close. It
    ''' returns False when the detail has no tasks or cannot be loaded. When the terminated,
    ''' in-progress and awaiting-dock counts are all 0, it sets state SurtidoCargandoListoCierre,
    ''' plus load state Cargado for truck-loading details with no unloaded records. It then returns
    ''' True only if saving works, otherwise putting the error in lblMensaje. If any count is
    ''' non-zero, it returns True without changes.
    ''' </summary>
    Private Function ValidaListoCierre(ByVal IDEmbarque As String, _
                               ByVal IDDetalleEmbarque As Integer) As Boolean

        Dim loDetalleEmbarque As New DetalleEmbarque_Class
        Dim loDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim loRegistroSurtido As New RegistroSurtido_Class
        Dim totalEdoLiberado As Integer
        Dim totalEdoSurtiendo As Integer
        Dim totalTareaTerminada As Integer
        Dim totalPorUbicarEnAnden As Integer
        ValidaListoCierre = False

        loDetalleTareaSurtido.IDEmbarque = IDEmbarque
        loDetalleTareaSurtido.IDDetalleEmbarque = IDDetalleEmbarque

        totalEdoLiberado = loDetalleTareaSurtido.TotalTareasEmbarque
        totalPorUbicarEnAnden = loRegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)
        totalTareaTerminada = loDetalleTareaSurtido.TotalTareasEmbarqueTerminadas
        loRegistroSurtido.IDEmbarque = IDEmbarque.ToString
        loRegistroSurtido.IDDetalleEmbarque = IDDetalleEmbarque.ToString
        totalEdoSurtiendo = loRegistroSurtido.CuentaPorCondicion(RegistroSurtido_Class.OpcionCuenta.CuentaListoCierre)

        If totalEdoLiberado > 0 Then

            With loDetalleEmbarque
                .IDEmbarque = IDEmbarque.ToString
                .IDDetalleEmbarque = IDDetalleEmbarque.ToString
                .SeleccionaProceso()
                If Not .Err Then

                    If totalTareaTerminada = 0 And totalEdoSurtiendo = 0 And totalPorUbicarEnAnden = 0 Then
                        .IDEstadoEmbarque = CType(EstadoEmbarque.SurtidoCargandoListoCierre, Integer)
                        If .CargaCamion = "SI" Then
                            If loRegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.SinCargarParaEmbarque) = 0 Then
                                .IDEstadoCarga = CType(EstadoCarga.Cargado, Integer)
                            End If
                        End If

                        .Modifica()

                        If .Err Then
                            lblMensaje.Text = "Error. " & .ErrorStr
                        Else
                            ValidaListoCierre = True
                        End If

                    Else
                        ValidaListoCierre = True
                    End If

                End If

            End With

        End If
    End Function

    ''' <summary>
    ''' Closes the current packing label. From the oldest state-3 record of the label and document,
    ''' it determines the shipment detail and the target state, using the same 4/5/7 rule as
    ''' EmpaqueProducto, and moves all the label's records to that state. It then prints the packing
    ''' list, checks the shipment detail and sends the user back to documents or master label. An
    ''' empty or non-numeric piece count stops before anything changes.
    ''' </summary>
    Protected Sub cmdCerrarEtiqueta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCerrarEtiqueta.Click
        If IsNumeric(lblPiezas.Text) Then
            ' lblPiezas.Text is converted to a number for this comparison, so a count of 0 or 0.00
            ' is refused.
            If lblPiezas.Text > 0 Then

                Dim varFormaActual As New VariablesRF_Class
                Dim detEmbraque As DetalleEmbarque_Class
                Dim registroSurtido As RegistroSurtido_Class
                Dim _DBNew As New DBNew_Class()
                Dim sSQL, error1 As String
                Dim mdsRegistrosSurtido As DataTable
                Dim dr As DataRow
                sSQL = "  SELECT TOP 1 * FROM REGISTROSURTIDO(NOLOCK)WHERE ETIQUETAMAESTRA='" & _EscapaSQL(varFormaActual.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")) & "'"
                sSQL &= " AND IDESTADOREGISTROSURTIDO=3 AND IDDOCUMENTOSALIDA='" & _EscapaSQL(varFormaActual.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
                sSQL &= " ORDER BY FechaHoraSurtido "

                mdsRegistrosSurtido = _DBNew.ObtienConsulta(sSQL).Tables(0)
                If mdsRegistrosSurtido.Rows.Count > 0 Then
                    For Each dr In mdsRegistrosSurtido.Rows
                        ' When txtCargaCamion is empty, the shipment detail is read from this
                        ' record and its IDs are stored for ValidaListoCierre; otherwise the IDs
                        ' stored earlier by EmpaqueProducto are used.
                        If txtCargaCamion.Text = Nothing Then
                            detEmbraque = New DetalleEmbarque_Class()
                            detEmbraque.IDEmbarque = dr.Item("IDEmbarque").ToString()
                            detEmbraque.IDDetalleEmbarque = dr.Item("IDDetalleEmbarque").ToString()
                            varFormaActual.Escribe(User.Identity.Name, "IDEmbarque", CStr(dr.Item("IDEmbarque")))
                            varFormaActual.Escribe(User.Identity.Name, "IDDetalleEmbarque", CStr(dr.Item("IDDetalleEmbarque")))
                            detEmbraque.SeleccionaProceso()
                            txtCargaCamion.Text = detEmbraque.CargaCamion
                            detEmbraque = Nothing
                        End If

                        If txtIDEstadoRegistroSurtido.Text = Nothing Then
                            Dim criterio As New CriterioSurtido_Class
                            criterio.IDCompania = CType(Session("Cia"), Long)
                            criterio.IDProducto = dr.Item("IDProducto").ToString()
                            criterio.SeleccionaProceso()
                            If criterio.Pesar = "SI" Then
                                varFormaActual.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", CType(4, Integer)) 'Surtido incompleto
                                txtIDEstadoRegistroSurtido.Text = CType(4, Integer) 'Surtido incompleto
                            ElseIf txtCargaCamion.Text = "SI" Then
                                varFormaActual.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", CType(5, Integer)) 'surtido empacando
                                txtIDEstadoRegistroSurtido.Text = CType(5, Integer) 'surtido empacando
                            Else
                                varFormaActual.Escribe(User.Identity.Name, "IDEstadoRegistroSurtido", CType(7, Integer))
                                txtIDEstadoRegistroSurtido.Text = CType(7, Integer)
                            End If
                        End If

                        registroSurtido = New RegistroSurtido_Class()

                        registroSurtido.EtiquetaMaestra = varFormaActual.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")
                        registroSurtido.IDCompania = CType(Session("Cia"), Long)
                        registroSurtido.IDBodega = dr.Item("IDBodega").ToString()

                        registroSurtido.IDEstadoRegistroSurtido = CInt(varFormaActual.ObtieneValor(User.Identity.Name, "IDEstadoRegistroSurtido"))
                        ' The update is done per label (EstadoRegistroSurtidoXEtiqueta), so every
                        ' record of the packing label gets the chosen state, not just this row;
                        ' the loop body runs once.
                        registroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.EstadoRegistroSurtidoXEtiqueta)
                        If registroSurtido.Err Then
                            error1 = registroSurtido.ErrorStr
                        Else
                            InsertaEtiquetaMaestraCarga(varFormaActual.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque"))
                        End If
                        Exit For
                    Next
                Else
                    _DBNew.Dispose()
                    _DBNew = Nothing
                    error1 = "La etiqueta de empaque esta vacia"

                End If
                registroSurtido = Nothing
                detEmbraque = Nothing
                If error1 = Nothing Then
                    ' With the ModuloPackingList app setting at SI, Session("PackingList") is set
                    ' only for the duration of the ListaDeEmpaque call; the list is printed either
                    ' way.
                    If CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("ModuloPackingList").GetValue(0)) = "SI" Then
                        Session.Item("PackingList") = "SI"
                        ListaDeEmpaque()
                        Session.Item("PackingList") = Nothing
                    Else
                        ListaDeEmpaque()
                    End If

                    Dim _IDEmbarque As String
                    Dim _IDDetalleEmbarque As Integer
                    _IDEmbarque = varFormaActual.ObtieneValor(User.Identity.Name, "IDEmbarque")
                    _IDDetalleEmbarque = CInt(varFormaActual.ObtieneValor(User.Identity.Name, "IDDetalleEmbarque"))
                    ' lblMensaje is cleared so an error text set by ValidaListoCierre can be told
                    ' apart from the generic no-tasks message.
                    lblMensaje.Text = Nothing
                    If ValidaListoCierre(_IDEmbarque, _IDDetalleEmbarque) = True Then

                        ' In multi-label mode the document list is shown again while documents
                        ' remain; otherwise the flow restarts from the stored master label through
                        ' cmdAceptarEtiqMaestra_Click. In single-label mode that handler is
                        ' re-entered directly and shows the documents or a message.
                        If varFormaActual.ObtieneValor(User.Identity.Name, "EmpaqueMultipleEtiqueta") = "SI" Then
                            If ValidaCargaDoctoSalidaMultipleEtiqueta() Then
                                varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaDoctoSalida")
                                Call _ActivaPantalla("frmSolicitaDoctoSalida")
                            Else
                                txtEtiquetaMaestra.Text = varFormaActual.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")
                                ' cmdAceptarEtiqMaestra_Click shows its own screen, which is then
                                ' replaced by the master-label screen written and shown right
                                ' after.
                                Call cmdAceptarEtiqMaestra_Click(sender, e)

                                varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEtiquetaMaestra")
                                Call _ActivaPantalla("frmSolicitaEtiquetaMaestra")
                            End If
                        Else
                            txtEtiquetaMaestra.Text = varFormaActual.ObtieneValor(User.Identity.Name, "EtiquetaMaestra")
                            varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaEtiquetaMaestra")
                            Call cmdAceptarEtiqMaestra_Click(sender, e)
                        End If
                    Else
                        If lblMensaje.Text = Nothing Then
                            lblMensaje.Text = "El embarque no tiene tareas liberadas para el cierre."
                        End If
                        Call _ActivaPantalla("frmMuestraMensaje")
                    End If
                Else
                    lblMensaje.Text = error1
                    Call _ActivaPantalla("frmMuestraMensaje")
                End If
                varFormaActual = Nothing
            Else
                lblMensaje.Text = "La etiqueta de empaque esta vacia"
                Call _ActivaPantalla("frmMuestraMensaje")
            End If
        Else
            lblMensaje.Text = "La etiqueta de empaque esta vacia"
            Call _ActivaPantalla("frmMuestraMensaje")
        End If
    End Sub

    ''' <summary>
    ''' Returns from the detail view to the quantity form.
    ''' </summary>
    Protected Sub cmdAceptarVistaEtiMaestra_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarVistaEtiMaestra.Click
        frmSolicitaCantidadProducto.Visible = True
        frmVistaEtiMaestra.Visible = False
    End Sub

    ''' <summary>
    ''' Returns to the quantity screen without changing the packing type.
    ''' </summary>
    Protected Sub cmdCancelarTipoEmpaque_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarTipoEmpaque.Click
        Dim varFormaActual As New VariablesRF_Class
        varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidadProducto")
        Call _ActivaPantalla("frmSolicitaCantidadProducto")
    End Sub

    ''' <summary>
    ''' The packing-type screen opens only for a label that already holds pieces, judged from
    ''' lblPiezas as in cmdCerrarEtiqueta.
    ''' </summary>
    Protected Sub cmdTipoEmpaque_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTipoEmpaque.Click
        Dim varFormaActual As New VariablesRF_Class
        If IsNumeric(lblPiezas.Text) Then
            If lblPiezas.Text > 0 Then
                varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmTipoEmpaque")
                Call _ActivaPantalla("frmTipoEmpaque")
            Else
                lblMensaje.Text = "La etiqueta de empaque esta vacia"
                Call _ActivaPantalla("frmMuestraMensaje")
            End If

        Else
            lblMensaje.Text = "La etiqueta de empaque esta vacia"
            Call _ActivaPantalla("frmMuestraMensaje")
        End If
        varFormaActual = Nothing
    End Sub

    ''' <summary>
    ''' Binds every TipoEmpaque row to the selection list and reports whether there were any.
    ''' </summary>
    Private Function CargaTipoEmpaque() As Boolean
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String = "SELECT * FROM TipoEmpaque(NOLOCK)"
        Dim mdsLista As DataSet
        mdsLista = _DBNew.ObtienConsulta(sSQL)
        If mdsLista.Tables(0).Rows.Count > 0 Then
            dlTipoEmpaque.DataSource = mdsLista
            dlTipoEmpaque.DataBind()
            CargaTipoEmpaque = True
        Else
            CargaTipoEmpaque = False
        End If
        _DBNew.Dispose()
    End Function

    ''' <summary>
    ''' Saves the chosen packing type on the packing label, and on the document saves the guide
    ''' number as NOTA1 and the item's CommandArgument as NOTA2, in one batch of two UPDATE
    ''' statements. CommandName is inserted unquoted, so it must be the numeric IDTipoEmpaque.
    ''' Quotes are removed from the guide number rather than doubled.
    ''' </summary>
    Private Sub dlTipoEmpaque_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlTipoEmpaque.ItemCommand
        Dim varFormaActual As New VariablesRF_Class
        Dim _DBNew As New DBNew_Class()
        Dim sSQL, NumeroGuia As String
        NumeroGuia = ""

        If txtNumeroGuia.Text.Replace("'", "").Trim() <> Nothing Then
            NumeroGuia = txtNumeroGuia.Text.Replace("'", "").Trim()
        End If

        sSQL = "UPDATE EtiquetaEmpaque SET IDTipoEmpaque=" & e.CommandName & " WHERE EtiquetaEmpaque='" & _EscapaSQL(varFormaActual.ObtieneValor(User.Identity.Name, "EtiquetaEmpaque")) & "';" & vbCrLf
        sSQL = sSQL & "UPDATE DocumentoSalida SET NOTA1='" + NumeroGuia + "', NOTA2='" & _EscapaSQL(Convert.ToString(e.CommandArgument)) & "'  WHERE IDDocumentoSalida='" & _EscapaSQL(varFormaActual.ObtieneValor(User.Identity.Name, "IDDocumentoSalida")) & "'"
        _DBNew.EjecutaQuery(sSQL)
        varFormaActual.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidadProducto")
        Call _ActivaPantalla("frmSolicitaCantidadProducto")

        varFormaActual = Nothing
        _DBNew = Nothing
    End Sub

    ''' <summary>
    ''' Returns the company's VistaVisible setting. A failed query is swallowed and Nothing is
    ''' returned, which VisibleBotonVista treats as not NO, so the button stays visible.
    ''' </summary>
    Private Function VistaVisible() As String
        Dim _DBNew As New DBNew_Class()
        Dim sSQL As String = Nothing
        Dim vistaactiva As String
        Dim _variablesRF = New VariablesRF_Class
        Try

            sSQL = "Select VistaVisible from ConfiguracionCompania where IDCompania=" & Session("Cia") & vbCrLf
            vistaactiva = _DBNew.ObtienePrimerDato(sSQL)
        Catch ex As Exception

        End Try
        Return vistaactiva
    End Function
End Class
