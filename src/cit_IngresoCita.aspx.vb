' Shows a warehouse's records, fetched through CitaTransporte_Class, in the DGDatos grid, with an
' optional search filter, column sorting and paging. Page_Load checks permissions on every
' request. On the first request it restores the warehouse ID last saved for this user and page,
' then loads the grid. Every rebind goes through AplicaFiltro, which fills the warehouse name,
' requires the warehouse/company configuration to allow the module, and then calls one of the two
' refreshGrid overloads. The chosen sort is kept in ViewState so later rebinds reuse it, and the
' warehouse ID is saved again after any bind that returns rows.
Option Explicit On 

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LORSANIX.General_Module


Public Class cit_IngresoCita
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

    ''' <summary>
    ''' Saves the warehouse ID for the user in lblUsuario under the page's URL path plus
    ''' ".IDBodega". ObtieneValores reads that same key, so both must build it the same way.
    ''' </summary>
    Private Sub EscribeValores()

        Dim r = New VariablesPC_Class

        r.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)

        If r.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Rebinds for paging, filtering and the paging checkbox without changing the sort. It defaults
    ''' to IDCitaTransporte ascending until a header click saves another column in ViewState.
    ''' </summary>
    Private Sub refreshGrid()

        Dim c = New CitaTransporte_Class
        Dim ds As DataSet

        ' Paging, filtering and the paging checkbox rebind here, so they keep the last clicked
        ' column's sort (ascending IDCitaTransporte order until one is chosen).
        c.CampoOrdena = "IDCitaTransporte"
        ' lblSort is seeded only before any header click. A first click on the IDCitaTransporte
        ' header then matches it and sorts descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = c.CampoOrdena
        c.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            c.CampoOrdena = CStr(ViewState("CampoOrdena"))
            c.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        c.IDBodega = CLng(txtIDBodega.Text)

        ' In VB a string compared to Nothing is compared to an empty string, so a blank or
        ' all-space search runs unfiltered. Both branches use the same query option; the search
        ' branch only adds CampoBusca and ValorBusca.
        If Trim(txtBusqueda.Text) = Nothing Then

            ds = c.Selecciona(CitaTransporte_Class.OpcionConsulta.SeleccionaPorCumplirCumplida)

        Else

            c.CampoBusca = c.ComboSeleccion(ddlBusqueda.SelectedIndex, "General")
            c.ValorBusca = Trim(txtBusqueda.Text)
            ds = c.Selecciona(CitaTransporte_Class.OpcionConsulta.SeleccionaPorCumplirCumplida)

        End If

        If c.Err Then
            Common_Class.DisplayError(Me, c.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' DataBind throws when CurrentPageIndex is past the last page, for example on page 5
            ' when a narrower filter leaves two pages. The catch moves to the first page and binds
            ' again.
            Try
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            End Try

            ' Only a non-empty result saves the warehouse ID and selects the first row. An empty
            ' result clears the grid.
            If DGDatos.Items.Count > 0 Then

                EscribeValores()
                DGDatos.SelectedIndex = 0
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If

        c = Nothing

    End Sub

    ''' <summary>
    ''' Header-click overload. It maps IDEstadoCita and EstadoCita to qualified column names and
    ''' passes other expressions as they are. Clicking "X" sorts ascending and sets lblSort to "X".
    ''' Clicking "X" again sorts descending and clears lblSort. A third click is ascending again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim c = New CitaTransporte_Class
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case "IDEstadoCita"
                c.CampoOrdena = "C.IDEstadoCita"
            Case "EstadoCita"
                c.CampoOrdena = "EC.Nombre"
            Case Else
                c.CampoOrdena = _CampoOrdena
        End Select


        ' The toggle compares the unmapped expression, while ViewState stores the mapped column
        ' name used by the other overload.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            c.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            c.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = c.CampoOrdena
        ViewState("TipoOrdena") = c.TipoOrdena

        c.IDBodega = CLng(txtIDBodega.Text)

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = c.Selecciona(CitaTransporte_Class.OpcionConsulta.SeleccionaPorCumplirCumplida)

        Else
            c.CampoBusca = c.ComboSeleccion(ddlBusqueda.SelectedIndex, "General")
            c.ValorBusca = Trim(txtBusqueda.Text)
            ds = c.Selecciona(CitaTransporte_Class.OpcionConsulta.SeleccionaPorCumplirCumplida)

        End If

        If c.Err Then
            Common_Class.DisplayError(Me, c.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            End Try

            If DGDatos.Items.Count > 0 Then

                EscribeValores()
                DGDatos.SelectedIndex = 0
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If

        c = Nothing

    End Sub

    ''' <summary>
    ''' Returns True without any check when no warehouse ID is entered. Otherwise it runs RevisaCita
    ''' for the warehouse and user, and returns False after showing its error.
    ''' </summary>
    Private Function VerificaCita() As Boolean

        Dim c = New Cita_Class
        Dim s = False
        If txtIDBodega.Text = Nothing Then Return True
        c.RevisaCita(CLng(txtIDBodega.Text), lblUsuario.Text)
        If c.Err Then
            Common_Class.DisplayError(Me, c.ErrorStr, False)
        Else
            s = True
        End If

        c = Nothing

        Return s

    End Function


    ''' <summary>
    ''' Returns True only when the configuration for this warehouse and the session company "Cia"
    ''' has AplicaModuloCitas equal to "SI". On False the caller skips the refresh and leaves the
    ''' grid as it was.
    ''' </summary>
    Private Function ConfiguracionBodegaCompania() As Boolean

        Dim c = New ConfiguracionBodegaCompania_Class
        Dim s = False

        c.IDBodega = CLng(txtIDBodega.Text)
        c.IDCompania = CLng(Session("Cia"))

        c.SeleccionaProceso()
        If c.Err Then
            Common_Class.DisplayError(Me, c.ErrorStr, False)
        Else
            If c.AplicaModuloCitas = "SI" Then
                s = True
            Else
                Common_Class.DisplayError(Me, "Para esta bodega/compania no aplica modulo de citas", False)
            End If

        End If
        c = Nothing

        Return s

    End Function

    ''' <summary>
    ''' Single entry point for every rebind. An empty warehouse ID clears the name and empties the
    ''' grid.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If Not (txtIDBodega.Text = Nothing) Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            If ConfiguracionBodegaCompania() Then
                ' Both Nothing and "" pass this test, so an empty sort expression takes the
                ' overload that keeps the saved sort.
                If _CampoOrdena = Nothing Then
                    refreshGrid()
                Else
                    refreshGrid(_CampoOrdena)
                End If
            End If
        Else
            txtNombreBodega.Text = Nothing
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()

        End If
    End Sub

    Private Sub ObtieneValores()

        Dim r = New VariablesPC_Class

        txtIDBodega.Text = r.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        r = Nothing

    End Sub

    ''' <summary>
    ''' The grid loads only when the search combo fills without error and a saved warehouse ID
    ''' exists.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim r = New CitaTransporte_Class

        r.ComboBusqueda(ddlBusqueda, "General")
        If r.Err Then
            Common_Class.DisplayError(Me, r.ErrorStr, False)
        Else
            ObtieneValores()
            If Not (txtIDBodega.Text = Nothing) Then
                AplicaFiltro()

            End If
        End If

        r = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request, before any event handler. On postbacks it first calls EliminaCookie.
    ''' A failed Valida for the user name and session role sends the browser to the invalid-access
    ''' page.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim c = New Seguridad_Class

        If Page.IsPostBack Then
            c.EliminaCookie(Page)
        End If

        If c.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        c = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        ValidaPermisos()

        ' Only the first request sets lblUsuario and loads the grid. Postbacks rely on view state
        ' to keep the label and the grid's contents.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before the rebind, or the grid would redraw the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' At footer time every row of the current page is already bound, so the count covers that
        ' page only, not all matching records.
        Select Case e.Item.ItemType
            Case WebControls.ListItemType.Footer
                'Totales
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString()
        End Select

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' A date search is checked for format first. A bad date shows an error and nothing is
        ' rebound.
        If Me.ddlBusqueda.SelectedValue = "FechaCita" Then
            If ValidaFecha(Me.txtBusqueda.Text.Trim) Then
                If VerificaCita() Then
                    AplicaFiltro()
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de cita es incorrecto", False)
                Exit Sub
            End If
        Else
            If VerificaCita() Then
                AplicaFiltro()
            End If

        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' Changes whether the grid pages, then rebinds so the change shows at once with the
        ' current filter and sort.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

End Class
