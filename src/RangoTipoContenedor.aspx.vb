Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class RangoTipoContenedor
    Inherits System.Web.UI.Page

#Region "Inicia Web Form Designer Generated Code "

    'The Web Form Designer requires the following declaration.
    'Do not modify it using the code editor.
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The Web Form Designer requires this method call
        InitializeComponent()
    End Sub

#End Region

#Region "Declaraciones"
#End Region

#Region "LORSANIX"
    ''' <summary>
    ''' Paging, filter and checkbox changes all rebuild through here, so each one keeps the last
    ''' column sort (the default order until one is chosen).
    ''' </summary>
    Private Sub refreshGrid()

        ' Objetos
        Dim obRangoTipoContenedor As RangoTipoContenedor_Class = New RangoTipoContenedor_Class()
        Dim dsDatos As DataSet

        ' Inicia que campo se usaria para el ordenamiento
        obRangoTipoContenedor.CampoOrdena = "RTC.IDBodega, RTC.IDCompania, RTC.IDTipoContenedor"
        ' lblSort gets the whole default list, which matches no column's SortExpression, so the
        ' next header click sorts ascending while no column sort was chosen.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = obRangoTipoContenedor.CampoOrdena
        obRangoTipoContenedor.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            obRangoTipoContenedor.CampoOrdena = CStr(ViewState("CampoOrdena"))
            obRangoTipoContenedor.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Both the plain and the filtered query are limited to the company held in the session.
        obRangoTipoContenedor.IDCompania = CInt(CLng(Session("Cia")))

        ' Comparing with Nothing in VB treats it as an empty string, so a blank or all-space
        ' search loads the unfiltered list.
        If Trim(txtBusqueda.Text) = Nothing Then

            ' Obtiene los Datos
            dsDatos = obRangoTipoContenedor.Selecciona()

        Else

            ' Obtiene los Datos dependiento de la Busqueda
            obRangoTipoContenedor.CampoBusca = obRangoTipoContenedor.ComboSeleccion(ddlBusqueda.SelectedIndex)
            obRangoTipoContenedor.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = obRangoTipoContenedor.SeleccionaBusca()

        End If

        If obRangoTipoContenedor.Err() Then

            ' Si Hay un Error de Conexión
            DisplayError(Me, obRangoTipoContenedor.ErrorStr, False)

        Else
            DGDatos.DataSource = dsDatos

            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' filter leaves fewer rows. The catch goes back to page 0 and binds again.
            Try

                chkPaginacion.Enabled = True

                DGDatos.DataBind() ' Se Hace el Bind
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception

                DGDatos.CurrentPageIndex = 0 ' Se blanquea la página que se va a mostrar
                DGDatos.DataBind() ' Se Hace el Bind
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Finally

                ' Si Hay Datos que Desplegar
                If DGDatos.Items.Count > 0 Then
                    ' Ahora sí, se Escribe el ViewState para la Paginación
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try
        End If

        ' Procedimiento Terminado 
        obRangoTipoContenedor = Nothing

    End Sub
    ''' <summary>
    ''' Runs only for a header click. Later refreshes keep the sort chosen here.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim obRangoTipoContenedor As RangoTipoContenedor_Class = New RangoTipoContenedor_Class()
        Dim dsDatos As DataSet

        ' Está ordenado por lo que el NO hacer nada se queda como estaba
        ' para no alterar el DataGrid
        Select Case _CampoOrdena
            Case "IDBodega" ' IMPORTANTE: Debe coincidir con el Alias del Select
                obRangoTipoContenedor.CampoOrdena = "RTC.IDBodega"
            Case "IDCompania" ' IMPORTANTE: Debe coincidir con el Alias del Select
                obRangoTipoContenedor.CampoOrdena = "RTC.IDCompania"
            Case "IDTipoContenedor" ' IMPORTANTE: Debe coincidir con el Alias del Select
                obRangoTipoContenedor.CampoOrdena = "RTC.IDTipoContenedor"
            Case "IDNave" ' IMPORTANTE: Debe coincidir con el Alias del Select
                obRangoTipoContenedor.CampoOrdena = "RTC.IDNave"
            Case "IDArea" ' IMPORTANTE: Debe coincidir con el Alias del Select
                obRangoTipoContenedor.CampoOrdena = "RTC.IDArea"
            Case "IDSector" ' IMPORTANTE: Debe coincidir con el Alias del Select
                obRangoTipoContenedor.CampoOrdena = "RTC.IDSector"
            Case "IDPasillo" ' IMPORTANTE: Debe coincidir con el Alias del Select
                obRangoTipoContenedor.CampoOrdena = "RTC.IDPasillo"
            ' Any other sort expression goes to the query unchanged.
            Case Else
                obRangoTipoContenedor.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last column sorted ascending. A second click on it sorts descending
        ' and clears lblSort, so a third click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            obRangoTipoContenedor.TipoOrdena = "DESC"
        Else
            ' Guarda el Campo de Ordenamiento
            lblSort.Text = _CampoOrdena
            obRangoTipoContenedor.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = obRangoTipoContenedor.CampoOrdena
        ViewState("TipoOrdena") = obRangoTipoContenedor.TipoOrdena

        obRangoTipoContenedor.IDCompania = CInt(CLng(Session("Cia")))

        If Trim(txtBusqueda.Text) = Nothing Then

            ' Obtiene los Datos
            dsDatos = obRangoTipoContenedor.Selecciona()

        Else

            ' Obtiene los Datos dependiento de la Busqueda
            obRangoTipoContenedor.CampoBusca = obRangoTipoContenedor.ComboSeleccion(ddlBusqueda.SelectedIndex)
            obRangoTipoContenedor.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = obRangoTipoContenedor.SeleccionaBusca()

        End If

        If obRangoTipoContenedor.Err() Then

            ' Si Hay un Error de Conexión
            DisplayError(Me, obRangoTipoContenedor.ErrorStr, False)

        Else
            DGDatos.DataSource = dsDatos

            Try

                chkPaginacion.Enabled = True

                DGDatos.DataBind() ' Se Hace el Bind
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception

                DGDatos.CurrentPageIndex = 0 ' Se blanquea la página que se va a mostrar
                DGDatos.DataBind() ' Se Hace el Bind
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Finally

                ' Si Hay Datos que Desplegar
                If DGDatos.Items.Count > 0 Then
                    ' Ahora sí, se Escribe el ViewState para la Paginación
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try

        End If

        obRangoTipoContenedor = Nothing

    End Sub

    ''' <summary>
    ''' The saved paging choice sets the checkbox first. AllowPaging then follows the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        ' Indica si se Usa o No la Paginación
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        ' Objeto
        Dim obRangoTipoContenedor As RangoTipoContenedor_Class = New RangoTipoContenedor_Class()

        ' Algunos Campos Necesitan Datos Adicionales
        obRangoTipoContenedor.ComboBusqueda(ddlBusqueda)

        ' If the search list can't be loaded, the saved search and paging are not restored, and
        ' the grid still loads afterwards.
        If obRangoTipoContenedor.Err() Then

            ' Si Hay un Error de Conexión
            DisplayError(Me, obRangoTipoContenedor.ErrorStr, False)

        Else
            ' Si no, entonces busca los Datos del GRID
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()

        End If

        ' Procedimiento Terminado 
        obRangoTipoContenedor = Nothing

    End Sub
