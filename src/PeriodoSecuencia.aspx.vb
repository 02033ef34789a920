Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Lists sequence periods in DGDatos. The user name in lblUsuario plus this page's path together
''' key the saved search and paging choices, so both must be set before any of those calls.
''' </summary>
Public Class PeriodoSecuencia
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Métodos "

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			refreshGrid
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que muestra todo el contenido de una tabla, o solo los registros
    '                   que cumplen el criterio de búsqueda establecido en la página. Si sucede un error, 
    '                   escribe el mensaje de error.
    '   Regresa:        Nada
    '   Llama:          Selecciona (Función de la clase PeriodoSecuencia_Class)
    '                   SeleccionaBusca (Función de la clase PeriodoSecuencia_Class)
    '                   DisplayError (Subrutina de la clase Common_Class)
    '                   RevisaTamanoGrid (Subrutina de la clase Common_Class)
    '                   EscribePaginacion (Subrutina de la clase Common_Class)
    '----------------------------------------------------------------------------------------------------
    Private Sub refreshGrid()
        Dim o As New PeriodoSecuencia_Class
        Dim rs As DataSet

        ' The no-argument refresh keeps the last column sort, so paging, searching and toggling
        ' paging keep it; until one is chosen it sorts by IDPeriodoSecuencia ascending. lblSort is
        ' primed with that expression, so a first header click on that column sorts it descending.
        o.CampoOrdena = "IDPeriodoSecuencia"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = o.CampoOrdena
        o.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            o.CampoOrdena = CStr(ViewState("CampoOrdena"))
            o.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Si no hay una búsqueda
        If Trim(txtBusqueda.Text) = Nothing Then
            'Selecciona todos los registros de la tabla
            rs = o.Selecciona(False)
        Else
            'Si hay registros con ese criterio de búsqueda
            'Realiza la búsqueda específica
            o.CampoBusca = o.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            ' Trim turns whitespace-only text into an empty string, which VB treats as equal to
            ' Nothing, so blank input lists every record instead of searching.
            o.ValorBusca = Trim(txtBusqueda.Text)
            rs = o.SeleccionaBusca(False)
        End If

        'Si hubo error, lo escribe
        If o.Err Then
            ' On a load error the grid is not rebound and keeps whatever it showed from view
            ' state.
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            DGDatos.DataSource = rs
            Try
                Try
                    ' Re-enabled on every refresh so an earlier state does not carry over.
                    ' RevisaTamanoGrid is only handed the checkbox after the bind.
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    'Revisa los límites de paginación
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    ' DataBind throws when CurrentPageIndex is past the last page, for example
                    ' when on page 3 and a search leaves one page of rows. Going back to the first
                    ' page and binding again recovers. If this second bind throws, the exception
                    ' escapes after the Finally block runs.
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    'Revisa los límites de paginación
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' Runs after either bind path. The paging choice is stored only when rows are
                ' shown. With no rows the grid is bound to Nothing so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        o = Nothing
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			refreshGrid
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que ordena la tabla de acuerdo al campo indicado y que muestra 
    '                   todo el contenido de la tabla, o solo los registros que cumplen el criterio de 
    '                   búsqueda establecido en la página. Si sucede un error, escribe el mensaje de 
    '                   error.
    '   Regresa:        Nada
    '   Llama:          Selecciona (Función de la clase PeriodoSecuencia_Class)
    '                   SeleccionaBusca (Función de la clase PeriodoSecuencia_Class)
    '                   DisplayError (Subrutina de la clase Common_Class)
    '                   RevisaTamanoGrid (Subrutina de la clase Common_Class)
    '                   EscribePaginacion (Subrutina de la clase Common_Class)
    '----------------------------------------------------------------------------------------------------
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' Repeats the no-argument version except for the sort steps. A change to the search, error
        ' or binding steps has to be made in both.
        Dim o As New PeriodoSecuencia_Class
        Dim rs As DataSet

        ' These sort expressions are qualified with the P and C prefixes that the selection
        ' queries use. Any other expression is passed through unchanged.
        Select Case _CampoOrdena
            Case "Nombre"
                o.CampoOrdena = "P.Nombre"
            Case "IDClasePeriodoSecuencia"
                o.CampoOrdena = "P.IDClasePeriodoSecuencia"
            Case "NombreClase"
                o.CampoOrdena = "C.Nombre"
            Case Else
                o.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the unmapped expression of the last ascending sort. Clicking "Nombre"
        ' gives ASC and stores it. Clicking again gives DESC and clears it, so a third click is
        ' ASC again.
        If _CampoOrdena = lblSort.Text Then
            'Para poner la dirección contraria la siguiente vez
            lblSort.Text = Nothing
            o.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            o.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = o.CampoOrdena
        ViewState("TipoOrdena") = o.TipoOrdena

        'Si no hay una búsqueda
        If Trim(txtBusqueda.Text) = Nothing Then
            'Selecciona todos los registros de la tabla
            rs = o.Selecciona(False)
        Else
            'Si hay registros con ese criterio de búsqueda
            'Realiza la búsqueda específica
            o.CampoBusca = o.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            o.ValorBusca = Trim(txtBusqueda.Text)
            rs = o.SeleccionaBusca(False)
        End If

        'Si hubo error, lo escribe
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            DGDatos.DataSource = rs
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    'Revisa los límites de paginación
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    ' Same out-of-range page recovery as in the no-argument refresh.
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    'Revisa los límites de paginación
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        o = Nothing
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			InicializaPaginacion
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que obtiene de la BD el estado mas reciente de la paginación  
    '                   para ser mostrado en la interfaz.
    '   Regresa:        Nada
    '   Llama:          IniciaPaginacion (Subrutina de la clase Common_Class)
    '----------------------------------------------------------------------------------------------------
    Private Sub InicializaPaginacion()
        ' IniciaPaginacion sets the checkbox from the stored choice. AllowPaging must follow it
        ' here, before the first refreshGrid, so the first bind uses the stored setting.
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			IniciaCamposGrid
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que inicializa los elementos del DataGrid.
    '   Regresa:        Nada
    '   Llama:          ComboBusqueda (Función de la clase PeriodoSecuencia_Class)
    '                   IniciaBusqueda (Subrutina de la clase Common_Class)
    '----------------------------------------------------------------------------------------------------
    Private Sub IniciaCamposGrid()
        Dim o As New PeriodoSecuencia_Class
        ' The dropdown must be filled before IniciaBusqueda restores a saved selection into it. If
        ' filling fails, neither the search nor paging is restored, but Page_Load still refreshes
        ' with an empty search.
        o.ComboBusqueda(ddlBusqueda, False)
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        o = Nothing
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			ValidaPermisos
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento privado usado para checar que los permisos del usuario en el 
    '                   sistema le permitan consultar el catálogo.
    '   Regresa:        Nada
    '   Llama:          EliminaCookie (Subrutina de la clase Seguridad_Class)
    '                   Valida (Función de la clase Seguridad_Class)
    '----------------------------------------------------------------------------------------------------
    Private Sub ValidaPermisos()
        Dim o As New Seguridad_Class

        If Page.IsPostBack Then
            o.EliminaCookie(Page)
        End If

        ' Section 1-5-59 is needed to view the list. Response.Redirect with only a URL ends the
        ' response, so nothing after it on this request runs.
        If o.Valida(User.Identity.Name, Session("Rol"), 1, 5, 59) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Valida permiso de 1-5-59-2 (alta)
            cmdAlta.Visible = o.Valida(User.Identity.Name, Session("Rol"), 1, 5, 59, 2)
        End If

        o = Nothing
    End Sub

