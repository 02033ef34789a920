' Shows the detail grid of one container. On first load it restores the user's warehouse and
' company from values saved for the container list page, takes the container ID from the query
' string or from the user's saved value, and checks that the container exists. An unknown ID is
' saved and the user is redirected to the conjunto detail page with it; a known one is loaded
' through refreshGrid, which passes the sort kept in ViewState to Grid. Grid queries and binds
' DGDatos, saves the container ID and applies the user's saved column layout, while ItemDataBound
' totals the quantity column into the footer.
Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class mon_MonitoreoContenedorDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

#End Region

#Region " Metodos Generador "

#Region " VistaReporte "

    ''' <summary>
    ''' Applies the user's saved column layout for this report (the page path in txtNombreReporte)
    ''' to DGDatos; with no saved layout it instead records which columns are currently visible.
    ''' </summary>
    Private Sub VistaReporte()
        Dim Vista As New VistaReporte_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim i As Integer = 0

        Vista.IDUsuario = Me.User.Identity.Name.Trim
        Vista.NombreReporte = txtNombreReporte.Text.Trim

        ' Loads the layout rows stored for this user and report name, one row per grid column.
        ds = Vista.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not Vista.Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow
                For Each dr In dt.Rows
                    ' The counter i advances once per loop pass, so dt.Rows(i) is the same row as
                    ' dr; Posicion is used directly as a DGDatos column index.
                    Vista.Posicion = dt.Rows(i).Item("Posicion")
                    Vista.Visible = dt.Rows(i).Item("Visible")

                    ' Only the exact text "SI" shows the column; any other value hides it.
                    If Vista.Visible = "SI" Then
                        Me.DGDatos.Columns(Vista.Posicion).Visible = True
                    Else
                        Me.DGDatos.Columns(Vista.Posicion).Visible = False
                    End If
                    i = i + 1
                Next
            Else
                ' No saved layout: both boxes are rebuilt from scratch as comma-joined lists of
                ' the visible column indexes and their trimmed header texts, in column order.
                Me.txtPosiciones.Text = String.Empty
                Me.txtNombreColumnas.Text = String.Empty
                For i = 0 To Me.DGDatos.Columns.Count - 1
                    If Me.DGDatos.Columns(i).Visible = True Then
                        Me.txtPosiciones.Text = ConcatenaCadena(Me.txtPosiciones.Text, i, ",")
                        Me.txtNombreColumnas.Text = ConcatenaCadena(Me.txtNombreColumnas.Text, Me.DGDatos.Columns(i).HeaderText.Trim, ",")
                    End If
                Next
            End If
        Else
            DisplayError(Me, Vista.ErrorStr)
        End If
        Vista = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

#End Region

#Region " Escribe "

    ''' <summary>
    ''' Saves the container ID for this user under this page's path, which is where ObtieneValores
    ''' looks when the query string carries no IDContenedor.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Variables As New VariablesPC_Class

        Variables.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDContenedor", txtIDContenedor.Text)

        If Variables.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

#End Region
#Region " Grid "
    ''' <summary>
    ''' Queries the conjuntos of the current warehouse, company and container with the sort already
    ''' set on _Conjunto, and binds them to DGDatos.
    ''' </summary>
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)
        Dim ds As DataSet

        ' CLng needs numeric text here, so the warehouse and company IDs must have been restored
        ' by ObtieneValores first.
        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        _Conjunto.IDCompania = CLng(txtIDCompania.Text)
        _Conjunto.IDContenedor = txtIDContenedor.Text.Trim

        ds = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaGeneral)
        If _Conjunto.Err Then
            DisplayError(Me, _Conjunto.ErrorStr)
        Else
            Me.DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                Me.cmdConfiguracion.Disabled = False
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                ' A page index beyond the new row count makes DataGrid.DataBind throw, so the grid
                ' falls back to the first page and binds again.
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' Runs after either bind path: with rows, the ID is saved and the column layout
                ' reapplied; with none, the grid is bound empty.
                If Me.DGDatos.Items.Count > 0 Then
                    Me.EscribeValores()
                    Me.VistaReporte()
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebinds with the last chosen sort, or IDConjunto ascending when no sort has been chosen yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim ds As DataSet
        Dim _Conjunto As New Conjunto_Class

        ' Paging and the paging checkbox come through here, so they keep the last column sort
        ' (IDConjunto ascending until one is chosen).
        _Conjunto.CampoOrdena = "IDConjunto"
        ' Seeding lblSort makes a first click on the IDConjunto header sort descending, because
        ' the toggle in refreshGrid(String) sees it as already ascending.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _Conjunto.CampoOrdena
        _Conjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Conjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Conjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Me.Grid(_Conjunto)

        _Conjunto = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles a header click: maps the sort expression to a query column and flips the direction
    ''' when the same header is clicked twice.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ds As DataSet
        Dim _Conjunto As New Conjunto_Class

        ' IDProducto and IDUbicacion are prefixed with C.; any other expression is passed through
        ' unchanged.
        Select Case _CampoOrdena
            Case "IDConjunto"
                _Conjunto.CampoOrdena = "IDConjunto"
            Case "IDProducto"
                _Conjunto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                _Conjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                _Conjunto.CampoOrdena = _CampoOrdena
        End Select

        ' Example: clicking IDProducto sets lblSort to IDProducto and sorts ASC; clicking it again
        ' matches lblSort, clears it and sorts DESC; a third click no longer matches, so it sorts
        ' ASC again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _Conjunto.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _Conjunto.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the mapped column name and direction so paging and the paging checkbox
        ' rebind with the same order.
        ViewState("CampoOrdena") = _Conjunto.CampoOrdena
        ViewState("TipoOrdena") = _Conjunto.TipoOrdena
        Me.Grid(_Conjunto)

        _Conjunto = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
