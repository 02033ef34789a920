' Shows the kardex rows of one warehouse for a single day in a paged, sortable grid. Page_Load
' checks access on every request, and on the first request it fills the company from the session
' and the warehouse and date from the query string. The two refreshGrid overloads share the query:
' the parameterless one reuses the sort saved in ViewState, while the other sets a new sort and
' saves it. The paging and filter handlers call the parameterless overload, so the chosen sort
' survives paging and refiltering.
Imports System.Web.Mail
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Services

Public Class kar_FechaKardex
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
    ''' Rebuilds the grid with the saved sort, or with ascending dates when no sort has been chosen
    ''' yet.
    ''' </summary>
    Private Sub refreshGrid()

        Dim ui As New Kardex_Class
        ui.CampoOrdena = "FechaInicial, FechaFinal"
        ' Seeding lblSort with the default field means a first click on that same sort expression
        ' switches it to descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = ui.CampoOrdena
        ui.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            ui.CampoOrdena = CStr(ViewState("CampoOrdena"))
            ui.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ui.IDBodega = CLng(txtIDBodega.Text)
        ui.IDCompania = CLng(txtIDCompania.Text)
        ui.FechaInicial = CDate(txtFechaKardex.Text.Trim)
        ' The range runs from the typed date to the next day, so day D covers D to D plus one day.
        ' CDate throws if the text is not a valid date.
        ui.FechaFinal = DateAdd(DateInterval.Day, 1, ui.FechaInicial)

        Dim ds As DataSet = ui.Selecciona(Kardex_Class.OpcionConsulta.FechaKardex)
        If ui.Err Then
            Common_Class.DisplayError(Me, ui.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                ' DataBind throws when the current page index is past the last page of a smaller
                ' result, so it retries from the first page.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        ui = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim ui As New Kardex_Class
        ui.CampoOrdena = _CampoOrdena
        ' lblSort remembers the ascending field. Clicking one column three times gives ASC (label
        ' set), then DESC (label cleared), then ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ui.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ui.TipoOrdena = "ASC"
        End If
        ' Saved so later paging or filtering through the parameterless overload keeps this order.
        ViewState("CampoOrdena") = ui.CampoOrdena
        ViewState("TipoOrdena") = ui.TipoOrdena
        ui.IDBodega = CLng(txtIDBodega.Text)
        ui.IDCompania = CLng(txtIDCompania.Text)
        ui.FechaInicial = CDate(txtFechaKardex.Text.Trim)
        ui.FechaFinal = DateAdd(DateInterval.Day, 1, ui.FechaInicial)

        Dim ds As DataSet = ui.Selecciona(Kardex_Class.OpcionConsulta.FechaKardex)
        If ui.Err Then
            Common_Class.DisplayError(Me, ui.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        ui = Nothing
    End Sub

    Private Sub InicializaForma()

        ' The warehouse id goes through CLng, so a non-numeric query value makes the conversion
        ' fail.
        txtIDBodega.Text = SSi(Me.Page.Request.QueryString.Get("IDBodega"), Nothing, CLng(Me.Page.Request.QueryString.Get("IDBodega")))
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        End If
        txtFechaKardex.Text = Me.Page.Request.QueryString.Get("FechaKardex")

    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ui As New Seguridad_Class
        If Page.IsPostBack Then
            ui.EliminaCookie(Me.Page)
        End If
        ' Any user who fails validation is redirected, and the rest of the load never runs for
        ' them.
        If Not ui.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 34, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ui = Nothing
        End If

        If Not Page.IsPostBack Then
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")

            InicializaForma()

            ' Only queries when both a warehouse and a date arrived, which avoids CLng and CDate
            ' failing on blank fields.
            If txtIDBodega.Text <> Nothing And txtFechaKardex.Text <> Nothing Then
                refreshGrid()
            End If
        End If

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the grid would show the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Refreshes the warehouse name for whatever id the user typed before applying the filter.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        End If
        If txtFechaKardex.Text.Trim <> Nothing Then
            refreshGrid()
        End If
    End Sub
End Class
