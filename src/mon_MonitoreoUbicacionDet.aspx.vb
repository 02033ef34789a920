' Lists the records that Conjunto_Class returns for one warehouse location, above that location's
' own attributes. On first load, permissions are checked, Inicializa copies the IDs from the query
' string into text boxes, Ubicacion fills the location fields, and refreshGrid binds the grid.
' Later postbacks for sorting, paging or the paging checkbox query again with the IDs held in
' those text boxes. The chosen sort field and direction live in ViewState, and lblSort holds the
' last clicked header so that a second click on it flips the direction.
Imports System.Data
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoUbicacionDet
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'Llamada requerida por el Diseñador de Web Forms de ASP.NET.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms de ASP.NET requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Queries again with the sort saved in ViewState, so page changes and paging toggles keep the
    ''' order last chosen by a header click.
    ''' </summary>
    Private Sub refreshGrid()
        Dim o As New Conjunto_Class
        Dim ds As DataSet

        ' The default refresh keeps the last column sort (IDConjunto ascending until one is chosen)
        ' and stores IDConjunto in lblSort while no column sort was chosen, so a click on that header next sorts descending.
        o.CampoOrdena = "IDConjunto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = o.CampoOrdena
        o.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            o.CampoOrdena = CStr(ViewState("CampoOrdena"))
            o.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' CType raises an exception when the text is empty or not numeric, and nothing in this
        ' method catches it.
        o.IDBodega = CType(txtIDBodega.Text, Long)
        o.IDCompania = CType(txtIDCompania.Text, Long)
        o.IDUbicacion = CType(txtIDUbicacion.Text, Long)

        ds = o.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorUbicacion)
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr)
        Else
            DGDatos.DataSource = ds

            ' DataGrid raises an exception when CurrentPageIndex is past the last page, for
            ' example page 3 when the new result fits on one page. The catch then goes back to the
            ' first page and binds again, and a second failure propagates.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        ' The grid's items are already built by DataBind at this point, so the DataSet is no
        ' longer needed.
        o = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles a header click. With lblSort at "IDConjunto", a first click on IDProducto sorts
    ''' C.IDProducto ASC and stores "IDProducto". A second click matches, clears lblSort and sorts
    ''' DESC. A third click sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim o As New Conjunto_Class
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case "IDConjunto"
                o.CampoOrdena = "C.IDConjunto"
            Case "IDProducto"
                o.CampoOrdena = "C.IDProducto"
            Case Else
                o.CampoOrdena = _CampoOrdena
        End Select

        ' Compares the unqualified header name, because lblSort never stores the "C." prefix.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            o.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            o.TipoOrdena = "ASC"
        End If
        ' Saves the qualified field so that the parameterless refreshGrid reuses exactly this
        ' field and direction.
        ViewState("CampoOrdena") = o.CampoOrdena
        ViewState("TipoOrdena") = o.TipoOrdena
        o.IDBodega = CType(txtIDBodega.Text, Long)
        o.IDCompania = CType(txtIDCompania.Text, Long)
        o.IDUbicacion = CType(txtIDUbicacion.Text, Long)

        ds = o.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorUbicacion)
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr)
        Else
            DGDatos.DataSource = ds

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        o = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the location by warehouse and location ID, then turns the numeric use and type IDs
    ''' into names through EntidadC_Class.readIndex.
    ''' </summary>
    Private Sub Ubicacion()
        Dim o As Ubicacion_Class = New Ubicacion_Class

        o.IDBodega = CType(txtIDBodega.Text, Long)
        o.IDUbicacion = CType(txtIDUbicacion.Text, Long)
        o.SeleccionaProceso()
        If Not o.Err Then

            txtIDUsoUbicacion.Text = o.IDUsoUbicacion
            txtNombreUsoUbicacion.Text = EntidadC_Class.readIndex(CType(txtIDUsoUbicacion.Text, Integer), EntidadC_Class.Entidad.UsoUbicacion)
            txtIDTipoUbicacion.Text = o.IDTipoUbicacion
            txtNombreTipoUbicacion.Text = EntidadC_Class.readIndex(CType(txtIDTipoUbicacion.Text, Integer), EntidadC_Class.Entidad.TipoUbicacion)
            ' The location's own hierarchy values go to the U-suffixed boxes, apart from the
            ' query-string values shown at 147-151.
            txtIDNaveU.Text = o.IDNave
            txtIDAreaU.Text = o.IDArea
            txtIDSectorU.Text = o.IDSector
            txtIDPasilloU.Text = o.IDPasillo
            txtIDLadoU.Text = o.IDLado
            txtPosX.Text = o.PosX
            txtPosY.Text = o.PosY
            txtCapacidad.Text = o.Capacidad
        Else
            Common_Class.DisplayError(Me, o.ErrorStr)
        End If
        o = Nothing
    End Sub

    Private Sub Inicializa()

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
        txtIDCompania.Text = Page.Request.QueryString.Get("IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CType(txtIDCompania.Text, Long))

        ' The grid queries and Ubicacion read these text boxes on every postback, not the query
        ' string.
        txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")

        txtIDNave.Text = Page.Request.QueryString.Get("IDNave")
        txtIDArea.Text = Page.Request.QueryString.Get("IDArea")
        txtIDSector.Text = Page.Request.QueryString.Get("IDSector")
        txtIDPasillo.Text = Page.Request.QueryString.Get("IDPasillo")
        txtIDLado.Text = Page.Request.QueryString.Get("IDLado")

        Ubicacion()

    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, where the cookie is removed before validation.
    ''' Response.Redirect ends the response, so a failed check stops the page here.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeg As Seguridad_Class = New Seguridad_Class

        If Page.IsPostBack Then
            oSeg.EliminaCookie(Page)
        End If

        If Not oSeg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), Common_Class.Aplicacion.LORSANIX, _
                              Seguridad_Class.SubAplicacion.Catalogos, Seguridad_Class.Forma.ConjuntoVerDet) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        oSeg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Postback events fire after Load and refresh the grid themselves, so the initial load and
        ' bind happen only once.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            Inicializa()

            refreshGrid()

        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before binding, or the grid would redraw the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' With paging on, Items.Count counts only the rows on the current page, not the
                ' whole result.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Turning paging back on may keep a stale CurrentPageIndex, which the catch in refreshGrid
        ' resets.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub
End Class
