Imports System.Web.UI.WebControls

Public Class Anden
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

#Region "Procedimientos Generales"
    Private Sub Grid(ByVal _Anden As Anden_Class)
        Dim dsDatos As DataSet

        ' A blank or space-only search lists everything, and the combo field is ignored.
        If Trim(txtBusqueda.Text) = vbNullString Then      'No existe el valor de búsqueda ==> SELECCIONA
            dsDatos = _Anden.Selecciona(False)
        Else                                            'Existe el valor de búsqueda ==> SELECCIONA BUSCA
            _Anden.CampoBusca = _Anden.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            _Anden.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = _Anden.SeleccionaBusca(False)
        End If

        ' On error the grid keeps whatever it showed before.
        If _Anden.Err Then
            Common_Class.DisplayError(Me, _Anden.ErrorStr, False)
            Exit Sub
        End If

        DGDatos.DataSource = dsDatos

        ' If the saved page index is past the last page of a smaller result, DataBind throws. The
        ' Catch block then rebinds from page 0.
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            'Si tuvo problemas en cargar dará el error que el índice no existe, eso se reconfigura
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            'Aunque hay error TAM_PAG el select muestra los datos correctos una vez configurado
        Finally
            ' This runs even if the rebind in Catch throws. The paging choice is saved only when
            ' rows are shown. An empty result is rebound with no source so the grid renders empty.
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, _
                    Page.Request.Url.AbsolutePath.ToString(), _
                    chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Filtering, paging and switching paging all come here. Each one keeps the last column
    ''' sort (the default ascending order until one is chosen) and replaces lblSort while no column sort was chosen.
    ''' </summary>
    Private Sub refreshGrid()
        ' 
        ' Refresca la lista de códigos.
        ' 
        Dim Anden As New Anden_Class

        'Campos que se van a presentar y orden en que se muestran
        Anden.CampoOrdena = "A.IDBodega, IDAnden"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Anden.CampoOrdena

        'Orden ascendente o descendente
        Anden.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Anden.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Anden.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(Anden)
        Anden = Nothing

    End Sub


    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' 
        ' Refresca la lista de claves.
        ' 
        Dim Anden As New Anden_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                Anden.CampoOrdena = "A.IDBodega"
            Case "Nombre"
                Anden.CampoOrdena = "A.Nombre"
            Case "IDTipoAnden"
                Anden.CampoOrdena = "A.IDTipoAnden"
            Case "IDEstadoAnden"
                Anden.CampoOrdena = "A.IDEstadoAnden"
            Case "IDUsoAnden"
                Anden.CampoOrdena = "A.IDUsoAnden"
            Case Else
                ' Any other expression is used only if it matches a SortExpression declared on a
                ' grid column. Anything else falls back to the default order.
                If EsExpresionDeColumna(_CampoOrdena) Then
                    Anden.CampoOrdena = _CampoOrdena
                Else
                    Anden.CampoOrdena = "A.IDBodega, IDAnden"
                End If
        End Select

        ' A second click on the same column sorts descending and clears lblSort, so a third click
        ' is ascending again. lblSort keeps its text across postbacks.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Anden.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Anden.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = Anden.CampoOrdena
        ViewState("TipoOrdena") = Anden.TipoOrdena

        Grid(Anden)
        Anden = Nothing

    End Sub

    Private Function EsExpresionDeColumna(ByVal _Expresion As String) As Boolean
        ' Nothing or empty never matches a column.
        If String.IsNullOrEmpty(_Expresion) Then Return False
        For Each Columna As DataGridColumn In DGDatos.Columns
            If Columna.SortExpression = _Expresion Then Return True
        Next
        Return False
    End Function

    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, _
                                Page.Request.Url.AbsolutePath.ToString(), _
                                chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        Dim Anden As New Anden_Class

        'Llena el combo de Búsqueda, con los nombres de los campos
        Anden.ComboBusqueda(ddlBusqueda, False)
        If Anden.Err Then
            Common_Class.DisplayError(Me, Anden.ErrorStr, False)
            Exit Sub
        End If

        'Inicializamos los valores de pantalla para que tenga lo último que capturó el usuario
        Common_Class.IniciaBusqueda(lblUsuario.Text, _
                                    Page.Request.Url.AbsolutePath.ToString(), _
                                    ddlBusqueda, _
                                    txtBusqueda)
        InicializaPaginacion()
        Anden = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 103) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The extra argument decides only whether the add button shows. Access to the page was
            ' already granted above.
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 103, 2)
        End If

        Seguridad = Nothing
    End Sub

#End Region

#Region "Procedimientos de eventos"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions run on every request, postbacks included, before any grid work.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' The user name is stored before IniciaCamposGrid because saved search and paging are
            ' keyed by it.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim result As Boolean

        'Almacena el criterio de búsqueda
        result = Common_Class.EscribeBusqueda(lblUsuario.Text, _
                                    Page.Request.Url.AbsolutePath.ToString(), _
                                    ddlBusqueda.SelectedValue, _
                                    txtBusqueda.Text)

        ' The grid is refreshed only when the search criteria were stored.
        If result = True Then
            refreshGrid()
        End If
    End Sub


    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The index must be set before rebinding. The rebind keeps the last column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub


    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
#End Region

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound to the current page, so with paging on this is
                ' not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

End Class
