' The page lists the pick tasks of the shipment detail found for a warehouse dock, with totals in
' the grid footer. The filter button runs AplicaFiltro, which looks up the warehouse, dock and
' station names and then calls refreshGrid. refreshGrid loads the dock's shipment detail, and
' DetalleTareaSurtido binds its tasks sorted by location and then calls VistaReporte to apply the
' user's saved column visibility. During binding, the header resets the total text boxes, each
' data row adds its cells 2 to 6 into them, and the footer shows the rounded sums.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web.UI.WebControls

Public Class emb_ListaSurtido
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Looks up the saved view for the current user and report name, where the report name is the
    ''' page path set on first load. A row with Visible "SI" shows the grid column at index
    ''' Posicion, and any other value hides it. With no saved rows, the two text boxes are filled
    ''' instead: each column index and header text is passed to ConcatenaCadena with "," as the
    ''' separator.
    ''' </summary>
    Private Sub VistaReporte()
        Dim oVistaReporte As New VistaReporte_Class
        Dim rsDatos As DataSet
        Dim oTable As DataTable
        Dim i As Integer = 0

        'Lee Datos
        oVistaReporte.IDUsuario = User.Identity.Name.Trim
        oVistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        rsDatos = oVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not (oVistaReporte.Err) Then
            oTable = rsDatos.Tables(0)

            If oTable.Rows.Count > 0 Then
                Dim row As DataRow
                For Each row In oTable.Rows
                    ' The counter i walks the same rows in the same order as the For Each, so the
                    ' row variable itself is never read. A Posicion outside the grid's column
                    ' range throws here.
                    oVistaReporte.Posicion = CType(oTable.Rows(i).Item("Posicion"), Integer)
                    oVistaReporte.Visible = CType(oTable.Rows(i).Item("Visible"), String)

                    If oVistaReporte.Visible = "SI" Then
                        DGDatos.Columns(oVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(oVistaReporte.Posicion).Visible = False
                    End If

                    i = i + 1
                Next
            Else
                ' Reset first, because the loop appends to whatever these boxes already hold.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For i = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CType(i, String), ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, CType(DGDatos.Columns(i).HeaderText.Trim, String), ",")
                Next
            End If
        Else
            Common_Class.DisplayError(Me, oVistaReporte.ErrorStr, False)
        End If

        oVistaReporte = Nothing
    End Sub

    ''' <summary>
    ''' Binds the pick tasks for the shipment and detail ids that refreshGrid found. Column
    ''' visibility is applied only after a successful bind, and the configuration button is enabled
    ''' only then.
    ''' </summary>
    Private Sub DetalleTareaSurtido(ByVal DetalleEmbarque As DetalleEmbarque_Class)
        Dim oDetalleTareaSurtido As New DetalleTareaSurtido_Class

        oDetalleTareaSurtido.IDEmbarque = DetalleEmbarque.IDEmbarque
        oDetalleTareaSurtido.IDDetalleEmbarque = DetalleEmbarque.IDDetalleEmbarque

        ' The warehouse and station filter applies only when a station is entered. AplicaFiltro
        ' runs this path only with a warehouse id present, so that conversion has text to read.
        If txtIDEstacion.Text <> vbNullString Then
            oDetalleTareaSurtido.IDBodega = CType(txtIDBodega.Text, Long)
            oDetalleTareaSurtido.IDEstacion = CType(txtIDEstacion.Text, Integer)
        End If

        'Campo y Tipo de Ordenamiento
        oDetalleTareaSurtido.CampoOrdena = "U.IDSector,U.IDPasillo,U.IDLado,U.Posx,U.PosY,DTS.IDProducto,DTS.IDTarea"
        ' Sorts by location fields first, then product and task, so rows follow the order of the
        ' warehouse layout.
        oDetalleTareaSurtido.TipoOrdena = "Asc"

        'Query
        DGDatos.DataSource = oDetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasDeEmbarque)

        If Not (oDetalleTareaSurtido.Err) Then
            cmdConfiguracion.Disabled = False
            DGDatos.DataBind()
            VistaReporte()
        Else
            Common_Class.DisplayError(Me, oDetalleTareaSurtido.ErrorStr(), False)
        End If

        oDetalleTareaSurtido = Nothing
    End Sub

    Private Sub refreshGrid()
        Dim oDetalleEmbarque As New DetalleEmbarque_Class

        ' Both ids must hold numbers; AplicaFiltro calls this only when both are filled.
        oDetalleEmbarque.IDBodega = CType(txtIDBodega.Text, Long)
        oDetalleEmbarque.IDAnden = CType(txtIDAnden.Text, Integer)

        ' The call's return value is not kept. DetalleTareaSurtido reads IDEmbarque and
        ' IDDetalleEmbarque from this same object afterwards.
        oDetalleEmbarque.SeleccionaProceso(DetalleEmbarque_Class.TipoConsulta.PorAnden)

        If Not (oDetalleEmbarque.Err) Then
            DetalleTareaSurtido(oDetalleEmbarque)
        Else
            Common_Class.DisplayError(Me, oDetalleEmbarque.ErrorStr(), False)
        End If

        ' The timestamp is refreshed even when the lookup failed.
        lblTimeStamp.Text = Now.ToString
        oDetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' The warehouse id gates everything else, because the dock and station names are looked up
    ''' within that warehouse. Each filled id must be numeric text for its CType conversion.
    ''' </summary>
    Private Sub AplicaFiltro()
        If txtIDBodega.Text <> vbNullString Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
        Else
            ' Without a warehouse no dock or station can be looked up: the name and the grid are
            ' cleared.
            txtNombreBodega.Text = vbNullString
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Exit Sub
        End If

        If txtIDAnden.Text <> vbNullString Then
            txtNombreAnden.Text = Anden_Class.readIndex(CType(txtIDBodega.Text, Long), CType(txtIDAnden.Text, Integer))
        Else
            txtNombreAnden.Text = vbNullString
        End If

        If txtIDEstacion.Text <> vbNullString Then
            txtNombreEstacion.Text = Estacion_Class.readIndex(CType(txtIDBodega.Text, Long), CType(txtIDEstacion.Text, Integer))
        Else
            txtNombreEstacion.Text = vbNullString
        End If

        ' The pick list is that of the dock's shipment, so without a dock the grid is cleared.
        If txtIDAnden.Text <> vbNullString Then
            refreshGrid()
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Running totals are kept as text in hidden boxes between rows. Each step reads the box,
    ''' rounds both it and the cell to nDECIMALES, adds them and writes the result back. For
    ''' example, with nDECIMALES at 2, a box holding "1.5" and a cell holding "2.25" gives 3.75.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' An empty bound cell renders as "&nbsp;" and would fail the Double conversion.
        If e.Item.Cells(2).Text <> "&nbsp;" Then
            txtTotalCantidadRequerida.Text = Math.Round(CType(txtTotalCantidadRequerida.Text, Double), nDECIMALES) + Math.Round(CType(e.Item.Cells(2).Text, Double), nDECIMALES)
        End If

        If e.Item.Cells(3).Text <> "&nbsp;" Then
            txtTotalCantidadAsignada.Text = Math.Round(CType(txtTotalCantidadAsignada.Text, Double), nDECIMALES) + Math.Round(CType(e.Item.Cells(3).Text, Double), nDECIMALES)
        End If

        If e.Item.Cells(4).Text <> "&nbsp;" Then
            txtTotalCantidadSurtida.Text = Math.Round(CType(txtTotalCantidadSurtida.Text, Double), nDECIMALES) + Math.Round(CType(e.Item.Cells(4).Text, Double), nDECIMALES)
        End If

        If e.Item.Cells(5).Text <> "&nbsp;" Then
            txtTotalPeso.Text = Math.Round(CType(txtTotalPeso.Text, Double), nDECIMALES) + Math.Round(CType(e.Item.Cells(5).Text, Double), nDECIMALES)
        End If

        If e.Item.Cells(6).Text <> "&nbsp;" Then
            txtTotalVolumen.Text = Math.Round(CType(txtTotalVolumen.Text, Double), nDECIMALES) + Math.Round(CType(e.Item.Cells(6).Text, Double), nDECIMALES)
        End If
    End Sub

    ''' <summary>
    ''' On a postback the cookie is deleted before validation. If Valida fails, Response.Redirect
    ''' ends the response, so Page_Load stops here.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        ' Passes the user name and the session role along with the fixed arguments 1, 4 and 38.
        If Not (oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 4, 38)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    '****************************************************************
    '*** Rutina de inicio
    '****************************************************************
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página

        Call ValidaPermisos()

        ' Runs on first load only. Later postbacks keep these values through the text boxes' view
        ' state.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If

    End Sub

    '****************************************************************
    '*** Eventos de los botones
    '****************************************************************
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The DataGrid raises this event for the header first, then for each data row, then for the
    ''' footer. That order lets the totals zeroed at the header collect every row before the footer
    ''' reads them.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadRequerida.Text = 0
                txtTotalCantidadAsignada.Text = 0
                txtTotalCantidadSurtida.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0

            Case ListItemType.Item
                CeldaGrid(e)

            Case ListItemType.AlternatingItem
                CeldaGrid(e)

            Case ListItemType.Footer
                ' At footer time Items holds every bound data row, so this count is the number of
                ' listed tasks.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                ' The "Total:" label appears only if at least one total column is visible. Cells 2
                ' to 6 are filled either way.
                If e.Item.Cells(2).Visible Or e.Item.Cells(3).Visible Or e.Item.Cells(4).Visible Or e.Item.Cells(5).Visible Or e.Item.Cells(6).Visible Then
                    e.Item.Cells(1).Text = "Total: "
                End If
                e.Item.Cells(2).Text = Math.Round(CType(txtTotalCantidadRequerida.Text, Double), nDECIMALES)
                e.Item.Cells(3).Text = Math.Round(CType(txtTotalCantidadAsignada.Text, Double), nDECIMALES)
                e.Item.Cells(4).Text = Math.Round(CType(txtTotalCantidadSurtida.Text, Double), nDECIMALES)
                e.Item.Cells(5).Text = Math.Round(CType(txtTotalPeso.Text, Double), nDECIMALES)
                e.Item.Cells(6).Text = Math.Round(CType(txtTotalVolumen.Text, Double), nDECIMALES)

        End Select

    End Sub

End Class
