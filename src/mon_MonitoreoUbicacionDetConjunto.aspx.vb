' Shows one storage location's details and a grid of conjunto records, read through
' TransConjunto_Class and filtered by the IDConjunto taken from the query string. On the first
' request, Page_Load checks access, fills the header boxes from the query string and the location
' lookup, binds the grid, then calls LongitudTextConjunto. Sorting, paging and the paging checkbox
' post back and rebind through one of the two refreshGrid overloads. These overloads share the
' chosen sort column and direction through ViewState and lblSort. Every request, postback or not,
' first passes through ValidaPermisos.
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls

Public Class mon_MonitoreoUbicacionDetConjunto
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUsoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUsoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNaveU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAreaU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSectorU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasilloU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLadoU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid with the sort saved by the other overload, or TC.IDConjunto ascending when
    ''' none is saved yet; used on first load, on paging and when paging is switched.
    ''' </summary>
    Private Sub refreshGrid()
        Dim TransConjunto As New TransConjunto_Class
        Dim oRecordset As DataSet

        TransConjunto.CampoOrdena = "TC.IDConjunto" 'Este es el Order Default
        ' With no sort saved, lblSort starts as "IDConjunto", so the first click on that column
        ' counts as a repeat and sorts descending, since the default order is already ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDConjunto"
        TransConjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            ' ViewState holds the qualified column, such as "TC.IDProducto", not the short header
            ' name.
            TransConjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            TransConjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        TransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        oRecordset = TransConjunto.Selecciona
        If TransConjunto.Err Then
            DisplayError(Me, TransConjunto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = oRecordset
            Try
                ' The paging checkbox is enabled only when the query succeeded; on error the grid
                ' keeps its old data.
                chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch e As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        TransConjunto = Nothing
        If Not (oRecordset Is Nothing) Then
            oRecordset.Dispose()
            oRecordset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sorts by a column header: maps the sort expression to a column, picks the direction from
    ''' lblSort, saves both in ViewState and rebinds with the current IDConjunto filter.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim TransConjunto As New TransConjunto_Class
        Dim oRecordset As DataSet

        Select Case _CampoOrdena
            Case "IDConjunto"
                TransConjunto.CampoOrdena = "TC.IDConjunto"
            Case "IDTipoTransaccion"
                TransConjunto.CampoOrdena = "TC.IDTipoTransaccion"
            Case "IDProducto"
                TransConjunto.CampoOrdena = "TC.IDProducto"
            Case "IDUbicacion"
                TransConjunto.CampoOrdena = "TC.IDUbicacion"
            ' Expressions outside the four known names reach TransConjunto unchanged, without the
            ' TC prefix.
            Case Else
                TransConjunto.CampoOrdena = _CampoOrdena
        End Select
        ' Sorting toggles. A second click on the same column sorts it DESC and clears lblSort, so
        ' a third click sorts it ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            TransConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            TransConjunto.TipoOrdena = "ASC"
        End If
        ' Saved after mapping, so clicking IDProducto once stores "TC.IDProducto" and "ASC", which
        ' later paging rebinds reuse.
        ViewState("CampoOrdena") = TransConjunto.CampoOrdena
        ViewState("TipoOrdena") = TransConjunto.TipoOrdena
        TransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        oRecordset = TransConjunto.Selecciona
        If TransConjunto.Err Then
            DisplayError(Me, TransConjunto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = oRecordset
            Try
                chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch e As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        TransConjunto = Nothing
        If Not (oRecordset Is Nothing) Then
            oRecordset.Dispose()
            oRecordset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the location identified by the warehouse and location boxes and copies its use, type,
    ''' layout position, coordinates and capacity into the U-suffixed and detail boxes, with names
    ''' for use and type resolved by EntidadC_Class.readIndex.
    ''' </summary>
    Private Sub Ubicacion()
        Dim Ubicacion As New Ubicacion_Class

        ' The text is parsed as Long, then narrowed to Integer, so an empty or non-numeric value,
        ' or one beyond Integer range, throws before the lookup runs.
        Ubicacion.IDBodega = CInt(CLng(txtIDBodega.Text()))
        Ubicacion.IDUbicacion = CLng(txtIDUbicacion.Text())
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            txtIDUsoUbicacion.Text = Ubicacion.IDUsoUbicacion
            txtNombreUsoUbicacion.Text = EntidadC_Class.readIndex(txtIDUsoUbicacion.Text(), EntidadC_Class.Entidad.UsoUbicacion)
            txtIDTipoUbicacion.Text = Ubicacion.IDTipoUbicacion
            txtNombreTipoUbicacion.Text = EntidadC_Class.readIndex(txtIDTipoUbicacion.Text(), EntidadC_Class.Entidad.TipoUbicacion)
            txtIDNaveU.Text = Ubicacion.IDNave
            txtIDAreaU.Text = Ubicacion.IDArea
            txtIDSectorU.Text = Ubicacion.IDSector
            txtIDPasilloU.Text = Ubicacion.IDPasillo
            txtIDLadoU.Text = Ubicacion.IDLado
            txtPosX.Text = Ubicacion.PosX
            txtPosY.Text = Ubicacion.PosY
            txtCapacidad.Text = Ubicacion.Capacidad
        Else
            DisplayError(Me, Ubicacion.ErrorStr, False)
        End If
        Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Fills the header from the query string; it must run before refreshGrid, which filters by
    ''' txtIDConjunto. The IDNave to IDLado parameters go into their own boxes, separate from the
    ''' U-suffixed ones that Ubicacion fills from the stored location.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ' A missing or non-numeric IDBodega or IDCompania parameter makes CLng throw here.
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text()))
        txtIDCompania.Text = Page.Request.QueryString.Get("IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text()))
        txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
        txtIDNave.Text = Page.Request.QueryString.Get("IDNave")
        txtIDArea.Text = Page.Request.QueryString.Get("IDArea")
        txtIDSector.Text = Page.Request.QueryString.Get("IDSector")
        txtIDPasillo.Text = Page.Request.QueryString.Get("IDPasillo")
        txtIDLado.Text = Page.Request.QueryString.Get("IDLado")
        txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjunto")
        Ubicacion()
    End Sub

    ''' <summary>
    ''' Checks on every request that the signed-in user may open this form; on postbacks a cookie is
    ''' first removed through Seguridad.EliminaCookie.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If
        'Revisamos si el usuario tiene acceso a esta forma
        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 40) Then
            ' Response.Redirect ends the response by default, so the page load does not continue
            ' after a denial.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            ' Binding happens only on the first request; afterwards the grid is rebuilt from its
            ' view state or rebound by the event handlers below.
            refreshGrid()
            LongitudTextConjunto(Session("Cia"), Me.txtIDConjunto)
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        ' SortExpression is the column's short name, such as "IDProducto", which refreshGrid maps
        ' and compares with lblSort.
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Paging rebinds with the column last chosen for sorting (TC.IDConjunto ascending until one
        ' is chosen).
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' The footer is bound after all data rows, so Items.Count is the number of rows on the
        ' current page; with paging on and 10 rows per page, a 25-row result shows 10 on the first
        ' page.
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Turns paging on or off to match the checkbox, then rebinds with the saved sort so the grid
    ''' reflects the new setting at once.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
End Class
