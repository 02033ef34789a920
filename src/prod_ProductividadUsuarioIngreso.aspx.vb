' Shows, for one warehouse and company and an optional date range, how many receipt documents are
' in each state and how many set transactions of each type exist, overall and per user, plus the
' percentages of each count. Page_Load checks permissions. On first load Inicializa restores the
' saved filter and runs it, and the filter button runs it again later. VerificaFiltro checks the
' dates, AplicaFiltro looks up the warehouse name, and refreshGrid runs three counting methods in
' turn. Each counting method reports through the shared _Err/_ErrorStr fields. Percentages are
' computed and the values saved only when all three counts succeed.
Partial Public Class prod_ProductividadUsuarioIngreso
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Receipt-document states. DocumentoIngreso assigns each value to IDEstadoIngreso before
    ''' asking for the count of documents in that state.
    ''' </summary>
    Private Enum EstadoIngreso As Integer
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum

    ''' <summary>
    ''' Transaction types passed as IDTipoTransaccion to the counting calls. The numbers are sent
    ''' exactly as declared, including the out-of-sequence 41 and 21.
    ''' </summary>
    Private Enum TipoTransaccion As Integer
        CreaConjunto = 1
        VerificaConjunto = 2
        AsignaUbicacion = 3
        ConfirmaUbicacion = 4
        PorSubir = 41
        IngresoProductoUbicacion = 21
    End Enum

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Outcome of the most recent counting method, written at the end of each one and read by
    ''' refreshGrid to decide whether to continue or show _ErrorStr.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Saves the filter, company and percentage boxes under keys built from the user label, this
    ''' page's URL path and a suffix such as ".IDBodega", so each user and page keeps a separate
    ''' set. ObtieneValores reads back only the warehouse and date keys.
    ''' </summary>
    Private Sub EscribeValores()
        Dim objVariables As New VariablesPC_Class
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", Me.txtIDBodega.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", Me.txtIDCompania.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaInicial", Me.txtFechaInicial.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaFinal", Me.txtFechaFinal.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".GeneralP", Me.txtGeneralP.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".RecibidaP", Me.txtRecibidaP.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".AduanadaP", Me.txtAduanadaP.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PorConfirmarP", Me.txtPorConfirmarP.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PorSubirP", Me.txtPorSubirP.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".UbicadaP", Me.txtUbicadaP.Text)
        objVariables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IngresoProductoUbicacionP", Me.txtIngresoProductoUbicacionP.Text)

        ' Err is examined once, after all eleven writes, so a single message covers the whole
        ' batch.
        If objVariables.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    ''' <summary>
    ''' Turns each overall transaction count into a share of txtGeneral, rounded to two decimals.
    ''' For example, General 8 and Recibida 3 give 3 / 8 * 100 = 37.5, shown as "37.5%". The
    ''' per-user (U) boxes get no percentages here.
    ''' </summary>
    Private Sub PorcentajeT()
        ' With a total of zero nothing is divided and the percentage boxes are cleared.
        If CDbl(Me.txtGeneral.Text) > 0 Then
            Dim dblEntero As Double = 100
            Dim dblRecibida As Double = CDbl(Me.txtRecibida.Text) / CDbl(Me.txtGeneral.Text) * dblEntero
            Dim dblAduanada As Double = CDbl(Me.txtAduanada.Text) / CDbl(Me.txtGeneral.Text) * dblEntero
            Dim dblPorConfirmar As Double = CDbl(Me.txtPorConfirmar.Text) / CDbl(Me.txtGeneral.Text) * dblEntero
            Dim dblPorSubir As Double = CDbl(Me.txtPorSubir.Text) / CDbl(Me.txtGeneral.Text) * dblEntero
            Dim dblUbicada As Double = CDbl(Me.txtUbicada.Text) / CDbl(Me.txtGeneral.Text) * dblEntero
            Dim dblIngresoProductoUbicacion As Double = CDbl(Me.txtIngresoProductoUbicacion.Text) / CDbl(Me.txtGeneral.Text) * dblEntero

            ' The total row is always shown as 100%. The category shares are not adjusted to add
            ' up to it.
            Me.txtGeneralP.Text = CStr(Math.Round(dblEntero, 2)) & "%"

            Me.txtRecibidaP.Text = CStr(Math.Round(dblRecibida, 2)) & "%"
            Me.txtAduanadaP.Text = CStr(Math.Round(dblAduanada, 2)) & "%"
            Me.txtPorConfirmarP.Text = CStr(Math.Round(dblPorConfirmar, 2)) & "%"
            Me.txtPorSubirP.Text = CStr(Math.Round(dblPorSubir, 2)) & "%"
            Me.txtUbicadaP.Text = CStr(Math.Round(dblUbicada, 2)) & "%"
            Me.txtIngresoProductoUbicacionP.Text = CStr(Math.Round(dblIngresoProductoUbicacion, 2)) & "%"
        Else
            Me.txtGeneralP.Text = String.Empty
            Me.txtRecibidaP.Text = String.Empty
            Me.txtAduanadaP.Text = String.Empty
            Me.txtPorConfirmarP.Text = String.Empty
            Me.txtPorSubirP.Text = String.Empty
            Me.txtUbicadaP.Text = String.Empty
            Me.txtIngresoProductoUbicacionP.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Same scheme for receipt documents, dividing by txtTotal. PorRecibir feeds txtPorRecibirP,
    ''' RecibidosParcial feeds txtRecibidosParcialP, and Recibidos feeds txtRecibidosP. For example,
    ''' Total 4 and PorRecibir 1 give 25%. A total of zero clears the boxes instead of dividing.
    ''' </summary>
    Private Sub PorcentajeD()
        If CDbl(Me.txtTotal.Text) > 0 Then
            Dim dblEntero As Double = 100
            Dim dblRecibido As Double = CDbl(Me.txtPorRecibir.Text) / CDbl(Me.txtTotal.Text) * dblEntero
            Dim dblAduanado As Double = CDbl(Me.txtRecibidosParcial.Text) / CDbl(Me.txtTotal.Text) * dblEntero
            Dim dblUbicado As Double = CDbl(Me.txtRecibidos.Text) / CDbl(Me.txtTotal.Text) * dblEntero

            Me.txtTotalP.Text = CStr(Math.Round(dblEntero, 2)) & "%"

            Me.txtPorRecibirP.Text = CStr(Math.Round(dblRecibido, 2)) & "%"
            Me.txtRecibidosParcialP.Text = CStr(Math.Round(dblAduanado, 2)) & "%"
            Me.txtRecibidosP.Text = CStr(Math.Round(dblUbicado, 2)) & "%"
        Else
            Me.txtTotalP.Text = String.Empty
            Me.txtPorRecibirP.Text = String.Empty
            Me.txtRecibidosParcialP.Text = String.Empty
            Me.txtRecibidosP.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Fills the per-user (U) boxes. One TransConjunto_Class object is reused, so the warehouse,
    ''' company and dates stay set and only IDTipoTransaccion changes between calls. The first count
    ''' uses the CuentaUsuarioPorIngreso option with no transaction type set.
    ''' </summary>
    Private Sub TransConjuntoUsuario()
        Dim objConjunto As New TransConjunto_Class
        objConjunto.IDBodega = CLng(Me.txtIDBodega.Text)
        objConjunto.IDCompania = CLng(Me.txtIDCompania.Text)

        ' In VB a string compared with Nothing is treated as an empty string, so a blank box skips
        ' this and leaves the start date unset.
        If Me.txtFechaInicial.Text <> Nothing Then
            ' The start date is taken at 00:00:00 and the end date at 23:59:59, so both days are
            ' fully included.
            objConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            objConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        ' Each count runs only if the previous one set no Err. After a failure, the later boxes
        ' keep whatever text they had before.
        Me.txtGeneralU.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorIngreso)
        If Not objConjunto.Err Then
            objConjunto.IDTipoTransaccion = TipoTransaccion.CreaConjunto
            Me.txtRecibidaU.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
            If Not objConjunto.Err Then
                objConjunto.IDTipoTransaccion = TipoTransaccion.VerificaConjunto
                Me.txtAduanadaU.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
                If Not objConjunto.Err Then
                    objConjunto.IDTipoTransaccion = TipoTransaccion.AsignaUbicacion
                    Me.txtPorConfirmarU.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                    If Not objConjunto.Err Then
                        objConjunto.IDTipoTransaccion = TipoTransaccion.PorSubir
                        Me.txtPorSubirU.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                        If Not objConjunto.Err Then
                            objConjunto.IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
                            Me.txtUbicadaU.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                            If Not objConjunto.Err Then
                                objConjunto.IDTipoTransaccion = TipoTransaccion.IngresoProductoUbicacion
                                Me.txtIngresoProductoUbicacionU.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Copies the object's outcome into the page fields so refreshGrid can stop the chain and
        ' show the message.
        If Not objConjunto.Err Then
            _Err = False
            _ErrorStr = vbNullString
        Else
            _Err = True
            _ErrorStr = objConjunto.ErrorStr
        End If

        objConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Mirror of TransConjuntoUsuario for all users. It uses the CuentaTipoTransaccionIngreso
    ''' option for the total and CuentaPorTipoTransaccion for each type, writing into the boxes that
    ''' PorcentajeT later divides.
    ''' </summary>
    Private Sub TransConjuntoTipoTransaccion()
        Dim objConjunto As New TransConjunto_Class
        objConjunto.IDBodega = CLng(Me.txtIDBodega.Text)
        objConjunto.IDCompania = CLng(Me.txtIDCompania.Text)

        If Me.txtFechaInicial.Text <> Nothing Then
            objConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            objConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        ' txtGeneral becomes the denominator for PorcentajeT, so it must be filled before that
        ' method runs.
        Me.txtGeneral.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTipoTransaccionIngreso)
        If Not objConjunto.Err Then
            objConjunto.IDTipoTransaccion = TipoTransaccion.CreaConjunto
            Me.txtRecibida.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
            If Not objConjunto.Err Then
                objConjunto.IDTipoTransaccion = TipoTransaccion.VerificaConjunto
                Me.txtAduanada.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
                If Not objConjunto.Err Then
                    objConjunto.IDTipoTransaccion = TipoTransaccion.AsignaUbicacion
                    Me.txtPorConfirmar.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                    If Not objConjunto.Err Then
                        objConjunto.IDTipoTransaccion = TipoTransaccion.PorSubir
                        Me.txtPorSubir.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                        If Not objConjunto.Err Then
                            objConjunto.IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
                            Me.txtUbicada.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                            If Not objConjunto.Err Then
                                objConjunto.IDTipoTransaccion = TipoTransaccion.IngresoProductoUbicacion
                                Me.txtIngresoProductoUbicacion.Text = objConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If Not objConjunto.Err Then
            _Err = False
            _ErrorStr = vbNullString
        Else
            _Err = True
            _ErrorStr = objConjunto.ErrorStr
        End If

        objConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Counts receipt documents for the same warehouse, company and dates. It gets the total first,
    ''' then one count per EstadoIngreso value, changing only IDEstadoIngreso on the shared object
    ''' and stopping at the first Err.
    ''' </summary>
    Private Sub DocumentoIngreso()
        Dim objDocumento As New DocumentoIngreso_Class
        objDocumento.IDBodega = CLng(Me.txtIDBodega.Text)
        objDocumento.IDCompania = CLng(Me.txtIDCompania.Text)
        If Me.txtFechaInicial.Text <> Nothing Then
            objDocumento.FechaInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            objDocumento.FechaFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        ' txtTotal is the denominator PorcentajeD uses.
        Me.txtTotal.Text = objDocumento.CuentaPorCondicion(DocumentoIngreso_Class.TipoCuenta.TotalDoctos)
        If Not objDocumento.Err Then
            objDocumento.IDEstadoIngreso = EstadoIngreso.PorRecibir
            Me.txtPorRecibir.Text = objDocumento.CuentaPorCondicion(DocumentoIngreso_Class.TipoCuenta.EstadoDocumento)
            If Not objDocumento.Err Then
                objDocumento.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
                Me.txtRecibidosParcial.Text = objDocumento.CuentaPorCondicion(DocumentoIngreso_Class.TipoCuenta.EstadoDocumento)
                If Not objDocumento.Err Then
                    objDocumento.IDEstadoIngreso = EstadoIngreso.Recibido
                    Me.txtRecibidos.Text = objDocumento.CuentaPorCondicion(DocumentoIngreso_Class.TipoCuenta.EstadoDocumento)
                End If
            End If
        End If

        If Not objDocumento.Err Then
            _Err = False
            _ErrorStr = vbNullString
        Else
            _Err = True
            _ErrorStr = objDocumento.ErrorStr
        End If

        objDocumento = Nothing
    End Sub

    ''' <summary>
    ''' The order matters. The percentage methods read the boxes the three counts fill, and
    ''' EscribeValores saves their results. Only the first error met is shown, and nothing is
    ''' computed or saved after it.
    ''' </summary>
    Private Sub refreshGrid()
        DocumentoIngreso()

        If Not _Err Then
            TransConjuntoTipoTransaccion()
            If Not _Err Then
                TransConjuntoUsuario()
                If Not _Err Then
                    PorcentajeD()
                    PorcentajeT()
                    EscribeValores()
                Else
                    Common_Class.DisplayError(Me, _ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' With no warehouse entered nothing is counted and no message is shown.
    ''' </summary>
    Private Sub AplicaFiltro()
        If Me.txtIDBodega.Text <> Nothing Then
            'obtiene datos desplegados en la pantalla
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Validates the optional dates before filtering. If both are blank, validation is skipped
    ''' entirely. The start date's format is checked before the end date's, so when both are wrong
    ''' only the start-date message appears.
    ''' </summary>
    Private Sub VerificaFiltro()
        Dim dteFechaIni As DateTime
        Dim dteFechaFin As DateTime

        Dim blnValidaIni As Boolean = True
        Dim blnValidaFin As Boolean = True

        If Me.txtFechaInicial.Text = Nothing And Me.txtFechaFinal.Text = Nothing Then
            AplicaFiltro()
        Else
            If Me.txtFechaInicial.Text <> Nothing Then
                blnValidaIni = ValidaFecha(Me.txtFechaInicial.Text.Trim)
            End If
            If Me.txtFechaFinal.Text <> Nothing Then
                blnValidaFin = ValidaFecha(Me.txtFechaFinal.Text.Trim)
            End If

            If blnValidaIni Then
                If blnValidaFin Then
                    If Me.txtFechaInicial.Text <> Nothing Then dteFechaIni = ConvierteFecha(Me.txtFechaInicial.Text.Trim)
                    ' A missing end date becomes DateTime.MaxValue. A missing start date leaves
                    ' dteFechaIni at the DateTime default (MinValue), so a one-sided range always
                    ' passes the order check.
                    If Me.txtFechaFinal.Text <> Nothing Then dteFechaFin = ConvierteFecha(Me.txtFechaFinal.Text.Trim) Else dteFechaFin = DateTime.MaxValue
                    ' Equal dates are accepted and count as a single full day, once the counting
                    ' methods add the times.
                    If dteFechaIni <= dteFechaFin Then
                        AplicaFiltro()
                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Restores only the warehouse and dates saved by EscribeValores. The company is taken from the
    ''' session instead, and the saved percentages are not read back.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim objVariables As New VariablesPC_Class
        Me.txtIDBodega.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        Me.txtFechaInicial.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaInicial")
        Me.txtFechaFinal.Text = objVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaFinal")
        objVariables = Nothing
    End Sub

    ''' <summary>
    ''' The company comes from the session on every first load. The filter runs automatically only
    ''' when a saved warehouse exists, otherwise the page waits for the button.
    ''' </summary>
    Private Sub Inicializa()

        Me.txtIDCompania.Text = Session("Cia")
        Me.txtNombreCompania.Text = Session("CiaDesc")
        ObtieneValores()
        If Not Me.txtIDBodega.Text = Nothing Then
            VerificaFiltro()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, before any data is loaded. On postbacks the cookie is removed before
    ''' Valida is called. If Valida returns False, Response.Redirect sends the user to the
    ''' invalid-access page, and by default it ends the response so the rest of the request does not
    ''' run.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If

        If objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 48) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario is set only on the first load, yet EscribeValores and ObtieneValores build their
    ''' keys from it. Later requests depend on the label still holding the user name.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' Reruns the same validation and counting as the initial load, using whatever the boxes
    ''' currently contain.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        VerificaFiltro()
    End Sub

End Class
