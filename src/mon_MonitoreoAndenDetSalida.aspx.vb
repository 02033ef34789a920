' Shows, for one warehouse dock, a three-level drill-down of DataGrids: shipment lines on the dock
' or on its current transport reception, the outbound documents of the selected shipment line, and
' the lines of the selected document. Each level has a default refresh and a column-sort refresh.
' Every refresh of an upper level selects its first row, copies that row's keys into text boxes
' and refreshes the level below, so data flows from DGDatos to DGDatos1 to DGDatos2. Sort choices
' persist per grid in ViewState pairs keyed with the suffixes "", "1" and "2", while lblSort is
' one shared toggle marker. On first load, Inicializa must run before Recepcion, because Recepcion
' and every refresh read the text boxes it fills.
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoAndenDetSalida
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Binds DGDatos with shipment lines and cascades into refreshGrid1 through txtIDEmbarque and
    ''' txtIDDetalleEmbarque. It serves first load, paging and the paging checkbox, so it reads the
    ''' sort from ViewState instead of choosing one.
    ''' </summary>
    Private Sub refreshGrid()
        Dim MIB01_ADO As New DetalleEmbarque_Class
        Dim objDataSet As DataSet
        With MIB01_ADO
            ' The default order is ascending by shipment and then by line. Paging and the paging
            ' checkbox also land here, so they keep any column sort the user picked.
            .CampoOrdena = "DE.IDEmbarque, DE.IDDetalleEmbarque"
            ' lblSort gets the default list only while this grid has no saved sort, and the
            ' cascade below may overwrite it again before the request ends.
            If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            .IDBodega = txtIDBodega.Text
            ' In VB, comparing a String with Nothing treats Nothing as an empty string, so an
            ' all-blank reception ID counts as absent and the dock query runs instead. Recepcion
            ' fills this box only when the dock has a reception.
            If Me.txtIDRecepcion.Text.Trim() <> Nothing Then
                .IDRecepcionTransporte = Me.txtIDRecepcion.Text.Trim()
                objDataSet = .Selecciona(DetalleEmbarque_Class.TipoConsulta.PorRecepcionTransporte)
            Else
                .IDAnden = Me.txtIDAnden.Text
                objDataSet = .Selecciona(DetalleEmbarque_Class.TipoConsulta.PorAnden)
            End If
            ' Err and ErrorStr on the data object report a failed query. On failure the grid is
            ' not rebound and the lower grids are not refreshed.
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.DGDatos.DataSource = objDataSet
                ' DataBind throws when CurrentPageIndex is past the last page. For example, page 4
                ' may be kept from an earlier result while the new one has only 2 pages. The catch
                ' resets to page 0 and binds again, and the checkbox is enabled before the first
                ' attempt either way.
                Try
                    Me.chkPaginacion.Enabled = True
                    Me.DGDatos.DataBind()
                Catch oExcept As Exception
                    Me.DGDatos.CurrentPageIndex = 0
                    Me.DGDatos.DataBind()
                    Exit Try
                End Try
                ' With zero rows, nothing below is touched, so DGDatos1, DGDatos2 and the key text
                ' boxes keep what they held before.
                If (Me.DGDatos.Items.Count = 0) Then
                    'No hay registros.
                Else
                    ' Row 0 of the current page drives the lower grids. Cells 0 and 2 are read as
                    ' the shipment ID and the shipment line ID, so reordering the grid's columns
                    ' would feed other values downstream.
                    Me.DGDatos.SelectedIndex = 0
                    With Me.DGDatos.SelectedItem
                        Me.txtIDEmbarque.Text = .Cells(0).Text
                        Me.txtIDDetalleEmbarque.Text = .Cells(2).Text
                    End With
                    ' Both keys must be non-empty, because refreshGrid1 passes both to its query.
                    If Me.txtIDEmbarque.Text <> Nothing And Me.txtIDDetalleEmbarque.Text <> Nothing Then
                        Me.refreshGrid1()
                    End If
                End If
            End If
        End With
        MIB01_ADO = Nothing
        ' DataBind has already built the grid items from the rows, so the DataSet is no longer
        ' needed once binding is done.
        If objDataSet IsNot Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Column-sort variant of refreshGrid, called with the clicked column's SortExpression. It maps
    ''' known expressions to "DE."-qualified fields, picks ASC or DESC by comparing with lblSort,
    ''' and saves the resulting field and direction to ViewState so later paging refreshes reuse
    ''' them.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim MIB01_ADO As New DetalleEmbarque_Class
        Dim objDataSet As DataSet
        With MIB01_ADO
            ' Unlisted expressions are passed to the query exactly as given.
            Select Case _CampoOrdena
                Case "IDEmbarque"
                    .CampoOrdena = "DE.IDEmbarque"
                Case "IDDetalleEmbarque"
                    .CampoOrdena = "DE.IDDetalleEmbarque"
                Case "IDEstadoEmbarque"
                    .CampoOrdena = "DE.IDEstadoEmbarque"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            ' lblSort is shared by all three grids and every default refresh overwrites it while no column sort was chosen for its grid, so
            ' this toggle compares against whichever grid wrote it last. A repeated click on the
            ' same column sorts DESC and clears the label, so a third click sorts ASC again.
            If _CampoOrdena = Me.lblSort.Text Then
                Me.lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                Me.lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' The qualified field, for example "DE.IDEmbarque", is stored rather than the raw
            ' expression, so refreshGrid can hand it straight to the query.
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            .IDBodega = txtIDBodega.Text
            If Me.txtIDRecepcion.Text.Trim() <> Nothing Then
                .IDRecepcionTransporte = Me.txtIDRecepcion.Text.Trim()
                objDataSet = .Selecciona(DetalleEmbarque_Class.TipoConsulta.PorRecepcionTransporte)
            Else
                .IDAnden = Me.txtIDAnden.Text
                objDataSet = .Selecciona(DetalleEmbarque_Class.TipoConsulta.PorAnden)
            End If
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.DGDatos.DataSource = objDataSet
                Try
                    Me.chkPaginacion.Enabled = True
                    Me.DGDatos.DataBind()
                Catch oExcept As Exception
                    Me.DGDatos.CurrentPageIndex = 0
                    Me.DGDatos.DataBind()
                    Exit Try
                End Try
                If Me.DGDatos.Items.Count = 0 Then
                    'No hay registros.
                Else
                    Me.DGDatos.SelectedIndex = 0
                    With Me.DGDatos.SelectedItem
                        Me.txtIDEmbarque.Text = .Cells(0).Text
                        Me.txtIDDetalleEmbarque.Text = .Cells(2).Text
                    End With
                    If Me.txtIDEmbarque.Text <> Nothing And Me.txtIDDetalleEmbarque.Text <> Nothing Then
                        ' While their own grids have no saved sort, refreshGrid1 and refreshGrid2
                        ' overwrite lblSort with their default lists. The value written by the
                        ' toggle above is therefore kept and put back; without this, a second
                        ' click on the same DGDatos column would see a different label and sort
                        ' ASC again.
                        Dim strSort As String = Me.lblSort.Text
                        Me.refreshGrid1()
                        Me.lblSort.Text = strSort
                    End If
                End If
            End If
        End With
        MIB01_ADO = Nothing
        If objDataSet IsNot Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Binds DGDatos1 with the outbound documents of the shipment line in txtIDEmbarque and
    ''' txtIDDetalleEmbarque, scoped to the warehouse and company. It then selects the first
    ''' document and refreshes DGDatos2 for it, taking its sort from the ViewState keys ending in
    ''' "1".
    ''' </summary>
    Private Sub refreshGrid1()
        Dim MIB02_ADO As New DocumentoSalida_Class
        Dim objDataSet As DataSet
        With MIB02_ADO
            .CampoOrdena = "IDDocumentoSalida"
            If ViewState("CampoOrdena1") Is Nothing Then Me.lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena1") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena1"))
                .TipoOrdena = CStr(ViewState("TipoOrdena1"))
            End If
            .IDBodega = txtIDBodega.Text
            .IDCompania = txtIDCompania.Text
            .IDEmbarque = Me.txtIDEmbarque.Text.Trim()
            .IDDetalleEmbarque = Me.txtIDDetalleEmbarque.Text
            objDataSet = .Selecciona(DocumentoSalida_Class.TipoConsulta.EnEmbarque)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.DGDatos1.DataSource = objDataSet
                Try
                    Me.chkPaginacion1.Enabled = True
                    Me.DGDatos1.DataBind()
                Catch oExcept As Exception
                    Me.DGDatos1.CurrentPageIndex = 0
                    Me.DGDatos1.DataBind()
                    Exit Try
                End Try
                ' With no documents, the document key is blanked and DGDatos2 is bound to Nothing,
                ' which empties it, so no lines from an earlier document stay on screen.
                If (Me.DGDatos1.Items.Count = 0) Then
                    'No hay registros.
                    Me.txtIDDocumentoSalida.Text = ""
                    Me.DGDatos2.DataSource = Nothing
                    Me.DGDatos2.DataBind()
                Else
                    ' Cell 0 of the first row on the current page is read as the document ID and
                    ' drives refreshGrid2.
                    Me.DGDatos1.SelectedIndex = 0
                    With Me.DGDatos1.SelectedItem
                        Me.txtIDDocumentoSalida.Text = .Cells(0).Text
                    End With
                    If Me.txtIDDocumentoSalida.Text <> Nothing Then
                        Me.refreshGrid2()
                    End If
                End If
            End If
        End With
        MIB02_ADO = Nothing
        If objDataSet IsNot Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Column-sort variant for DGDatos1. Its two listed cases map to the same names, so every
    ''' expression reaches the query unchanged. The direction toggles against the shared lblSort,
    ''' and the result is saved under "CampoOrdena1" and "TipoOrdena1".
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)
        Dim MIB02_ADO As New DocumentoSalida_Class
        Dim objDataSet As DataSet
        With MIB02_ADO
            Select Case _CampoOrdena
                Case "IDDocumentoSalida"
                    .CampoOrdena = "IDDocumentoSalida"
                Case "IDDestino"
                    .CampoOrdena = "IDDestino"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            ' Example: a first click on "IDDestino" sets lblSort to "IDDestino" and sorts ASC. A
            ' repeat click matches it, sorts DESC and empties lblSort.
            If _CampoOrdena = Me.lblSort.Text Then
                Me.lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                Me.lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ViewState("CampoOrdena1") = .CampoOrdena
            ViewState("TipoOrdena1") = .TipoOrdena
            .IDBodega = txtIDBodega.Text
            .IDCompania = txtIDCompania.Text
            .IDEmbarque = Me.txtIDEmbarque.Text.Trim()
            .IDDetalleEmbarque = Me.txtIDDetalleEmbarque.Text
            objDataSet = .Selecciona(DocumentoSalida_Class.TipoConsulta.EnEmbarque)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.DGDatos1.DataSource = objDataSet
                Try
                    Me.chkPaginacion1.Enabled = True
                    Me.DGDatos1.DataBind()
                Catch oExcept As Exception
                    Me.DGDatos1.CurrentPageIndex = 0
                    Me.DGDatos1.DataBind()
                    Exit Try
                End Try
                If (Me.DGDatos1.Items.Count = 0) Then
                    'No hay registros.
                Else
                    Me.DGDatos1.SelectedIndex = 0
                    With Me.DGDatos1.SelectedItem
                        Me.txtIDDocumentoSalida.Text = .Cells(0).Text
                    End With
                    If Me.txtIDDocumentoSalida.Text <> Nothing Then
                        Me.refreshGrid2()
                    End If
                End If
            End If
        End With
        MIB02_ADO = Nothing
        If objDataSet IsNot Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Binds DGDatos2 with the lines of the document in txtIDDocumentoSalida. It sorts by ViewState
    ''' "CampoOrdena2", or else by document, line and sub-line. It is the last level, so it selects
    ''' no row and calls nothing further.
    ''' </summary>
    Private Sub refreshGrid2()
        Dim MIB03_ADO As New DetalleSalida_Class
        Dim objDataSet As DataSet
        With MIB03_ADO
            .CampoOrdena = "IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
            ' As the last step of a default cascade, this write is what lblSort holds afterwards
            ' whenever DGDatos2 has no saved sort.
            If ViewState("CampoOrdena2") Is Nothing Then Me.lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena2") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena2"))
                .TipoOrdena = CStr(ViewState("TipoOrdena2"))
            End If
            .IDDocumentoSalida = Me.txtIDDocumentoSalida.Text.Trim()
            objDataSet = .Selecciona()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.DGDatos2.DataSource = objDataSet
                ' Same page-index recovery as the upper grids: an out-of-range page falls back to
                ' page 0.
                Try
                    Me.chkPaginacion2.Enabled = True
                    Me.DGDatos2.DataBind()
                Catch oExcept As Exception
                    Me.DGDatos2.CurrentPageIndex = 0
                    Me.DGDatos2.DataBind()
                    Exit Try
                End Try
            End If
        End With
        MIB03_ADO = Nothing
        If objDataSet IsNot Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Column-sort variant for DGDatos2. Only "IDProducto" is rewritten, to "DS.IDProducto"; every
    ''' other expression reaches the query with the same text. The result is saved under
    ''' "CampoOrdena2" and "TipoOrdena2".
    ''' </summary>
    Private Sub refreshGrid2(ByVal _CampoOrdena As String)
        Dim MIB03_ADO As New DetalleSalida_Class
        Dim objDataSet As DataSet
        With MIB03_ADO
            Select Case _CampoOrdena
                Case "IDDocumentoSalida"
                    .CampoOrdena = "IDDocumentoSalida"
                Case "IDDetalleSalida"
                    .CampoOrdena = "IDDetalleSalida"
                Case "IDSubdetalleSalida"
                    .CampoOrdena = "IDSubdetalleSalida"
                Case "IDProducto"
                    .CampoOrdena = "DS.IDProducto"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            ' Example: after a first click on "IDProducto", lblSort holds "IDProducto". A second
            ' click on that column matches, so DS.IDProducto sorts DESC and lblSort is emptied.
            If _CampoOrdena = Me.lblSort.Text Then
                Me.lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                Me.lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ViewState("CampoOrdena2") = .CampoOrdena
            ViewState("TipoOrdena2") = .TipoOrdena
            .IDDocumentoSalida = Me.txtIDDocumentoSalida.Text.Trim()
            objDataSet = .Selecciona()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.DGDatos2.DataSource = objDataSet
                Try
                    Me.chkPaginacion2.Enabled = True
                    Me.DGDatos2.DataBind()
                Catch oExcept As Exception
                    Me.DGDatos2.CurrentPageIndex = 0
                    Me.DGDatos2.DataBind()
                    Exit Try
                End Try
            End If
        End With
        MIB03_ADO = Nothing
        If objDataSet IsNot Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Chooses which query feeds DGDatos. It counts transport receptions on this dock, and when
    ''' there is at least one it loads the dock's reception and puts its ID in txtIDRecepcion, so
    ''' refreshGrid queries by reception. With a count of 0 the box stays empty and refreshGrid
    ''' queries by dock. It is called only on first load.
    ''' </summary>
    Private Sub Recepcion()
        Dim MIB01_ADO As New RecepcionTransporte_Class
        Dim objDataSet As DataSet
        With MIB01_ADO
            ' CLng throws an InvalidCastException when the IDBodega query-string value is missing
            ' or not numeric, and nothing here catches it.
            .IDBodega = CLng(txtIDBodega.Text)
            .IDAnden = Me.txtIDAnden.Text
            Dim lCount As Long = .CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
            ' If the count fails, the error is shown and no grid is bound.
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                If lCount > 0 Then
                    ' The selection fills the object's properties, including
                    ' IDRecepcionTransporte, which is copied to the text box below.
                    .SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                    If .Err Then
                        Common_Class.DisplayError(Me, .ErrorStr, False)
                    Else
                        txtIDRecepcion.Text = .IDRecepcionTransporte
                    End If
                End If
                ' Err is read again so that a failure in SeleccionaProceso also skips the grid
                ' refresh. When lCount is 0, Err still holds the count's result, which was already
                ' false on this branch.
                If .Err Then
                Else
                    refreshGrid()
                End If
            End If
        End With
        MIB01_ADO = Nothing
        If objDataSet IsNot Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the header text boxes from the query string (IDBodega, IDAnden, IDUsoAnden,
    ''' IDEstadoAnden) and the session (Cia, CiaDesc), resolving each ID to its display name. The
    ''' warehouse ID is set first because the dock-name lookup needs it. These boxes are the inputs
    ''' every later refresh reads.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Me.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtIDAnden.Text = Me.Request.QueryString.Get("IDAnden")
        txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)
        txtIDUsoAnden.Text = Me.Request.QueryString.Get("IDUsoAnden")
        txtNombreUsoAnden.Text = EntidadC_Class.readIndex(txtIDUsoAnden.Text, EntidadC_Class.Entidad.UsoAnden)
        txtIDEstadoAnden.Text = Me.Request.QueryString.Get("IDEstadoAnden")
        txtNombreEstadoAnden.Text = EntidadC_Class.readIndex(txtIDEstadoAnden.Text, EntidadC_Class.Entidad.EstadoAnden)
    End Sub

    ''' <summary>
    ''' On postbacks it first calls EliminaCookie. It then asks Seguridad_Class.Valida whether the
    ''' current user, with the session role and the fixed arguments 1, 4 and 41, may use the page.
    ''' On failure, Response.Redirect ends the response, so Page_Load does not go on to load data.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim MIB01_ADO As New Seguridad_Class
        Dim blnValido As Boolean
        If Page.IsPostBack Then MIB01_ADO.EliminaCookie(Page)
        blnValido = MIB01_ADO.Valida(User.Identity.Name, Session("Rol"), 1, 4, 41)
        If blnValido Then
        Else
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        MIB01_ADO = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked before the postback test, so postbacks are guarded too. Only the
    ''' first request initializes and loads data. On postbacks, the text boxes and grids keep their
    ''' posted state and the event handlers refresh from it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()
        If Page.IsPostBack Then Exit Sub
        Me.lblUsuario.Text = User.Identity.Name
        Inicializa()
        Recepcion()
    End Sub


    ''' <summary>
    ''' Passes the column's SortExpression to the sorting variant, which toggles the direction and
    ''' saves it for later paging.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' CurrentPageIndex must be set before the rebind. The rebind itself goes through
        ' refreshGrid, which keeps the last column sort and reselects the first row of the new
        ' page.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Writes the row count into the footer. Items holds only the rows built for the current page,
    ''' so with paging on this is the page count, not the query total.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(3).Text = Me.DGDatos.Items.Count.ToString()
            Case Else
                'nothing to do
        End Select
    End Sub

    ''' <summary>
    ''' A row click takes the shipment and line IDs from cells 0 and 2 of the clicked row. It then
    ''' cascades through refreshGrid1, which reselects the first document and reloads DGDatos2.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        With Me.DGDatos.SelectedItem
            Me.txtIDEmbarque.Text = .Cells(0).Text
            Me.txtIDDetalleEmbarque.Text = .Cells(2).Text
        End With
        Me.refreshGrid1()
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Toggling paging rebinds with the last column sort. An index past the last page is reset by
        ' the catch in refreshGrid.
        If Not (Me.chkPaginacion.Checked) Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Sorting DGDatos1 also reselects its first row, so DGDatos2 is reloaded for that document.
    ''' </summary>
    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        refreshGrid1(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Paging DGDatos1 rebinds it with the saved sort, reselects the first document of the new page
    ''' and so also reloads DGDatos2.
    ''' </summary>
    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        Me.DGDatos1.CurrentPageIndex = e.NewPageIndex
        refreshGrid1()

    End Sub

    ''' <summary>
    ''' The footer count covers only the rows on the current page when paging is on.
    ''' </summary>
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " & Me.DGDatos1.Items.Count.ToString()
            Case Else
                'nothing to do
        End Select

    End Sub

    ''' <summary>
    ''' Selecting a document reloads only DGDatos2; DGDatos and DGDatos1 are not rebound.
    ''' </summary>
    Private Sub DGDatos1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos1.SelectedIndexChanged
        With Me.DGDatos1.SelectedItem
            Me.txtIDDocumentoSalida.Text = .Cells(0).Text
        End With
        Me.refreshGrid2()
    End Sub

    ''' <summary>
    ''' Toggling paging rebinds with DGDatos1's saved sort. An index past the last page is reset by
    ''' the catch in refreshGrid1.
    ''' </summary>
    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        If Not (Me.chkPaginacion1.Checked) Then
            Me.DGDatos1.AllowPaging = False
        Else
            Me.DGDatos1.AllowPaging = True
        End If
        refreshGrid1()
    End Sub

    Private Sub DGDatos2_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos2.SortCommand
        refreshGrid2(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Paging DGDatos2 rebinds it with its saved sort, for the same document key.
    ''' </summary>
    Private Sub DGDatos2_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos2.PageIndexChanged
        Me.DGDatos2.CurrentPageIndex = e.NewPageIndex
        refreshGrid2()

    End Sub

    ''' <summary>
    ''' The footer shows the number of lines rendered on the current page.
    ''' </summary>
    Private Sub DGDatos2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos2.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = Me.DGDatos2.Items.Count.ToString()
            Case Else
                'nothing to do
        End Select
    End Sub

    ''' <summary>
    ''' Toggling paging rebinds DGDatos2 with its saved sort. The catch in refreshGrid2 handles an
    ''' index that no longer fits.
    ''' </summary>
    Private Sub chkPaginacion2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion2.CheckedChanged
        If Not (Me.chkPaginacion2.Checked) Then
            Me.DGDatos2.AllowPaging = False
        Else
            Me.DGDatos2.AllowPaging = True
        End If
        refreshGrid2()
    End Sub

End Class
