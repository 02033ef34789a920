' Runs a multi-grid report page: it checks access, applies filters entered in text boxes, and
' rebuilds one grid or all of them. Page_Load checks permissions and, on first load only, restores
' the saved visibility setting for each of the nine grid checkboxes. The filter buttons, paging
' and the option list all go through AplicaFiltro with a RecuperaDatos value. AplicaFiltro
' refreshes the name boxes and hands off to VerificaFecha, which calls DocumentoIngresoSalida only
' when the date pair is acceptable. The text boxes are shared state: they hold the filters and
' also the running totals that DGDatos_ItemDataBound zeroes at the header and prints in the
' footer.
Imports System.Data.SqlClient

Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Copies each non-empty filter text box onto the passed object and leaves the matching
    ''' property untouched when the box is empty. In VB, comparing a String with Nothing treats
    ''' Nothing as "", so a blank box fails the &lt;&gt; Nothing test.
    ''' </summary>
    Private Sub DocumentoIngreso(ByVal DocumentoIngreso As DocumentoIngreso_Class)

        If txtIDBodega.Text <> Nothing Then
            DocumentoIngreso.IDBodega = txtIDBodega.Text
        End If

        If txtIDCompania.Text <> Nothing Then
            DocumentoIngreso.IDCompania = txtIDCompania.Text
        End If

        If txtIDProducto.Text <> Nothing Then
            DocumentoIngreso.IDProducto = txtIDProducto.Text.Trim
        End If

        If txtIDOrigen.Text <> Nothing Then
            DocumentoIngreso.IDOrigen = txtIDOrigen.Text.Trim
        End If

        If txtIDDestino.Text <> Nothing Then
            DocumentoIngreso.IDDestino = txtIDDestino.Text.Trim
        End If

        If txtFechaInicial.Text <> Nothing Then
            ' CDate parses with the current culture, so the accepted day/month order depends on
            ' the server's locale.
            DocumentoIngreso.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        End If

        If txtFechaFinal.Text <> Nothing Then
            ' The stored end value is midnight of the day after the entered date. For example, an
            ' entered 15/03 is stored as 16/03 00:00.
            DocumentoIngreso.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))
        End If

        If txtIDTipoProducto.Text <> Nothing Then
            DocumentoIngreso.IDTipoProducto = txtIDTipoProducto.Text
        End If

        If txtIDDivisionProducto.Text <> Nothing Then
            DocumentoIngreso.IDDivisionProducto = txtIDDivisionProducto.Text
        End If

        If txtIDGrupoProducto.Text <> Nothing Then
            DocumentoIngreso.IDGrupoProducto = txtIDGrupoProducto.Text
        End If

        If txtIDFamiliaProducto.Text <> Nothing Then
            DocumentoIngreso.IDFamiliaProducto = txtIDFamiliaProducto.Text
        End If

        If txtIDLineaVenta.Text <> Nothing Then
            DocumentoIngreso.IDLineaVenta = txtIDLineaVenta.Text
        End If

        ' The sort direction is fixed here, whatever the caller or the screen holds.
        DocumentoIngreso.TipoOrdena = "Asc"

    End Sub
    ''' <summary>
    ''' Builds fresh ingreso and salida filter objects on every call, even when the chosen case uses
    ''' only one of them. It then refreshes the grids selected by iRecuperaDatos.
    ''' </summary>
    Private Sub DocumentoIngresoSalida(ByVal iRecuperaDatos As RecuperaDatos)
        Dim mDocumentoIngreso As DocumentoIngreso_Class
        mDocumentoIngreso = New DocumentoIngreso_Class

        Dim mDocumentoSalida As DocumentoSalida_Class
        mDocumentoSalida = New DocumentoSalida_Class
        DocumentoIngreso(mDocumentoIngreso)
        DocumentoSalida(mDocumentoSalida)
        Select Case iRecuperaDatos

            Case RecuperaDatos.Todos
                refresGrid1(mDocumentoIngreso)
                refreshGrid(mDocumentoIngreso)
                refreshGrid2(mDocumentoIngreso)
                refreshGrid7()
                refreshGrid8(mDocumentoIngreso)
                refreshGrid6(mDocumentoIngreso)
                refreshGrid5(mDocumentoIngreso)
                VerificaFecha3()
                refreshGrid4(mDocumentoSalida)

            Case RecuperaDatos.Grid
                refreshGrid(mDocumentoIngreso)

            Case RecuperaDatos.Grid1
                refresGrid1(mDocumentoIngreso)

            Case RecuperaDatos.Grid2
                refreshGrid2(mDocumentoIngreso)

            Case RecuperaDatos.Grid3
                VerificaFecha3()

            Case RecuperaDatos.Grid4
                refreshGrid4(mDocumentoSalida)

            Case RecuperaDatos.Grid5
                refreshGrid5(mDocumentoIngreso)

            Case RecuperaDatos.Grid6
                refreshGrid6(mDocumentoIngreso)

            Case RecuperaDatos.Grid7
                refreshGrid7()

            Case RecuperaDatos.Grid8
                refreshGrid8(mDocumentoIngreso)

            ' Any other value refreshes nothing, but the timestamp below is still updated.
            Case Else

        End Select
        lblTimeStamp.Text = Now.ToString
        mDocumentoIngreso = Nothing
        mDocumentoSalida = Nothing
    End Sub
    ''' <summary>
    ''' Checks the formats before any data is fetched: first the initial date, then the final date.
    ''' Only one error message is shown per call. Data is fetched only when both dates are blank, or
    ''' when both are present with initial &lt;= final.
    ''' </summary>
    Private Sub VerificaFecha(ByVal iRecuperaDatos As RecuperaDatos)

        Dim IsValidFecha1 As Boolean = True
        Dim IsValidFecha2 As Boolean = True
        Dim FechaIni As DateTime, FechaFin As DateTime

        If txtFechaInicial.Text <> Nothing Then
            IsValidFecha1 = ValidaFecha(txtFechaInicial.Text.Trim)
        End If

        If txtFechaFinal.Text <> Nothing Then
            IsValidFecha2 = ValidaFecha(txtFechaFinal.Text.Trim)
        End If

        If IsValidFecha1 = True Then
            If IsValidFecha2 = True Then

                ' Both bounds are present, so their order is checked. Equal dates pass. An initial
                ' 10/03 with a final 05/03 shows the ordering error instead of refreshing.
                If txtFechaInicial.Text <> Nothing And txtFechaFinal.Text <> Nothing Then

                    ' The comparison uses ConvierteFecha, while DocumentoIngreso later parses the
                    ' same text with CDate and adds a day to the end date.
                    FechaIni = ConvierteFecha(txtFechaInicial.Text.Trim)
                    FechaFin = ConvierteFecha(txtFechaFinal.Text.Trim)

                    If FechaIni <= FechaFin Then
                        DocumentoIngresoSalida(iRecuperaDatos)
                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If

                End If

                If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
                    DocumentoIngresoSalida(iRecuperaDatos)
                End If

                ' A single date is rejected rather than treated as an open-ended range.
                If txtFechaInicial.Text <> Nothing And txtFechaFinal.Text = Nothing Then
                    Common_Class.DisplayError(Me, "Falta la fecha final", False)
                End If

                If txtFechaInicial.Text = Nothing And txtFechaFinal.Text <> Nothing Then
                    Common_Class.DisplayError(Me, "Falta la fecha inicial", False)
                End If

            Else
                Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
        End If
    End Sub
    ''' <summary>
    ''' A warehouse ID is required. With one, the name boxes are refreshed from the entered IDs, and
    ''' each name is cleared when its ID is blank. This happens before the dates are validated, so
    ''' names update even when the date check then fails. Without a warehouse ID, only DGDatos is
    ''' emptied; the other grids keep what they showed and no date check runs.
    ''' </summary>
    Private Sub AplicaFiltro(ByVal iRecuperaDatos As RecuperaDatos)
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            If txtIDOrigen.Text <> Nothing Then
                txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
            Else
                txtNombreOrigen.Text = Nothing
            End If

            If txtIDDestino.Text <> Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If


            If txtIDProducto.Text <> Nothing Then
                ' The product lookup is keyed by both the company box and the trimmed product ID.
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, Trim(txtIDProducto.Text))
            Else
                txtNombreProducto.Text = Nothing
            End If


            If txtIDTipoProducto.Text <> Nothing Then
                txtNombreTipo.Text = TipoProducto_Class.readIndex(txtIDTipoProducto.Text)
            Else
                txtNombreTipo.Text = Nothing
            End If

            If txtIDDivisionProducto.Text <> Nothing Then
                txtNombreDivision.Text = EntidadABC_Class.readIndex(txtIDDivisionProducto.Text, EntidadABC_Class.Entidad.DivisionProducto)
            Else
                txtNombreDivision.Text = Nothing
            End If

            If txtIDGrupoProducto.Text <> Nothing Then
                txtNombreGrupo.Text = EntidadABC_Class.readIndex(txtIDGrupoProducto.Text, EntidadABC_Class.Entidad.GrupoProducto)
            Else
                txtNombreGrupo.Text = Nothing
            End If

            If txtIDFamiliaProducto.Text <> Nothing Then
                txtNombreFamilia.Text = EntidadABC_Class.readIndex(txtIDFamiliaProducto.Text, EntidadABC_Class.Entidad.FamiliaProducto)
            Else
                txtNombreFamilia.Text = Nothing
            End If

            If txtIDLineaVenta.Text <> Nothing Then
                txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(txtIDLineaVenta.Text, EntidadABC_Class.Entidad.LineaVenta)
            Else
                txtNombreLineaVenta.Text = Nothing
            End If

            VerificaFecha(iRecuperaDatos)

        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Each InicializaPaginacionN reads the stored preference for the current user, this page's
    ''' path and the suffix "N" into chkVisibleN. It then calls GridVisibleN to apply it. lblUsuario
    ''' must already be filled, because it supplies the user key.
    ''' </summary>
    Private Sub InicializaPaginacion8()
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible8, "8")
        GridVisible8()
    End Sub
    Private Sub InicializaPaginacion7()
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible7, "7")
        GridVisible7()
    End Sub
    Private Sub InicializaPaginacion6()
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible6, "6")
        GridVisible6()
    End Sub
    Private Sub InicializaPaginacion5()
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible5, "5")
        GridVisible5()
    End Sub
    Private Sub InicializaPaginacion4()
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible4, "4")
        GridVisible4()
    End Sub
    Private Sub InicializaPaginacion3()
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible3, "3")
        GridVisible3()
    End Sub
    Private Sub InicializaPaginacion2()
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible2, "2")
        GridVisible2()
    End Sub
    Private Sub InicializaPaginacion1()
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible1, "1")
        GridVisible1()
    End Sub
    Private Sub InicializaPaginacion()
        'Al cargar por primera vez, leo si se encuentra la preferencia de visualizar en la bd
        Common_Class.IniciaVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible, Nothing)
        GridVisible()
    End Sub
    ''' <summary>
    ''' Restores the visibility of all nine grids. It is called only on the first, non-postback
    ''' load.
    ''' </summary>
    Private Sub Inicializa()
        InicializaPaginacion()
        InicializaPaginacion1()
        InicializaPaginacion2()
        InicializaPaginacion3()
        InicializaPaginacion4()
        InicializaPaginacion5()
        InicializaPaginacion6()
        InicializaPaginacion7()
        InicializaPaginacion8()
    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included, so access is rechecked on each round trip. On a
    ''' postback, Seguridad.EliminaCookie is called before the check.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As Seguridad_Class
        Seguridad = New Seguridad_Class

        If Me.IsPostBack = True Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 4, 36) <> True Then
            ' Response.Redirect with a single argument ends the current response, so none of the
            ' page's later code runs for a user who fails the check.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing
    End Sub
    ''' <summary>
    ''' The first load fills labels and the company filter but binds no data. The grids stay empty
    ''' until a filter button is pressed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then

            ' This must be set before Inicializa, because the visibility preferences are looked up
            ' by lblUsuario.Text.
            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString
            txtNombreReporte.Text = Me.Request.Url.AbsolutePath.ToString
            ' Grids 4 and 7 get their own report names: the page path with "4" or "7" appended.
            txtNombreReporte4.Text = Me.Request.Url.AbsolutePath.ToString & "4"
            txtNombreReporte7.Text = Me.Request.Url.AbsolutePath.ToString & "7"

            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
            Inicializa()

        End If

    End Sub
    ''' <summary>
    ''' This button refreshes every grid, while cmdAplicaFiltro refreshes only DGDatos.
    ''' </summary>
    Private Sub cmdAplicaFiltroT_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltroT.ServerClick
        AplicaFiltro(RecuperaDatos.Todos)
    End Sub
    ''' <summary>
    ''' The header zeroes the total boxes. Item rows go through CeldaGrid, and the footer prints
    ''' whatever those boxes then hold. Text boxes keep their Text across postbacks, so without the
    ''' reset the totals from an earlier bind would carry into the next one.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadDisponible.Text = 0
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0
                txtTotalCantidadPorRecibir.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0

            Case ListItemType.Item
                CeldaGrid(e)

            Case ListItemType.AlternatingItem
                CeldaGrid(e)

            Case ListItemType.Footer
                ' The option value decides which footer cell gets the record count; the next cell
                ' gets "Total:", but only when at least one of the total columns 9–16 is visible.
                ' Options 3 and 6 use cells 3/4, and options 4 and 7 use cells 5/6. Any value
                ' outside 1–7 writes no labels, but the totals below are still filled.
                Select Case rblOpcion.SelectedValue
                    Case 1
                        ' For a paged DataGrid, Items holds only the rows built for the current
                        ' page, so this count is per page.
                        e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True _
                        Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If
                    Case 2
                        e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True _
                        Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If
                    Case 3
                        e.Item.Cells(3).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True _
                        Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If
                    Case 4
                        e.Item.Cells(5).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True _
                        Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If
                    Case 5
                        e.Item.Cells(7).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True _
                        Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(8).Text = "Total: "
                        End If
                    Case 6
                        e.Item.Cells(3).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True _
                        Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If
                    Case 7
                        e.Item.Cells(5).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True _
                        Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If
                End Select

                ' Each total is rounded to nDecimales places, and the resulting Double is
                ' converted implicitly to the cell text.
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalCantidadDisponible.Text), nDecimales)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDecimales)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDecimales)
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDecimales)
                e.Item.Cells(13).Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDecimales)
                e.Item.Cells(14).Text = Math.Round(CDbl(txtTotalCantidadPorRecibir.Text), nDecimales)
                e.Item.Cells(15).Text = Math.Round(CDbl(txtTotalPeso.Text), nDecimales)
                e.Item.Cells(16).Text = Math.Round(CDbl(txtTotalVolumen.Text), nDecimales)

                ' The customs-to-ordered percentage is (customs / ordered) * 100, rounded to 2
                ' places. For example, 45 customs against 60 ordered gives 75. It shows 0 when
                ' the ordered total is zero or either cell holds "&nbsp;".
                If e.Item.Cells(11).Text <> "&nbsp;" AndAlso CDbl(e.Item.Cells(11).Text) <> 0 Then
                    If e.Item.Cells(13).Text <> "&nbsp;" Then
                        e.Item.Cells(17).Text = Math.Round((e.Item.Cells(13).Text / e.Item.Cells(11).Text) * 100, 2)
                    Else
                        e.Item.Cells(17).Text = 0
                    End If
                Else
                    e.Item.Cells(17).Text = 0
                End If

        End Select
    End Sub
    ''' <summary>
    ''' The new page index must be set before rebinding. The rebind goes through AplicaFiltro, so
    ''' names and dates are rechecked, and an empty warehouse ID clears the grid instead of paging
    ''' it.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro(RecuperaDatos.Grid)
    End Sub
    ''' <summary>
    ''' Rebinding DGDatos re-runs the footer logic, which moves the count and "Total:" labels to the
    ''' cells for the newly selected option.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        AplicaFiltro(RecuperaDatos.Grid)
    End Sub
    ''' <summary>
    ''' Saves the preference under the same user, path and Nothing suffix that InicializaPaginacion
    ''' reads, then applies it at once.
    ''' </summary>
    Private Sub chkVisible_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible.CheckedChanged
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkVisible.Checked, Nothing)
        GridVisible()
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro(RecuperaDatos.Grid)
    End Sub
End Class
