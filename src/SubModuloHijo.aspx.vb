' Shows, in a sortable and filterable DataGrid, the submodule records under the system, module and
' submodule whose ids arrive in the query string. Page_Load checks permissions on every request.
' On the first request only, it fills the search combo, copies the query-string ids into text
' boxes and binds the grid. Every rebind goes through a refreshGrid overload, which picks the sort
' column and direction, and then Grid, which reads the ids back from the text boxes and fetches
' either the full or the filtered DataSet. The chosen sort is kept in ViewState and lblSort, so
' later paging, filter and checkbox postbacks keep the last order.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.DataGrid
Imports System.Web.Mail

Public Class SubModuloHijo
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDSistema As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSistema As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDModulo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreModulo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSubmodulo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSubmodulo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSistemaPadre As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDModuloPadre As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSubmoduloPadre As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNodoRaiz As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' The parent-id properties are filled from the displayed system, module and submodule ids, so
    ''' those text boxes must already hold integers set by InicializaForma, or CInt throws.
    ''' </summary>
    Private Sub Grid(ByVal _Submodulo As SubModulo_Class)
        _Submodulo.IDSistemaPadre = CInt(txtIDSistema.Text)
        _Submodulo.IDModuloPadre = CInt(txtIDModulo.Text)
        _Submodulo.IDSubModuloPadre = CInt(txtIDSubmodulo.Text)

        Dim _DataSet As DataSet

        ' A blank or all-space search compares equal to Nothing in VB, so the unfiltered query
        ' runs. Otherwise the search field is taken from the combo's selected index.
        If Trim(txtBusqueda.Text) = Nothing Then
            _DataSet = _Submodulo.Selecciona(False, True)
        Else
            _Submodulo.CampoBusca = _Submodulo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _Submodulo.ValorBusca = Trim(txtBusqueda.Text)
            _DataSet = _Submodulo.SeleccionaBusca(False, True)
        End If

        ' On a data error the message is shown and the grid keeps whatever it had before; no
        ' binding happens.
        If _Submodulo.Err Then
            Common_Class.DisplayError(Me, _Submodulo.ErrorStr, False)
        Else
            DGDatos.DataSource = _DataSet
            ' DataBind throws when CurrentPageIndex is beyond the new page count. For example, on
            ' page 3 a filter may leave a single page, so the grid falls back to page 0 and binds
            ' again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Default order is system, module, submodule ascending. lblSort shows that default only when
    ''' no sort has been stored yet, and a stored ViewState sort replaces it.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Submodulo As New SubModulo_Class

        _Submodulo.CampoOrdena = "SM.IDSistema, SM.IDModulo, SM.IDSubModulo"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Submodulo.CampoOrdena
        _Submodulo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Submodulo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Submodulo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_Submodulo)

        _Submodulo = Nothing
    End Sub

    ''' <summary>
    ''' Maps a grid sort expression to its table-qualified column. Unknown expressions pass through
    ''' unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Submodulo As New SubModulo_Class

        Select Case _CampoOrdena
            Case "IDSistema"
                _Submodulo.CampoOrdena = "SM.IDSistema"
            Case "Nombre"
                _Submodulo.CampoOrdena = "SM.Nombre"
            Case "IDModulo"
                _Submodulo.CampoOrdena = "SM.IDModulo"
            Case "IDSubModulo"
                _Submodulo.CampoOrdena = "SM.IDSubModulo"
            Case "IDEstadoSeguridad"
                _Submodulo.CampoOrdena = "PSM.IDEstadoSeguridad"
            Case Else
                _Submodulo.CampoOrdena = _CampoOrdena
        End Select

        ' Toggle: clicking "Nombre" sorts ASC and stores it in lblSort. A second click matches, so
        ' it sorts DESC and clears lblSort. A third click is back to ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Submodulo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Submodulo.TipoOrdena = "ASC"
        End If
        ' Stored so the parameterless refreshGrid reuses this column and direction on later
        ' postbacks.
        ViewState("CampoOrdena") = _Submodulo.CampoOrdena
        ViewState("TipoOrdena") = _Submodulo.TipoOrdena

        Grid(_Submodulo)

        _Submodulo = Nothing
    End Sub

    ''' <summary>
    ''' Each id is read from the query string through CInt. The display names are then looked up
    ''' from those ids.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDSistema.Text = CInt(Me.Page.Request.QueryString.Get("IDSistemaHijo"))
        txtNombreSistema.Text = EntidadABC_Class.readIndex(CInt(txtIDSistema.Text), EntidadABC_Class.Entidad.Sistema)
        txtIDModulo.Text = CInt(Me.Page.Request.QueryString.Get("IDModuloHijo"))
        txtNombreModulo.Text = Modulo_Class.readIndex(CInt(txtIDSistema.Text), CInt(txtIDModulo.Text))
        txtIDSubmodulo.Text = CInt(Me.Page.Request.QueryString.Get("IDSubmoduloHijo"))
        txtNombreSubmodulo.Text = SubModulo_Class.readIndex(CInt(txtIDSistema.Text), CInt(txtIDModulo.Text), CInt(txtIDSubmodulo.Text))

        ' NodoRaiz must be present in the query string, because Trim is called on it directly.
        txtNodoRaiz.Text = Me.Page.Request.QueryString.Get("NodoRaiz").Trim
        txtIDSistemaPadre.Text = CInt(Me.Page.Request.QueryString.Get("IDSistemaPadre"))
        txtIDModuloPadre.Text = CInt(Me.Page.Request.QueryString.Get("IDModuloPadre"))
        txtIDSubmoduloPadre.Text = CInt(Me.Page.Request.QueryString.Get("IDSubmoduloPadre"))
    End Sub

    ''' <summary>
    ''' After Common_Class.IniciaPaginacion has set chkPaginacion, the checkbox state decides
    ''' whether the grid pages.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim _Submodulo As New SubModulo_Class

        ' The form ids are loaded only when the search combo fills without error.
        _Submodulo.ComboBusqueda(ddlBusqueda)

        If _Submodulo.Err Then
            Common_Class.DisplayError(Me, _Submodulo.ErrorStr, False)
        Else
            InicializaForma()
        End If

        _Submodulo = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As Seguridad_Class

        _Seguridad = New Seguridad_Class

        ' On postbacks the cookie is removed through EliminaCookie before access is validated
        ' again.
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        ' Validation uses the signed-in name, the session role and fixed arguments. On failure
        ' Response.Redirect ends the response, so the page does not load its data.
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 180) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. Setup and the first bind run only once, and later
    ''' postbacks rely on ViewState for the text boxes and the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Goes through the toggle overload so that repeated clicks on one column alternate direction.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda reports success.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding, or the grid would show the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Filtered results are shown unpaged, and paging returns when the search box is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the checkbox to AllowPaging and then rebinds, so the change shows right away.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' When the footer binds, Items holds the rows already bound. With paging on, this
                ' is the count for the current page, not the total of matching records.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
