Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl

Imports System.Data
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.web.httpcontext

Public Class Ubicacion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    Private Sub refreshGrid()
        Dim Ubicacion_C As New Ubicacion_Class
        ' lblSort holds this default order, which no single column's sort expression equals, so
        ' the first column click after any refresh sorts ascending while no column sort was chosen.
        Ubicacion_C.CampoOrdena = "U.IDBodega, IDUbicacion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Ubicacion_C.CampoOrdena
        Ubicacion_C.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Ubicacion_C.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Ubicacion_C.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim dsReporte As DataSet

        ' Comparing with Nothing treats Nothing as an empty string, so blank or all-space search
        ' text lists every location unfiltered.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsReporte = Ubicacion_C.Selecciona()

        Else
            ' The search column is picked by the dropdown's position, not its value, so the items
            ' ComboBusqueda adds must keep the order ComboSeleccion expects.
            Ubicacion_C.CampoBusca = Ubicacion_C.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Ubicacion_C.ValorBusca = Trim(txtBusqueda.Text)
            dsReporte = Ubicacion_C.SeleccionaBusca()

        End If

        If Ubicacion_C.Err Then
            Common_Class.DisplayError(Me, Ubicacion_C.ErrorStr, False)
        Else

            'Se ligan los datos que se mostrarán en el DataGrid con la data source Dataset 
            DGDatos.DataSource = dsReporte

            'En un bloque try (si cacha la excepcion quiere decir que en la base
            'de datos ya no quedan mas de 5 maquinas para la consulta que se hizo
            'se las cambia al página para que se vean).
            'Se reinicia en un bloque Try en el que se baja el número de página, por si
            'ocurre que en la base de datos se tenía seleccionada una página y se eliminaron
            'suficientes registros como para que no exista, entonces la página cambia sola a la primera,
            'pero los cambios realizados, actualizan el DataGrid.
            Try
                ' Re-enabled before each bind so RevisaTamanoGrid can disable it again when paging
                ' is off.
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos) 'Si DatGrid.allowpaging = False entonces deshabilita chkPaginacion
            Catch ex As Exception
                'Ej. Estoy en pagina 5 y elimino el último registro, entonces El CurrentPageIndex se setea
                'a 4 (el último), si no se hace esto cicla como loco y truena, con paginación está cabrón
                'probarle a la ciclada.
                DGDatos.CurrentPageIndex = 0
                ' DataBind throws when CurrentPageIndex is past the last page, e.g. index 4 after
                ' the only row of page 5 is gone. This retry at page 0 has no guard of its own, so
                ' a second failure escapes once Finally has run.
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)

            Finally
                ' Items.Count counts only rows on the current page. The paging choice is saved
                ' only when at least one row is shown; otherwise the grid is rebound empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)

                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()

                End If

            End Try

        End If

        Ubicacion_C = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Ubicacion_C As New Ubicacion_Class
        Dim dsReporte As DataSet

        ' These sort expressions get the U. prefix used by the default order; any other expression
        ' is passed on unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                Ubicacion_C.CampoOrdena = "U.IDBodega"
            Case "IDNave"
                Ubicacion_C.CampoOrdena = "U.IDNave"
            Case "IDArea"
                Ubicacion_C.CampoOrdena = "U.IDArea"
            Case "IDSector"
                Ubicacion_C.CampoOrdena = "U.IDSector"
            Case "IDPasillo"
                Ubicacion_C.CampoOrdena = "U.IDPasillo"
            Case "IDLado"
                Ubicacion_C.CampoOrdena = "U.IDLado"
            Case "IDUsoUbicacion"
                Ubicacion_C.CampoOrdena = "U.IDUsoUbicacion"
            Case "IDTipoUbicacion"
                Ubicacion_C.CampoOrdena = "U.IDTipoUbicacion"
            Case "IDEstadoUbicacion"
                Ubicacion_C.CampoOrdena = "U.IDEstadoUbicacion"
            Case Else
                Ubicacion_C.CampoOrdena = _CampoOrdena

        End Select

        ' The raw sort expression, not the U.-prefixed name, is compared with the last one kept in
        ' lblSort. A second click on the same column sorts descending and clears lblSort, so a
        ' third click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Ubicacion_C.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Ubicacion_C.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = Ubicacion_C.CampoOrdena
        ViewState("TipoOrdena") = Ubicacion_C.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            dsReporte = Ubicacion_C.Selecciona()

        Else
            Ubicacion_C.CampoBusca = Ubicacion_C.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Ubicacion_C.ValorBusca = Trim(txtBusqueda.Text)
            dsReporte = Ubicacion_C.SeleccionaBusca()

        End If

        If Ubicacion_C.Err Then
            Common_Class.DisplayError(Me, Ubicacion_C.ErrorStr, False)
        Else

            'Se ligan los datos que se mostrarán en el DataGrid con la data source Dataset 
            DGDatos.DataSource = dsReporte

            'En un bloque try (si cacha la excepcion quiere decir que en la base
            'de datos ya no quedan mas de 5 maquinas para la consulta que se hizo
            'se las cambia al página para que se vean).
            'Se reinicia en un bloque Try en el que se baja el número de página, por si
            'ocurre que en la base de datos se tenía seleccionada una página y se eliminaron
            'suficientes registros como para que no exista, entonces la página cambia sola a la primera,
            'pero los cambios realizados, actualizan el DataGrid.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos) 'Si DatGrid.allowpaging = False entonces deshabilita chkPaginacion
            Catch ex As Exception

                'Ej. Estoy en pagina 5 y elimino el último registro, entonces El CurrentPageIndex se setea
                'a 4 (el último), si no se hace esto cicla como loco y truena, con paginación está cabrón
                'probarle a la ciclada.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)

            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)

                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()

                End If

            End Try

        End If

        Ubicacion_C = Nothing

    End Sub

    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        ' AllowPaging follows the restored checkbox so the first bind already matches the user's
        ' last choice.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim Ubicacion_C As New Ubicacion_Class

        'Pone el combo con las columnas por las que se puede seleccionar
        Ubicacion_C.ComboBusqueda(ddlBusqueda)

        If Ubicacion_C.Err Then
            Common_Class.DisplayError(Me, Ubicacion_C.ErrorStr, False)
        Else

            'Inicia controles de recordar campos de busqueda y paginacion
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            InicializaPaginacion()

        End If

        Ubicacion_C = Nothing

    End Sub

    Private Sub ValidaPermisos()

        Dim Seguridad_C As New Seguridad_Class

        ' The check repeats on every request; on postbacks EliminaCookie runs before it.
        If Page.IsPostBack = True Then
            Seguridad_C.EliminaCookie(Me.Page)
        End If

        ' A missing Session("Rol") becomes 0 through CInt. Response.Redirect with only a URL ends
        ' the response, so nothing after it runs for a denied user.
        If Not Seguridad_C.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 94) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            'Acceso invalido a esa pagina
        Else
            ' The add button needs the page check above plus this extra check with argument 2.
            cmdAlta.Visible = Seguridad_C.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 94, 2)
        End If

        Seguridad_C = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 13/01/2016
        ' Se pone para que revise si tiene permiso
        ' Página de acceso inválido
        ValidaPermisos()

        If Not (Page.IsPostBack) Then
            ' The user name and page path identify the stored search and paging choices, so this
            ' must be set before IniciaCamposGrid and refreshGrid; later handlers read it back
            ' from the label after postbacks.
            lblUsuario.Text = User.Identity.Name

            'Les saca a todos la opción que pusieron.
            'El chk de paginacion siempre aparece checado
            IniciaCamposGrid()
            refreshGrid()

        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid refreshes only if the search was stored. The stored value is the selected
        ' value, while refreshGrid picks the column by index.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The grid does not change page by itself; the new index is stored before rebinding. This
        ' rebind keeps the sort of the last clicked column.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' AllowPaging must be set before refreshGrid, since RevisaTamanoGrid reads it after the
        ' bind.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()


    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after all item rows, so this is the row count of the shown
                ' page, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

End Class
