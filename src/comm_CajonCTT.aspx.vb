' Lists the rows returned by Cajon_Class.Selecciona with SeleccionaLibres in the DGDatos grid,
' filtered by the session company, the IDTipoTransporte query-string value and four cascading
' drop-downs: bodega, area, pasillo and lado. On the first request Inicializa fills the lists from
' the top down and positions them from query-string values, then refreshGrid binds the grid. On
' later postbacks, a change in one list refills only the lists below it and then rebinds. Paging
' and filtering reuse the sort field and direction saved in ViewState, and lblSort holds the field
' whose next header click reverses the order.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls

Partial Public Class comm_CajonCTT
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    'esto es para usar el indices de lin ENUM y usar paginacin
    Private Sub refreshGrid()

        ' Parameterless refresh used on first load and by the filter, paging and list-change
        ' events. It rebuilds every filter from the current list selections and takes its order
        ' from ViewState when a header sort has been chosen.
        Dim obj As New Cajon_Class

        ' Every unsorted refresh resets lblSort to C.IDCajon until a column sort is chosen. A later header click on that column
        ' therefore sorts it DESC.
        obj.CampoOrdena = "C.IDCajon"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = obj.CampoOrdena
        obj.TipoOrdena = "ASC"
        ' Once a header sort exists, its field and direction override the default, so paging and
        ' filtering keep the chosen order.
        If ViewState("CampoOrdena") IsNot Nothing Then
            obj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            obj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' In VB, comparing a String to Nothing with = is also true for "", so an empty list or a
        ' blank item leaves that filter unset.
        If Not ddlBodega.SelectedValue = Nothing Then
            obj.IDBodega = CInt(ddlBodega.SelectedValue)
        End If
        obj.IDCompania = CLng(Session("Cia"))
        obj.IDTipoTransporte = CInt(Page.Request.QueryString.Get("IDTipoTransporte"))


        If Not ddlAreaCajon.SelectedValue = Nothing Then
            obj.IDAreaCajon = CInt(ddlAreaCajon.SelectedValue)
        End If

        If Not ddlPasilloCajon.SelectedValue = Nothing Then
            ' The pasillo key is passed as text, without the numeric conversion used for the other
            ' keys.
            obj.IDPasilloCajon = ddlPasilloCajon.SelectedValue
        End If

        If Not ddlLadoCajon.SelectedValue = Nothing Then
            obj.IDLadoCajon = CInt(ddlLadoCajon.SelectedValue)
        End If

        Dim ds As DataSet = obj.Selecciona(Cajon_Class.TipoConsulta.SeleccionaLibres)

        ' On failure only the error is shown; the grid is not rebound and keeps its previous
        ' contents.
        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            ' Binding can throw, for example when CurrentPageIndex is past the last page of a
            ' smaller result after a filter change. The retry then starts from the first page.
            Try
                DGDatos.DataBind()
            Catch exc As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If

        obj = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    'esto es ordenar con campo
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' Header-click refresh. It toggles the direction for the clicked field and stores the
        ' result for the parameterless refresh.
        Dim obj As New Cajon_Class
        obj.CampoOrdena = _CampoOrdena

        ' Worked case: with lblSort "C.IDCajon", a first click on column X sorts X ASC and sets
        ' lblSort to X. A second click on X matches, so it sorts DESC and clears lblSort. A third
        ' click sorts ASC again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            obj.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            obj.TipoOrdena = "ASC"
        End If
        ' Saved so that later paging, filtering and list changes keep this order.
        ViewState("CampoOrdena") = obj.CampoOrdena
        ViewState("TipoOrdena") = obj.TipoOrdena

        If Not ddlBodega.SelectedValue = Nothing Then
            obj.IDBodega = CInt(ddlBodega.SelectedValue)
        End If

        obj.IDCompania = CLng(Session("Cia"))
        obj.IDTipoTransporte = CInt(Page.Request.QueryString.Get("IDTipoTransporte"))

        If Not ddlAreaCajon.SelectedValue = Nothing Then
            obj.IDAreaCajon = CInt(ddlAreaCajon.SelectedValue)
        End If

        If Not ddlPasilloCajon.SelectedValue = Nothing Then
            obj.IDPasilloCajon = ddlPasilloCajon.SelectedValue
        End If

        If Not ddlLadoCajon.SelectedValue = Nothing Then
            obj.IDLadoCajon = CInt(ddlLadoCajon.SelectedValue)
        End If

        Dim ds As DataSet = obj.Selecciona(Cajon_Class.TipoConsulta.SeleccionaLibres)

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                DGDatos.DataBind()
            Catch exc As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        obj = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    'Esto es para llenar el Combo de Lado
    Private Sub LlenaComboLadoCajon()
        ' The lists form a cascade: lado depends on pasillo, which depends on area, which depends
        ' on bodega.
        If ddlPasilloCajon.SelectedValue = Nothing Then
            ' An empty aisle list leaves the side list empty.
            ddlLadoCajon.Items.Clear()
            Exit Sub
        End If
        Dim obj As New LadoCajon_Class

        ' CInt throws on an empty value, so bodega and area must both hold a selection here. The
        ' pasillo list is only filled when an area is selected.
        obj.IDBodega = CInt(ddlBodega.SelectedValue)
        obj.IDAreaCajon = CInt(ddlAreaCajon.SelectedValue)
        obj.IDPasilloCajon = ddlPasilloCajon.SelectedValue
        obj.CargaComboDB(ddlLadoCajon)

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        End If

        obj = Nothing
    End Sub

    'Esto es para llenar el Combo de Pasillo
    Private Sub LlenaComboPasilloCajon()
        If ddlAreaCajon.SelectedValue = Nothing Then
            ' An empty area list leaves the aisle list empty.
            ddlPasilloCajon.Items.Clear()
            Exit Sub
        End If
        Dim obj As New PasilloCajon_Class

        obj.IDBodega = CInt(ddlBodega.SelectedValue)
        obj.IDAreaCajon = CInt(ddlAreaCajon.SelectedValue)
        obj.CargaComboDB(ddlPasilloCajon)

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        End If

        obj = Nothing
    End Sub

    'Esto es para llenar el Combo de Area de Cajon
    Private Sub LlenaComboAreaCajon()
        ' No guard here: bodega must hold a numeric selection, or CInt fails.
        Dim obj As New AreaCajon_Class

        obj.IDBodega = CInt(ddlBodega.SelectedValue)
        obj.CargaComboDB(ddlAreaCajon)

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        End If

        obj = Nothing
    End Sub

    'Esto es para llenar el Combo de Bodega
    Private Sub LlenaComboBodega()
        Dim obj As New UsuarioBodegaCompania_Class

        ' Bodegas are loaded for the logged-in user within the session company.
        obj.IDUsuario = User.Identity.Name
        obj.IDCompania = CLng(Session("Cia"))
        obj.CargaComboDB(ddlBodega)

        ' On success the query-string IDBodega is selected. Because it passes through CLng and
        ' back to text, "007" is looked up as "7".
        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            'posiciona el combo
            ddlBodega.SelectedIndex = Common_Class.BuscaEnCombo(ddlBodega, CStr(CLng(Page.Request.QueryString.Get("IDBodega"))))
        End If

        obj = Nothing
    End Sub

    'Esto es para inicializar el form
    Private Sub Inicializa()
        'añade la columna en blanco y llena el combo
        LlenaComboBodega()
        ' Order matters: each filler reads the selection of the list above it, so a list must be
        ' positioned before the next one is filled.
        LlenaComboAreaCajon()

        'posiciona el combo
        If Page.Request.QueryString.Get("IDAreaCajon") <> Nothing Then
            Me.ddlAreaCajon.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlAreaCajon, CStr(CLng(Page.Request.QueryString.Get("IDAreaCajon"))))
        End If

        ' Each filler leaves its list empty when the level above has no selection.
        LlenaComboPasilloCajon()

        ' The pasillo value is only trimmed, matching its text key in refreshGrid.
        If Page.Request.QueryString.Get("IDPasilloCajon") <> Nothing Then
            Me.ddlPasilloCajon.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlPasilloCajon, Trim(Page.Request.QueryString.Get("IDPasilloCajon")))
        End If

        LlenaComboLadoCajon()


        'posiciona el combo
        If Page.Request.QueryString.Get("IDBodega") <> Nothing Then
            Common_Class.BuscaEnCombo(Me.ddlBodega, CStr(CLng(Page.Request.QueryString.Get("IDBodega"))))
        End If

        ' Lado can only be positioned after LlenaComboLadoCajon has filled it.
        If Page.Request.QueryString.Get("IDLadoCajon") <> Nothing Then
            Me.ddlLadoCajon.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlLadoCajon, CStr(CLng(Page.Request.QueryString.Get("IDLadoCajon"))))
        End If

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Postbacks skip this block; the lists keep their items and selections through control
        ' state, and the event handlers decide when to rebind.
        If Not Page.IsPostBack Then
            Inicializa()
            refreshGrid()
        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Re-queries with the current list selections and any saved header sort.
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new index must be set before binding, because DataBind pages the result by
        ' CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex

        refreshGrid()

    End Sub

    Private Sub ddlBodega_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlBodega.SelectedIndexChanged

        ' Refilled from the top down so each lower list matches the new bodega before the grid is
        ' queried.
        LlenaComboAreaCajon()
        LlenaComboPasilloCajon()
        LlenaComboLadoCajon()

        refreshGrid()

    End Sub

    Private Sub ddlAreaCajon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlAreaCajon.SelectedIndexChanged

        ' Pasillo and then lado are rebuilt for the new area; bodega is unchanged.
        LlenaComboPasilloCajon()
        LlenaComboLadoCajon()

        refreshGrid()

    End Sub

    Private Sub ddlPasilloCajon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlPasilloCajon.SelectedIndexChanged

        ' Only lado depends on pasillo, so it is the only list refilled.
        LlenaComboLadoCajon()

        refreshGrid()

    End Sub

    Private Sub ddlLadoCajon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlLadoCajon.SelectedIndexChanged

        ' Lado is the lowest level, so only the grid needs refreshing.
        refreshGrid()

    End Sub

End Class
