''' <summary>
''' Shows, in the DGDatos grid, the rows that TransConjunto_Class.Selecciona returns for the
''' IDConjunto given in the query string. The first load checks permission, fills header boxes with
''' query-string IDs and their looked-up names, then binds the grid sorted by TC.IDConjunto
''' ascending. A column click goes through the one-argument refreshGrid, which toggles direction and
''' saves field and direction in ViewState. Paging and the paging checkbox call the no-argument
''' refreshGrid, which reads that ViewState, so the last sort survives.
''' </summary>
Public Class mon_MonitoreoInventarioProductoDetConjuntoDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds with the sort saved in ViewState, or TC.IDConjunto ascending when nothing has been
    ''' saved yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim iInventario As New TransConjunto_Class

        iInventario.CampoOrdena = "TC.IDConjunto"

        ' lblSort holds the expression last sorted ascending, so seeding it with "IDConjunto"
        ' makes a first click on that column sort it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDConjunto"

        iInventario.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            iInventario.CampoOrdena = CStr(ViewState("CampoOrdena"))
            iInventario.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' The grid is filtered only by this box, which Inicializa fills from the query string.
        iInventario.IDConjunto = txtIDConjunto.Text.Trim

        Dim DS As DataSet = iInventario.Selecciona()

        ' On a query error the message is shown and the grid is not rebound.
        If iInventario.Err Then
            Common_Class.DisplayError(Me, iInventario.ErrorStr, False)
        Else
            DGDatos.DataSource = DS 'Se manda a llenar el grid con la información

        Try
            'paginación
            chkPaginacion.Enabled = True
            DGDatos.DataBind()      'Sino da problemas con el índice de la siguiente página al hacer sort
        Catch err As Exception
            ' If binding throws, for example because the current page index no longer fits the
            ' data, the grid goes back to page 0 and binds once more; a second failure is not
            ' caught.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
        End Try

        End If

        iInventario = Nothing

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Known column names map to TC-qualified fields, and any other expression passes through
    ''' unchanged. Example: lblSort is "IDConjunto" and IDProducto is clicked, giving ASC with
    ''' lblSort set to "IDProducto". A second click gives DESC and clears lblSort, so a third gives
    ''' ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim iInventario As New TransConjunto_Class

        Select Case _CampoOrdena
            Case "IDConjunto"
                iInventario.CampoOrdena = "TC.IDConjunto"
            Case "IDTipoTransaccion"
                iInventario.CampoOrdena = "TC.IDTipoTransaccion"
            Case "IDProducto"
                iInventario.CampoOrdena = "TC.IDProducto"
            Case "IDUbicacion"
                iInventario.CampoOrdena = "TC.IDUbicacion"
            Case Else
                iInventario.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            ' se está invirtiendo el ordenamiento
            lblSort.Text = Nothing
            iInventario.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena

            iInventario.TipoOrdena = "ASC"
        End If
        ' The qualified field and direction are stored so that later page changes and paging
        ' toggles keep this order.
        ViewState("CampoOrdena") = iInventario.CampoOrdena
        ViewState("TipoOrdena") = iInventario.TipoOrdena

        iInventario.IDConjunto = txtIDConjunto.Text.Trim

        Dim DS As DataSet = iInventario.Selecciona()

        If iInventario.Err Then
            Common_Class.DisplayError(Me, iInventario.ErrorStr, False)
        Else
            DGDatos.DataSource = DS 'Se manda a llenar el grid con la información

        Try
            'paginación
            chkPaginacion.Enabled = True
            DGDatos.DataBind()      'Sino da problemas con el índice de la siguiente página al hacer sort
        Catch err As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
        End Try

        End If

        iInventario = Nothing

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

    End Sub

    ''' <summary>
    ''' A non-numeric IDBodega, IDCompania, IDUsoUbicacion or IDTipoUbicacion makes CLng or CInt
    ''' throw before the page renders.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = Me.Page.Request.QueryString.Get("IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        txtIDProducto.Text = Me.Page.Request.QueryString.Get("IDProducto")
        ' The product name is looked up by company and product ID together.
        txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        txtIDEstadoCalidad.Text = Me.Page.Request.QueryString.Get("IDEstadoCalidad")
        txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        txtIDUsoUbicacion.Text = Me.Page.Request.QueryString.Get("IDUsoUbicacion")
        txtNombreUsoUbicacion.Text = EntidadC_Class.readIndex(CInt(txtIDUsoUbicacion.Text), EntidadC_Class.Entidad.UsoUbicacion)
        txtIDTipoUbicacion.Text = Me.Page.Request.QueryString.Get("IDTipoUbicacion")
        txtNombreTipoUbicacion.Text = EntidadC_Class.readIndex(CInt(txtIDTipoUbicacion.Text), EntidadC_Class.Entidad.TipoUbicacion)
        txtIDProd.Text = Me.Page.Request.QueryString.Get("IDProd")
        txtIDEdoCalidad.Text = Me.Page.Request.QueryString.Get("IDEdoCalidad")
        txtTipo.Text = Me.Page.Request.QueryString.Get("Tipo")


        txtIDConjunto.Text = Me.Page.Request.QueryString.Get("IDConjunto")
    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, where EliminaCookie is called first.
    ''' Response.Redirect ends the response, so a user who fails Valida never reaches the grid code.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim iSeg As New Seguridad_Class

        If Page.IsPostBack Then
            iSeg.EliminaCookie(Page)
        End If

        If Not iSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 42) Then  'TIENE PERMISO...(Monitoreo )
            'No tiene permiso...
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        iSeg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'hace todo el proceso de control de acceso de seguridad
        ValidaPermisos()

        ' Postbacks rely on ViewState and the grid or checkbox handlers instead of reloading the
        ' query string.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()

            refreshGrid()

            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' This reload keeps the last column sort, so a column sort chosen earlier is not replaced by
        ' TC.IDConjunto ascending.
        refreshGrid()
    End Sub
    ''' <summary>
    ''' The footer is bound after every data item, so Items.Count is complete by then. With paging
    ''' on, it counts the rows of the shown page, not the whole result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub
    ''' <summary>
    ''' The paging change takes effect only through the rebind that follows.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Rebinding here also keeps the last column sort.
        refreshGrid()
    End Sub

End Class
