' Reports received quantities, weights and volumes, grouped by document, document detail, origin,
' destination, product, or origin or destination combined with product. Clicking the filter button
' or changing the grouping option calls AplicaFiltro, which checks warehouse permission, refreshes
' the name boxes and hands off to VerificaFecha. VerificaFecha calls refreshGrid only when the
' date pair is usable. refreshGrid builds a Conjunto_Class query from the filter boxes, picks a
' sort and a query option for the grouping, binds DGDatos and sets which of its first nine columns
' show. During binding, ItemDataBound keeps running totals in three text boxes and writes them to
' the footer, while ValidaPermisos guards every request.
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Data
Imports System.DBNull
Imports System.Convert
Imports System.Data.SqlClient

Partial Class prod_CantidadConjuntoAgrupado
    Inherits System.Web.UI.Page

#Region "Variables"

    ''' <summary>
    ''' Values for Conjunto_Class.TipoConsulta; refreshGrid always sends CantidadRecibida.
    ''' </summary>
    Private Enum ConsultaCantidad
        Todos = 0
        CantidadRecibida = 1
    End Enum

    ''' <summary>
    ''' rblOpcion.SelectedValue is compared against these numbers in VistaGrid, refreshGrid and the
    ''' footer handler. The list items therefore need values 1 to 7, and any other value matches no
    ''' case in those three places.
    ''' </summary>
    Private Enum Opcion
        AgrupadoDocto = 1
        AgrupadoDetalle = 2
        AgrupadoOrigen = 3
        AgrupadoDestino = 4
        AgrupadoProducto = 5
        AgrupadoOrigenProducto = 6
        AgrupadoDestinoProducto = 7
    End Enum

#End Region

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The Web Form Designer requires this method call
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones"

