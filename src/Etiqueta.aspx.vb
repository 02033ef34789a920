' Lists Etiqueta records in a DataGrid that can be searched, sorted and paged. Page_Load checks
' permissions on every request. On the first load only, it records the user name, fills the search
' drop-down, restores the saved search and paging choice, then binds the grid; later postbacks
' rebind through the event handlers. Every rebind goes through refreshGrid, which builds an
' Etiqueta_Class with the sort taken from ViewState, and then through Grid, which queries and
' binds. Sort direction flips by comparing the clicked column with lblSort, which keeps the column
' last sorted ascending.
Imports System.Web.UI.WebControls

Public Class Etiqueta
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the column last sorted ascending, and is empty after a descending sort;
    ''' refreshGrid(String) compares the clicked column with it to decide the direction.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Keeps the user name across postbacks; it is passed with the page path to every call that
    ''' stores or restores search and paging choices.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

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
    Private Sub Grid(ByVal _Etiqueta As Etiqueta_Class)
        Dim dsDatos As DataSet

        ' Trim makes a blank or all-space search box count as no search, so the unfiltered
        ' Selecciona is used.
        If Trim(txtBusqueda.Text) = vbNullString Then      'No existe el valor de búsqueda ==> SELECCIONA
            dsDatos = _Etiqueta.Selecciona(False)
        Else                                            'Existe el valor de búsqueda ==> SELECCIONA BUSCA
            ' The drop-down's index, not its text, is mapped to a field name by ComboSeleccion, so
            ' the drop-down order must match the list it was filled from.
            _Etiqueta.CampoBusca = _Etiqueta.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            _Etiqueta.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = _Etiqueta.SeleccionaBusca(False)
        End If

        ' On a query error the message is shown and the grid keeps whatever it was bound to
        ' before.
        If _Etiqueta.Err Then
            Common_Class.DisplayError(Me, _Etiqueta.ErrorStr, False)
            Exit Sub
        End If

        DGDatos.DataSource = dsDatos

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            'Si tuvo problemas en cargar dará el error que el índice no existe, eso se reconfigura
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging choice is saved only when rows came back; an empty result rebinds to
            ' Nothing so the grid shows no rows from an earlier bind.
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

    Private Sub refreshGrid()
        ' 
        ' Refresca la lista de etiquetas.
        ' 
        Dim Etiqueta As New Etiqueta_Class

        'Campo por el que se ordena (Etiqueta_Class lo escribe entre corchetes: una sola columna de Etiqueta)
        Etiqueta.CampoOrdena = "IDEtiqueta"
        ' lblSort starts as IDEtiqueta only before any sort click, so a first click on that column
        ' sorts it DESC.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Etiqueta.CampoOrdena

        'Orden ascendente o descendente
        Etiqueta.TipoOrdena = "ASC"
        ' ViewState, written by refreshGrid(String), overrides the defaults, so paging, filtering
        ' and the paging toggle keep the user's last sort.
        If ViewState("CampoOrdena") IsNot Nothing Then
            Etiqueta.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Etiqueta.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(Etiqueta)
        Etiqueta = Nothing

    End Sub


    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' 
        ' Refresca la lista por la columna elegida.
        ' 
        Dim Etiqueta As New Etiqueta_Class

        Select Case _CampoOrdena
            ' Only these columns reach CampoOrdena; any other sort expression falls back to
            ' IDEtiqueta, while lblSort still records the raw expression.
            Case "IDEtiqueta", "Nombre", "IDTipoEtiqueta", "IDServidor", "IDDirectorioArchivo", "Extension"
                Etiqueta.CampoOrdena = _CampoOrdena
            Case Else
                Etiqueta.CampoOrdena = "IDEtiqueta"
        End Select

        ' Example: lblSort is Nombre and Nombre is clicked again, so lblSort is cleared and the
        ' order is DESC; a third click finds lblSort empty and returns to ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Etiqueta.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Etiqueta.TipoOrdena = "ASC"
        End If
        ' Saved so that the parameterless refreshGrid reuses this sort on later page, filter and
        ' paging postbacks.
        ViewState("CampoOrdena") = Etiqueta.CampoOrdena
        ViewState("TipoOrdena") = Etiqueta.TipoOrdena

        Grid(Etiqueta)
        Etiqueta = Nothing

    End Sub

    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, _
                                Page.Request.Url.AbsolutePath.ToString(), _
                                chkPaginacion, Nothing)

        ' AllowPaging follows the restored checkbox, so the first bind pages or not as the user
        ' last chose.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        Dim Etiqueta As New Etiqueta_Class

        'Llena el combo de Búsqueda, con los nombres de los campos
        Etiqueta.ComboBusqueda(ddlBusqueda, False)
        ' If the drop-down cannot be filled, the saved search and the paging state are not
        ' restored either.
        If Etiqueta.Err Then
            Common_Class.DisplayError(Me, Etiqueta.ErrorStr, False)
            Exit Sub
        End If

        'Inicializamos los valores de pantalla para que tenga lo último que capturó el usuario
        Common_Class.IniciaBusqueda(lblUsuario.Text, _
                                    Page.Request.Url.AbsolutePath.ToString(), _
                                    ddlBusqueda, _
                                    txtBusqueda)
        InicializaPaginacion()
        Etiqueta = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        ' Failing the five-argument check redirects away; passing it, the six-argument check
        ' decides whether cmdAlta is shown.
        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 203) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 203, 2)
        End If

        Seguridad = Nothing
    End Sub

#End Region

#Region "Procedimientos de eventos"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Setup and the first bind happen only on the first load; postbacks rely on the event
        ' handlers to rebind.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        'Almacena el criterio de búsqueda
        If Common_Class.EscribeBusqueda(lblUsuario.Text, _
                                    Page.Request.Url.AbsolutePath.ToString(), _
                                    ddlBusqueda.SelectedValue, _
                                    txtBusqueda.Text) = True Then
            ' The grid is refreshed only when EscribeBusqueda returns True; the value stored is
            ' SelectedValue, while Grid reads SelectedIndex.
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid, because Grid binds with CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' AllowPaging is switched before refreshGrid so the rebind uses the new setting, and Grid then
    ''' saves the choice when rows exist.
    ''' </summary>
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
                ' While the footer binds, DGDatos.Items holds the rows bound so far, so the count
                ' is of rows on the current page, not the whole result.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

End Class
