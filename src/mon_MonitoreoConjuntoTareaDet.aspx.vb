' Shows the detail rows of one batch in a sortable, optionally paged DataGrid. The batch ID comes
' from the query string. Page_Load checks permissions on every request. On the first request only,
' it fills the warehouse and company from per-user saved values, binds the grid and sets field
' lengths. Header clicks go through refreshGrid(String), which chooses the column and direction
' and saves both in ViewState. Paging and the checkbox go through refreshGrid(), which reads those
' values back, so the sort survives postbacks.
Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoConjuntoTareaDet
    Inherits System.Web.UI.Page
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDivisionProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConju As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Binds the grid in the last column sort (ascending on TC.IDConjunto until one is chosen),
    ''' for the batch in txtIDConjunto. Paging and the paging checkbox come back here, so they also
    ''' keep that sort.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Cliente As New TransConjunto_Class
        _Cliente.CampoOrdena = "TC.IDConjunto"
        ' Setting lblSort only when no sort is saved makes the first click on the IDConjunto
        ' header match lblSort in refreshGrid(String), so it sorts descending, since the grid
        ' already starts ascending on that column.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDConjunto"

        _Cliente.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Cliente.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Cliente.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        _Cliente.IDConjunto = txtIDConjunto.Text.Trim

        Dim _Datos As DataSet = _Cliente.Selecciona()
        If _Cliente.Err = True Then
            Common_Class.DisplayError(Me, _Cliente.ErrorStr, False)
        Else
            DGDatos.DataSource = _Datos
            ' DataGrid.DataBind throws when CurrentPageIndex is past the pages of the new data,
            ' for example after the data shrinks; the catch returns to page 0 and binds once more.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        _Cliente = Nothing

        ' The DataSet can be disposed here because DataBind has already read its rows into the
        ' grid items.
        If Not (_Datos Is Nothing) Then
            _Datos.Dispose()
            _Datos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps a header SortExpression to a TC-qualified column, and any other expression is passed
    ''' through unchanged. Repeating a click on the same header flips the direction. For example,
    ''' IDProducto then IDProducto gives ASC then DESC, and a third click gives ASC again because
    ''' lblSort was cleared.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Cliente As New TransConjunto_Class

        Select Case _CampoOrdena
            Case "IDConjunto"
                _Cliente.CampoOrdena = "TC.IDConjunto"
            Case "IDTipoTransaccion"
                _Cliente.CampoOrdena = "TC.IDTipoTransaccion"
            Case "IDProducto"
                _Cliente.CampoOrdena = "TC.IDProducto"
            Case "IDUbicacion"
                _Cliente.CampoOrdena = "TC.IDUbicacion"
            Case Else
                _Cliente.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the unqualified header name of the last ascending sort. Clearing it after
        ' a DESC sort makes the next click on any header sort ascending.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Cliente.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Cliente.TipoOrdena = "ASC"
        End If
        ' The qualified column and direction are stored so that refreshGrid() without arguments
        ' repeats this sort on paging and on checkbox changes.
        ViewState("CampoOrdena") = _Cliente.CampoOrdena
        ViewState("TipoOrdena") = _Cliente.TipoOrdena

        _Cliente.IDConjunto = txtIDConjunto.Text.Trim

        Dim _Datos As DataSet = _Cliente.Selecciona()
        If _Cliente.Err = True Then
            Common_Class.DisplayError(Me, _Cliente.ErrorStr, False)
        Else
            DGDatos.DataSource = _Datos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        _Cliente = Nothing

        If Not (_Datos Is Nothing) Then
            _Datos.Dispose()
            _Datos = Nothing
        End If
    End Sub

    Private Sub Inicializa()
        Dim VariablesPC As New VariablesPC_Class
        ' Both keys name the mon_MonitoreoConjuntoTarea.aspx page, so this page reads the
        ' warehouse and company saved for this user under that page.
        txtIDBodega.Text = VariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Monitoreo/mon_MonitoreoConjuntoTarea.aspx.IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtIDCompania.Text = VariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Monitoreo/mon_MonitoreoConjuntoTarea.aspx.IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)

        ' With no IDConjunto in the query string, the textbox ends up empty, and the grid is
        ' queried with an empty batch ID.
        txtIDConjunto.Text = Me.Page.Request.QueryString.Get("IDConjunto")
        VariablesPC = Nothing

    End Sub

    Private Sub ValidaPermisos()
        Dim Permisos As New Seguridad_Class
        ' On postbacks the cookie is removed before access is checked again. A failed check
        ' redirects to the invalid-access page.
        If Me.Page.IsPostBack = True Then
            Permisos.EliminaCookie(Me.Page)
        End If

        If Permisos.Valida(User.Identity.Name, Session("Rol"), 1, 4, 45) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Permisos = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Later requests keep the textbox values and grid state from ViewState, so only events
        ' rebind the grid.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()

            ' Applies the current company's batch-ID length to the three batch and container
            ' textboxes.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConju)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the grid would redraw the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after the data rows, so Items.Count gives the rows shown on the
            ' current page, not the total when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

    ''' <summary>
    ''' Paging follows the checkbox, and the grid is rebound so the change shows with the saved
    ''' sort.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub
End Class
