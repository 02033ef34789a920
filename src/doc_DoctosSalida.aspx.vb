' The page lists outbound warehouse documents for the session's company and a chosen warehouse,
' with search, column sorting and optional paging, and sends the checked documents to TMS.
' Page_Load checks permissions on every request; on first load it restores the user's saved
' warehouse, search and paging settings, fills the grid, and shows the TMS export controls if the
' company is linked. Sorting, paging, the filter button and the paging toggle all go through
' AplicaFiltro, which chooses a refreshGrid overload, and that overload calls Grid to bind the
' DataGrid and save settings. ViewState carries the active sort between postbacks, and lblSort
' remembers the last column sorted ascending. The export builds every checked document in memory,
' sends them all in one call, and marks them exported only when that call returns "1".
Imports System.Web.UI.WebControls
Imports LORSANIX.TMS
Partial Public Class doc_DoctosSalida
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Interfaz()
        Dim _Interfaz As New Interfaz_Class
        _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.CatalogoDestinoImportacion, "", Nothing)
        _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.CatalogoOrigenImportacion, "", Nothing)
        _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.CatalogoProductoImportacion, "", Nothing)
        _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaImportacion, "", Nothing)
    End Sub

    ''' <summary>
    ''' Saves the warehouse ID per user (the name kept in lblUsuario) under the page path plus
    ''' ".IDBodega". ObtieneValores reads back the same key on the next first load. A failed write
    ''' only shows a message.
    ''' </summary>
    Private Sub EscribeValores()
        Dim VariablesPC As New VariablesPC_Class

        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtBodegaID.Text)

        If VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' The caller has already set the sort column and direction. This method adds the warehouse and
    ''' session company, then runs either the plain select or the search select. The search column
    ''' is taken from the dropdown's selected index through ComboSeleccion. CLng on the warehouse
    ''' text relies on AplicaFiltro having checked that it is numeric.
    ''' </summary>
    Private Sub Grid(ByVal _DocumentoSalida As DocumentoSalida_Class)
        Dim _Datos As DataSet

        _DocumentoSalida.IDBodega = CLng(txtBodegaID.Text)
        _DocumentoSalida.IDCompania = CLng(Session("Cia"))
        ' Trim makes a box holding only spaces count as empty, so such input lists every document
        ' instead of searching.
        If Trim(txtBusqueda.Text) = vbNullString Then
            _Datos = _DocumentoSalida.Selecciona()
        Else
            _DocumentoSalida.CampoBusca = _DocumentoSalida.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _DocumentoSalida.ValorBusca = Trim(txtBusqueda.Text)
            _Datos = _DocumentoSalida.SeleccionaBusca()
        End If

        If _DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = _Datos
            ' A DataGrid throws when CurrentPageIndex lies past the last page of the new data, for
            ' example after a narrower search. The catch then rebinds from page 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Settings are saved only when rows are shown. A warehouse that returns nothing is
                ' therefore not remembered, and the grid is cleared instead.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ' Runs on both the error and the success path, so the data set is released after every
        ' load.
        If Not _Datos Is Nothing Then
            _Datos.Dispose()
            _Datos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The export button and the grid's first column are shown only when VinculadoTMS is exactly
    ''' "SI". If loading the configuration fails, both keep the visibility they already had.
    ''' </summary>
    Private Sub ValidaConfiguracionCompania()
        Dim _ConfiguracionCompania As New ConfiguracionCompania_Class
        _ConfiguracionCompania.IDCompania = CLng(Session("Cia"))
        _ConfiguracionCompania.SeleccionaProceso()
        If Not _ConfiguracionCompania.Err Then
            If _ConfiguracionCompania.VinculadoTMS = "SI" Then
                cmdExportaTMS.Visible = True
                DGDatos.Columns(0).Visible = True
            Else
                cmdExportaTMS.Visible = False
                DGDatos.Columns(0).Visible = False
            End If
        End If
        _ConfiguracionCompania = Nothing
    End Sub

    ''' <summary>
    ''' Uses IDDocumentoSalida ascending unless a header click has stored a sort in ViewState.
    ''' lblSort is seeded only when nothing is stored, so a first click whose sort expression is
    ''' IDDocumentoSalida sorts descending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DocumentoSalida As New DocumentoSalida_Class

        _DocumentoSalida.CampoOrdena = "IDDocumentoSalida"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DocumentoSalida.CampoOrdena
        _DocumentoSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DocumentoSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DocumentoSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_DocumentoSalida)

        _DocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Maps three header expressions to "DS."-qualified names and passes all others through
    ''' unchanged. lblSort compares the raw expression to toggle direction. Clicking IDBodega gives
    ''' ASC and sets lblSort to "IDBodega"; a second click gives DESC and clears lblSort; a third
    ''' click gives ASC again. ViewState keeps the mapped name, so paging and filtering keep this
    ''' sort.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DocumentoSalida As New DocumentoSalida_Class

        Dim _Datos As DataSet
        Select Case _CampoOrdena
            Case "IDBodega"
                _DocumentoSalida.CampoOrdena = "DS.IDBodega"
            Case "IDTipoSalida"
                _DocumentoSalida.CampoOrdena = "DS.IDTipoSalida"
            Case "IDDestino"
                _DocumentoSalida.CampoOrdena = "DS.IDDestino"
            Case Else
                _DocumentoSalida.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            _DocumentoSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DocumentoSalida.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _DocumentoSalida.CampoOrdena
        ViewState("TipoOrdena") = _DocumentoSalida.TipoOrdena
        Grid(_DocumentoSalida)

        _DocumentoSalida = Nothing
        If Not _Datos Is Nothing Then
            _Datos.Dispose()
            _Datos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Restores the paging check box from the settings stored for this user and page, then sets
    ''' AllowPaging to match. Grid writes the check box state back after each successful load.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' Fills the search dropdown first. Only when that succeeds are the saved search column, text
    ''' and paging restored. This must run before InicializaForma, because Grid reads ddlBusqueda
    ''' and txtBusqueda.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _DocumentoSalida As New DocumentoSalida_Class
        _DocumentoSalida.ComboBusqueda(ddlBusqueda)

        If _DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        _DocumentoSalida = Nothing

    End Sub

    ''' <summary>
    ''' Every refresh path ends here: first load, sort, page change, filter button and paging
    ''' toggle. The warehouse check and the description lookup therefore run before each grid load.
    ''' A sort expression goes to the toggling overload.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        ' Nothing is loaded while no warehouse is set. A non-numeric value is refused with a
        ' message.
        If txtBodegaID.Text <> Nothing Then
            If Not IsNumeric(txtBodegaID.Text) Then
                Common_Class.DisplayError(Me, "La bodega debe ser numerica", False)
                Return
            End If
            txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))
            ' In Visual Basic an empty string compares equal to Nothing. An empty sort expression
            ' therefore also keeps the last column sort.
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Falls back to warehouse 1 when no value was stored for this user and page. The integer is
    ''' converted implicitly to the text "1".
    ''' </summary>
    Private Sub ObtieneValores()
        Dim VariablesPC As New VariablesPC_Class

        txtBodegaID.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")

        If txtBodegaID.Text = vbNullString Then
            txtBodegaID.Text = 1
        End If
        VariablesPC = Nothing

    End Sub

    Private Sub InicializaForma()
        ObtieneValores()

        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, where the cookie is deleted first. Without
    ''' access, Response.Redirect ends the response, so the rest of Page_Load does not run. With
    ''' access, the New button appears only when the role also has the Alta operation.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Catalogo_Class.TipoCatalogo.ModuloVentas, Submodulo_Class.TipoSubmodulo.EntradasSalidas, Menu_Class.TipoMenu.DoctosSalida) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdNew.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Catalogo_Class.TipoCatalogo.ModuloVentas, Submodulo_Class.TipoSubmodulo.EntradasSalidas, Menu_Class.TipoMenu.DoctosSalida, Operacion_class.TipoOperacion.Alta)
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario is filled before anything else, because every stored setting is keyed by it. On
    ''' postbacks nothing reloads here; the event handlers rebind the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()

            InicializaForma()
            ValidaConfiguracionCompania()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index must be set before rebinding, because Grid binds at CurrentPageIndex.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Saves the chosen search column and text first. The grid reloads only when that save reports
    ''' success, so a failed save leaves the current list in place.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim _EscribeBusqueda As Boolean

        _EscribeBusqueda = Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text)
        If _EscribeBusqueda = True Then
            AplicaFiltro()
        End If

    End Sub

    ''' <summary>
    ''' The footer is bound after all data rows, so Items.Count is final here. With paging on, it
    ''' counts only the rows of the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Rebinding through AplicaFiltro lets Grid store the new paging choice for this user and page.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Walks the rendered grid rows. For each checked row it loads the document, the company's TMS
    ''' billing scheme, the destination client and the detail lines, then appends one TMS document.
    ''' Errors build up in _LineaError, and any error blocks the send. Either all checked documents
    ''' go out in one AgregaDocumentos call, or none do.
    ''' </summary>
    Private Sub cmdExportaTMS_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExportaTMS.ServerClick
        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim _ClienteDestino As New ClienteDestino_Class
        Dim _ListaDocumentosSalida As New List(Of TMS.Documento_Class)
        Dim _ListaDetalle As New List(Of TMS.DetalleDocumento_Class)
        Dim _Producto As New Producto_Class
        Dim _IDDocumentoSalida As String
        Dim _TotalFacturar As Double = 0
        Dim _LineaError As String = Nothing
        Dim _ActualizaTMS As New TMS.ActualizaBitacora
        Dim _Datos As DataSet
        Dim _Primera As Integer = 0
        Dim _Segunda As Integer = 0
        Dim _total As Long = DGDatos.Items.Count
        Dim _IDEsquemaFacturacion As Integer
        Dim _Datos1 As DataSet
        Dim _IDUnidadVenta As Integer
        Dim _InOut As Double
        Dim _Ckb As Boolean = False
        Dim _Volumen As Double
        Dim _CantidadRequerida As Double
        Dim IsNull As Boolean

        ' Only rows rendered in the grid are visited, so with paging on only checks on the current
        ' page count.
        For Rec As Long = 0 To _total - 1
            If CType(DGDatos.Items(CInt(Rec)).FindControl("Ckb"), CheckBox).Checked = True Then
                _Ckb = True
                ' The document ID is the text of the row's Hiper1 link.
                _IDDocumentoSalida = CType(DGDatos.Items(CInt(Rec)).FindControl("Hiper1"), HyperLink).Text
                _DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
                _DocumentoSalida.SeleccionaProceso()

                ' The billing scheme is fetched again for each checked row. When none exists,
                ' _LineaError is set and the whole send is blocked.
                _Datos1 = _ActualizaTMS.RegresaEsquemaFacturacion(Session("Cia"))
                If _Datos1 Is Nothing Then
                    _LineaError = "La compañia no tiene configurado un esquema de facturacion en TMS"
                Else
                    'llenar campos para exportacion
                    If Not _DocumentoSalida.Err Then
                        _ClienteDestino.IDClienteDestino = _DocumentoSalida.IDClienteDestino
                        _ClienteDestino.SeleccionaLlave()

                        If Not _ClienteDestino.Err Then
                            ' Only the first row of the scheme result supplies the scheme and the
                            ' sale unit.
                            _IDEsquemaFacturacion = CInt(_Datos1.Tables(0).Rows(0).Item("IDEsquema"))
                            _IDUnidadVenta = CInt(_Datos1.Tables(0).Rows(0).Item("IDUnidadVenta"))
                            _ListaDocumentosSalida.Add(New TMS.Documento_Class)
                            ' _Primera indexes the document just added, so the following
                            ' assignments fill that document.
                            _Primera = _ListaDocumentosSalida.Count - 1
                            _ListaDocumentosSalida(_Primera).fechaHoraEntrada = _DocumentoSalida.FechaDocumento
                            _ListaDocumentosSalida(_Primera).fechaEntrega = _DocumentoSalida.FechaFin 'Por el momento
                            _ListaDocumentosSalida(_Primera).IDBodega = CLng(txtBodegaID.Text)
                            _ListaDocumentosSalida(_Primera).IDClienteRemitente = Session("Cia")
                            _ListaDocumentosSalida(_Primera).IDClienteDestino = _ClienteDestino.IDClienteDestino
                            _ListaDocumentosSalida(_Primera).IDDestinatario = _DocumentoSalida.IDDestino
                            _ListaDocumentosSalida(_Primera).IDLocalidad = _ActualizaTMS.RegresaLocalidad(_DocumentoSalida.IDDestino)
                            _ListaDocumentosSalida(_Primera).Documento = _DocumentoSalida.IDDocumentoSalida
                            _ListaDocumentosSalida(_Primera).IDUnidadVenta = _IDUnidadVenta
                            _ListaDocumentosSalida(_Primera).Observaciones = _DocumentoSalida.Observacion
                            _ListaDocumentosSalida(_Primera).IDTipoDocumento = 1
                            _InOut = CDbl(_ActualizaTMS.regresaInOut(Session("Cia")))
                            _ListaDocumentosSalida(_Primera).inout = _InOut
                            _ListaDocumentosSalida(_Primera).IDEstatusDocumento = 1 'Stand By
                            _ListaDocumentosSalida(_Primera).EsquemaFacturacion = _IDEsquemaFacturacion
                            _ListaDocumentosSalida(_Primera).FechaCancelacion = _DocumentoSalida.FechaFin
                            _ListaDocumentosSalida(_Primera).Delivery = _DocumentoSalida.DocumentoReferencia
                            _ListaDocumentosSalida(_Primera).Categoria = _DocumentoSalida.DocumentoAlternativo

                            _DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
                            _Datos = _DetalleSalida.Selecciona
                            If Not _DetalleSalida.Err Then
                                ' A new detail list and a zeroed total for each document, so each
                                ' document carries only its own lines.
                                _ListaDetalle = New List(Of TMS.DetalleDocumento_Class)
                                _TotalFacturar = 0

                                For _Segunda = 0 To _Datos.Tables(0).Rows.Count - 1
                                    _ListaDetalle.Add(New TMS.DetalleDocumento_Class)
                                    _ListaDetalle(_Segunda).IDBodega = _ListaDocumentosSalida(_Primera).IDBodega
                                    _ListaDetalle(_Segunda).IDDetalleDocumento = CInt(_Datos.Tables(0).Rows(_Segunda).Item("IDDetalleSalida").ToString)
                                    _ListaDetalle(_Segunda).IDUnidadVenta = _IDUnidadVenta
                                    _ListaDetalle(_Segunda).Cantidad = CDbl(_Datos.Tables(0).Rows(_Segunda).Item("CantidadRequerida").ToString)
                                    _ListaDetalle(_Segunda).CantidadReal = CDbl(_Datos.Tables(0).Rows(_Segunda).Item("CantidadRequerida").ToString)
                                    _ListaDetalle(_Segunda).InOut = _InOut

                                    ' A null Volumen counts as 0. Volumen 0.5 with
                                    ' CantidadRequerida 4 gives VolumenM3 2.
                                    IsNull = _Datos.Tables(0).Rows(_Segunda).IsNull("Volumen")
                                    _Volumen = CDbl(IIf(CBool(IsNull.ToString), 0, _Datos.Tables(0).Rows(_Segunda).Item("Volumen").ToString))

                                    _CantidadRequerida = CDbl(_Datos.Tables(0).Rows(_Segunda).Item("CantidadRequerida").ToString)
                                    _ListaDetalle(_Segunda).VolumenM3 = _Volumen * _CantidadRequerida
                                    ' Reassigned on each pass, so after the last line the array
                                    ' holds all of the document's lines. A document with no lines
                                    ' never gets DetalleDocumento set.
                                    _ListaDocumentosSalida(_Primera).DetalleDocumento = _ListaDetalle.ToArray
                                    ' Lines requiring 3 and 5 set both cantidad and cantidadReal
                                    ' to 8.
                                    _TotalFacturar = _TotalFacturar + CDbl(_Datos.Tables(0).Rows(_Segunda).Item("CantidadRequerida"))
                                Next

                                _ListaDocumentosSalida(_Primera).cantidad = _TotalFacturar
                                _ListaDocumentosSalida(_Primera).cantidadReal = _TotalFacturar
                                ' calculaMontoFacturar receives every document built so far, and
                                ' its result is stored on the current one.
                                _ListaDocumentosSalida(_Primera).totalFacturar = _ActualizaTMS.calculaMontoFacturar(_ListaDocumentosSalida.ToArray)
                            Else
                                _LineaError = _LineaError & _DetalleSalida.ErrorStr
                            End If
                        Else
                            _LineaError = _LineaError & _ClienteDestino.ErrorStr
                        End If
                    Else
                        _LineaError = _LineaError & _DocumentoSalida.ErrorStr
                    End If
                End If
            End If
        Next

        ' Nothing checked shows a prompt. Any gathered error is shown and nothing is sent.
        ' Otherwise the list is sent; only the reply "1" marks the documents exported and reloads
        ' the grid, and any other reply is shown as the message text.
        If _Ckb = True Then
            If _LineaError = vbNullString Then
                _LineaError = _ActualizaTMS.AgregaDocumentos(_ListaDocumentosSalida.ToArray, Nothing)
                If _LineaError = "1" Then
                    modificaDocumentoSalida(_ListaDocumentosSalida)
                    _LineaError = "Exito en la exportación de los documentos"
                    AplicaFiltro()
                End If
                Common_Class.DisplayMsg(Me, "Documento", _LineaError, False)
            Else
                Common_Class.DisplayError(Me, _LineaError, False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Documento de Salida", "Seleccionar al menos un documento de salida", False)
        End If
        _ClienteDestino = Nothing
        _DocumentoSalida = Nothing
        _DetalleSalida = Nothing
    End Sub
    ''' <summary>
    ''' For each sent document, reloads it by the ID held in Documento, sets Nota2 and
    ''' IDEstadoExportacion to 1, and saves it through Modifica.
    ''' </summary>
    Private Sub modificaDocumentoSalida(ByVal _ListaDocumentosSalida As List(Of TMS.Documento_Class))
        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim Rec2 As Integer = 0
        For Rec2 = 0 To _ListaDocumentosSalida.Count - 1
            _DocumentoSalida.IDDocumentoSalida = _ListaDocumentosSalida(Rec2).Documento
            _DocumentoSalida.SeleccionaProceso()
            _DocumentoSalida.Nota2 = "Exportado a TMS"
            _DocumentoSalida.IDEstadoExportacion = 1
            _DocumentoSalida.Modifica()
        Next
        _DocumentoSalida = Nothing
    End Sub
End Class
