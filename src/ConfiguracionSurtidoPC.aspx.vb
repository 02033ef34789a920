' Shows the rows returned by ConfiguracionSurtidoPC_Class in the DataGrid DGDatos, with an
' optional search, column sorting and paging. Page_Load checks permissions on every request. On
' the first request it also loads the search combo and the paging preference, then binds the grid.
' The sort, page, filter and paging-checkbox handlers all rebind through one of two refreshGrid
' overloads. The sort overload stores the chosen column and direction in ViewState, and the
' parameterless overload reads them back, so later rebinds keep the user's order.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ConfiguracionSurtidoPC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    '''<summary>
    '''Required by the Web Form Designer
    '''</summary>
    '''<remarks>
    '''DO NOT MODIFY
    '''</remarks>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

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
    ''' Rebinds the grid in the default three-column order unless ViewState holds a sort chosen by a
    ''' header click.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oData As New ConfiguracionSurtidoPC_Class
        Dim odataset As DataSet

        ' lblSort gets the full three-column list, which never equals a single header's sort
        ' expression. The first header click after any refresh is therefore always ASC while no column sort was chosen.
        oData.CampoOrdena = "CSPC.IDBodega, CSPC.IDCompania, CSPC.IDProducto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oData.CampoOrdena
        oData.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oData.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oData.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        oData.IDCompania = Session("Cia")
        oData.IDUsuario = User.Identity.Name.Trim()

        ' In VB, Trim of an empty or whitespace-only box returns "", which compares equal to
        ' Nothing. Such input therefore takes the unfiltered Selecciona path.
        If Trim(txtBusqueda.Text) = Nothing Then
            odataset = oData.Selecciona
        Else
            ' ComboSeleccion turns the dropdown's selected index into the search field, so the
            ' order of the dropdown items decides which column is searched.
            oData.CampoBusca = oData.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oData.ValorBusca = Trim(txtBusqueda.Text)
            odataset = oData.SeleccionaBusca
        End If



        ' On error the grid is not rebound, so it keeps whatever it showed before this request.
        If oData.Err Then
            Common_Class.DisplayError(Me, oData.ErrorStr, False)
        Else
            DGDatos.DataSource = odataset


            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' search shrinks the result. The Catch block resets to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Finally runs after either path. The paging preference is saved only when rows
                ' are shown; an empty result clears the grid instead. If the retry in Catch also
                ' throws, this still runs before the exception propagates.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oData = Nothing
    End Sub
    ''' <summary>
    ''' Header sort. Known header expressions map to the CSPC-qualified columns, and any other
    ''' expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oData As New ConfiguracionSurtidoPC_Class
        Dim odataset As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                oData.CampoOrdena = "CSPC.IDBodega"
            Case "IDCompania"
                oData.CampoOrdena = "CSPC.IDCompania"
            Case "IDProducto"
                oData.CampoOrdena = "CSPC.IDProducto"
            Case Else
                oData.CampoOrdena = _CampoOrdena
        End Select

        ' The raw header expression is compared, not the qualified one. Example: lblSort is empty
        ' and IDProducto is clicked, so lblSort becomes "IDProducto" and the sort is ASC. A second
        ' click matches, clears lblSort and sorts DESC. A third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oData.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oData.TipoOrdena = "ASC"
        End If
        ' Saved so that later paging or filter rebinds through refreshGrid() reuse this column and
        ' direction.
        ViewState("CampoOrdena") = oData.CampoOrdena
        ViewState("TipoOrdena") = oData.TipoOrdena

        oData.IDCompania = Session("Cia")
        oData.IDUsuario = User.Identity.Name.Trim()
        If Trim(txtBusqueda.Text) = Nothing Then
            odataset = oData.Selecciona
        Else
            oData.CampoBusca = oData.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oData.ValorBusca = Trim(txtBusqueda.Text)
            odataset = oData.SeleccionaBusca
        End If

        If oData.Err Then
            Common_Class.DisplayError(Me, oData.ErrorStr, False)
        Else
            DGDatos.DataSource = odataset


            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try


        End If

        oData = Nothing
    End Sub

    ''' <summary>
    ''' Restores the stored paging choice into chkPaginacion, then makes AllowPaging match it before
    ''' any bind.
    ''' </summary>
    Private Sub InicializaPaginacion()

        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub
    ''' <summary>
    ''' The combo must be filled before IniciaBusqueda restores the saved search selection and text.
    ''' Paging is set up only when the combo loaded without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oData As New ConfiguracionSurtidoPC_Class

        oData.ComboBusqueda(ddlBusqueda)
        If oData.Err Then
            Common_Class.DisplayError(Me, oData.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        oData = Nothing
    End Sub


    ''' <summary>
    ''' Runs on every request. On postbacks EliminaCookie is called before the checks. A failed base
    ''' check leaves the page; the extra last argument decides whether cmdAlta is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim sSegClass As New Seguridad_Class
        If Page.IsPostBack Then
            sSegClass.EliminaCookie(Page)
        End If

        If Not sSegClass.Valida(User.Identity.Name, Session("Rol"), 1, 5, 209) Then
            ' Response.Redirect with only a URL ends the response, so the rest of Page_Load does
            ' not run.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = sSegClass.Valida(User.Identity.Name, Session("Rol"), 1, 5, 209, 2)
        End If
        sSegClass = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Verificar que tenga el permiso
        ValidaPermisos()

        ' Postbacks skip this block and leave rebinding to the event handlers.
        If Not Page.IsPostBack Then ' Acciones a realizarse antes de Desplegar la Página Solicitada                 
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
            refreshGrid()

        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The page index is set before the rebind. refreshGrid keeps the last column sort, so a
        ' header sort is kept.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Has no Handles clause. When it runs, any non-blank search turns paging off, and a blank one
    ''' turns it back on.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' AllowPaging is set before refreshGrid so the bind uses the new mode. refreshGrid then saves
    ''' the checkbox state when rows are shown.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data items, so DGDatos.Items.Count is the number of rows on
    ''' the current page. With paging on, that is not the full result count.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub


End Class
