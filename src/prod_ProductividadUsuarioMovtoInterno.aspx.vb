' Shows a report of internal inventory movements for one warehouse and company, counted by
' transaction type, with an optional date range. Page_Load checks permissions and, on first load,
' restores the user's last filter and applies it; the filter button applies it on demand.
' VerificaFiltro validates the dates, AplicaFiltro looks up the warehouse name, and refreshGrid
' runs the two counting passes, then the percentages, then saves the filter. The counting passes
' report failure through _Err and _ErrorStr. refreshGrid reads those fields before taking each
' next step.
Partial Class prod_ProductividadUsuarioMovtoInterno
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These numeric values are assigned to TransConjunto_Class.IDTipoTransaccion, so each must
    ''' equal the transaction type ID the counting class filters on. Only the ten members listed
    ''' here get their own boxes on the page.
    ''' </summary>
    Private Enum TipoTransaccion
        AjusteCero = 8
        AjusteMas = 9
        AjusteMenos = 10
        TraspasoInterno = 11
        TraspasoInternoPiezas = 12
        AjusteDiferenciaCargaCamión = 13

        EntraCalidad = 14
        SaleCalidad = 15

        ResurtidoPasilloSurtido = 20
        IngresoProductoUbicacion = 21
    End Enum

    ''' <summary>
    ''' Both counting passes overwrite these at their end and refreshGrid reads them right after
    ''' each pass, so they only ever describe the most recent pass.
    ''' </summary>
    Dim _Err As Boolean
    Dim _ErrorStr As String

#Region " Windows Form Designer generated code "

    'Required by the Web Form Designer
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método.
        'No la modifique con el editor de código.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Saves the current filter per user, keyed by the page path plus a suffix, so ObtieneValores
    ''' can restore it on the next visit. refreshGrid calls it only after both counting passes
    ''' succeed, so a filter that failed is not remembered. Err is checked once, after all four
    ''' writes.
    ''' </summary>
    Private Sub EscribeValores()
        Dim varPC As New VariablesPC_Class

        varPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        varPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)

        varPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaInicial", txtFechaInicial.Text)
        varPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaFinal", txtFechaFinal.Text)

        If varPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    Private Sub Porcentaje()
        ' Text is converted to a number at run time here. When the total is 0 the division is
        ' skipped, which avoids dividing by zero, and every percentage box is cleared.
        If txtGeneral.Text > 0 Then
            ' The overall total is the base of every ratio, so its own box always shows 100%.
            Dim dc As Double = 100

            ' Each type's share comes from the general counts, not the user counts. For example, a
            ' total of 200 with 50 entries of this type gives 50 / 200 * 100 = 25, shown as "25%".
            Dim dIngresaUbicacion As Double = (txtIngresoProductoUbicacion.Text / txtGeneral.Text) * dc
            Dim dTraspasoInterno As Double = (txtTraspasoInterno.Text / txtGeneral.Text) * dc
            Dim dTraspasoInternoPiezas As Double = (txtTraspasoInternoPiezas.Text / txtGeneral.Text) * dc
            Dim dResurtidoPasilloSurtido As Double = (txtResurtidoPasilloSurtido.Text / txtGeneral.Text) * dc
            Dim dAjusteCero As Double = (txtAjusteCero.Text / txtGeneral.Text) * dc
            Dim dAjusteMas As Double = (txtAjusteMas.Text / txtGeneral.Text) * dc
            Dim dAjusteMenos As Double = (txtAjusteMenos.Text / txtGeneral.Text) * dc
            Dim dAjusteDiferenciaCargaCamion As Double = (txtAjusteDiferenciaCargaCamion.Text / txtGeneral.Text) * dc
            Dim dEntraCalidad As Double = (txtEntraCalidad.Text / txtGeneral.Text) * dc
            Dim dSaleCalidad As Double = (txtSaleCalidad.Text / txtGeneral.Text) * dc

            ' Rounding to two decimals means a share of one movement in three shows as "33.33%".
            ' Because of that rounding, the shares need not add up to exactly 100%.
            txtGeneralP.Text = Math.Round(dc, 2) & "%"
            txtIngresoProductoUbicacionP.Text = Math.Round(dIngresaUbicacion, 2) & "%"
            txtTraspasoInternoP.Text = Math.Round(dTraspasoInterno, 2) & "%"
            txtTraspasoInternoPiezasP.Text = Math.Round(dTraspasoInternoPiezas, 2) & "%"
            txtResurtidoPasilloSurtidoP.Text = Math.Round(dResurtidoPasilloSurtido, 2) & "%"
            txtAjusteCeroP.Text = Math.Round(dAjusteCero, 2) & "%"
            txtAjusteMasP.Text = Math.Round(dAjusteMas, 2) & "%"
            txtAjusteMenosP.Text = Math.Round(dAjusteMenos, 2) & "%"
            txtAjusteDiferenciaCargaCamionP.Text = Math.Round(dAjusteDiferenciaCargaCamion, 2) & "%"
            txtEntraCalidadP.Text = Math.Round(dEntraCalidad, 2) & "%"
            txtSaleCalidadP.Text = Math.Round(dSaleCalidad, 2) & "%"
        Else
            txtGeneralP.Text = String.Empty
            txtIngresoProductoUbicacionP.Text = String.Empty
            txtTraspasoInternoP.Text = String.Empty
            txtTraspasoInternoPiezasP.Text = String.Empty
            txtResurtidoPasilloSurtidoP.Text = String.Empty
            txtAjusteCeroP.Text = String.Empty
            txtAjusteMasP.Text = String.Empty
            txtAjusteMenosP.Text = String.Empty
            txtAjusteDiferenciaCargaCamionP.Text = String.Empty
            txtEntraCalidadP.Text = String.Empty
            txtSaleCalidadP.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Fills the boxes ending in U using the counting options whose names contain "Usuario". The
    ''' steps mirror TransConjuntoTipoTransaccion. Each count runs only if every earlier count left
    ''' Err false. After the first failure the remaining U boxes keep whatever text they held
    ''' before.
    ''' </summary>
    Private Sub TransConjuntoUsuario()
        Dim TransCj As New TransConjunto_Class

        ' CLng throws on an empty or non-numeric warehouse. AplicaFiltro only calls this path
        ' after checking that the warehouse box is not empty.
        TransCj.IDBodega = CLng(txtIDBodega.Text)
        TransCj.IDCompania = CLng(txtIDCompania.Text)

        ' An empty date box leaves the property at whatever default the counting class gives it.
        ' The other bound is still applied.
        If txtFechaInicial.Text <> Nothing Then
            ' The start date is set to 00:00:00 and the end date to 23:59:59, so every movement on
            ' the final day falls inside the range.
            TransCj.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            TransCj.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        ' The total is counted before any IDTipoTransaccion is assigned, so it does not depend on
        ' a single transaction type.
        txtGeneralU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorMovtoInterno)

        If Not TransCj.Err Then

            ' The same object is reused for every count. Only IDTipoTransaccion changes between
            ' calls, so warehouse, company and dates stay the same for all of them.
            TransCj.IDTipoTransaccion = TipoTransaccion.IngresoProductoUbicacion
            txtIngresoProductoUbicacionU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

            If Not TransCj.Err Then
                TransCj.IDTipoTransaccion = TipoTransaccion.TraspasoInterno
                txtTraspasoInternoU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                If Not TransCj.Err Then
                    TransCj.IDTipoTransaccion = TipoTransaccion.TraspasoInternoPiezas
                    txtTraspasoInternoPiezasU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                    If Not TransCj.Err Then
                        TransCj.IDTipoTransaccion = TipoTransaccion.ResurtidoPasilloSurtido
                        txtResurtidoPasilloSurtidoU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
                        If Not TransCj.Err Then
                            TransCj.IDTipoTransaccion = TipoTransaccion.AjusteCero
                            txtAjusteCeroU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                            If Not TransCj.Err Then
                                TransCj.IDTipoTransaccion = TipoTransaccion.AjusteMas
                                txtAjusteMasU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
                                If Not TransCj.Err Then
                                    TransCj.IDTipoTransaccion = TipoTransaccion.AjusteMenos
                                    txtAjusteMenosU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                                    If Not TransCj.Err Then
                                        TransCj.IDTipoTransaccion = TipoTransaccion.AjusteDiferenciaCargaCamión
                                        txtAjusteDiferenciaCargaCamionU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                                        If Not TransCj.Err Then
                                            TransCj.IDTipoTransaccion = TipoTransaccion.EntraCalidad
                                            txtEntraCalidadU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)

                                            If Not TransCj.Err Then
                                                TransCj.IDTipoTransaccion = TipoTransaccion.SaleCalidad
                                                txtSaleCalidadU.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Copies the object's final error state into the page fields that refreshGrid checks.
        If Not TransCj.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = True
            _ErrorStr = TransCj.ErrorStr
        End If
        TransCj = Nothing
    End Sub

    ''' <summary>
    ''' Fills the unsuffixed boxes that Porcentaje divides. The first count, the total, goes into
    ''' txtGeneral, which is the divisor for every percentage. The rest of the flow, the nested
    ''' error chain and the date handling match TransConjuntoUsuario.
    ''' </summary>
    Private Sub TransConjuntoTipoTransaccion()
        Dim TransCj As New TransConjunto_Class

        TransCj.IDBodega = CLng(txtIDBodega.Text)
        TransCj.IDCompania = CLng(txtIDCompania.Text)

        If txtFechaInicial.Text <> Nothing Then
            TransCj.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            TransCj.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        txtGeneral.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTipoTransaccionMovtoInterno)

        If Not TransCj.Err Then
            TransCj.IDTipoTransaccion = TipoTransaccion.IngresoProductoUbicacion
            txtIngresoProductoUbicacion.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

            If Not TransCj.Err Then
                TransCj.IDTipoTransaccion = TipoTransaccion.TraspasoInterno
                txtTraspasoInterno.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                If Not TransCj.Err Then
                    TransCj.IDTipoTransaccion = TipoTransaccion.TraspasoInternoPiezas
                    txtTraspasoInternoPiezas.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                    If Not TransCj.Err Then
                        TransCj.IDTipoTransaccion = TipoTransaccion.ResurtidoPasilloSurtido
                        txtResurtidoPasilloSurtido.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
                        If Not TransCj.Err Then
                            TransCj.IDTipoTransaccion = TipoTransaccion.AjusteCero
                            txtAjusteCero.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                            If Not TransCj.Err Then
                                TransCj.IDTipoTransaccion = TipoTransaccion.AjusteMas
                                txtAjusteMas.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
                                If Not TransCj.Err Then
                                    TransCj.IDTipoTransaccion = TipoTransaccion.AjusteMenos
                                    txtAjusteMenos.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                                    If Not TransCj.Err Then
                                        TransCj.IDTipoTransaccion = TipoTransaccion.AjusteDiferenciaCargaCamión
                                        txtAjusteDiferenciaCargaCamion.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                                        If Not TransCj.Err Then
                                            TransCj.IDTipoTransaccion = TipoTransaccion.EntraCalidad
                                            txtEntraCalidad.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)

                                            If Not TransCj.Err Then
                                                TransCj.IDTipoTransaccion = TipoTransaccion.SaleCalidad
                                                txtSaleCalidad.Text = TransCj.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If Not TransCj.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = True
            _ErrorStr = TransCj.ErrorStr
        End If
        TransCj = Nothing
    End Sub

    'Sub que refresca grid
    Private Sub refreshGrid()
        ' The order matters. Porcentaje reads the boxes this first pass fills, and EscribeValores
        ' runs only when both passes succeeded. A failure in either pass shows its error text and
        ' stops there.
        TransConjuntoTipoTransaccion()
        If Not _Err Then
            TransConjuntoUsuario()
            If Not _Err Then
                Porcentaje()
                EscribeValores()
            Else
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

    End Sub

    ''' <summary>
    ''' With no warehouse entered nothing is counted and no message is shown, so the boxes keep
    ''' their earlier values.
    ''' </summary>
    Private Sub AplicaFiltro()
        If txtIDBodega.Text <> Nothing Then
            ' Refreshes the displayed warehouse name from the ID before counting.
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            refreshGrid()
        End If
    End Sub

    Private Sub VerificaFiltro()
        Dim dtFechaInicial As Date, dtFechaFinal As Date

        Dim bFechaInicialValida As Boolean = True
        Dim bFechaFinalValida As Boolean = True

        ' With no dates at all there is nothing to validate, so the filter is applied straight
        ' away.
        If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
            AplicaFiltro()
        Else
            ' Only dates that were entered are validated. An empty box counts as valid, so
            ' one-sided ranges are allowed.
            If txtFechaInicial.Text <> Nothing Then bFechaInicialValida = ValidaFecha(txtFechaInicial.Text.Trim)
            If txtFechaFinal.Text <> Nothing Then bFechaFinalValida = ValidaFecha(txtFechaFinal.Text.Trim)

            If bFechaInicialValida Then
                If bFechaFinalValida Then
                    ' Dates are converted only after both pass validation, so ConvierteFecha never
                    ' sees text that ValidaFecha rejected.
                    If txtFechaInicial.Text <> Nothing Then dtFechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
                    If txtFechaFinal.Text <> Nothing Then dtFechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)

                    ' The order check runs only when both dates are present. Equal dates pass and
                    ' count a single day. An initial date later than the final date is rejected
                    ' with a message instead of running a query.
                    If txtFechaInicial.Text = Nothing OrElse txtFechaFinal.Text = Nothing OrElse dtFechaInicial <= dtFechaFinal Then
                        AplicaFiltro()
                    Else : Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                Else : Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
                End If
            Else : Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Restores the warehouse and dates that EscribeValores saved. The company is not restored
    ''' here, because Inicializa takes it from the session.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim varPC As New VariablesPC_Class

        txtIDBodega.Text = varPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtFechaInicial.Text = varPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaInicial")
        txtFechaFinal.Text = varPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaFinal")

        varPC = Nothing
    End Sub

    ''' <summary>
    ''' The company always comes from the session, even though EscribeValores also saves it. The
    ''' filter is applied automatically only when a warehouse was restored.
    ''' </summary>
    Private Sub Inicializa()
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        ObtieneValores()
        If txtIDBodega.Text <> Nothing Then
            VerificaFiltro()
        End If
    End Sub

    'Valida permisos
    Private Sub ValidaPermisos()
        ' On a postback the cookie is removed before the check runs. As a result Valida is
        ' evaluated afresh for this user and session role on every request.
        Dim sCookie As New Seguridad_Class

        If Page.IsPostBack Then
            sCookie.EliminaCookie(Page)
        End If

        ' A failed check redirects away, so nothing else on the page is reached for that user.
        If Not sCookie.Valida(User.Identity.Name, Session("Rol"), 1, 4, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        sCookie = Nothing
    End Sub


    ''' <summary>
    ''' Permissions are checked on every request. The user label and the restored filter are set
    ''' only on the first load. On postbacks both keep the values the controls carry over from the
    ''' previous request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Toma el usuario que entró
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' Reapplies the filter using whatever the user has typed into the boxes now.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        VerificaFiltro()
    End Sub
End Class
