' Lists Impresora_Class records in the DGDatos grid with sorting, searching and optional paging,
' after checking the user's rights through Seguridad_Class. Page_Load checks permissions on every
' request. On the first request only, it fills the search controls, sets up paging and binds the
' grid. Later grid events each end in one of the two refreshGrid overloads, which query again and
' rebind. Sort field and direction carry between requests in ViewState and lblSort, while search
' and paging choices go to Common_Class with the user name in lblUsuario and the page path.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI

Public Class Impresora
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
    ''' Rebinds using whatever sort the last header click stored in ViewState, defaulting to
    ''' IDImpresora ascending when no sort has been chosen yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Objeto As New Impresora_Class
        Dim ObjDataSet As System.Data.DataSet
        Objeto.CampoOrdena = "IDImpresora"
        ' When no sort is stored, lblSort records the default field, so a first click on the
        ' IDImpresora header matches it and sorts descending in refreshGrid(String).
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Objeto.CampoOrdena
        Objeto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Objeto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Objeto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' In VB a string compared to Nothing equals it when empty, so a blank or all-space search
        ' box loads every row; otherwise ComboSeleccion maps the dropdown index to the field
        ' searched.
        If Trim(txtBusqueda.Text) = Nothing Then
            ObjDataSet = Objeto.Selecciona(False)
        Else
            Objeto.CampoBusca = Objeto.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Objeto.ValorBusca = Trim(txtBusqueda.Text)
            ObjDataSet = Objeto.SeleccionaBusca(False)
        End If
        If Objeto.Err Then
            Common_Class.DisplayError(Me, Objeto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ObjDataSet
            ' DataBind can throw when CurrentPageIndex is past the last page, for example page 3
            ' kept after a search leaves one page of rows; the Catch returns to page 0 and binds
            ' again.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' Runs whether or not the retry was needed; the paging choice is saved only when
                ' rows are shown, and an empty result is rebound with no source.
                If Me.DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        Objeto = Nothing
    End Sub
    ''' <summary>
    ''' Rebinds after a header click, toggling direction through lblSort. Clicking IDImpresora while
    ''' lblSort holds IDImpresora clears lblSort and sorts DESC; clicking it again finds lblSort
    ''' empty, stores the field and sorts ASC. A different field starts ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Objeto As New Impresora_Class
        Dim ObjDataSet As System.Data.DataSet
        Objeto.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Objeto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Objeto.TipoOrdena = "ASC"
        End If
        ' Stored so that paging, filtering and the paging checkbox, which call refreshGrid(), keep
        ' this order.
        ViewState("CampoOrdena") = Objeto.CampoOrdena
        ViewState("TipoOrdena") = Objeto.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            ObjDataSet = Objeto.Selecciona(False)
        Else
            Objeto.CampoBusca = Objeto.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Objeto.ValorBusca = Trim(txtBusqueda.Text)
            ObjDataSet = Objeto.SeleccionaBusca(False)
        End If
        If Objeto.Err Then
            Common_Class.DisplayError(Me, Objeto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ObjDataSet
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        Objeto = Nothing
    End Sub
    ''' <summary>
    ''' Sets the paging checkbox through Common_Class for this user and page, then makes the grid's
    ''' AllowPaging follow it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' The dropdown is filled before IniciaBusqueda receives it; if filling fails, the error is
    ''' shown and paging is not set up.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim Objeto As New Impresora_Class
        Objeto.ComboBusqueda(ddlBusqueda, False)
        If Objeto.Err Then
            Common_Class.DisplayError(Me, Objeto.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        Objeto = Nothing
    End Sub
    ''' <summary>
    ''' The five-argument Valida gates the whole page; the call with an extra 2 decides whether
    ''' cmdAlta is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Objeto As New Seguridad_Class
        If Page.IsPostBack = True Then
            Objeto.EliminaCookie(Me.Page)
        End If
        If Objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 115) = False Then
            ' The one-argument Response.Redirect ends the response, so nothing after it runs for a
            ' refused user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 115, 2)
        End If
        Objeto = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario is set before IniciaCamposGrid and refreshGrid because both pass its text to
    ''' Common_Class; on postbacks only the event handlers below rebind.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, _
            ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) _
            Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is queried again only when EscribeBusqueda returns True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then refreshGrid()
    End Sub
    ''' <summary>
    ''' The DataGrid holds no data source across requests, so after moving the index it must be
    ''' bound again.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    ''' <summary>
    ''' Blank search text allows paging and any text turns it off; nothing rebinds here, so the
    ''' change shows on the next refreshGrid.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub
    ''' <summary>
    ''' refreshGrid then saves this checkbox state through EscribePaginacion when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
    ''' <summary>
    ''' The footer is bound after all data rows, so Items.Count is the rows on the current page, not
    ''' the total when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