#Region "Grid"
    ''' <summary>
    ''' Shows the descriptive columns 0 to 8 that belong to the chosen grouping and leaves the total
    ''' columns 9 to 11 untouched. For example, AgrupadoOrigen shows only columns 3 and 4, which are
    ''' the cells where the footer handler writes the record count and the "Total:" label for that
    ''' grouping.
    ''' </summary>
    Private Sub VistaGrid()
        Select Case rblOpcion.SelectedValue
            Case Opcion.AgrupadoDocto
                DGDatos.Columns(0).Visible = True
                DGDatos.Columns(1).Visible = True
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = True
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = False
                DGDatos.Columns(8).Visible = False
            Case Opcion.AgrupadoDetalle
                DGDatos.Columns(0).Visible = True
                DGDatos.Columns(1).Visible = True
                DGDatos.Columns(2).Visible = True
                DGDatos.Columns(3).Visible = True
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
            Case Opcion.AgrupadoOrigen
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = True
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = False
                DGDatos.Columns(6).Visible = False
                DGDatos.Columns(7).Visible = False
                DGDatos.Columns(8).Visible = False
            Case Opcion.AgrupadoDestino
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = False
                DGDatos.Columns(4).Visible = False
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = False
                DGDatos.Columns(8).Visible = False
            Case Opcion.AgrupadoProducto
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = False
                DGDatos.Columns(4).Visible = False
                DGDatos.Columns(5).Visible = False
                DGDatos.Columns(6).Visible = False
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
            Case Opcion.AgrupadoOrigenProducto
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = True
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = False
                DGDatos.Columns(6).Visible = False
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
            Case Opcion.AgrupadoDestinoProducto
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = False
                DGDatos.Columns(4).Visible = False
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Each filter is copied to the query object only when its box is not empty, because an empty
    ''' string compares equal to Nothing in VB. A skipped filter keeps whatever default
    ''' Conjunto_Class gives it. Numeric boxes are converted with CInt/CLng without a guard, so text
    ''' that is not a number raises an exception here.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oConjunto As New Conjunto_Class

        '=== Selecciona documentos ==='
        If txtIDBodega.Text <> Nothing Then
            oConjunto.IDBodega = CInt(CLng(txtIDBodega.Text))
        End If
        ' A missing session value becomes an empty string through CStr, so no company filter is
        ' set.
        If CStr(Session("Cia")) <> Nothing Then
            oConjunto.IDCompania = CInt(CLng(Session("Cia")))
        End If
        If txtIDDocumentoIngreso.Text <> Nothing Then
            oConjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        End If
        If txtIDEstadoCalidad.Text <> Nothing Then
            oConjunto.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim
        End If
        If txtIDProducto.Text <> Nothing Then
            oConjunto.IDProducto = txtIDProducto.Text.Trim
        End If
        If txtIDOrigen.Text <> Nothing Then
            oConjunto.IDOrigen = txtIDOrigen.Text.Trim
        End If
        If txtIDDestino.Text <> Nothing Then
            oConjunto.IDDestino = txtIDDestino.Text.Trim
        End If
        If txtFechaInicial.Text <> Nothing Then
            oConjunto.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        End If
        If txtFechaFinal.Text <> Nothing Then
            ' The value passed is the day after the typed final date, taken at midnight. For
            ' example, a final date of 15/03 reaches the query as 16/03 00:00.
            oConjunto.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))
        End If

        If txtIDTipoProducto.Text <> Nothing Then
            oConjunto.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        End If
        If txtIDDivisionProducto.Text <> Nothing Then
            oConjunto.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        End If
        If txtIDGrupoProducto.Text <> Nothing Then
            oConjunto.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        End If
        If txtIDFamiliaProducto.Text <> Nothing Then
            oConjunto.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        End If
        If txtIDLineaVenta.Text <> Nothing Then
            oConjunto.IDLineaVenta = CInt(txtIDLineaVenta.Text)
        End If

        oConjunto.TipoOrdena = "Asc"

        '=== Creamos Dataset ==='
        oConjunto.TipoConsulta = ConsultaCantidad.CantidadRecibida
        ' Each grouping sets its sort column list and its query option together. The sort strings
        ' name DI and DetI columns, in the same order as the columns shown for that grouping.
        Select Case rblOpcion.SelectedValue
            Case Opcion.AgrupadoDocto
                oConjunto.CampoOrdena = "DI.IDDocumentoIngreso"
                DGDatos.DataSource = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto)
            Case Opcion.AgrupadoDetalle
                oConjunto.CampoOrdena = "DI.IDDocumentoIngreso, DetI.IDDetalleIngreso, DI.IDOrigen, DI.IDDestino, DetI.IDProducto"
                DGDatos.DataSource = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle)
            Case Opcion.AgrupadoOrigen
                oConjunto.CampoOrdena = "DI.IDOrigen"
                DGDatos.DataSource = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen)
            Case Opcion.AgrupadoDestino
                oConjunto.CampoOrdena = "DI.IDDestino"
                DGDatos.DataSource = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino)
            Case Opcion.AgrupadoProducto
                oConjunto.CampoOrdena = "DetI.IDProducto"
                DGDatos.DataSource = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto)
            Case Opcion.AgrupadoOrigenProducto
                oConjunto.CampoOrdena = "DI.IDOrigen, DetI.IDProducto"
                DGDatos.DataSource = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto)
            Case Opcion.AgrupadoDestinoProducto
                oConjunto.CampoOrdena = "DI.IDDestino, DetI.IDProducto"
                DGDatos.DataSource = oConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto)
        End Select


        ' Err and ErrorStr are read after Selecciona, so a failed query is reported instead of
        ' being bound.
        If oConjunto.Err = False Then
            rblOpcion.Enabled = True
            'DATAGRID
            DGDatos.DataBind()
            '=== Si existen datos, entonces asignamos datos al datagrid ==='
            If DGDatos.Items.Count > 0 Then
                ' Column visibility is set only after a bind that produced rows. An empty result
                ' keeps the columns as they were left by the last run.
                VistaGrid()
            Else 'If DGDatos.Items.Count > 0 Then
                ' Rebinding with no source clears the rows left over from an earlier run.
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
            'DATAGRID
        Else
            ' On error the grid is not rebound, so it keeps whatever it showed before.
            Common_Class.DisplayError(Me, oConjunto.ErrorStr, False)
        End If

        ' The timestamp is updated on every run, including runs that fail.
        lblTimeStamp.Text = Now.ToString
        oConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Adds one bound row to the running totals. Cell 9 holds quantity, cell 10 weight and cell 11
    ''' volume. With nDECIMALES at 2, a running total of 10.5 plus a row value of 2.346 becomes 10.5
    ''' + 2.35, which stores "12.85".
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        'TOTAL cantidad
        If e.Item.Cells(9).Text <> "&nbsp;" Then
            ' The running totals live in the text boxes while the grid binds. They are reset
            ' on the header, added to on each item row, and written out on the footer, so that
            ' order is required. Each row value is rounded to nDECIMALES before it is added,
            ' so the footer shows the sum of the rounded values. "&nbsp;" is what an empty
            ' bound cell renders, and such cells are skipped.
            txtTotalCantidad.Text = Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        End If
        'TOTAL peso
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            ' Weight follows the same rounding and skip rule as quantity.
            txtTotalPeso.Text = Round(CDbl(txtTotalPeso.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If
        'TOTAL volumen
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            ' Volume follows the same rounding and skip rule as quantity.
            txtTotalVolumen.Text = Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If
    End Sub

    ''' <summary>
    ''' Lets refreshGrid run only when both dates are empty, or when both are well formed with the
    ''' initial date on or before the final date. In every other case exactly one message is shown,
    ''' and the initial date's format is checked before the final date's.
    ''' </summary>
    Private Sub VerificaFecha()
        Dim dtFechaInicial As Date
        Dim dtFechaFinal As Date
        ' Both flags start True, so an empty box counts as well formed. The missing-date cases are
        ' left to the branches further down.
        Dim bFechaInicial As Boolean = True
        Dim bFechaFinal As Boolean = True

        'PRODUCTO
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(Session("Cia")), txtIDProducto.Text.Trim)
        End If

        'Check si existe fecha
        If txtFechaInicial.Text <> Nothing Then
            bFechaInicial = General_Module.ValidaFecha(txtFechaInicial.Text.Trim)
        End If
        If txtFechaFinal.Text <> Nothing Then
            bFechaFinal = General_Module.ValidaFecha(txtFechaFinal.Text.Trim)
        End If

        If bFechaInicial Then
            If bFechaFinal Then
                ' For example, an initial date of 10/05 with an empty final date reaches the
                ' "Falta la fecha final" branch, and no query runs.
                If txtFechaInicial.Text <> Nothing And txtFechaFinal.Text <> Nothing Then
                    dtFechaInicial = General_Module.ConvierteFecha(txtFechaInicial.Text.Trim)
                    dtFechaFinal = General_Module.ConvierteFecha(txtFechaFinal.Text.Trim)
                    If dtFechaInicial <= dtFechaFinal Then
                        refreshGrid()
                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                ElseIf txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
                    refreshGrid()
                ElseIf txtFechaInicial.Text <> Nothing And txtFechaFinal.Text = Nothing Then
                    Common_Class.DisplayError(Me, "Falta la fecha final", False)
                Else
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
    ''' Fills every name box from its ID box, clearing the name when the ID is empty, and then runs
    ''' the date check that may refresh the grid. The warehouse permission message is held back and
    ''' handled only after that.
    ''' </summary>
    Private Sub AplicaFiltro()
        Dim sError As String

        'BODEGA
        If Trim(txtIDBodega.Text) <> Nothing Then
            ' ValidaPermisoBodega returns a message, with Nothing meaning the user may use the
            ' warehouse. Only in that case is the warehouse name looked up. On refusal the name
            ' box keeps its previous text.
            sError = General_Module.ValidaPermisoBodega(CLng(txtIDBodega.Text), CLng(Session("Cia")), User.Identity.Name)
            If sError = Nothing Then
                txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            End If
        Else
            ' With no warehouse typed there is nothing to refuse, so the message is cleared and
            ' the name emptied.
            sError = Nothing
            txtNombreBodega.Text = Nothing
        End If
        'ORIGEN
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        Else
            txtNombreOrigen.Text = Nothing
        End If
        'DESTINO
        If txtIDDestino.Text <> Nothing Then
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
        Else
            txtNombreDestino.Text = Nothing
        End If
        'ESTADO CALIDAD
        If txtIDEstadoCalidad.Text <> Nothing Then
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            txtNombreEstadoCalidad.Text = Nothing
        End If
        'PRODUCTO
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(Session("Cia")), Trim(txtIDProducto.Text))
        Else
            txtNombreProducto.Text = Nothing
        End If
        'TIPO
        If txtIDTipoProducto.Text <> Nothing Then
            ' Product type, division, group, family and sales line IDs are converted with CInt, so
            ' non-numeric text raises an exception rather than a message.
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(txtIDTipoProducto.Text))
        Else
            txtNombreTipo.Text = Nothing
        End If
        'DIVISION
        If txtIDDivisionProducto.Text <> Nothing Then
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(txtIDDivisionProducto.Text), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            txtNombreDivision.Text = Nothing
        End If
        'GRUPO
        If txtIDGrupoProducto.Text <> Nothing Then
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(txtIDGrupoProducto.Text), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            txtNombreGrupo.Text = Nothing
        End If
        'FAMILIA
        If txtIDFamiliaProducto.Text <> Nothing Then
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(txtIDFamiliaProducto.Text), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            txtNombreFamilia.Text = Nothing
        End If
        'LINEA
        If txtIDLineaVenta.Text <> Nothing Then
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)
        Else
            txtNombreLineaVenta.Text = Nothing
        End If
        '=== Fechas ==='
        VerificaFecha()

        ' VerificaFecha has already run and may have bound data for a refused warehouse. This
        ' block then clears the grid and shows the permission message.
        If sError <> Nothing Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, sError, False)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request before anything else in Page_Load. On postbacks it first removes a
    ''' cookie through EliminaCookie, then checks the user's role for this page. Response.Redirect
    ''' with a single argument ends the request, so on failure no further page code runs.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim mySeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            mySeguridad.EliminaCookie(Me.Page)
        End If

        If mySeguridad.Valida(User.Identity.Name, Session("Rol"), _
                            1, Modulos.Producto, Paginas.EstadoCantidadConjuntoAgrupado) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        mySeguridad = Nothing
    End Sub

