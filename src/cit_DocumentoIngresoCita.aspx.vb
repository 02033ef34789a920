''' <summary>
''' Lets a user attach inbound documents to a transport appointment and detach them again, with two
''' grids: DGDatos shows pending documents for the chosen warehouse, and DGDatos1 shows documents
''' already linked to the appointment whose ID comes from the query string. Checked rows go through
''' AsociaDocumento or DesasociaDocumento. Each of these first updates the link to the appointment's
''' reception, if one exists, and then the appointment link. It then rebuilds the comma list of
''' linked IDs and writes it to a per-user variable. Sort order for each grid is kept in ViewState
''' under separate keys, but both grids toggle ascending and descending through the same lblSort
''' label.
''' </summary>
Public Class cit_DocumentoIngresoCita
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the pending-documents grid with the saved sort, or with IDDocumentoIngreso ascending
    ''' when nothing has been saved yet, filtered by warehouse, company, origin and the optional
    ''' search text.
    ''' </summary>
    Private Sub refreshGrid()

        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim Tabla As DataSet
        Dim IDOrigen As String


        ' IDOrigen is Nothing when the query string lacks it, and is passed on as is.
        IDOrigen = Request.QueryString.Get("IDOrigen")
        DocumentoIngreso.CampoOrdena = "IDDocumentoIngreso"
        ' Seeding lblSort with the default column means a first header click on IDDocumentoIngreso
        ' matches it and sorts descending. Because Reinicia runs refreshGrid last, this value wins
        ' over refreshGrid1's default when neither grid has a saved sort.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = DocumentoIngreso.CampoOrdena
        DocumentoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            DocumentoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            DocumentoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Requires ddlBodega to hold a selected numeric value; CLng raises an exception on an
        ' empty or non-numeric value.
        DocumentoIngreso.IDBodega = CLng(ddlBodega.SelectedValue)
        DocumentoIngreso.IDCompania = CLng(Session("Cia"))
        DocumentoIngreso.IDOrigen = IDOrigen

        ' Trim returns "" for blank or whitespace-only text, and "" = Nothing is True in VB string
        ' comparison, so "   " runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            Tabla = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModCita)
        Else
            ' The search column is picked by the position of ddlBusqueda's selected item, which
            ' ComboBusqueda filled in IniciaCamposGrid.
            DocumentoIngreso.CampoBusca = DocumentoIngreso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            DocumentoIngreso.ValorBusca = Trim(txtBusqueda.Text)
            Tabla = DocumentoIngreso.SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModCita)
        End If
        ' On error the grid keeps whatever it was last bound to.
        If DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = Tabla
            ' DataBind throws when CurrentPageIndex points past the last page, for example page 3
            ' after a search leaves one page of rows, so the bind is retried from page 0.
            Try
                DGDatos.DataBind()
            Catch Exc As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        DocumentoIngreso = Nothing

    End Sub    'refreshGrid

    ''' <summary>
    ''' Sort-header overload: it maps the grid's short sort names to DI.-prefixed columns, passes
    ''' other names through unchanged, toggles the direction and saves the choice for later reloads.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim Tabla As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                DocumentoIngreso.CampoOrdena = "DI.IDBodega"
            Case "IDTipoIngreso"
                DocumentoIngreso.CampoOrdena = "DI.IDTipoIngreso"
            Case "IDEstadoIngreso"
                DocumentoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case "IDOrigen"
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
            Case Else
                DocumentoIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort stores the unprefixed expression. For example, clicking IDBodega with an empty
        ' lblSort gives ASC and sets lblSort to IDBodega. A second click matches, gives DESC and
        ' clears lblSort, and a third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            DocumentoIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            DocumentoIngreso.TipoOrdena = "ASC"
        End If
        ' Saving the mapped column and direction lets the no-argument refreshGrid, called after
        ' filtering or associating, keep this order.
        ViewState("CampoOrdena") = DocumentoIngreso.CampoOrdena
        ViewState("TipoOrdena") = DocumentoIngreso.TipoOrdena
        DocumentoIngreso.IDBodega = CLng(ddlBodega.SelectedValue)
        DocumentoIngreso.IDCompania = CLng(Session("Cia"))
        DocumentoIngreso.IDOrigen = Request.QueryString.Get("IDOrigen")

        If Trim(txtBusqueda.Text) = Nothing Then
            Tabla = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModCita)
        Else
            DocumentoIngreso.CampoBusca = DocumentoIngreso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            DocumentoIngreso.ValorBusca = Trim(txtBusqueda.Text)
            Tabla = DocumentoIngreso.SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModCita)
        End If
        If DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = Tabla
            Try
                DGDatos.DataBind()
            Catch Exc As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        DocumentoIngreso = Nothing

    End Sub    'refreshGrid

    ''' <summary>
    ''' Reloads the linked-documents grid for the appointment in txtIDCitaTransporte; warehouse and
    ''' search text play no part here.
    ''' </summary>
    Private Sub refreshGrid1()

        Dim CitaDoctoIngreso As New CitaDoctoIngreso_Class
        Dim Tabla As DataSet

        CitaDoctoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
        ' The default sort is already DI.-prefixed, unlike refreshGrid's default, so a header
        ' click only toggles against it if its sort expression is that exact string.
        If ViewState("CampoOrdena1") Is Nothing Then lblSort.Text = CitaDoctoIngreso.CampoOrdena
        CitaDoctoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena1") IsNot Nothing Then
            CitaDoctoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena1"))
            CitaDoctoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena1"))
        End If
        CitaDoctoIngreso.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        Tabla = CitaDoctoIngreso.Selecciona(CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXCita)
        If CitaDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, CitaDoctoIngreso.ErrorStr, False)
        Else
            DGDatos1.DataSource = Tabla
            Try
                DGDatos1.DataBind()
            Catch Exc As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
            End Try
        End If
        CitaDoctoIngreso = Nothing

    End Sub    'refreshGrid1

    ''' <summary>
    ''' Same toggle as refreshGrid's overload, saved under the keys ending in 1. Because lblSort is
    ''' shared, clicking IDBodega in DGDatos and then IDBodega in DGDatos1 sorts DGDatos1 descending
    ''' on its first click.
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)

        Dim CitaDoctoIngreso As New CitaDoctoIngreso_Class
        Dim Tabla As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                CitaDoctoIngreso.CampoOrdena = "DI.IDBodega"
            Case "IDTipoIngreso"
                CitaDoctoIngreso.CampoOrdena = "DI.IDTipoIngreso"
            Case "IDEstadoIngreso"
                CitaDoctoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case "IDOrigen"
                CitaDoctoIngreso.CampoOrdena = "DI.IDOrigen"
            Case Else
                CitaDoctoIngreso.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            CitaDoctoIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            CitaDoctoIngreso.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena1") = CitaDoctoIngreso.CampoOrdena
        ViewState("TipoOrdena1") = CitaDoctoIngreso.TipoOrdena
        CitaDoctoIngreso.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        Tabla = CitaDoctoIngreso.Selecciona(CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXCita)
        If CitaDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, CitaDoctoIngreso.ErrorStr, False)
        Else
            DGDatos1.DataSource = Tabla
            Try
                DGDatos1.DataBind()
            Catch Exc As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
            End Try
        End If
        CitaDoctoIngreso = Nothing

    End Sub    'refreshGrid1

    ''' <summary>
    ''' Refreshes both grids; the order decides which default ends up in lblSort.
    ''' </summary>
    Private Sub Reinicia()

        refreshGrid1()
        refreshGrid()

    End Sub    'Reinicia

    ''' <summary>
    ''' Rebuilds txtListaDocumentos from every document linked to the appointment and publishes it
    ''' for the current user. It returns True whenever the query succeeds, even with zero rows, in
    ''' which case the empty list is still written.
    ''' </summary>
    Private Function ListaDocumentos() As Boolean

        Dim CitaDoctoIngreso As New CitaDoctoIngreso_Class
        Dim Tabla As DataSet
        Dim dt As Data.DataTable
        Dim dr As Data.DataRow
        Dim Indice As Integer = 0
        Dim Resultado As Boolean = False

        ' Cleared first so the concatenation starts from an empty list rather than appending to
        ' the previous postback's text.
        txtListaDocumentos.Text = Nothing
        CitaDoctoIngreso.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        Tabla = CitaDoctoIngreso.Selecciona(CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXCita)
        If CitaDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, CitaDoctoIngreso.ErrorStr, False)
        Else
            Resultado = True
            dt = Tabla.Tables(0)
            If dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    ' Rows are read by the Indice counter rather than through dr; both walk the
                    ' rows in the same order.
                    CitaDoctoIngreso.IDDocumentoIngreso = CStr(dt.Rows(Indice)("IDDocumentoIngreso"))
                    txtListaDocumentos.Text = ConcatenaCadena(txtListaDocumentos.Text, CitaDoctoIngreso.IDDocumentoIngreso, ",")
                    Indice += 1
                Next
            End If
            ' The appointment page takes its document list back from this variable and saves it with the appointment.
            Call New VariablesPC_Class().Escribe(lblUsuario.Text, "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx.Documento", txtListaDocumentos.Text)
        End If
        ' The function result is False only when the query reported an error.
        CitaDoctoIngreso = Nothing

        ListaDocumentos = Resultado

    End Function

    ''' <summary>
    ''' Inserts the appointment–document link and, only if that succeeds, refreshes the published
    ''' document list. The result is False if either step fails.
    ''' </summary>
    Private Function AsociaCitaDoctoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean

        Dim CitaDoctoIngreso As New CitaDoctoIngreso_Class
        Dim Resultado As Boolean = False


        CitaDoctoIngreso.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        CitaDoctoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        CitaDoctoIngreso.Agrega()
        If CitaDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, CitaDoctoIngreso.ErrorStr, False)
        Else
            Resultado = ListaDocumentos()
        End If
        CitaDoctoIngreso = Nothing

        AsociaCitaDoctoIngreso = Resultado

    End Function

    ''' <summary>
    ''' Links the document to the appointment's reception when at least one reception exists for the
    ''' appointment. A count of zero is treated as success, since there is nothing to link to yet.
    ''' </summary>
    Private Function AsociaRecepcionDoctoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean

        Dim RecepcionTransp_Class As New RecepcionTransporte_Class
        Dim RecDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim CuentaRegs As Long
        Dim Resultado As Boolean = False

        RecepcionTransp_Class.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        CuentaRegs = CLng(RecepcionTransp_Class.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorCita))

        If RecepcionTransp_Class.Err Then
            Common_Class.DisplayError(Me, RecepcionTransp_Class.ErrorStr, False)
        ElseIf CuentaRegs > 0 Then
            ' Loads a reception for the appointment into the same object, so that its
            ' IDRecepcionTransporte can be used for the link.
            RecepcionTransp_Class.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCita)
            If RecepcionTransp_Class.Err Then
                Common_Class.DisplayError(Me, RecepcionTransp_Class.ErrorStr, False)
            Else
                RecDoctoIngreso.IDRecepcionTransporte = RecepcionTransp_Class.IDRecepcionTransporte
                RecDoctoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
                RecDoctoIngreso.Agrega()
                If RecDoctoIngreso.Err Then
                    Common_Class.DisplayError(Me, RecDoctoIngreso.ErrorStr, False)
                Else
                    Resultado = True
                End If
            End If
        Else
            Resultado = True
        End If
        RecDoctoIngreso = Nothing
        RecepcionTransp_Class = Nothing

        AsociaRecepcionDoctoIngreso = Resultado

    End Function

    ''' <summary>
    ''' The reception link is added before the appointment link. If the reception step fails, the
    ''' appointment link is not attempted. If the appointment step fails, the reception link already
    ''' added stays in place.
    ''' </summary>
    Private Function AsociaDocumento(ByVal _IDDocumentoIngreso As String) As Boolean

        Dim Resultado As Boolean = False

        If AsociaRecepcionDoctoIngreso(_IDDocumentoIngreso) Then
            If AsociaCitaDoctoIngreso(_IDDocumentoIngreso) Then
                Resultado = True
            End If
        End If

        AsociaDocumento = Resultado

    End Function

    ''' <summary>
    ''' Deletes the appointment–document link and, only on success, republishes the shortened
    ''' document list.
    ''' </summary>
    Private Function DesasociaCitaDoctoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean

        Dim CitaDoctoIngreso As New CitaDoctoIngreso_Class
        Dim Resultado As Boolean = False


        CitaDoctoIngreso.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        CitaDoctoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        CitaDoctoIngreso.Elimina()
        If CitaDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, CitaDoctoIngreso.ErrorStr, False)
        Else
            Resultado = ListaDocumentos()
        End If
        CitaDoctoIngreso = Nothing

        DesasociaCitaDoctoIngreso = Resultado

    End Function

    ''' <summary>
    ''' Removes the document's reception link when the count shows one exists. A count of zero is
    ''' success, since there is nothing to remove.
    ''' </summary>
    Private Function DesasociaRecepcionDoctoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean

        Dim RecDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim CuentaRegs As Long
        Dim Resultado As Boolean = False

        RecDoctoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        CuentaRegs = CLng(RecDoctoIngreso.CuentaPorCondicion(RecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorDoctoIngreso))

        If RecDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, RecDoctoIngreso.ErrorStr, False)
        ElseIf CuentaRegs > 0 Then
            ' Loads the existing link by document so that its reception ID is set before Elimina
            ' runs.
            RecDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
            If RecDoctoIngreso.Err Then
                Common_Class.DisplayError(Me, RecDoctoIngreso.ErrorStr, False)
            Else
                RecDoctoIngreso.IDRecepcionTransporte = RecDoctoIngreso.IDRecepcionTransporte
                RecDoctoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
                RecDoctoIngreso.Elimina()
                If RecDoctoIngreso.Err Then
                    Common_Class.DisplayError(Me, RecDoctoIngreso.ErrorStr, False)
                Else
                    Resultado = True
                End If
            End If
        Else
            Resultado = True
        End If
        RecDoctoIngreso = Nothing

        DesasociaRecepcionDoctoIngreso = Resultado

    End Function

    ''' <summary>
    ''' Removal runs in the same order as AsociaDocumento: reception first, then the appointment. A
    ''' failure in either step makes the whole call return False.
    ''' </summary>
    Private Function DesasociaDocumento(ByVal _IDDocumentoIngreso As String) As Boolean

        Dim Resultado As Boolean = False

        If DesasociaRecepcionDoctoIngreso(_IDDocumentoIngreso) Then
            If DesasociaCitaDoctoIngreso(_IDDocumentoIngreso) Then
                Resultado = True
            End If
        End If

        DesasociaDocumento = Resultado

    End Function

    ''' <summary>
    ''' Fills the search combo first. Only if that succeeds does it read the appointment ID from the
    ''' query string and load both grids, so a failure leaves txtIDCitaTransporte and the grids
    ''' empty.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim DocumentoIngreso As New DocumentoIngreso_Class

        DocumentoIngreso.ComboBusqueda(ddlBusqueda)

        If DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        Else
            txtIDCitaTransporte.Text = Request.QueryString.Get("IDCitaTransporte")
            Reinicia()
        End If
        DocumentoIngreso = Nothing

    End Sub

#Region " Comboboxes Llenado "

    ''' <summary>
    ''' Lists the warehouses available to the current user and company, then preselects the one
    ''' named in the query string.
    ''' </summary>
    Private Sub LlenaComboBodega()

        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class

        UsuarioBodegaCompania.IDUsuario = lblUsuario.Text
        UsuarioBodegaCompania.IDCompania = CLng(Session("Cia"))
        UsuarioBodegaCompania.CargaComboDB(ddlBodega)
        If UsuarioBodegaCompania.Err Then
            Common_Class.DisplayError(Me, UsuarioBodegaCompania.ErrorStr, False)
        Else
            ' The CStr(CLng(...)) round trip normalises the query value before the combo lookup,
            ' so "007" is searched for as "7".
            ddlBodega.SelectedIndex = Common_Class.BuscaEnCombo(ddlBodega, CStr(CLng(Request.QueryString.Get("IDBodega"))))
        End If
        UsuarioBodegaCompania = Nothing

    End Sub    'LlenaComboBodega

#End Region

    ''' <summary>
    ''' Runs on every request. On postbacks it first calls EliminaCookie, and a failed Valida check
    ''' redirects to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Seguridad As New Seguridad_Class()

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 14, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Seguridad = Nothing

    End Sub

