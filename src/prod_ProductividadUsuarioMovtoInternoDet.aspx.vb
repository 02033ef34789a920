' Shows per-user grouped transaction figures for one warehouse, company, date range and
' transaction type, with each row's share of a given total as a percentage. On the first load the
' filter values come from per-user stored variables, and the query string can override the type
' and total; later postbacks reuse the text boxes kept in view state. Both refreshGrid overloads
' build a TransConjunto_Class query, bind the DataGrid, and write the type and total back when
' rows come out. ItemDataBound computes the row percentages and their running sum, which the
' footer then shows.
Imports System.Web.UI.WebControls

Partial Class prod_ProductividadUsuarioMovtoInternoDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Declaración de marcador de posición requerida por el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Transaction type codes. Zero is not among them, and the page treats a type ID of 0 as all
    ''' types (see Inicializa).
    ''' </summary>
    Private Enum TipoTransaccion
        AjusteCero = 8
        AjusteMas = 9
        AjusteMenos = 10
        TraspasoInterno = 11
        TraspasoInternoPiezas = 12
        AjusteDiferenciaCargaCamión = 13 '  /* Un sólo producto en (-) y el resto en (+), de la misma cantidad */
        EntraCalidad = 14
        SaleCalidad = 15
        ResurtidoPasilloSurtido = 20
        IngresoProductoUbicacion = 21
    End Enum
    ''' <summary>
    ''' Stores the current type and total under the user's name, with the same keys ObtieneValores
    ''' reads, so a later load without query string values falls back to them. It is only called
    ''' after a bind that produced rows, and a failed write shows an error on the page instead of
    ''' throwing.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Var As New VariablesPC_Class

        Var.Escribe(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx.IDTipoTransaccion", txtIDTipoTransaccion.Text)
        Var.Escribe(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx.Total", txtTotal.Text)

        If Var.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub
    ''' <summary>
    ''' This keeps the last column sort (the default order by user and type until one is chosen).
    ''' Paging or toggling the paging box after a column sort therefore keeps that sort.
    ''' </summary>
    Private Sub refreshGrid()
        Dim laConsulta As New TransConjunto_Class
        ' Default order. lblSort gets it only while no column sort is in ViewState, so a first
        ' column click never matches it and sorts ascending.
        laConsulta.CampoOrdena = "Trans.IDUsuario, Trans.IDTipoTransaccion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = laConsulta.CampoOrdena
        laConsulta.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            laConsulta.CampoOrdena = CStr(ViewState("CampoOrdena"))
            laConsulta.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' CLng needs numeric warehouse and company IDs; ObtieneValores fills them on the first
        ' load and view state keeps them afterwards.
        laConsulta.IDBodega = CLng(txtIDBodega.Text)
        laConsulta.IDCompania = CLng(txtIDCompania.Text)
        ' Comparing with Nothing tests for an empty string in VB, so a blank date leaves that
        ' bound unset. The start gets 00:00:00 and the end 23:59:59, so the whole final day is
        ' included.
        If txtFechaInicial.Text <> Nothing Then
            laConsulta.FechaHoraInicial = General_Module.AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            laConsulta.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        Dim laLista As DataSet

        ' A type ID above zero filters to that one type; zero uses the
        ' TipoTransaccionAgrupadoUsuarioPorMovtoInterno option with no type filter.
        If CInt(SSi(txtIDTipoTransaccion.Text, Nothing, txtIDTipoTransaccion.Text)) > 0 Then
            laConsulta.IDTipoTransaccion = CInt(txtIDTipoTransaccion.Text)
            laLista = laConsulta.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuario)
        Else
            laLista = laConsulta.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorMovtoInterno)
        End If

        If laConsulta.Err Then
            Common_Class.DisplayError(Me, laConsulta.ErrorStr)
        Else
            DGDatos.DataSource = laLista
            ' If the bind throws, for instance because CurrentPageIndex is past the last page
            ' after the data shrank or paging was turned back on, it binds again from page 0.
            Try
                Me.chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Finally runs even when the retry fails. With rows, the type and total are saved;
                ' with none, the grid is rebound to Nothing so no earlier rows stay visible.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        laConsulta = Nothing
        ' Binding is over by this point, so the DataSet can be released.
        If Not laLista Is Nothing Then
            laLista.Dispose()
            laLista = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Called from the grid's sort event, and repeating the same expression toggles the direction.
    ''' The first click on a column sorts ASC and stores it in lblSort, the second sorts DESC and
    ''' clears lblSort, and a third goes back to ASC. Field and direction go to ViewState, so
    ''' refreshGrid() keeps them for paging and the paging box.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim laConsulta As New TransConjunto_Class

        Select Case _CampoOrdena
            ' IDUsuario is qualified with the Trans table for the query, while lblSort keeps the
            ' raw expression for the toggle comparison.
            Case "IDUsuario"
                laConsulta.CampoOrdena = "Trans.IDUsuario"
            Case Else
                laConsulta.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            laConsulta.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            laConsulta.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = laConsulta.CampoOrdena
        ViewState("TipoOrdena") = laConsulta.TipoOrdena

        laConsulta.IDBodega = CLng(txtIDBodega.Text)
        laConsulta.IDCompania = CLng(txtIDCompania.Text)
        If txtFechaInicial.Text <> Nothing Then
            laConsulta.FechaHoraInicial = General_Module.AgregaHoraAFecha(General_Module.ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            laConsulta.FechaHoraFinal = General_Module.AgregaHoraAFecha(General_Module.ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        Dim laLista As DataSet

        If CInt(SSi(txtIDTipoTransaccion.Text, Nothing, txtIDTipoTransaccion.Text)) > 0 Then
            laConsulta.IDTipoTransaccion = CInt(txtIDTipoTransaccion.Text)
            laLista = laConsulta.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuario)
        Else
            laLista = laConsulta.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorMovtoInterno)
        End If


        ' Error display, bind retry, empty handling and cleanup work as in refreshGrid().
        If laConsulta.Err Then
            Common_Class.DisplayError(Me, laConsulta.ErrorStr)
        Else
            DGDatos.DataSource = laLista
            Try
                Me.chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        laConsulta = Nothing
        If Not laLista Is Nothing Then
            laLista.Dispose()
            laLista = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reads stored values keyed by lblUsuario.Text, which Page_Load sets beforehand. The type and
    ''' total come from the query string first and fall back to storage when it lacks them;
    ''' warehouse, company and dates come only from storage.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Var As New VariablesPC_Class
        txtIDBodega.Text = Var.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx.IDBodega")
        txtIDCompania.Text = Var.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx.IDCompania")
        txtIDTipoTransaccion.Text = Me.Page.Request.QueryString.Get("IDTipoTransaccion")
        If txtIDTipoTransaccion.Text = Nothing Then
            txtIDTipoTransaccion.Text = Var.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx.IDTipoTransaccion")
        End If
        txtFechaInicial.Text = Var.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx.FechaInicial")
        txtFechaFinal.Text = Var.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx.FechaFinal")
        txtTotal.Text = Me.Page.Request.QueryString.Get("Total")
        If txtTotal.Text = Nothing Then
            txtTotal.Text = Var.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx.Total")
        End If
        Var = Nothing
    End Sub
    ''' <summary>
    ''' ObtieneValores must run first because the name lookups use the IDs it fills. A type of 0
    ''' gets a fixed label instead of a lookup.
    ''' </summary>
    Private Sub Inicializa()
        ObtieneValores()
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))

        If CInt(txtIDTipoTransaccion.Text) = 0 Then
            txtNombreTipoTransaccion.Text = "Todas las transacciones"
        Else
            txtNombreTipoTransaccion.Text = TipoTransaccion_Class.readIndex(CInt(txtIDTipoTransaccion.Text))
        End If
    End Sub
    ''' <summary>
    ''' On postback the cookie removal runs before validation. A failed check redirects to the
    ''' invalid access page, which ends the response before the rest of the page runs.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim laSeguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then laSeguridad.EliminaCookie(Me.Page)
        If Not laSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        laSeguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Only the first request loads stored values and binds; postbacks keep the text boxes from
        ' view state and rebind only through the grid and checkbox handlers. lblUsuario must be
        ' set before Inicializa because the stored values are keyed by it.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            Inicializa()

            ' Refresca el Grid con la información obtenida de la consulta
            refreshGrid()
        End If
    End Sub


    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before rebinding, so the refreshed data shows at that page with the
        ' remembered sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                ' The header binds first, so resetting the running percentage sum here starts each
                ' bind from zero.
                txtPorcentaje.Text = 0
            Case ListItemType.Item
                ' Row share of the total from cell 5: 25 out of a total of 200 gives 12.5. With a
                ' total of 0 the Double division gives infinity or NaN, not an error. The running
                ' sum adds each share rounded to nDECIMALES.
                e.Item.Cells(6).Text = Math.Round(CDbl(e.Item.Cells(5).Text) / CDbl(txtTotal.Text) * 100, 2)
                txtPorcentaje.Text = Math.Round(CDbl(txtPorcentaje.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)
            Case ListItemType.AlternatingItem
                e.Item.Cells(6).Text = Math.Round(CDbl(e.Item.Cells(5).Text) / CDbl(txtTotal.Text) * 100, 2)
                txtPorcentaje.Text = Math.Round(CDbl(txtPorcentaje.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)
            Case ListItemType.Footer
                ' The footer binds after the rows of the current page, so with paging on, the
                ' count and percentage sum cover only the rows shown on this page.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                e.Item.Cells(5).Text = "Total: " & txtTotal.Text
                e.Item.Cells(6).Text = Math.Round(CDbl(txtPorcentaje.Text), 2)
        End Select
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' A change to AllowPaging only takes effect on the next bind, hence the refresh, which
        ' keeps the stored sort.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()

    End Sub

End Class