#End Region

#Region " Eventos "

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			Page_Load
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que inicializa la forma.
    '   Regresa:        Nada
    '   Llama:          ValidaPermisos
    '                   IniciaCamposGrid
    '                   refreshGrid
    '   Eventos:        Inicio de la forma
    '----------------------------------------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, including postbacks, before any control event handler, so
        ' sorting, paging and searching are all checked too.
        ValidaPermisos()

        If Page.IsPostBack = False Then
            ' Must be set before IniciaCamposGrid and refreshGrid, which use it as the key for
            ' saved choices. View state keeps it across postbacks.
            lblUsuario.Text = User.Identity.Name()
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			DGDatos_SortCommand1
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que cambia la dirección del ordenamiento de los registros.
    '   Regresa:        Nada
    '   Llama:          refreshGrid
    '   Eventos:        Click en los botones superiores del datagrid
    '----------------------------------------------------------------------------------------------------
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			cmdAplicaFiltro_ServerClick
    '	Tipo:			Sub
    '   Regresa:        Nada
    '   Llama:          EscribeBusqueda (Función de la clase Common_Class)
    '                   refreshGrid
    '   Eventos:        Click en el botón Buscar
    '----------------------------------------------------------------------------------------------------
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when saving the search succeeds. On False it keeps showing
        ' the previous results.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			DGDatos_PageIndexChanged
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que cambia la página desplegada en el Datagrid.
    '   Regresa:        Nada
    '   Llama:          refreshGrid
    '   Eventos:        Click en la paginación del datagrid
    '----------------------------------------------------------------------------------------------------
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' If the new index is out of range for the refreshed data, refreshGrid falls back to the
        ' first page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			txtBusqueda_TextChanged
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que evalúa si el campo de búsqueda tiene texto dentro, y 
    '                   deshabilita la paginación del datagrid.
    '   Regresa:        Nada
    '   Llama:          Nada
    '   Eventos:        Cambio de texto en el campo de búsqueda
    '----------------------------------------------------------------------------------------------------
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			chkPaginacion_CheckedChanged
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que activa o desactiva la paginación y muestra la nueva versión
    '                   del datagrid.
    '   Regresa:        Nada
    '   Llama:          refreshGrid
    '   Eventos:        Cambio en el check de paginación
    '----------------------------------------------------------------------------------------------------
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging has to change before the rebind so the grid binds with the new setting.
        ' refreshGrid then stores the choice only if rows are shown.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    '----------------------------------------------------------------------------------------------------
    '	Nombre:			DGDatos_ItemDataBound
    '	Tipo:			Sub
    '	Descripción:	Subprocedimiento que muestra el total de registros en el datagrid.
    '   Regresa:        Nada
    '   Llama:          Nada
    '----------------------------------------------------------------------------------------------------
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after every item, so this count is the number of rows on the
                ' current page, not the total. For example, with paging on, 10 rows per page and
                ' 25 records, the last page shows 5. This step needs at least two columns.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

#End Region

End Class
