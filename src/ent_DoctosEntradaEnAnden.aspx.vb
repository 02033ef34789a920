' Lists the pending entry documents of the reception found at a chosen warehouse dock and can
' receive a document's detail lines in full. On the first request Page_Load checks permissions,
' and IniciaCamposGrid fills the search combo and restores the last warehouse and dock saved for
' this user and page. AplicaFiltro then calls refreshGrid, which calls Recepcion to resolve the
' reception id and the company yard setting into hidden text boxes before Grid queries, binds and
' saves the values back. Recepcion and ConfiguracionBodegaCompania report failures through the
' _Err/_ErrorStr fields, and the sort choice survives postbacks in ViewState. For full receipt,
' RecibeMegaCompleto reads the document lines, RecibeCompleto handles each one, TipoIngreso picks
' one of four creation calls from the automatic flags, and Mensaje shows the matching result.
Imports System.Web.UI.WebControls

Public Class ent_DoctosEntradaEnAnden
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Error flag and text set by Recepcion and ConfiguracionBodegaCompania and read by refreshGrid
    ''' right after Recepcion returns. They are fields of the page instance, so they last only for
    ''' one request.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

    Dim designerPlaceholderDeclaration As System.Object
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Page Declarations "

#End Region

#Region " Web Form Generated Code "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Saves warehouse and dock per user under keys made of the request path plus a suffix. For a
    ''' path "/app/ent_DoctosEntradaEnAnden.aspx" the warehouse key is
    ''' "/app/ent_DoctosEntradaEnAnden.aspx.IDBodega". ObtieneValores builds the same keys, so both
    ''' methods must keep the same format.
    ''' </summary>
    Private Sub EscribeValores()

        Dim oVariablesPC As New VariablesPC_Class

        oVariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        oVariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDAnden", txtIDAnden.Text)

        ' A failed write only shows a message. The grid that was already bound stays on screen.
        If oVariablesPC.Err Then
            'There's a problem handle it here
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

        oVariablesPC = Nothing

    End Sub


    ''' <summary>
    ''' Reloads the reception whose id Recepcion put in txtIDRecepcion and enables cell 0 of the row
    ''' only when the reception state equals ConfirmacionAnden. A lookup error disables the cell and
    ''' shows the message. The id comes from the text box, not the row, so every row being bound
    ''' repeats the same query.
    ''' </summary>
    Private Sub VerificaConfirmacionAnden(ByVal e As DataGridItemEventArgs)

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        oRecepcionTransporte.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        oRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If oRecepcionTransporte.Err Then
            e.Item.Cells(0).Enabled = False
            DisplayError(Me, oRecepcionTransporte.ErrorStr, False)
        Else
            If oRecepcionTransporte.IDEstadoRecepcion = EstadoRecepcion.ConfirmacionAnden Then
                e.Item.Cells(0).Enabled = True
            Else
                e.Item.Cells(0).Enabled = False
            End If
        End If
        oRecepcionTransporte = Nothing

    End Sub


    ''' <summary>
    ''' Runs for each bound data row. Cell 0 stays enabled unless both the company setting in
    ''' txtAplicaModuloPatios and row column 10 read exactly "SI". In that case the reception state
    ''' decides. For example, setting "SI" with column 10 "NO" enables the cell, and setting "NO"
    ''' enables it whatever column 10 holds. Any other text, including empty, counts as not "SI".
    ''' The column index depends on the grid's column layout.
    ''' </summary>
    Private Sub VerificaModuloPatios(ByVal e As DataGridItemEventArgs)

        If txtAplicaModuloPatios.Text = "SI" Then
            If e.Item.Cells(10).Text = "SI" Then
                'Validamos el proceso completo
                VerificaConfirmacionAnden(e)
            Else
                e.Item.Cells(0).Enabled = True
            End If
        Else
            e.Item.Cells(0).Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' Loads the configuration for the warehouse in txtIDBodega and the company in Session("Cia"),
    ''' and copies its yard-module flag into the hidden text box that VerificaModuloPatios reads
    ''' while rows bind. This must run before Grid binds, which Recepcion ensures. On error the text
    ''' box keeps its previous value.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()

        Dim oConfiguracion As New ConfiguracionBodegaCompania_Class
        oConfiguracion.IDBodega = txtIDBodega.Text
        oConfiguracion.IDCompania = Session("Cia")
        oConfiguracion.SeleccionaProceso()

        If oConfiguracion.Err Then
            _Err = oConfiguracion.Err
            _ErrorStr = oConfiguracion.ErrorStr
        Else
            txtAplicaModuloPatios.Text = oConfiguracion.AplicaModuloPatios
        End If
        oConfiguracion = Nothing

    End Sub


    ''' <summary>
    ''' Resolves the reception at the selected dock. It counts the receptions at that dock and, only
    ''' if there is at least one, selects the reception by dock, writes its id to txtIDRecepcion and
    ''' loads the company configuration.
    ''' </summary>
    Private Sub Recepcion()

        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        ' Requires numeric warehouse text. CDbl accepts "3.0", and CInt then rounds half to even,
        ' so "2.5" becomes 2. Empty or non-numeric text raises a conversion exception that is not
        ' handled in this method.
        oRecepcionTransporte.IDBodega = CInt(CDbl(txtIDBodega.Text))
        oRecepcionTransporte.IDAnden = txtIDAnden.Text
        Dim Cuenta As Long = oRecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
        If oRecepcionTransporte.Err Then
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        Else
            If Cuenta > 0 Then
                'Obtiene el folio
                oRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                If oRecepcionTransporte.Err Then
                    _Err = oRecepcionTransporte.Err
                    _ErrorStr = oRecepcionTransporte.ErrorStr
                Else
                    ' Success clears the flags explicitly. ConfiguracionBodegaCompania may set
                    ' them again if its own lookup fails.
                    _Err = False
                    _ErrorStr = Nothing
                    txtIDRecepcion.Text = oRecepcionTransporte.IDRecepcionTransporte
                    ConfiguracionBodegaCompania()
                End If
            Else
                ' A zero count is treated as an error with its own message, so refreshGrid clears
                ' the grid instead of querying an empty reception id.
                _Err = True
                _ErrorStr = "No hay documento(s) asociado(s) al anden seleccionado"
            End If
        End If
        oRecepcionTransporte = Nothing

    End Sub


    ''' <summary>
    ''' Receives a reader that already carries the sort column and direction. Grid adds the
    ''' reception id, runs the pending-documents query, binds it, and afterwards saves the warehouse
    ''' and dock only if rows were shown.
    ''' </summary>
    Private Sub Grid(ByVal _RecepcionDoctoIngreso As RecepcionDoctoIngreso_Class)

        _RecepcionDoctoIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim


        Dim Ds As DataSet
        ' In VB, comparing a string to Nothing treats Nothing as the empty string. A blank or
        ' whitespace-only search box therefore uses the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            Ds = _RecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionPendientes)
        Else
            ' The search column is looked up by the selected index of ddlBusqueda.
            ' IniciaCamposGrid filled that combo with the same TipoComboBusqueda, so the index
            ' matches the column list.
            _RecepcionDoctoIngreso.CampoBusca = _RecepcionDoctoIngreso.ComboSeleccion(RecepcionDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso, ddlBusqueda.SelectedIndex)
            _RecepcionDoctoIngreso.ValorBusca = Trim(txtBusqueda.Text)
            Ds = _RecepcionDoctoIngreso.SeleccionaBusca(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionPendientes)
        End If


        If _RecepcionDoctoIngreso.Err Then
            DisplayError(Me, _RecepcionDoctoIngreso.ErrorStr, False)
        Else
            chkPaginacion.Enabled = True

            DGDatos.DataSource = Ds
            ' DataGrid binding throws when CurrentPageIndex is past the last page of the new data.
            ' For example, being on page 5 when a filter leaves 2 pages triggers it, so the catch
            ' retries from page 0. A second failure is not caught here.
            Try
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Saving only when rows are displayed means ObtieneValores later restores the last
                ' warehouse and dock that produced a listing. An empty result rebinds with no
                ' source so no stale rows or pager remain.
                If DGDatos.Items.Count > 0 Then
                    'Almacenamos los datos para paginaciones previas
                    EscribeValores()
                Else
                    'No hay datos que desplegar y descartamos la paginacion
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If

        cmdRecepcionCompleta.Visible = False

        If DGDatos.Items.Count > 0 Then
            cmdRecepcionCompleta.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Default listing: keeps the last column sort (document id ascending until one is chosen), and
    ''' lblSort records the document id column as the current sort while no column sort was chosen.
    ''' </summary>
    Private Sub refreshGrid()

        ' Recepcion runs first so the reception id and yard flag are current before Grid queries
        ' and binds. On failure the grid is emptied and the error text is shown.
        Dim oReader As New RecepcionDoctoIngreso_Class

        Recepcion()
        If Not _Err Then
            oReader.CampoOrdena = "RDI.IDDocumentoIngreso"
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oReader.CampoOrdena
            oReader.TipoOrdena = "ASC"
            ' ViewState holds the mapped column and direction saved by the sorting overload. Page
            ' changes, filter buttons and the paging switch all come through here and so reapply
            ' that sort.
            If ViewState("CampoOrdena") IsNot Nothing Then
                oReader.CampoOrdena = CStr(ViewState("CampoOrdena"))
                oReader.TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If

            Grid(oReader)
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            DisplayError(Me, _ErrorStr, False)
        End If

        oReader = Nothing

    End Sub


    ''' <summary>
    ''' Maps four grid sort expressions to DI-qualified columns. Any other expression is used
    ''' unchanged as the column text.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class

        Recepcion()
        If Not _Err Then
            Select Case _CampoOrdena
                Case "IDBodega"
                    oRecepcionDoctoIngreso.CampoOrdena = "DI.IDBodega"
                Case "IDTipoIngreso"
                    oRecepcionDoctoIngreso.CampoOrdena = "DI.IDTipoIngreso"
                Case "IDEstadoIngreso"
                    oRecepcionDoctoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
                Case "IDOrigen"
                    oRecepcionDoctoIngreso.CampoOrdena = "DI.IDOrigen"
                Case Else
                    oRecepcionDoctoIngreso.CampoOrdena = _CampoOrdena
            End Select

            ' lblSort holds the raw expression of the last ascending sort. Clicking "IDOrigen"
            ' three times gives ASC (lblSort = "IDOrigen"), then DESC (lblSort cleared), then ASC
            ' again. After a default listing lblSort holds "RDI.IDDocumentoIngreso", so an
            ' expression equal to that string sorts DESC on its first click.
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                oRecepcionDoctoIngreso.TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                oRecepcionDoctoIngreso.TipoOrdena = "ASC"
            End If
            ' The mapped column and direction are stored, not the raw expression, so the
            ' parameterless refreshGrid can pass them straight to the reader.
            ViewState("CampoOrdena") = oRecepcionDoctoIngreso.CampoOrdena
            ViewState("TipoOrdena") = oRecepcionDoctoIngreso.TipoOrdena

            Grid(oRecepcionDoctoIngreso)

        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            DisplayError(Me, _ErrorStr, False)
        End If

        oRecepcionDoctoIngreso = Nothing

    End Sub


    ''' <summary>
    ''' Reads back the keys written by EscribeValores into the warehouse and dock boxes. If nothing
    ''' was stored, IniciaCamposGrid's check leaves the grid unloaded.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim oVariablesPC As New VariablesPC_Class

        txtIDBodega.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDAnden.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDAnden")

        oVariablesPC = Nothing

    End Sub


    ''' <summary>
    ''' Refreshes names and reloads the grid. Without a sort column the list keeps the last column
    ''' sort, which also happens on every page change.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' Text compared with Nothing counts an empty box as missing, so clearing an id also clears
        ' its displayed name. The dock name lookup needs both the warehouse and the dock id.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If
        If txtIDAnden.Text <> Nothing Then
            txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)
        Else
            txtNombreAnden.Text = Nothing
        End If

        'Aplicamos el filtro
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

        cmdRecepcionCompleta.Visible = False

        If DGDatos.Items.Count > 0 Then
            cmdRecepcionCompleta.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Fills the search combo before anything binds, because Grid relies on its indexes. The grid
    ''' loads only when both a warehouse and a dock were restored.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim oReader As New RecepcionDoctoIngreso_Class
        oReader.ComboBusqueda(RecepcionDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso, ddlBusqueda)
        If oReader.Err Then
            DisplayError(Me, oReader.ErrorStr, False)
        Else
            'Obtiene los ultimos valores
            ObtieneValores()
            If txtIDBodega.Text <> Nothing And txtIDAnden.Text <> Nothing Then
                AplicaFiltro()
            End If
        End If
        oReader = Nothing

    End Sub

    ''' <summary>
    ''' On postbacks a cookie is removed through Seguridad_Class before validating. Valida receives
    ''' the user name, the session role and four fixed numbers. Response.Redirect with one argument
    ''' ends the request, so a denied user never reaches the rest of Page_Load.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim oSeg As New Seguridad_Class
        If Page.IsPostBack = True Then
            oSeg.EliminaCookie(Page)
        End If

        If oSeg.Valida(User.Identity.Name, Session("Rol"), 1, 2, 15, 5) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        oSeg = Nothing

    End Sub

