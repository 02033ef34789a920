''' <summary>
''' Shows a date-bounded kardex listing for one warehouse and company in a sortable, pageable grid,
''' after checking the user's access on every request. On first load, the warehouse comes from the
''' query string and the company from the session, and the search combo is filled before the first
''' bind. Both refreshGrid overloads build a KardexSalida_Class from the form's textboxes and bind
''' its DataSet. The one-argument overload also stores the sort column and direction in ViewState,
''' which the plain overload reads back on paging and filtering, so the chosen sort survives later
''' postbacks.
''' </summary>
Public Class kar_KardexSalida
    Inherits System.Web.UI.Page

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtFechaKardex As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: El Diseñador de Web Forms requiere esta llamada.
        '
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Uses the ViewState sort once a column has been clicked; otherwise it uses the default date
    ''' ordering, ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim obj As New KardexSalida_Class
        ' Esta rutina jala los datos
        obj.CampoOrdena = "FechaInicial, FechaFinal"
        ' lblSort shows the default expression only until a column sort is stored, so clicking a
        ' column whose expression equals it goes straight to DESC.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = obj.CampoOrdena
        obj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            obj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            obj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' The textboxes hold the warehouse, company and dates carried across postbacks; CLng and
        ' CDate throw if they are not numeric or not a date.
        obj.IDBodega = CLng(txtIDBodega.Text)
        obj.IDCompania = CLng(txtIDCompania.Text)
        obj.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        obj.FechaFinal = CDate(txtFechaFinal.Text.Trim)

        Dim DS As DataSet = obj.Selecciona()

        ' On a data error the grid keeps its previous contents and only the message is shown.
        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            ' Binding throws when CurrentPageIndex is past the last page of the new result, for
            ' example page 5 when only two pages remain; the catch returns to the first page and
            ' binds again.
            Try
                DGDatos.DataBind()
            Catch Ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        obj = Nothing
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        'Esta rutina jala los datos, pero sobreescribe el campo en base al cual será ordenado el grid por parte del objeto de acceso
        Dim obj As New KardexSalida_Class
        obj.CampoOrdena = _CampoOrdena
        ' Toggles direction: the first click on a column sorts ASC and remembers it in lblSort. A
        ' second click on the same column sorts DESC and clears lblSort, so a third click is ASC
        ' again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            obj.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            obj.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless refreshGrid reuses this sort on later paging and filter
        ' postbacks.
        ViewState("CampoOrdena") = obj.CampoOrdena
        ViewState("TipoOrdena") = obj.TipoOrdena

        obj.IDBodega = CLng(txtIDBodega.Text)
        obj.IDCompania = CLng(txtIDCompania.Text)
        obj.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        obj.FechaFinal = CDate(txtFechaFinal.Text.Trim)

        Dim DS As DataSet = obj.Selecciona()

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            Try
                DGDatos.DataBind()
            Catch Ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        obj = Nothing
    End Sub

    Private Sub InicializaForma()
        ' Passes the IDBodega parameter through CLng so the textbox holds a plain number before it
        ' is used for the warehouse name lookup.
        txtIDBodega.Text = CStr(CLng(Page.Request.QueryString.Get("IDBodega")))
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        ' Company id and description come from session values, not from the query string.
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        txtFechaKardex.Text = Page.Request.QueryString.Get("FechaKardex")
        txtFechaInicial.Text = Page.Request.QueryString.Get("FechaInicial")
        txtFechaFinal.Text = Page.Request.QueryString.Get("FechaFinal")
    End Sub

    Private Sub IniciaCamposGrid()
        Dim obj As New KardexSalida_Class
        obj.ComboBusqueda(ddlBusqueda)
        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        End If
        obj = Nothing
    End Sub

    'Valida permisos
    Private Sub ValidaPermisos()
        ' Passed with the fixed values 1 and 2 to Seguridad_Class.Valida, together with the user's
        ' name and session role.
        Const RUTINA As Integer = 34
        Dim ObjSecurity As New Seguridad_Class

        ' Es postback?
        If Page.IsPostBack = True Then
            ' Borra parámetros efímeros
            ObjSecurity.EliminaCookie(Page)

        End If

        ' Valida acceso
        If Not ObjSecurity.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, RUTINA) Then
            ' Users who fail the check are redirected to the access-denied page, so the grid is
            ' never loaded for them.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        ObjSecurity = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the IsPostBack test, so sorting, paging and filter postbacks are checked
        ' too.
        ValidaPermisos()
        ' Only the first request fills the form; postbacks rely on the values kept in the
        ' textboxes.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            IniciaCamposGrid()
            Me.refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The clicked column's sort expression selects the ordering, and refreshGrid toggles its
        ' direction.
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' This rebinds with the last column sort, so a column sort chosen earlier is kept across
        ' pages.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' Rebinds with the current dates and stored sort. Paging on or off was already set by
    ''' txtBusqueda_TextChanged, since ASP.NET raises change events before the button's postback
    ''' event.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Me.refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBusqueda.TextChanged
        ' A blank search turns paging back on; any search text turns it off so every returned row
        ' shows on one page.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
End Class
