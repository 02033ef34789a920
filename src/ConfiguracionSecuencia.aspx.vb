' Shows the current session company's sequence configuration rows in a sortable, searchable
' DataGrid with optional paging. Page_Load first checks permissions on every request, and on the
' first load it records the user name, fills the search combo, restores paging and lists the rows.
' Both refreshGrid overloads build a ConfiguracionSecuencia_Class, choose an unfiltered or
' filtered query, and bind the result. They share sort state through ViewState and the lblSort
' label. Sorting, paging, filtering and the paging checkbox all run through these overloads, and
' the parameterless one reuses the stored sort.
Option Strict Off
Imports System.Data.SqlClient


Public Class ConfiguracionSecuencia
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: la siguiente declaración de marcador de posición es necesaria para el Diseñador de Web Forms.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid using the sort saved in ViewState, or the default three-column ascending
    ''' sort when none has been saved yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim myObj As New ConfiguracionSecuencia_Class
        Dim dsDatos As DataSet

        myObj.CampoOrdena = "CS.IDBodega, CS.IDCompania, CS.IDTipoSecuencia"
        ' On the default path lblSort holds the full default sort list, so the first column click
        ' never matches it and always sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = myObj.CampoOrdena
        myObj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            myObj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            myObj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        myObj.IDCompania = CLng(Session("Cia"))

        ' A search box that is blank after trimming means no filter, so the unfiltered query runs.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = myObj.Selecciona

        Else
            ' The search column comes from the dropdown's position, not its value, so the combo's
            ' item order must match what ComboSeleccion expects.
            myObj.CampoBusca = myObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            myObj.ValorBusca = Trim(txtBusqueda.Text)

            dsDatos = myObj.SeleccionaBusca
        End If

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            ' Binding can fail when the current page index is past the end of a smaller result
            ' set, for example page 5 after a filter leaves two pages. The inner Catch then resets
            ' to the first page and binds again.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

                Catch exc As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' After either bind, the paging preference is saved only when rows were shown. An
                ' empty result instead binds no data so that no stale rows remain.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _
                          chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        myObj = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by the clicked column's sort expression. The three known columns get the CS. prefix,
    ''' and any other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim myObj As New ConfiguracionSecuencia_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena

            Case "IDBodega"

                myObj.CampoOrdena = "CS.IDBodega"

            Case "IDCompania"

                myObj.CampoOrdena = "CS.IDCompania"

            Case "IDTipoSecuencia"

                myObj.CampoOrdena = "CS.IDTipoSecuencia"

            Case Else

                myObj.CampoOrdena = _CampoOrdena

        End Select


        ' Clicking the same column again toggles the order. For example, IDBodega once gives ASC
        ' and sets lblSort, a second click gives DESC and clears lblSort, and a third click gives
        ' ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            myObj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            myObj.TipoOrdena = "ASC"
        End If
        ' Saving the prefixed field and the order lets later paging or filtering postbacks keep
        ' this sort through the parameterless overload.
        ViewState("CampoOrdena") = myObj.CampoOrdena
        ViewState("TipoOrdena") = myObj.TipoOrdena
        myObj.IDCompania = CLng(Session("Cia"))
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = myObj.Selecciona

        Else
            myObj.CampoBusca = myObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            myObj.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = myObj.SeleccionaBusca
        End If

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

                Catch exc As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _
                    chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try
        End If

        myObj = Nothing
    End Sub

    ''' <summary>
    ''' Lets Common_Class.IniciaPaginacion set the checkbox from the user and page path, then
    ''' matches the grid's AllowPaging to it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Paging and the saved search are restored only when the search combo loads without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim myObj As New ConfiguracionSecuencia_Class

        myObj.ComboBusqueda(ddlBusqueda)
        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
            Call InicializaPaginacion()
        End If
        myObj = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim clsSeguridad As New Seguridad_Class

        ' Every postback deletes the cookie through EliminaCookie before the access check runs
        ' again.
        If Page.IsPostBack Then
            clsSeguridad.EliminaCookie(Me.Page)
        End If

        ' Users who fail the check are sent to an invalid-access page. Otherwise the extra
        ' argument 2 decides whether the add button is shown.
        If Not clsSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 224) Then

            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAlta.Visible = clsSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 224, 2)
        End If

        clsSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Setup runs only on the first request; on postbacks the controls keep their values
        ' through view state.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when Common_Class.EscribeBusqueda returns True for the chosen
        ' column and text.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _
              ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding, otherwise the grid would show the old
        ' page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging changes before the rebind so the grid is bound with the new setting.
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' Footers are bound after all item rows, so the count is the number of rows on the
            ' current page, not the total across pages.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