#End Region

#Region "Inicializar"

    Private Sub ValidaPermisos()

        Dim obSeguridad As Seguridad_Class = New Seguridad_Class()

        ' Si no esta en el Primer Ingreso a la Página, se Pregunta que
        ' si tiene permisos para Ejecutar estos procedimientos
        If Page.IsPostBack Then
            obSeguridad.EliminaCookie(Page)
        End If

        ' A redirect with default arguments ends the response, so Page_Load goes no further for a
        ' user without access. The same check with the extra argument decides whether cmdAlta is
        ' shown.
        If obSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 211) = False Then
            ' Si no exites el permiso entonces boote al usuario a la
            ' Página de Entrada
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = obSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 211, 2)
        End If
        obSeguridad = Nothing
    End Sub

#End Region

#Region "Eventos del Programador"
    ''' <summary>
    ''' Permissions are checked on every request, postbacks included, before anything else runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Agregar el Código del Usuario para Inicializar la Página Aquí

        ' Validando elPermiso del Usuario 

        ValidaPermisos()

        'Para evitar resubmits (o sea Usua/Password en la URL) y doble ejecución de Eventos (o sea doble registro)
        If Page.IsPostBack = False Then
            ' Obtiene el Nombre del Usuario Firmado
            lblUsuario.Text = User.Identity.Name
            ' The dropdown, the saved search and the paging setting must be in place before the
            ' first query reads them.
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The grid is refreshed only when the search was saved.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before the rebind, which reads it.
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
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' AllowPaging is set before the rebind so the change takes effect in this request.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            ' The footer is bound after the rows, so Items.Count is the row count on the current
            ' page, not the total when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
#End Region

End Class