#End Region

#Region " CeldaGrid "

    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        'Para el calculo del SubTotales del Grid
        Dim _Cantidad As String = e.Item.Cells(9).Text

        ' A DataGrid renders an empty cell as "&nbsp;", which CDbl cannot convert, so blank
        ' quantities are left out of the total.
        If _Cantidad <> "&nbsp;" Then
            ' Each value is rounded to nDECIMALES places before adding; with two places, a total
            ' of 1.5 plus a cell of 2.254 gives 3.75.
            Me.txtTotalCantidad.Text = Math.Round(CDbl(Me.txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(_Cantidad), nDECIMALES)
        End If
    End Sub

#End Region
#End Region
#Region " Procedimientos"

    ''' <summary>
    ''' Counts containers with the given ID to decide between showing this grid and sending the user
    ''' to the conjunto detail page.
    ''' </summary>
    Private Sub Contenedor()
        Dim _Contenedor As New Contenedor_Class
        Dim Ocurrencia As Long

        Dim CurrentPage As String = Me.txtIDContenedor.Text.Trim
        ' Both Url and NombreForma point the redirected page back to the container list page.
        Dim Url As String = "/LORSANIX/Monitoreo/mon_MonitoreoContenedor.aspx"
        Dim NombreForma As String = Url

        _Contenedor.IDContenedor = Me.txtIDContenedor.Text.Trim
        Ocurrencia = _Contenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)

        If _Contenedor.Err Then
            DisplayError(Me, _Contenedor.ErrorStr)
        ElseIf Ocurrencia = 0 Then
            Me.EscribeValores()
            Response.Redirect("/LORSANIX/Monitoreo/mon_MonitoreoConjuntoDet.aspx?IDConjunto=" + CurrentPage + "&Url=" + Url + "&NombreForma=" + NombreForma)
        Else
            Me.refreshGrid()
        End If
        _Contenedor = Nothing
    End Sub
#Region " ObtieneValores "
    ''' <summary>
    ''' Restores the warehouse, company and container values the grid query needs and then calls
    ''' Contenedor, so it must run before any grid binding.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Variables As New VariablesPC_Class

        'Obtiene el Valor de las Variables del Grid
        'Bodega
        Me.txtIDBodega.Text = Variables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Monitoreo/mon_MonitoreoContenedor.aspx.IDBodega")

        Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)

        'Compania
        Me.txtIDCompania.Text = Variables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Monitoreo/mon_MonitoreoContenedor.aspx.IDCompania")

        Me.txtNombreCompania.Text = Compania_Class.readIndex(Me.txtIDCompania.Text)

        'Contenedor
        Me.txtIDContenedor.Text = Me.Page.Request.QueryString.Get("IDContenedor")

        ' VB treats an empty string as equal to Nothing, so both a missing and an empty
        ' IDContenedor parameter fall back to the saved value.
        If Me.txtIDContenedor.Text = Nothing Then
            Me.txtIDContenedor.Text = Variables.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDContenedor")
        End If
        Me.Contenedor()
        Variables = Nothing
    End Sub
#End Region
#Region " Inicializa "
    Private Sub Inicializa()
        Me.ObtieneValores()
    End Sub
#End Region
#End Region
#Region " Handles"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Everything is set up only on the first request; postbacks rely on the text boxes and
        ' ViewState kept from it.
        If Not Me.Page.IsPostBack Then
            Me.lblUsuario.Text = Me.User.Identity.Name

            Me.txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString

            Me.Inicializa()

            LongitudTextConjunto(Me.Session("Cia"), Me.txtIDContenedor)
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before refreshGrid binds, or the same page would be shown
        ' again.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        Me.refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        'Excecute code for each DataGridItemType.

        Select Case e.Item.ItemType

            ' The header is bound before any row, so the running total restarts at zero on every
            ' bind, including the second bind in Grid's Catch.
            Case ListItemType.Header
                '      Code to execute when item type is header.
                Me.txtTotalCantidad.Text = 0
            Case ListItemType.Item

                Me.CeldaGrid(e)

            Case ListItemType.AlternatingItem

                Me.CeldaGrid(e)

            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                ' DGDatos.Items holds only the rows of the current page, so with paging on this
                ' counts that page, not the whole result.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString

                ' The Total label is shown only when the quantity column is visible, but the total
                ' is written into cell 9 in either case.
                If e.Item.Cells(9).Visible Then
                    e.Item.Cells(2).Text = "Total: "
                End If
                e.Item.Cells(9).Text = Math.Round(CDbl(Me.txtTotalCantidad.Text), nDECIMALES)
                '	Code to execute when item type is Footer.

            Case Else
                ' Code to execute for all other control types, including these:
                ' ListItemType.EditItem, ListItemType.Pager, ListItemType.Separator, ListItemType.SelectedItem.

        End Select
    End Sub

    ''' <summary>
    ''' Turns paging on or off to match the checkbox, then rebinds with the current sort.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        Me.refreshGrid()
    End Sub
#End Region

End Class