#End Region

#Region " Variables Locales "

    ''' <summary>
    ''' Its one value is compared with the reception's IDEstadoRecepcion in
    ''' VerificaConfirmacionAnden.
    ''' </summary>
    Private Enum EstadoRecepcion
        ConfirmacionAnden = 2
    End Enum

#End Region

#Region " Eventos de la Pagina "

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included. The grid is set up only on the
    ''' first request; later requests rely on control state and on handlers that call AplicaFiltro.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
        End If

    End Sub


    ''' <summary>
    ''' The grid's sort expression is passed on, and AplicaFiltro routes any non-empty value to the
    ''' sorting overload.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        AplicaFiltro(e.SortExpression)

    End Sub


    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new index is set before reloading so Grid binds the requested page. Grid falls back
        ' to page 0 if that index no longer exists.
        DGDatos.CurrentPageIndex = e.NewPageIndex

        AplicaFiltro()

    End Sub


    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        ' Item and alternating rows both go through the yard-module check, and header rows are
        ' left alone. The footer binds after the data rows, so Items.Count is the count on the
        ' current page: with a page size of 10 and 25 rows, page 3 shows "Registros: 5".
        Select Case e.Item.ItemType
            Case ListItemType.Item
                VerificaModuloPatios(e)
            Case ListItemType.AlternatingItem
                VerificaModuloPatios(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select

    End Sub


    ''' <summary>
    ''' Reloads with the current warehouse, dock and search text while keeping the saved sort.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        AplicaFiltro()

    End Sub


    ''' <summary>
    ''' Same reload as the filter button, so confirming the selection also keeps the saved sort.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        AplicaFiltro()

    End Sub


    ''' <summary>
    ''' Switches grid paging to match the checkbox, then rebinds so the listing takes the new
    ''' setting at once.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()

    End Sub


#End Region

    Private Sub cmdRecepcionCompleta_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRecepcionCompleta.ServerClick

    End Sub

    ''' <summary>
    ''' Builds one query for the document's detail lines in this warehouse and company whose
    ''' IDEstadoIngreso is 1 or 2. The quality state falls back from the detail to the product
    ''' configuration to the entry-type configuration. The automatic flags, print level and
    ''' container type come from the product configuration when the LEFT JOIN finds a row, otherwise
    ''' from the type configuration.
    ''' </summary>
    Private Sub RecibeMegaCompleto(ByRef _IDDocumentoIngreso As String)

        'Creamos nuestro objeto de la capa de datos
        Dim oDB As New DBNew_Class
        Dim DtDatos As DataTable
        Dim i As Integer = 0

        'Construye la consulta
        Dim consulta As String = "SELECT DI.IDDetalleIngreso, ISNULL(DI.IDEstadoCalidad,ISNULL(CPI.IDEstadoCalidad,CI.IDEstadoCalidad))IDEstadoCalidad,  " '1
        consulta &= "     DI.LoteFabricante, DI.LoteProveedor, DI.NumeroPartidaOriginal, " '2
        consulta &= "	    DI.FacturaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.Observacion, " '3
        ' The quantity still to receive is requested minus received, with a null received treated
        ' as 0. For example, 100 requested and null received gives 100, and 100 requested with 40
        ' received gives 60.
        consulta &= "     DI.CantidadPedida-IsNull(DI.CantidadRecibida,0)Cantidad," '4
        consulta &= "	    ISNULL(CPI.VerificacionAutomatica,CI.VerificacionAutomatica)VerificacionAutomatica, " '5
        consulta &= "	    ISNULL(CPI.UbicacionAutomatica,CI.UbicacionAutomatica)UbicacionAutomatica, " '6
        consulta &= "	    ISNULL(CPI.ConfirmacionAutomatica,CI.ConfirmacionAutomatica)ConfirmacionAutomatica, " '7
        consulta &= "	    ISNULL(CPI.IDNivelImpresion,CI.IDNivelImpresion)IDNivelImpresionEtiqueta, " '8
        consulta &= "	    ISNULL(CPI.IDTipoContenedor,CI.IDTipoContenedor)IDTipoContenedor" '9
        consulta &= " FROM DocumentoIngreso DocI(NOLOCK)"
        consulta &= "	    INNER JOIN DetalleIngreso DI(NOLOCK)ON DocI.IDDocumentoIngreso=DI.IDDocumentoIngreso And DocI.IDCompania=DI.IDCompania"
        consulta &= "	    INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON DocI.IDBodega=CI.IDBodega AND DocI.IDCompania=CI.IDCompania And DocI.IDTipoIngreso=CI.IDTipoIngreso "
        consulta &= "	    LEFT JOIN ConfiguracionProductoIngreso CPI(NOLOCK)ON DocI.IDBodega=CPI.IDBodega AND DocI.IDCompania=CPI.IDCompania And DI.IDProducto=CPI.IDProducto"
        ' Single quotes in the document id are doubled before it goes inside the quoted literal.
        ' Val turns non-numeric warehouse text into 0 instead of throwing, and the company session
        ' value is inserted as it stands.
        consulta &= " WHERE DocI.IDDocumentoIngreso='" & Replace(_IDDocumentoIngreso, "'", "''") & "'"
        consulta &= "	    AND DocI.IDBodega=" & CLng(Val(txtIDBodega.Text.Trim))
        consulta &= "	    AND DocI.IDCompania=" & Session("Cia")
        consulta &= "	    AND DI.IDEstadoIngreso IN (1,2)"
        DtDatos = oDB.ObtienConsulta(consulta).Tables(0)

        ' The counter i advances once per iteration, so Rows(i) is always the current itemRow.
        If DtDatos.Rows.Count > 0 Then
            'Llena tan rapido como puede
            For Each itemRow As DataRow In DtDatos.Rows
                ' Columns read without an IsNull check are converted directly, so a null in any of
                ' them raises a cast exception.
                Dim IDDetalleIngreso As String = DtDatos.Rows(i).Item("IDDetalleIngreso")
                Dim IDEstadoCalidad As String = DtDatos.Rows(i).Item("IDEstadoCalidad")
                Dim Cantidad As Double = DtDatos.Rows(i).Item("Cantidad")
                ' IIf evaluates both branches and returns Object. A null column becomes Nothing,
                ' which gives an empty reference for strings and the type's default value for Date
                ' and Integer (0 for Integer).
                Dim LoteFabricante As String = IIf(DtDatos.Rows(i).IsNull("LoteFabricante"), Nothing, DtDatos.Rows(i).Item("LoteFabricante"))
                Dim LoteProveedor As String = IIf(DtDatos.Rows(i).IsNull("LoteProveedor"), Nothing, DtDatos.Rows(i).Item("LoteProveedor"))
                Dim FacturaOriginal As String = IIf(DtDatos.Rows(i).IsNull("FacturaOriginal"), Nothing, DtDatos.Rows(i).Item("FacturaOriginal"))
                Dim FechaFactura As Date = IIf(DtDatos.Rows(i).IsNull("FechaFactura"), Nothing, DtDatos.Rows(i).Item("FechaFactura"))
                Dim NumeroPartidaOriginal As Integer = IIf(DtDatos.Rows(i).IsNull("NumeroPartidaOriginal"), Nothing, DtDatos.Rows(i).Item("NumeroPartidaOriginal"))
                Dim FechaCaducidad As Date = IIf(DtDatos.Rows(i).IsNull("FechaCaducidad"), Nothing, DtDatos.Rows(i).Item("FechaCaducidad"))
                Dim Observacion As String = IIf(DtDatos.Rows(i).IsNull("Observacion"), Nothing, DtDatos.Rows(i).Item("Observacion"))
                Dim VerificacionAutomatica As String = DtDatos.Rows(i).Item("VerificacionAutomatica")
                Dim UbicacionAutomatica As String = DtDatos.Rows(i).Item("UbicacionAutomatica")
                Dim ConfirmacionAutomatica As String = DtDatos.Rows(i).Item("ConfirmacionAutomatica")
                Dim IDNivelImpresionEtiqueta As Integer = DtDatos.Rows(i).Item("IDNivelImpresionEtiqueta")
                Dim IDTipoContenedor As Integer = DtDatos.Rows(i).Item("IDTipoContenedor")
                RecibeCompleto(_IDDocumentoIngreso, IDDetalleIngreso, IDEstadoCalidad, Cantidad, LoteFabricante, LoteProveedor, FacturaOriginal, FechaFactura, NumeroPartidaOriginal, FechaCaducidad, Observacion, VerificacionAutomatica, UbicacionAutomatica, ConfirmacionAutomatica, IDNivelImpresionEtiqueta, IDTipoContenedor)
                i = i + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Receives one detail line. It uses the dock location from txtIDUbicacion, which Ubicacion
    ''' fills, and the role from the session. The whole remaining quantity is sent as a single box:
    ''' 60 units give CajaXConjunto 1 and UnidadXCaja 60.
    ''' </summary>
    Private Sub RecibeCompleto(ByRef _IDDocumentoIngreso As String, ByRef _IDDetalleIngreso As String, ByRef _IDEstadoCalidad As String, ByVal _Cantidad As Double, ByRef _LoteFabricante As String, ByRef _LoteProveedor As String, ByRef _FacturaOriginal As String, ByVal _FechaFactura As Date, ByRef _NumeroPartidaOriginal As Integer, ByRef _FechaCaducidad As Date, ByRef _Observacion As String, ByRef _VerificacionAutomatica As String, ByRef _UbicacionAutomatica As String, ByRef _ConfirmacionAutomatica As String, ByRef _IDNivelImpresionEtiqueta As Integer, ByRef _IDTipoContenedor As Integer)

        Dim oIngreso As New Ingreso_Class
        Dim Cantidad2 As Double = _Cantidad
        Dim CajaXConjunto As Integer = 1
        ' Converting the location text to Long requires a numeric value. An empty box raises a
        ' conversion exception.
        Dim IDUbicacionSugerida As Long = txtIDUbicacion.Text
        Dim IDRol As Integer = Session("Rol")
        Dim TipoMensaje As Integer = Nothing

        ' Named arguments map onto TipoIngreso. The detail id string and the warehouse text are
        ' converted to Integer and Long by its parameter types, and TipoMensaje comes back ByRef.
        TipoIngreso(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega:=txtIDBodega.Text, _IDUsuario:=User.Identity.Name, _IDTipoContenedor:=_IDTipoContenedor, _IDEstadoCalidad:=_IDEstadoCalidad, _IDArmado:=-1, _IDUbicacion:=IDUbicacionSugerida, _LoteFabricante:=_LoteFabricante, _LoteProveedor:=_LoteProveedor, _FacturaOriginal:=_FacturaOriginal, _NumeroPartidaOriginal:=_NumeroPartidaOriginal, _FechaFactura:=_FechaFactura, _FechaCaducidad:=_FechaCaducidad, _Observacion:=_Observacion, _Cantidad:=_Cantidad, _IDRol:=IDRol, _IDNivelImpresionEtiqueta:=_IDNivelImpresionEtiqueta, _CajaXConjunto:=CajaXConjunto, _UnidadXCaja:=Cantidad2, _Ingreso:=oIngreso, _TipoMensaje:=TipoMensaje, _VerificacionAutomatica:=_VerificacionAutomatica, _UbicacionAutomatica:=_UbicacionAutomatica, _ConfirmacionAutomatica:=_ConfirmacionAutomatica)

        ' TipoMensaje stays 0 when no branch in TipoIngreso ran, and Mensaje shows nothing for 0.
        If Not oIngreso.Err Then
            Mensaje(TipoMensaje)
        Else
            DisplayError(Me, oIngreso.ErrorStr, True)
        End If

        oIngreso = Nothing

    End Sub

    ''' <summary>
    ''' The flags are compared as exact "SI"/"NO" text. Verification "NO" uses the plain creation
    ''' call (code 1). "SI" with placement "NO" verifies (code 2). "SI" with placement "SI" verifies
    ''' and places (code 3) when confirmation is "NO", otherwise it also confirms (code 4). Only one
    ''' branch can match, and any other verification text does nothing.
    ''' </summary>
    Private Sub TipoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, ByRef _VerificacionAutomatica As String, ByRef _UbicacionAutomatica As String, ByRef _ConfirmacionAutomatica As String)

        If _VerificacionAutomatica = "NO" Then
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, 0, _CajaXConjunto, _UnidadXCaja, 0, 0, Nothing)
            _TipoMensaje = 1
        End If

        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "NO" Then
            VerificaNoUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
        End If

        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "SI" Then
            If _ConfirmacionAutomatica = "NO" Then
                VerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
            Else
                VerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the entry with verification and sets code 2, which Mensaje maps to the verification
    ''' message.
    ''' </summary>
    Private Sub VerificaNoUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, 0, _CajaXConjunto, _UnidadXCaja, 0, 0)
        _TipoMensaje = 2

    End Sub

    ''' <summary>
    ''' Creates the entry with verification and placement and sets code 3 for Mensaje.
    ''' </summary>
    Private Sub VerificaUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, 0, _CajaXConjunto, _UnidadXCaja, 0, 0)
        _TipoMensaje = 3

    End Sub

    ''' <summary>
    ''' Creates the entry with verification, placement and confirmation and sets code 4, which
    ''' Mensaje reports as the drag message.
    ''' </summary>
    Private Sub VerificaUbicaConfirma(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, 0, _CajaXConjunto, _UnidadXCaja, 0, 0, Nothing)
        _TipoMensaje = 4

    End Sub


    Private Sub Ubicacion()

        'Logica para obtener la ubicacion sugerida
        'Debe de ser solamente para las ubicaciones fijas
        '1) Obtener un IDUbicacion para el anden 
        Dim oUbicacionAnden As New UbicacionAnden_Class
        oUbicacionAnden.IDBodega = txtIDBodega.Text
        oUbicacionAnden.IDAnden = txtIDAnden.Text
        ' The location found for this warehouse and dock goes into txtIDUbicacion, which
        ' RecibeCompleto reads as the suggested location. On error the full-receipt button is
        ' hidden and the message is shown.
        oUbicacionAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)

        If oUbicacionAnden.Err Then
            cmdRecepcionCompleta.Visible = False

            DisplayError(Me, oUbicacionAnden.ErrorStr, False)
        Else
            txtIDUbicacion.Text = oUbicacionAnden.IDUbicacion
        End If
        oUbicacionAnden = Nothing

    End Sub

    ''' <summary>
    ''' Maps the codes 1 to 4 set by the creation wrappers to success messages. Any other value,
    ''' including 0, shows nothing.
    ''' </summary>
    Private Sub Mensaje(ByVal _TipoMensaje As Integer)

        Select Case _TipoMensaje
            Case 1
                DisplayMsg(Me, "Recibo de producto", "Ingreso de producto terminado con exito", True)
            Case 2
                DisplayMsg(Me, "Recibo de producto", "Ingreso y verificacion de producto terminado con exito", True)
            Case 3
                DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y ubicacion de producto terminado con exito", True)
            Case 4
                DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y arrastre de producto terminado con exito", True)
        End Select


    End Sub

End Class
