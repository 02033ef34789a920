' Displays pallet sets in a DataGrid, either as current records ("Vigente") or as a history of one
' chosen transaction type ("Histórico"), filtered by warehouse, company and the optional boxes on
' the form. Every user action (apply button, sorting, paging, the paging checkbox, either
' dropdown) goes through VerificaFiltro, which checks the dates. AplicaFiltro then refreshes the
' display names and picks Conjunto or Historico. Those set the sort field and direction, and Grid
' or GridHistorico copies the filters into the query object, runs Selecciona and binds the grid.
' During binding, ItemDataBound resets and sums the quantity total in txtTotalCantidad and writes
' the footer. After binding, VistaReporte applies the user's saved column visibility, keyed by the
' page path held in txtNombreReporte. lblSort carries the last sort field between postbacks so
' that a repeated header click reverses the order.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoConjunto
    Inherits System.Web.UI.Page
    Private Enum Tipo
        Vigente
        Historico
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' AplicaFiltro queries only while this box is not empty, and both grid methods convert it with
    ''' CLng. Inicializa presets it on first load.
    ''' </summary>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled from Session "Cia" in Inicializa and converted with CLng for every query and product
    ''' name lookup.
    ''' </summary>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Its state drives DGDatos.AllowPaging and is restored and saved through Common_Class per user
    ''' and page path.
    ''' </summary>
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Holds the sort expression last used in ascending order, or empty after a descending sort,
    ''' and is compared on the next sort click to toggle the direction.
    ''' </summary>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the logged-in user name on first load and used as the user key for the paging
    ''' preference.
    ''' </summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents txtIDContenedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdContenedor As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDConjunto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdConjunto As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProducto As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlTipo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdImprimir1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConfiguracion As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' When the user has no saved view, VistaReporte fills this box and txtPosiciones with
    ''' comma-joined headers and indexes of the visible columns.
    ''' </summary>
    Protected WithEvents txtNombreColumnas As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosiciones As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the page's path, which serves as the report key for VistaReporte.
    ''' </summary>
    Protected WithEvents txtNombreReporte As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdOrigen As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDestino As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Running quantity total rebuilt on every bind: reset by the header row, increased by each
    ''' data row, and read by the footer.
    ''' </summary>
    Protected WithEvents txtTotalCantidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTipoTransaccion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlTipoTransaccion As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtFechaInicial As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdFechaInicio As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaFin As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblPeriodo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAl As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDocumentoReferencia As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDocumentoReferencia As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDDocumentoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdPasillo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDLado As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdLado As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdEstadoCalidad As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreTipoContenedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoContenedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoContenedor As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtLoteProveedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteFabricante As Global.System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Requerido para el Diseñador de Web Forms de ASP.NET.
        InitializeComponent()
    End Sub

#End Region
    '------------------------------------------------------------------------------------
    '                   "V I S T A  R E P O R T E "
    '------------------------------------------------------------------------------------    
    Private Sub VistaReporte()
        ' Loads the saved column layout for this user and report and applies it to DGDatos. With
        ' no saved rows, it records the current layout in the two text boxes instead.
        Dim oVistaReporte As New VistaReporte_Class
        Dim dr As DataRow
        Dim dt As DataTable
        Dim ds As DataSet
        Dim dc As DataColumn
        Dim i As Int32 = 0

        oVistaReporte.IDUsuario = Me.User.Identity.Name.Trim
        oVistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        ' Queries the rows saved for the pair of IDUsuario and NombreReporte set above.
        ds = oVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not oVistaReporte.Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    ' Rows are read through the counter i, which moves in step with the For Each,
                    ' so each pass reads the current row's column index and flag.
                    oVistaReporte.Posicion = dt.Rows(i)("Posicion")
                    oVistaReporte.Visible = dt.Rows(i)("Visible")

                    ' Only the exact text "SI" shows the column, and any other value hides it. For
                    ' example, a row with Posicion 3 and Visible "NO" hides DGDatos.Columns(3).
                    If oVistaReporte.Visible = "SI" Then
                        DGDatos.Columns(oVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(oVistaReporte.Posicion).Visible = False
                    End If
                    i += 1
                Next
            Else
                ' With no saved layout, both boxes are cleared and rebuilt from the columns that
                ' are visible now. With columns 0 and 2 visible, only index 0, index 2 and their
                ' header texts are passed to ConcatenaCadena with a comma separator.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For i = 0 To DGDatos.Columns.Count - 1
                    If DGDatos.Columns.Item(i).Visible = True Then
                        txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(i), ",")
                        txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns.Item(i).HeaderText.Trim, ",")
                    End If
                Next
            End If
        Else
            ' On a query error the grid's columns keep whatever visibility they already had.
            Common_Class.DisplayError(Me, oVistaReporte.ErrorStr, False)
        End If

        oVistaReporte = Nothing

        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub
    '------------------------------------------------------------------------------------
    '                   "E S C R I B E   V A L O R E S "
    '------------------------------------------------------------------------------------
    Private Sub EscribeValores()
    End Sub
    '------------------------------------------------------------------------------------
    '                   "G R I D    H I S T O R I C O "
    '------------------------------------------------------------------------------------
    Private Sub GridHistorico(ByVal _HistTransConjunto As HistTransConjunto_Class)
        Dim dsDatos As DataSet

        ' AplicaFiltro only calls this after checking that txtIDBodega is not empty. The company
        ' ID comes from the session, so neither value is tested here.
        _HistTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        _HistTransConjunto.IDCompania = CLng(txtIDCompania.Text)

        ' Each optional filter is copied only when its box is not empty, leaving the query
        ' object's default for that property otherwise. Some values are trimmed and others, such
        ' as container type and side, are passed as typed.
        If txtIDConjunto.Text <> Nothing Then
            _HistTransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        End If
        If txtIDProducto.Text <> Nothing Then
            _HistTransConjunto.IDProducto = Trim(txtIDProducto.Text)
        End If
        If txtIDContenedor.Text <> Nothing Then
            _HistTransConjunto.IDContenedor = txtIDContenedor.Text.Trim
        End If
        If txtIDTipoContenedor.Text <> Nothing Then
            _HistTransConjunto.IDTipoContenedor = txtIDTipoContenedor.Text
        End If
        If txtIDEstadoCalidad.Text <> Nothing Then
            _HistTransConjunto.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim
        End If
        If txtIDPasillo.Text <> Nothing Then
            _HistTransConjunto.IDPasillo = txtIDPasillo.Text.Trim
        End If
        If txtIDLado.Text <> Nothing Then
            _HistTransConjunto.IDLado = txtIDLado.Text
        End If
        If txtIDUbicacion.Text <> Nothing Then
            ' The location filter is the only optional filter converted to a number, so CLng
            ' throws on non-numeric text.
            _HistTransConjunto.IDUbicacion = CLng(txtIDUbicacion.Text)
        End If

        If txtIDOrigen.Text <> Nothing Then
            _HistTransConjunto.IDOrigen = txtIDOrigen.Text.Trim
        End If
        If txtIDDestino.Text <> Nothing Then
            _HistTransConjunto.IDDestino = txtIDDestino.Text.Trim
        End If
        If txtIDDocumentoIngreso.Text <> Nothing Then
            _HistTransConjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        End If
        If txtFechaInicial.Text <> Nothing Then
            ' The start date gets the time parts 0,0,0 and the end date 23,59,59, so both whole
            ' days are included. Choosing the same date in both boxes covers that day from
            ' midnight to 23:59:59.
            _HistTransConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            _HistTransConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        If txtLoteProveedor.Text <> Nothing Then
            _HistTransConjunto.LoteProveedor = txtLoteProveedor.Text.Trim
        End If
        If txtLoteFabricante.Text <> Nothing Then
            _HistTransConjunto.LoteFabricante = txtLoteFabricante.Text.Trim
        End If

        ' The dropdown texts must match the items added in Inicializa exactly. A value that
        ' matches no case runs no query and leaves dsDatos as Nothing.
        Select Case ddlTipoTransaccion.SelectedValue
            Case "Crea Pallet"
                dsDatos = _HistTransConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.CreaConjunto)
            Case "Verifica Pallet"
                dsDatos = _HistTransConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.VerificaConjunto)
            Case "Verifica Pallet a Cero"
                dsDatos = _HistTransConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.VerificaConjuntoCero)
            Case "Surte Pallet"
                dsDatos = _HistTransConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.SurteConjunto)
            Case "Salida Pallet"
                dsDatos = _HistTransConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.SalidaConjunto)
        End Select

        ' Selecciona reports failure through the Err flag and ErrorStr rather than by throwing, so
        ' the flag is checked before binding.
        If _HistTransConjunto.Err Then
            Common_Class.DisplayError(Me, _HistTransConjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            ' DataBind can throw when CurrentPageIndex is past the last page, for example after a
            ' narrower filter leaves fewer rows. The Catch block returns to page 0 and binds
            ' again.
            Try
                chkPaginacion.Enabled = True
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
            Finally
                ' Runs after either binding path. EscribeValores, VistaReporte and the paging save
                ' run only when rows were bound. VistaReporte comes after DataBind, so the saved
                ' visibility is set after the header binding has run ColumnaGrid.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    VistaReporte()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    ' With no rows, the grid is rebound to no source so no old rows remain on
                    ' screen.
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If dsDatos IsNot Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    '------------------------------------------------------------------------------------
    '                   "H I S T O R I C O"
    '------------------------------------------------------------------------------------
    Private Sub Historico()
        Dim oHistTransConjunto As New HistTransConjunto_Class

        ' Default order for a fresh filter. Setting lblSort to the same name means a later click
        ' on the IDConjunto header sorts descending.
        oHistTransConjunto.CampoOrdena = "IDConjunto"
        lblSort.Text = oHistTransConjunto.CampoOrdena
        oHistTransConjunto.TipoOrdena = "ASC"

        GridHistorico(oHistTransConjunto)
        oHistTransConjunto = Nothing
    End Sub
    '------------------------------------------------------------------------------------
    '                   "H I S T O R I C O"
    '------------------------------------------------------------------------------------
    Private Sub Historico(ByVal _CampoOrdena As String)
        Dim oHistTransConjunto As New HistTransConjunto_Class

        ' Maps grid sort expressions to columns qualified with the HTC alias. Any other expression
        ' is passed through unchanged.
        Select Case _CampoOrdena
            Case "IDConjunto"
                oHistTransConjunto.CampoOrdena = "HTC.IDConjunto"
            Case "IDDocumentoIngreso"
                oHistTransConjunto.CampoOrdena = "HTC.IDDocumentoIngreso"
            Case "IDDocumentoSalida"
                oHistTransConjunto.CampoOrdena = "HTC.IDDocumentoSalida"
            Case "IDProducto"
                oHistTransConjunto.CampoOrdena = "HTC.IDProducto"
            Case "IDEstadoCalidad"
                oHistTransConjunto.CampoOrdena = "HTC.IDEstadoCalidad"
            Case "Cantidad"
                oHistTransConjunto.CampoOrdena = "HTC.Cantidad"
            Case "IDUbicacion"
                oHistTransConjunto.CampoOrdena = "HTC.IDUbicacion"
            Case Else
                oHistTransConjunto.CampoOrdena = _CampoOrdena
        End Select

        ' Toggles the direction. If lblSort is "IDConjunto" and the user clicks "Cantidad", the
        ' result is ASC and lblSort becomes "Cantidad". A second click gives DESC and clears
        ' lblSort, and a third gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oHistTransConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oHistTransConjunto.TipoOrdena = "ASC"
        End If

        GridHistorico(oHistTransConjunto)
        oHistTransConjunto = Nothing
    End Sub
    '------------------------------------------------------------------------------------
    '                   "G R I D "
    '------------------------------------------------------------------------------------
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)
        ' Mirrors GridHistorico for current records but applies no date range and has a single
        ' query option.
        Dim dsDatos As DataSet

        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        _Conjunto.IDCompania = CLng(txtIDCompania.Text)

        If txtIDConjunto.Text <> Nothing Then
            _Conjunto.IDConjunto = txtIDConjunto.Text.Trim
        End If
        If txtIDProducto.Text <> Nothing Then
            _Conjunto.IDProducto = Trim(txtIDProducto.Text)
        End If
        If txtIDContenedor.Text <> Nothing Then
            _Conjunto.IDContenedor = txtIDContenedor.Text.Trim
        End If
        If txtIDTipoContenedor.Text <> Nothing Then
            _Conjunto.IDTipoContenedor = txtIDTipoContenedor.Text
        End If

        If txtIDEstadoCalidad.Text <> Nothing Then
            _Conjunto.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim
        End If
        If txtIDPasillo.Text <> Nothing Then
            _Conjunto.IDPasillo = txtIDPasillo.Text.Trim
        End If
        If txtIDLado.Text <> Nothing Then
            _Conjunto.IDLado = txtIDLado.Text
        End If
        If txtIDUbicacion.Text <> Nothing Then
            _Conjunto.IDUbicacion = CLng(txtIDUbicacion.Text)
        End If

        If txtIDOrigen.Text <> Nothing Then
            _Conjunto.IDOrigen = txtIDOrigen.Text.Trim
        End If
        If txtIDDestino.Text <> Nothing Then
            _Conjunto.IDDestino = txtIDDestino.Text.Trim
        End If
        If txtIDDocumentoIngreso.Text <> Nothing Then
            _Conjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        End If
        If txtLoteProveedor.Text <> Nothing Then
            _Conjunto.LoteProveedor = txtLoteProveedor.Text.Trim
        End If
        If txtLoteFabricante.Text <> Nothing Then
            _Conjunto.LoteFabricante = txtLoteFabricante.Text.Trim
        End If

        ' Only one query option is used here, whatever ddlTipoTransaccion holds.
        dsDatos = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaGeneral)

        If _Conjunto.Err Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    VistaReporte()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If dsDatos IsNot Nothing Then
            dsDatos.Dispose()
        End If
        dsDatos = Nothing
    End Sub
    '------------------------------------------------------------------------------------
    '                   "C O N J U N T O "
    '------------------------------------------------------------------------------------
    Private Sub Conjunto()
        Dim oConjunto As New Conjunto_Class

        ' Default sort for current records. As in Historico, lblSort is primed so a click on that
        ' header reverses the order.
        oConjunto.CampoOrdena = "IDConjunto"
        lblSort.Text = oConjunto.CampoOrdena
        oConjunto.TipoOrdena = "ASC"

        Grid(oConjunto)
        ' The query object is disposed and then finalized only after Grid has finished with it.
        oConjunto.Dispose()
        oConjunto.Finaliza()
        oConjunto = Nothing
    End Sub
    '------------------------------------------------------------------------------------
    '                   "C O N J U N T O "
    '------------------------------------------------------------------------------------
    Private Sub Conjunto(ByVal _CampoOrdena As String)
        Dim oConjunto As New Conjunto_Class

        ' Same mapping as the history overload, but with the C alias and a different set of
        ' sortable fields, including FechaCaducidad and LoteProveedor.
        Select Case _CampoOrdena
            Case "IDConjunto"
                oConjunto.CampoOrdena = "C.IDConjunto"
            Case "IDDocumentoIngreso"
                oConjunto.CampoOrdena = "C.IDDocumentoIngreso"
            Case "IDProducto"
                oConjunto.CampoOrdena = "C.IDProducto"
            Case "IDEstadoCalidad"
                oConjunto.CampoOrdena = "C.IDEstadoCalidad"
            Case "IDUbicacion"
                oConjunto.CampoOrdena = "C.IDUbicacion"
            Case "FechaCaducidad"
                oConjunto.CampoOrdena = "C.FechaCaducidad"
            Case "LoteProveedor"
                oConjunto.CampoOrdena = "C.LoteProveedor"
            Case Else
                oConjunto.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oConjunto.TipoOrdena = "ASC"
        End If

        Grid(oConjunto)
        oConjunto.Dispose()
        oConjunto.Finaliza()
        oConjunto = Nothing
    End Sub
    '------------------------------------------------------------------------------------
    '                   "C E L D A   G R I D "
    '------------------------------------------------------------------------------------
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' The DataGrid renders an empty or null cell as "&nbsp;", and CDbl would fail on it. Such
        ' rows are left out of the total.
        If e.Item.Cells(13).Text <> "&nbsp;" Then
            ' Both the running total and the cell are rounded to nDECIMALES before adding. With
            ' two decimals, a total of "3.5" and a cell of "2.25" give 5.75. The header row resets
            ' the total earlier in the same bind, so sums never carry over between binds.
            txtTotalCantidad.Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)
        End If
    End Sub

    '------------------------------------------------------------------------------------
    '                   "C O L U M N A   G R I D "
    '------------------------------------------------------------------------------------
    Private Sub ColumnaGrid()

        ' The header binds before any data row, so this reset starts each bind's total at zero for
        ' CeldaGrid.
        txtTotalCantidad.Text = 0

        ' Columns 4 to 6 stay hidden for current records and for the create and verify
        ' transactions. They are shown only for "Surte Pallet" and "Salida Pallet". Texts matching
        ' neither group leave the columns unchanged.
        If ddlTipo.SelectedValue = "Vigente" Then
            DGDatos.Columns(4).Visible = False
            DGDatos.Columns(5).Visible = False
            DGDatos.Columns(6).Visible = False
        Else
            Select Case ddlTipoTransaccion.SelectedValue
                Case "Crea Pallet", "Verifica Pallet", "Verifica Pallet a Cero"
                    DGDatos.Columns(4).Visible = False
                    DGDatos.Columns(5).Visible = False
                    DGDatos.Columns(6).Visible = False
                Case "Surte Pallet", "Salida Pallet"
                    DGDatos.Columns(4).Visible = True
                    DGDatos.Columns(5).Visible = True
                    DGDatos.Columns(6).Visible = True
            End Select
        End If
    End Sub
    '------------------------------------------------------------------------------------
    '                   "A P L I C A   F I L T R O "
    '------------------------------------------------------------------------------------
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        ' Without a warehouse nothing is queried and only its name is cleared, so the grid keeps
        ' its previous contents.
        If txtIDBodega.Text <> Nothing Then
            ' The name boxes are refreshed from the IDs before the query, so they always reflect
            ' the IDs that produced the displayed rows.
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

            If txtIDProducto.Text <> Nothing Then
                ' The product name lookup is scoped by company as well as product ID.
                txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), Trim(txtIDProducto.Text))
            Else
                txtNombreProducto.Text = Nothing
            End If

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

            ' An empty sort expression uses the default sort of IDConjunto ascending. Only the
            ' grid's sort event passes a sort expression, so paging and the dropdowns reset the
            ' order to the default.
            If ddlTipo.SelectedValue = "Vigente" Then
                If _CampoOrdena = Nothing Then
                    Conjunto()
                Else
                    Conjunto(_CampoOrdena)
                End If
            Else
                If _CampoOrdena = Nothing Then
                    Historico()
                Else
                    Historico(_CampoOrdena)
                End If
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub
    '------------------------------------------------------------------------------------
    '                   "V E R I F I C A   F I L T R O "
    '------------------------------------------------------------------------------------
    Private Sub VerificaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        Dim bRegresa As Boolean = True
        Dim bRegresa2 As Boolean = True
        Dim dFechaInicial As Date
        Dim dFechaFinal As Date

        ' With both dates empty there is nothing to validate and the filter runs directly.
        If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
            If _CampoOrdena = Nothing Then
                AplicaFiltro()
            Else
                AplicaFiltro(_CampoOrdena)
            End If
            Exit Sub
        End If

        ' A date box that is left empty counts as valid, so only dates that were typed are
        ' checked.
        If txtFechaInicial.Text <> Nothing Then
            bRegresa = ValidaFecha(txtFechaInicial.Text.Trim)
        End If
        If txtFechaFinal.Text <> Nothing Then
            bRegresa2 = ValidaFecha(txtFechaFinal.Text.Trim)
        End If

        If bRegresa Then
            If bRegresa2 Then
                ' The dates are converted only when both are present. Otherwise both variables
                ' keep the default Date value, the comparison below is False, and the filter runs
                ' with a single date or none.
                If txtFechaInicial.Text <> Nothing AndAlso txtFechaFinal.Text <> Nothing Then
                    dFechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
                    dFechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)
                End If
                ' Equal dates pass. A start date later than the end date shows the message and
                ' runs no query.
                If Not (dFechaInicial > dFechaFinal) Then
                    If _CampoOrdena = Nothing Then
                        AplicaFiltro()
                    Else
                        AplicaFiltro(_CampoOrdena)
                    End If
                Else
                    Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
        End If
    End Sub
    '------------------------------------------------------------------------------------
    '                   "O B T I E N E    V A L O R E S "
    '------------------------------------------------------------------------------------
    Private Sub ObtieneValores()
    End Sub
    '------------------------------------------------------------------------------------
    '                   "I N I C I A L I Z A P A G I N A C I O N"
    '------------------------------------------------------------------------------------
    Private Sub InicializaPaginacion()
        ' Common_Class.IniciaPaginacion receives the user, page path and checkbox. The grid's
        ' AllowPaging then follows the checkbox state.
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    '------------------------------------------------------------------------------------
    '                   "I N I C I A L I Z A"
    '------------------------------------------------------------------------------------
    Private Sub Inicializa()
        ' Paging is set up first, so the grid's paging mode is in place before any query.
        InicializaPaginacion()

        ' "Vigente" must stay first: ddlTipo_SelectedIndexChanged treats index 0 as current
        ' records, while ColumnaGrid and AplicaFiltro compare the text "Vigente".
        ddlTipo.Items.Add("Vigente")
        ddlTipo.Items.Add("Histórico")

        ' These texts are the exact values matched in GridHistorico and ColumnaGrid.
        ddlTipoTransaccion.Items.Add("Crea Pallet")
        ddlTipoTransaccion.Items.Add("Verifica Pallet")
        ddlTipoTransaccion.Items.Add("Verifica Pallet a Cero")
        ddlTipoTransaccion.Items.Add("Surte Pallet")
        ddlTipoTransaccion.Items.Add("Salida Pallet")

        ' "Vigente" is selected by default, so the date boxes are shrunk to 1 by 1 and their
        ' picker buttons hidden. ddlTipo_SelectedIndexChanged restores them when history is
        ' chosen.
        Common_Class.CambioTamano(txtFechaInicial, 1, 1)
        cmdFechaInicio.Visible = False
        Common_Class.CambioTamano(txtFechaFinal, 1, 1)
        cmdFechaFin.Visible = False

        txtIDCompania.Text = Session.Item("Cia")
        txtNombreCompania.Text = Session.Item("CiaDesc")

        ObtieneValores()

        ' Presets the warehouse so AplicaFiltro can query without one being picked first.
        txtIDBodega.Text = 1
    End Sub
    '------------------------------------------------------------------------------------
    '                   "V A L I D A   P E R M I S O S "
    '------------------------------------------------------------------------------------
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class
        ' On postbacks the cookie is removed through Seguridad_Class before the user is validated
        ' again.
        If Me.Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        ' The user name, the session role and three fixed numbers are checked on every request.
        ' Failure redirects away from the page.
        If Not oSeguridad.Valida(Me.User.Identity.Name, Session.Item("Rol"), 1, 4, 44) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub
    '------------------------------------------------------------------------------------
    '                   "P A G E   L O A D "
    '------------------------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked on every request, postbacks included. Any exception here shows
        ' its message instead of propagating.
        Try
            ValidaPermisos()
            ' Setup runs only on the first request. No data is loaded yet: the grid is first
            ' filled when one of the event handlers calls VerificaFiltro.
            If Not Me.Page.IsPostBack Then
                lblUsuario.Text = Me.User.Identity.Name
                ' The page path becomes the report key read by VistaReporte.
                txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString

                Inicializa()

                ' The length of the set and container ID boxes is set from the session company.
                Common_Class.LongitudTextConjunto(Session.Item("Cia"), txtIDConjunto)
                Common_Class.LongitudTextConjunto(Session.Item("Cia"), txtIDContenedor)
            End If
        Catch ex As System.Exception
            Common_Class.DisplayError(Me, ex.Message, False)
        End Try
    End Sub
    '------------------------------------------------------------------------------------
    '                   "A P L I C A   F I L T R O S "
    '------------------------------------------------------------------------------------
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        VerificaFiltro()
    End Sub
    '------------------------------------------------------------------------------------
    '                           "G R I D"
    '------------------------------------------------------------------------------------
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The clicked column's SortExpression goes through the same date checks and is then mapped
        ' in Conjunto or Historico.
        VerificaFiltro(e.SortExpression)
    End Sub
    '-----------------------------------------------------------------------------------
    '                   "G R I D "
    '-----------------------------------------------------------------------------------
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding. No sort expression is passed, so the
        ' order returns to the default.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        VerificaFiltro()
    End Sub
    '------------------------------------------------------------------------------------
    '                       "G R I D "
    '------------------------------------------------------------------------------------
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' DataGrid binds the header first, then each data row, then the footer. The reset, the sum
        ' and the footer below depend on that order.
        Select Case e.Item.ItemType

            Case ListItemType.Header
                ColumnaGrid()

            Case ListItemType.AlternatingItem
                CeldaGrid(e)

            Case ListItemType.Item
                CeldaGrid(e)

            Case ListItemType.Footer 'Se generara un total de registros desplegados.  
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                ' The "Total: " label is written only when footer cell 12 is visible, while the
                ' rounded total is written to that cell either way.
                If e.Item.Cells(12).Visible = True Then
                    e.Item.Cells(2).Text = "Total: "
                End If
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES)
        End Select
    End Sub
    '------------------------------------------------------------------------------------
    '                   "P A G I N A C I O N"
    '------------------------------------------------------------------------------------
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging follows the checkbox, and then the grid is requeried so the new mode takes
        ' effect at once.
        If (chkPaginacion.Checked = False) Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        VerificaFiltro()
    End Sub

    Private Sub ddlTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlTipo.SelectedIndexChanged
        ' Index 0 is "Vigente": the date and transaction type controls are hidden and the date
        ' boxes shrunk. Any other index shows them at 22 by 70. Hiding the date boxes does not
        ' clear them, so VerificaFiltro still validates any dates left in them.
        If ddlTipo.SelectedIndex = 0 Then
            lblPeriodo.Visible = False
            Common_Class.CambioTamano(txtFechaInicial, 1, 1)
            cmdFechaInicio.Visible = False
            lblAl.Visible = False
            Common_Class.CambioTamano(txtFechaFinal, 1, 1)
            cmdFechaFin.Visible = False
            ddlTipoTransaccion.Visible = False
            lblTipoTransaccion.Visible = False
        Else
            lblPeriodo.Visible = True
            Common_Class.CambioTamano(txtFechaInicial, 22, 70)
            cmdFechaInicio.Visible = True
            lblAl.Visible = True
            Common_Class.CambioTamano(txtFechaFinal, 22, 70)
            cmdFechaFin.Visible = True
            ddlTipoTransaccion.Visible = True
            lblTipoTransaccion.Visible = True
        End If

        VerificaFiltro()
    End Sub

    Private Sub ddlTipoTransaccion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlTipoTransaccion.SelectedIndexChanged
        ' A new transaction type changes the history query and the visibility of columns 4 to 6,
        ' so the grid is requeried.
        VerificaFiltro()
    End Sub
End Class
