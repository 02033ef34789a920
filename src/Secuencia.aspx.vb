' Lists the sequence records of one entity, chosen by the Entidad query-string value, in a
' DataGrid that can be sorted, paged and searched. Page_Load checks permissions on every request.
' On the first request it stores the entity name in lblNombreTabla, fills the search controls and
' binds the grid. Later postbacks rebuild the data object from that label through Clase(). Each
' refresh call makes a fresh Secuencia_Class object, so the sort column and direction survive
' between requests only in ViewState and lblSort, and Option Strict Off is what lets Clase()
' return an untyped object whose members are reached by late binding.
Option Strict Off
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Partial Class Secuencia
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Maps the entity name kept in lblNombreTabla to a new Secuencia_Class for the matching
    ''' Entidad value, and a name not in the list leaves the return value Nothing. The function is
    ''' untyped and each call builds a new instance, so callers make one call per With block and set
    ''' every property they need on that one object.
    ''' </summary>
    Private Function Clase()

        Select Case lblNombreTabla.Text
            Case "SecuenciaCitaTransporte"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaCitaTransporte)
            Case "SecuenciaConjunto"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
            Case "SecuenciaContenedor"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaContenedor)
            Case "SecuenciaDocumentoIngreso"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)
            Case "SecuenciaDocumentoSalida"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoSalida)
            Case "SecuenciaEmbarque"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmbarque)
            Case "SecuenciaEmpaque"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmpaque)
            Case "SecuenciaLote"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaLote)
            Case "SecuenciaPresurtido"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaPresurtido)
            Case "SecuenciaRecepcionTransporte"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaRecepcionTransporte)
            Case "SecuenciaTarea"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)
            Case "SecuenciaMovimientoInterno"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaMovimientoInterno)
            Case "SecDoctoIngresoAlternativo"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecDoctoIngresoAlternativo)
            Case "SecDoctoSalidaAlternativo"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecDoctoSalidaAlternativo)
            Case "SecuenciaMovtoIntAlternativo"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaMovtoIntAlternativo)
        End Select

    End Function

    Private Sub refreshGrid()

        With Clase()
            ' This default never equals a grid SortExpression, so the first column click sorts
            ' ascending while no column sort was chosen.
            .CampoOrdena = "S.IDBodega, S.IDCompania"
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            ' A sort chosen through refreshGrid(String) is read back from ViewState here,
            ' replacing the default column and direction set above.
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            ' The company filter is read from the session on every call, and CLng turns a missing
            ' Session("Cia") into 0.
            .IDCompania = CLng(Session("Cia"))

            Dim ds As DataSet
            ' Visual Basic compares a string with Nothing as if Nothing were an empty string, so a
            ' blank or all-space search box loads the unfiltered list through Selecciona.
            If Trim(txtBusqueda.Text) = Nothing Then
                ds = .Selecciona
            Else
                ' The search column is picked by position: ddlBusqueda.SelectedIndex indexes
                ' ComboSeleccion, so the dropdown must keep the order that ComboBusqueda gave it
                ' in IniciaCamposGrid.
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(txtBusqueda.Text)
                ds = .SeleccionaBusca
            End If

            ' On a data error the message is shown and the grid is not bound in this request.
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
                Exit Sub
            Else
                DGDatos.DataSource = ds
                ' A paged DataGrid throws when CurrentPageIndex is past the last page of the new
                ' data. For example, page 4 may be kept from before a search that now yields only
                ' 2 pages. The Catch resets the grid to the first page and binds again.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Finally
                    ' When rows are present, the current paging choice is saved for this user and
                    ' page path. When there are none, the source is cleared and bound again so the
                    ' grid renders empty.
                    If DGDatos.Items.Count > 0 Then
                        Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try
            End If

        End With

    End Sub

    ''' <summary>
    ''' Handles a column-header click: it maps the grid's sort expression to the query column,
    ''' toggles the direction, and stores both in ViewState. Later refreshGrid() calls from paging,
    ''' filtering or the paging checkbox then keep this order. The loading and binding steps match
    ''' those of refreshGrid().
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        With Clase()
            Dim ds As DataSet
            ' Only the three key columns get the S. prefix, and any other sort expression goes to
            ' CampoOrdena unchanged.
            Select Case _CampoOrdena
                Case "IDBodega"
                    .CampoOrdena = "S.IDBodega"
                Case "IDCompania"
                    .CampoOrdena = "S.IDCompania"
                Case "IDPeriodoSecuencia"
                    .CampoOrdena = "S.IDPeriodoSecuencia"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            ' lblSort holds the raw expression of the last ascending sort. Trace: the first click
            ' on IDBodega finds the default text, sorts ascending and stores IDBodega. A second
            ' click matches, so it sorts descending and clears the label. A third click no longer
            ' matches, so it sorts ascending again. A click on a different column always starts
            ' ascending.
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena

            .IDCompania = CLng(Session("Cia"))

            If Trim(txtBusqueda.Text) = Nothing Then
                ds = .Selecciona
            Else
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex)
                .ValorBusca() = Trim(txtBusqueda.Text)
                ds = .SeleccionaBusca
            End If

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
                Exit Sub
            Else
                DGDatos.DataSource = ds
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Finally
                    If DGDatos.Items.Count > 0 Then
                        Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try
            End If

        End With

    End Sub

    ''' <summary>
    ''' Sets the page title and subtitle from the entity name, and an unlisted name leaves both
    ''' labels with the text they already had.
    ''' </summary>
    Private Sub ObtieneTitulo()
        Select Case lblNombreTabla.Text
            Case "SecuenciaCitaTransporte"
                lblTitulo.Text = "Secuencias de cita de transporte"
                lblSubtitulo.Text = "Secuencia Cita Transporte"
            Case "SecuenciaConjunto"
                lblTitulo.Text = "Secuencias de conjunto"
                lblSubtitulo.Text = "Secuencia Conjunto"
            Case "SecuenciaContenedor"
                lblTitulo.Text = "Secuencias de contenedor"
                lblSubtitulo.Text = "Secuencia Contenedor"
            Case "SecuenciaDocumentoIngreso"
                lblTitulo.Text = "Secuencias de documentos de ingreso"
                lblSubtitulo.Text = "Secuencia Documento Ingreso"
            Case "SecuenciaDocumentoSalida"
                lblTitulo.Text = "Secuencias de documentos de salida"
                lblSubtitulo.Text = "Secuencia Documento Salida"
            Case "SecuenciaEmbarque"
                lblTitulo.Text = "Secuencias de embarque"
                lblSubtitulo.Text = "Secuencia Embarque"
            Case "SecuenciaEmpaque"
                lblTitulo.Text = "Secuencias de empaque"
                lblSubtitulo.Text = "Secuencia Empaque"
            Case "SecuenciaLote"
                lblTitulo.Text = "Secuencias de lote"
                lblSubtitulo.Text = "Secuencia Lote"
            Case "SecuenciaPresurtido"
                lblTitulo.Text = "Secuencias de presurtido"
                lblSubtitulo.Text = "Secuencia Presurtido"
            Case "SecuenciaRecepcionTransporte"
                lblTitulo.Text = "Secuencias de recepción de transporte"
                lblSubtitulo.Text = "Secuencia Recepción Transporte"
            Case "SecuenciaTarea"
                lblTitulo.Text = "Secuencias de tarea"
                lblSubtitulo.Text = "Secuencia Tarea"
            Case "SecuenciaMovimientoInterno"
                lblTitulo.Text = "Secuencias de movimiento interno"
                lblSubtitulo.Text = "Secuencia Movimiento Interno"
            Case "SecuenciaBitacora"
                lblTitulo.Text = "Secuencias de bitacoras"
                lblSubtitulo.Text = "Secuencia Bitácora"
            Case "SecDoctoIngresoAlternativo"
                lblTitulo.Text = "Secuencias de documentos de ingreso alternativo"
                lblSubtitulo.Text = "Secuencia Documento Ingreso Alternativo"
            Case "SecDoctoSalidaAlternativo"
                lblTitulo.Text = "Secuencias de documentos de salida alternativo"
                lblSubtitulo.Text = "Secuencia Documento Salida Alternativo"
            Case "SecuenciaMovtoIntAlternativo"
                lblTitulo.Text = "Secuencias de documentos de movimientos internos alternativo"
                lblSubtitulo.Text = "Secuencia Documento Movimiento Interno Alternativo"
        End Select
    End Sub

    ''' <summary>
    ''' Common_Class.IniciaPaginacion sets the checkbox for this user and page path, and its Checked
    ''' state is then copied onto AllowPaging. This runs before the first bind, so that bind already
    ''' pages or not.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' Prepares the search and paging controls before the first bind. ComboBusqueda fills
    ''' ddlBusqueda from the data object, and the titles are set even when that step reports an
    ''' error. Saved search and paging choices are loaded only when no error occurred.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        With Clase()
            .ComboBusqueda(ddlBusqueda)
            ObtieneTitulo()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
                Exit Sub
            Else
                Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
                InicializaPaginacion()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Checks access for the entity named in the query string on every request, postbacks included.
    ''' On a postback the security cookie is removed before the check.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim IDModulo As Integer
        Dim IDOpcion As Integer

        Dim oSeguridad As New Seguridad_Class()
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        ' Each entity maps to module 5 and an option number, and a value that is not listed leaves
        ' both numbers at 0 for the check below.
        Select Case Page.Request.QueryString.Get("Entidad")
            Case "SecuenciaCitaTransporte"
                IDModulo = 5
                IDOpcion = 60
            Case "SecuenciaConjunto"
                IDModulo = 5
                IDOpcion = 64
            Case "SecuenciaContenedor"
                IDModulo = 5
                IDOpcion = 222
            Case "SecuenciaDocumentoIngreso"
                IDModulo = 5
                IDOpcion = 62
            Case "SecuenciaDocumentoSalida"
                IDModulo = 5
                IDOpcion = 66
            Case "SecuenciaEmbarque"
                IDModulo = 5
                IDOpcion = 67
            Case "SecuenciaEmpaque"
                IDModulo = 5
                IDOpcion = 68
            Case "SecuenciaLote"
                IDModulo = 5
                IDOpcion = 63
            Case "SecuenciaPresurtido"
                IDModulo = 5
                IDOpcion = 182
            Case "SecuenciaRecepcionTransporte"
                IDModulo = 5
                IDOpcion = 61
            Case "SecuenciaTarea"
                IDModulo = 5
                IDOpcion = 65
            Case "SecuenciaMovimientoInterno"
                IDModulo = 5
                IDOpcion = 200
            Case "SecuenciaBitacora"
                IDModulo = 5
                IDOpcion = 200
            Case "SecDoctoIngresoAlternativo"
                IDModulo = 5
                IDOpcion = 234
            Case "SecDoctoSalidaAlternativo"
                IDModulo = 5
                IDOpcion = 235
            Case "SecuenciaMovtoIntAlternativo"
                IDModulo = 5
                IDOpcion = 235
        End Select


        ' Without base access the user is sent to the invalid-access page, and Response.Redirect
        ' with one argument ends the response, so Page_Load goes no further. With access, the add
        ' button is shown only when the same check also passes for the Alta action.
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), General_Module.Sistema, IDModulo, IDOpcion) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAlta.Visible = oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Sistema, IDModulo, IDOpcion, AccionesOpciones.Alta)
        End If

        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked first on every request. Setup runs only on the first request, and an
    ''' Entidad of 0 skips it. On postbacks the entity comes back through lblNombreTabla's view
    ''' state, which is what Clase() reads.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            If Page.Request.QueryString.Get("Entidad") = "0" Then
                'nada más actualiza
            Else
                lblUsuario.Text = User.Identity.Name
                txtNombreTabla.Text = Page.Request.QueryString.Get("Entidad")
                lblNombreTabla.Text = txtNombreTabla.Text
                IniciaCamposGrid()
                refreshGrid()
            End If
        End If

    End Sub

    ''' <summary>
    ''' A FechaInicioSecuencia search is accepted only when ValidaFecha passes. In either branch the
    ''' grid refreshes only when Common_Class.EscribeBusqueda returns True, and refreshGrid then
    ''' reads and trims the search text itself.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If ddlBusqueda.SelectedValue = "FechaInicioSecuencia" Then
            If ValidaFecha(txtBusqueda.Text.Trim) Then
                If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
                    refreshGrid()
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de inicio de secuencia es incorrecta", False)
            End If
        Else
            If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
                refreshGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the clicked column's SortExpression to the sorting overload, which decides the
    ''' direction and saves it.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The page index is set before rebinding. refreshGrid() keeps the last column sort, so a
        ' column sort chosen earlier is kept.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is on while the search box is blank and off while it holds text. Nothing is rebound
    ''' here, so the setting shows only at the next bind.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' Copies the checkbox onto AllowPaging before rebinding. When rows come back, refreshGrid
    ''' saves the new choice through EscribePaginacion.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub


    ''' <summary>
    ''' The footer is bound after all data rows, so Items.Count is the number of rows shown on the
    ''' current page, not the total. With 25 records and a page size of 10, for example, the third
    ''' page's footer shows 5.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(sender As System.Object, e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