#End Region

#End Region

#Region "Manejo de Eventos"
    ''' <summary>
    ''' The user and company fields are filled from the session only on the first request. Postbacks
    ''' keep their values through the controls' own state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

#Region "DATAGRID"
    ''' <summary>
    ''' Relies on the DataGrid raising this event for the header first, then every item, then the
    ''' footer. The header resets the totals, each item and alternating item adds its values through
    ''' CeldaGrid, and the footer reads the sums.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                '=== TOTALES ===
                txtTotalCantidad.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            ' The record count and the "Total:" label are placed in the first columns that
            ' VistaGrid shows for the grouping. For example, AgrupadoProducto writes the count in
            ' cell 7 and the label in cell 8. The label is written only if at least one total cell
            ' is visible. Items.Count here equals the number of data rows bound.
            Case ListItemType.Footer
                '=== REGISTROS ===
                Select Case rblOpcion.SelectedValue
                    Case Opcion.AgrupadoDocto
                        e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Then
                            e.Item.Cells(1).Text = "Total: "
                        End If
                    Case Opcion.AgrupadoDetalle
                        e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Then
                            e.Item.Cells(1).Text = "Total: "
                        End If
                    Case Opcion.AgrupadoOrigen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Then
                            e.Item.Cells(4).Text = "Total: "
                        End If
                    Case Opcion.AgrupadoDestino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Then
                            e.Item.Cells(6).Text = "Total: "
                        End If
                    Case Opcion.AgrupadoProducto
                        e.Item.Cells(7).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Then
                            e.Item.Cells(8).Text = "Total: "
                        End If
                    Case Opcion.AgrupadoOrigenProducto
                        e.Item.Cells(3).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Then
                            e.Item.Cells(4).Text = "Total: "
                        End If
                    Case Opcion.AgrupadoDestinoProducto
                        e.Item.Cells(5).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Then
                            e.Item.Cells(6).Text = "Total: "
                        End If
                End Select
                '=== TOTALES ===
                e.Item.Cells(9).Text = Round(CDbl(txtTotalCantidad.Text), nDECIMALES)
                ' Weight and volume totals are written the same way as quantity, rounded to
                ' nDECIMALES.
                e.Item.Cells(10).Text = Round(CDbl(txtTotalPeso.Text), nDECIMALES)
                e.Item.Cells(11).Text = Round(CDbl(txtTotalVolumen.Text), nDECIMALES)
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Changing the grouping reruns the whole filter path, including permission and date checks, so
    ''' the grid and its columns match the new option.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        AplicaFiltro()
    End Sub

#End Region

End Class
