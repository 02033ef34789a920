' Shows a warehouse's shipment details that are waiting to be picked, filtered by station. The
' warehouse, station option, station list and "include without station" flag come from the query
' string on first load, and later from the filter controls. AplicaFiltro turns those controls into
' a comma-separated station list, then calls one of the refreshGrid overloads. These query
' DetalleEmbarque_Class, bind DGDatos and then call VistaReporte to apply the user's saved column
' visibility. The chosen sort is kept in ViewState, so paging and re-filtering reuse it.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class emb_SurtidoPorEstacion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Looks up saved column settings by user and by report name, which Page_Load sets to the
    ''' page's URL path. Each returned row makes the column at its Posicion visible only when
    ''' Visible is "SI". With no saved rows, it fills txtPosiciones and txtNombreColumnas with
    ''' comma-joined column indexes and trimmed header texts, in column order.
    ''' </summary>
    Private Sub VistaReporte()
        Dim VistaReporteController As New VistaReporte_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim i As Integer = 0

        With VistaReporteController
            .IDUsuario = User.Identity.Name.Trim
            .NombreReporte = txtNombreReporte.Text.Trim
            ds = .Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

            If Not .Err Then
                dt = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    ' i moves in step with the For Each, so dt.Rows(i) is always the current row
                    ' dr.
                    For Each dr As DataRow In dt.Rows
                        .Posicion = CType(dt.Rows(i).Item("Posicion"), Integer)
                        .Visible = CType(dt.Rows(i).Item("Visible"), String)
                        If .Visible = "SI" Then
                            DGDatos.Columns(.Posicion).Visible = True
                        Else
                            DGDatos.Columns(.Posicion).Visible = False
                        End If
                        i = i + 1
                    Next
                Else
                    txtPosiciones.Text = Nothing
                    txtNombreColumnas.Text = Nothing
                    For i = 0 To DGDatos.Columns.Count - 1
                        txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(i), ",")
                        txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim, ",")
                    Next
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        VistaReporteController = Nothing
    End Sub
    Private Sub refreshGrid()
        Dim DetalleEmbarqueController As New DetalleEmbarque_Class
        Dim ds As DataSet

        With DetalleEmbarqueController
            ' Default order until a column sort is chosen. Paging and re-filtering keep any
            ' column sort the user chose.
            .CampoOrdena = "DE.IDEmbarque, DE.IDDetalleEmbarque"
            ' lblSort holds the field last sorted ascending, which refreshGrid(String) compares
            ' against to toggle direction.
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            ' Overrides the default order with the sort saved by refreshGrid(String), so a page
            ' change does not lose it.
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            .IDBodega = CLng(txtIDBodega.Text)
            ' A VB comparison with Nothing treats an empty string the same way, so a blank list is
            ' sent as Nothing.
            If txtListaEstaciones.Text <> Nothing Then
                .ListaEstaciones = txtListaEstaciones.Text
            Else
                .ListaEstaciones = Nothing
            End If

            If chkEstacion.Checked Then
                txtIncluyeSinEstacion.Text = "SI"
                .IncluyeSinEstacion = "SI"
            Else
                txtIncluyeSinEstacion.Text = "NO"
                .IncluyeSinEstacion = "NO"
            End If
            ds = .Selecciona(DetalleEmbarque_Class.TipoConsulta.EmbarquesPorSurtirse)

            If Not .Err Then
                DGDatos.DataSource = ds
                ' A DataGrid throws when CurrentPageIndex is beyond the last page, for example
                ' after a narrower filter returns fewer rows. The catch goes back to page 0 and
                ' binds again.
                Try
                    chkPaginacion.Enabled = True
                    cmdConfiguracion.Disabled = False
                    DGDatos.DataBind()
                    VistaReporte()
                Catch exc As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    VistaReporte()
                End Try
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        DetalleEmbarqueController = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a grid column. The short names IDEmbarque and IDAnden are mapped to their
    ''' DE-qualified fields, and other sort expressions pass through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim DetalleEmbarqueController As New DetalleEmbarque_Class
        Dim ds As DataSet

        With DetalleEmbarqueController
            Select Case _CampoOrdena
                Case "IDEmbarque"
                    .CampoOrdena = "DE.IDEmbarque"
                Case "IDAnden"
                    .CampoOrdena = "DE.IDAnden"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            ' Toggles direction. The first click on IDEmbarque differs from lblSort, so it sorts
            ' ASC and stores "IDEmbarque". A second click matches, so it sorts DESC and clears
            ' lblSort. A third click sorts ASC again.
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' Saves the qualified field and direction for later parameterless refreshGrid calls.
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            .IDBodega = CLng(txtIDBodega.Text)
            If txtListaEstaciones.Text <> Nothing Then
                .ListaEstaciones = txtListaEstaciones.Text
            Else
                .ListaEstaciones = Nothing
            End If

            If chkEstacion.Checked Then
                txtIncluyeSinEstacion.Text = "SI"
                .IncluyeSinEstacion = "SI"
            Else
                txtIncluyeSinEstacion.Text = "NO"
                .IncluyeSinEstacion = "NO"
            End If
            ds = .Selecciona(DetalleEmbarque_Class.TipoConsulta.EmbarquesPorSurtirse)

            If Not .Err Then
                DGDatos.DataSource = ds
                Try
                    chkPaginacion.Enabled = True
                    cmdConfiguracion.Disabled = False
                    DGDatos.DataBind()
                    VistaReporte()
                Catch exc As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    VistaReporte()
                End Try
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        DetalleEmbarqueController = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds txtListaEstaciones from the controls before every query. Option 0 reloads
    ''' lstEstacion and takes every station; any other option takes only the selected ones.
    ''' _CampoOrdena picks which refreshGrid overload runs.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        Dim Banderita As Boolean = False

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            ' Cleared first so that stations from an earlier filter are not appended again.
            txtListaEstaciones.Text = Nothing
            If CDbl(rblOpcion.SelectedValue) = 0 Then
                Banderita = True
                CargaLista()
                For i As Integer = 0 To lstEstacion.Items.Count - 1
                    txtListaEstaciones.Text = ConcatenaCadena(txtListaEstaciones.Text, _
                    lstEstacion.Items(i).Value.ToString, ",")
                Next
            Else
                For i As Integer = 0 To lstEstacion.Items.Count - 1
                    If lstEstacion.Items(i).Selected Then
                        Banderita = True
                        txtListaEstaciones.Text = ConcatenaCadena(txtListaEstaciones.Text, _
                        lstEstacion.Items(i).Value.ToString, ",")
                    End If
                Next
            End If
            ' Banderita is always set under option 0, even when the warehouse has no stations.
            ' Under other options it is set only if at least one station is selected.
            If Banderita Then
                If CDbl(rblOpcion.SelectedValue) = 0 AndAlso _
                txtListaEstaciones.Text = Nothing AndAlso _
                Not chkEstacion.Checked Then
                    chkEstacion.Checked = True
                End If
                If _CampoOrdena = Nothing Then
                    refreshGrid()
                Else
                    refreshGrid(_CampoOrdena)
                End If
            Else
                ' No station was picked, so the grid is emptied before the message is shown.
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
                Common_Class.DisplayError(Me, "Falta seleccionar una estacion", False)
            End If
        Else
            ' Without a warehouse there is nothing to query, so the name and grid are cleared.
            txtNombreBodega.Text = Nothing
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
    End Sub


    ''' <summary>
    ''' Cells 8 and 9 hold numeric flags. A value of 1 becomes a red "X", and any other value
    ''' becomes blank.
    ''' </summary>
    Private Sub ValidacionGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If CDbl(e.Item.Cells(8).Text) = 1 Then
            e.Item.Cells(8).Text = "X"
            e.Item.Cells(8).ForeColor = Color.Red
        Else
            e.Item.Cells(8).Text = Nothing
        End If
        If CDbl(e.Item.Cells(9).Text) = 1 Then
            e.Item.Cells(9).Text = "X"
            e.Item.Cells(9).ForeColor = Color.Red
        Else
            e.Item.Cells(9).Text = Nothing
        End If
    End Sub
    Private Sub CargaLista()
        Dim EstacionController As New Estacion_Class

        ' Fills lstEstacion with the stations of the current warehouse. Callers need txtIDBodega
        ' to hold a number first.
        EstacionController.IDBodega = CInt(CLng(txtIDBodega.Text))
        EstacionController.CargaListaDB(lstEstacion)

        If EstacionController.Err Then
            Common_Class.DisplayError(Me, EstacionController.ErrorStr, False)
        End If
        EstacionController = Nothing
    End Sub
    ''' <summary>
    ''' Keeps only the entries that parse as integers. " 3, x,12" yields the numbers 3 and 12,
    ''' joined with commas. A Nothing or empty input returns an empty string.
    ''' </summary>
    Private Function NormalizaListaEstaciones(ByVal Lista As String) As String
        Dim Resultado As String = String.Empty
        Dim Estacion As Integer

        If Lista = Nothing Then Return Resultado
        For Each Elemento As String In Lista.Split(","c)
            If Integer.TryParse(Elemento.Trim, Estacion) Then
                Resultado = ConcatenaCadena(Resultado, CStr(Estacion), ",")
            End If
        Next
        Return Resultado
    End Function
    ''' <summary>
    ''' Marks in lstEstacion each station in txtListaEstaciones. It must run after CargaLista,
    ''' because BuscaEnLista searches the items already loaded.
    ''' </summary>
    Private Sub Seleccion()
        Dim ListaSeleccionada As String
        Dim Estacion As Integer


        ListaSeleccionada = txtListaEstaciones.Text.Trim
        ' The loop ends only once ListaSeleccionada is empty, so it depends on ObtieneSubCadena
        ' shortening it on each pass.
        While ListaSeleccionada <> Nothing
            Estacion = CInt(ObtieneSubCadena(ListaSeleccionada, ","))
            lstEstacion.SelectedIndex = _
            Common_Class.BuscaEnLista(lstEstacion, CStr(Estacion))
            lstEstacion.Items(lstEstacion.SelectedIndex).Selected = True
        End While

    End Sub


    ''' <summary>
    ''' Company values come from the session. When IDBodega is in the query string, they are
    ''' replaced by the query string's IDCompania, and the rest of the filter is restored from it
    ''' before the grid is loaded.
    ''' </summary>
    Private Sub Inicializa()

        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            txtIDCompania.Text = Page.Request.QueryString.Get("IDCompania")
            txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
            txtOpcion.Text = Page.Request.QueryString.Get("Opcion")
            rblOpcion.SelectedValue = Page.Request.QueryString.Get("Opcion")
            ' Normalized so that Seleccion only receives numeric station values.
            txtListaEstaciones.Text = NormalizaListaEstaciones(Page.Request.QueryString.Get("ListaEstaciones"))
            If CDbl(rblOpcion.SelectedValue) = 0 Then
                lstEstacion.Enabled = False
                CargaLista()
            Else
                lstEstacion.Enabled = True
                CargaLista()
                Seleccion()
            End If
            txtIncluyeSinEstacion.Text = Page.Request.QueryString.Get("IncluyeSinEstacion")
            If txtIncluyeSinEstacion.Text = "SI" Then
                chkEstacion.Checked = True
            End If
            refreshGrid()
        Else
            ' Without a warehouse, the option defaults to 0 and no grid is loaded.
            txtOpcion.Text = CStr(0)
        End If

    End Sub
    Private Sub ValidaPermisos()
        Dim SeguridadController As New Seguridad_Class

        ' EliminaCookie runs only on postbacks, before the permission check.
        If Page.IsPostBack Then
            SeguridadController.EliminaCookie(Page)
        End If

        ' Users whose role does not pass Valida are redirected before any data is loaded.
        If Not SeguridadController.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 4, 39) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        SeguridadController = Nothing

    End Sub
    ''' <summary>
    ''' The permission check runs on every request. Initial loading runs only on the first request,
    ''' after txtNombreReporte is set, because VistaReporte reads it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            Inicializa()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()

    End Sub

    ''' <summary>
    ''' Passes the column's sort expression, so AplicaFiltro calls the sorting overload of
    ''' refreshGrid.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page is set before the rebind. The sort saved in ViewState is reused.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item
                ValidacionGrid(e)
            Case ListItemType.AlternatingItem
                ValidacionGrid(e)
            Case ListItemType.Footer
                ' Items.Count here counts the rows bound to the current page, not the whole
                ' result.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Paging is switched on or off, then the filter is applied again so the grid rebinds with the
    ''' change.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Only updates the station list controls and does not rebind the grid; the new option takes
    ''' effect on the next filter. Option 0 disables the list and clears its selection, and other
    ''' options enable it and reload its stations.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        txtOpcion.Text = rblOpcion.SelectedValue
        If txtIDBodega.Text <> Nothing Then
            If CDbl(rblOpcion.SelectedValue) = 0 Then
                lstEstacion.Enabled = False
                lstEstacion.ClearSelection()
            Else
                lstEstacion.Enabled = True
                CargaLista()
            End If
        Else
            Common_Class.DisplayError(Me, "No se ha especificado el(la) IDBodega", False)
        End If
    End Sub

End Class