#Region " Load "

    '   Carga inicial de la página 
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ' Permission checking comes before any data work, including on postbacks.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            ' lblUsuario must be set before LlenaComboBodega reads it, and ddlBodega must be
            ' filled before IniciaCamposGrid, because refreshGrid reads its SelectedValue.
            lblUsuario.Text = User.Identity.Name
            LlenaComboBodega()
            IniciaCamposGrid()
        End If

    End Sub
#End Region

#Region " Control de Eventos "

    ''' <summary>
    ''' Reloads both grids with the current filter; saved sort orders are reused from ViewState.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        Reinicia()

    End Sub    'cmdAplicaFiltro_ServerClick

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        ' The header's SortExpression goes through the mapping and toggle in refreshGrid's
        ' overload.
        refreshGrid(e.SortExpression)

    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is the number of rows on the current
    ''' page, not the total.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select

    End Sub    'DGDatos_ItemDataBound

    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand

        refreshGrid1(e.SortExpression)

    End Sub

    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos1.Items.Count.ToString
        End Select

    End Sub    'DGDatos1_ItemDataBound

    Private Sub ddlBodega_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlBodega.SelectedIndexChanged

        ' A new warehouse changes the DGDatos filter, and both grids are reloaded.
        Reinicia()

    End Sub    'ddlBodega_SelectedIndexChanged

    ''' <summary>
    ''' Links every checked pending document in turn and stops at the first failure. Documents
    ''' linked before that failure stay linked.
    ''' </summary>
    Private Sub cmdAsocia_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAsocia.ServerClick

        Dim CurrentItem As Long
        Dim FilaEsperada As Long = DGDatos.Items.Count
        Dim Indice As Long
        Dim IDDocumentoIngreso As String
        Dim Encontrado As Boolean = False
        Dim Resultado As Boolean = True


        For Indice = 0 To (FilaEsperada - 1)
            CurrentItem = Indice
            ' The checkbox is read from the last column's second control, and the document ID from
            ' the first cell's text.
            If CType(DGDatos.Items(CInt(CurrentItem)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                Encontrado = True
                IDDocumentoIngreso = DGDatos.Items(CInt(CurrentItem)).Cells(0).Text
                If Not AsociaDocumento(IDDocumentoIngreso) Then
                    Resultado = False
                    Exit For
                End If
            End If
        Next Indice

        ' Grids are refreshed only when every checked document succeeded. After a failure the
        ' error shown by the failing step remains and the grids stay as they were.
        If Encontrado Then
            If Resultado Then
                Reinicia()
            End If
        Else
            Common_Class.DisplayMsg(Me, "Asociación de documento", "Seleccionar al menos un documento de ingreso", False)
        End If

    End Sub

    ''' <summary>
    ''' Unlinks every checked document in DGDatos1, with the same stop-at-first-failure and refresh
    ''' rules as cmdAsocia.
    ''' </summary>
    Private Sub cmdDesasocia_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDesasocia.ServerClick

        Dim CurrentItem As Long
        Dim FilaEsperada As Long = DGDatos1.Items.Count
        Dim Indice As Long
        Dim IDDocumentoIngreso As String
        Dim Encontrado As Boolean = False
        Dim Resultado As Boolean = True


        For Indice = 0 To (FilaEsperada - 1)
            CurrentItem = Indice
            If CType(DGDatos1.Items(CInt(CurrentItem)).Cells(DGDatos1.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                Encontrado = True
                IDDocumentoIngreso = DGDatos1.Items(CInt(CurrentItem)).Cells(0).Text
                If Not DesasociaDocumento(IDDocumentoIngreso) Then
                    Resultado = False
                    Exit For
                End If
            End If
        Next Indice

        If Encontrado Then
            If Resultado Then
                Reinicia()
            End If
        Else
            Common_Class.DisplayMsg(Me, "Desasociación de documento", "Seleccionar al menos un documento de ingreso", False)
        End If

    End Sub    'cmdDesasocia_ServerClick


#End Region

End Class
