' Shows the rows returned by KardexIngreso_Class.Selecciona for one warehouse, company and date
' range in a sortable, paged DataGrid. On the first request, Page_Load checks permissions, fills
' the filter text boxes from the query string and session, loads the search combo and binds the
' grid. Sorting, paging and the filter button each post back and re-query, always reading the ids
' and dates back from those text boxes. Sort state is shared between ViewState ("CampoOrdena",
' "TipoOrdena") and lblSort, which holds the column last sorted ascending.
Option Explicit On

Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail

Public Class kar_KardexIngreso
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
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

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init

        'CODEGEN:El Diseñador de Web Forms requiere esta llamada de método
        '
        InitializeComponent()
    End Sub

#End Region

    ' **********************************************************************
    ' *** FUNCION BASE, CONSULTA LA GRID Y LA DESPLIEGA CON LOS CAMBIOS *****
    ' *** REALIZADOS: PAGIN, ORDENA Y APLICA FILTROS                   *****
    ' **********************************************************************

    Private Sub refreshGrid()

        ' Rebinds with the stored sort, or with the default columns when no header has been
        ' clicked yet; first load, paging and the filter button all come through here.
        With New KardexIngreso_Class
            ' This uses the default columns in ascending order until a column sort is chosen, and
            ' stores them in lblSort, so a later header click on one of those columns sorts it DESC.
            .CampoOrdena = "FechaInicial, FechaFinal"
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            ' These conversions throw when the text is not a valid Long or Date, so the text boxes
            ' must keep the values InicializaForma put there.
            .IDBodega = CType(txtIDBodega.Text, Long)
            .IDCompania = CType(txtIDCompania.Text, Long)
            .FechaInicial = CType(txtFechaInicial.Text.Trim(), Date)
            .FechaFinal = CType(txtFechaFinal.Text.Trim(), Date)
            Dim dsDatos As DataSet = .Selecciona()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                DGDatos.DataSource = dsDatos
                ' If binding fails, for example because CurrentPageIndex is past the last page of
                ' a smaller result, it retries from the first page; a second failure propagates.
                Try
                    DGDatos.DataBind()
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                End Try
            End If
        End With

    End Sub


    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        With New KardexIngreso_Class
            .CampoOrdena = _CampoOrdena
            ' Example: after the first load lblSort is "FechaInicial, FechaFinal". Clicking a
            ' header with that SortExpression sorts DESC and clears lblSort, so a third click
            ' matches nothing and sorts ASC again.
            If _CampoOrdena = lblSort.Text Then           ' Nos interesa cambiar el sentido de la ordenación: ASC,DESC
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' Saving the choice lets the parameterless refreshGrid, used when paging or filtering,
            ' keep this order on later postbacks.
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            .IDBodega = CType(txtIDBodega.Text, Long)
            .IDCompania = CType(txtIDCompania.Text, Long)
            .FechaInicial = CType(txtFechaInicial.Text.Trim(), Date)
            .FechaFinal = CType(txtFechaFinal.Text.Trim(), Date)
            Dim dsDatos As DataSet = .Selecciona()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else

                DGDatos.DataSource = dsDatos
                Try
                    DGDatos.DataBind()
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                End Try
            End If
        End With
    End Sub

    ' ********************************************
    ' *** CONFIGURACION DE LOS CAMPOS DE FILTRO  *
    ' ********************************************
    Private Sub InicializaForma()
        ' CLng then CStr turns the query value into a plain number, and throws if it is not
        ' numeric; the warehouse name is then looked up by that id.
        txtIDBodega.Text = CStr(CLng(Me.Page.Request.QueryString.Get("IDBodega")))
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        ' The company comes from the session rather than the query string, so the grid only shows
        ' the current session's company.
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        txtFechaKardex.Text = Me.Page.Request.QueryString.Get("FechaKardex")
        txtFechaInicial.Text = Me.Page.Request.QueryString.Get("FechaInicial")
        txtFechaFinal.Text = Me.Page.Request.QueryString.Get("FechaFinal")

    End Sub

    Private Sub IniciaCamposGrid()

        With New KardexIngreso_Class
            ' Fills the search drop-down with the options KardexIngreso_Class provides; on failure
            ' an error is shown and the page continues.
            .ComboBusqueda(ddlBusqueda)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
    End Sub


    Private Sub ValidaPermisos()

        With New Seguridad_Class
            If Me.Page.IsPostBack Then
                ' On postbacks the cookie is removed before access is checked again.
                .EliminaCookie(Me.Page)
            End If
            ' Response.Redirect ends the response by default, so Page_Load goes no further for a
            ' user who fails this check.
            If Not (.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 34)) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            End If
        End With
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()
        ' Setup and the first bind run only on the initial request; postbacks rely on the values
        ' the controls keep in ViewState.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            IniciaCamposGrid()      ' Formas predeterminadas de captura
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding, because refreshGrid binds whatever
        ' CurrentPageIndex holds.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()

    End Sub

    ' **********************************************************************************
    ' *** ACTIVA O DESACTIVA EL PAGING DEL GRID, DEPENDIENDO DEL TEXTO A BUSCAR
    ' *** PORQUE NO HAY MANERA DE HACERLO SIMULTANEAMENTE CON UN FILTRO
    ' **********************************************************************************

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBusqueda.TextChanged
        ' Trim of an empty box gives "", which VB treats as equal to Nothing, so paging returns
        ' when the search text is blank. Change events are raised before the button's click, so
        ' this setting is in place when cmdAplicaFiltro rebinds.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
End Class
