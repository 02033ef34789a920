' A Web Forms page lists AreaCajon_Class records in the DGDatos grid, with an optional search
' filter, column sorting and a per-user paging switch. On first load it checks permissions,
' restores the saved search and paging settings, then binds the grid. Sort, page, filter and
' paging-checkbox postbacks rebind through one of the two refreshGrid overloads. Sort state is
' split between lblSort, which holds the column last sorted ascending and is cleared after a
' descending sort, and ViewState("CampoOrdena"), which holds the grid's sort expression or Nothing
' for the default order.
Imports System.Web.UI.WebControls

Public Class AreaCajon
  Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

  'El Diseñador de Web Forms requiere esta llamada.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

  End Sub

  'Declaración de marcador de posición que requiere el Diseñador de Web Forms.
  Private designerPlaceholderDeclaration As System.Object

  Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
    'CODEGEN: El Diseñador de Web Forms requiere esta llamada.
    InitializeComponent()
  End Sub

#End Region

  ''' <summary>
  ''' Always resets to the default order "A.IDBodega, IDAreaCajon" ascending and clears the
  ''' ViewState sort, so filtering or switching paging drops any column sort; a later column click
  ''' won't match lblSort and starts ascending.
  ''' </summary>
  Private Sub refreshGrid()
    Dim myController As AreaCajon_Class = New AreaCajon_Class
    Dim myData As DataSet

    myController.CampoOrdena = "A.IDBodega, IDAreaCajon"
    lblSort.Text = myController.CampoOrdena
    ViewState("CampoOrdena") = Nothing
    myController.TipoOrdena = "ASC"

    ' Trim of blank text gives "", which VB treats as equal to Nothing, so empty or
    ' whitespace-only input takes the unfiltered Selecciona path.
    If Trim(txtBusqueda.Text) = Nothing Then
      myData = myController.Selecciona(False)
    Else
      myController.CampoBusca = myController.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
      myController.ValorBusca = Trim(txtBusqueda.Text)
      myData = myController.SeleccionaBusca(False)
    End If

    If myController.Err Then
      DisplayError(Me, myController.ErrorStr, False)
    Else
      DGDatos.DataSource = myData

      ' A CurrentPageIndex left beyond the new page count makes DataGrid throw on bind, so the
      ' catch returns to page 0 and binds again.
      Try
        chkPaginacion.Enabled = True
        DGDatos.DataBind()
        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
      Catch ex As Exception
        DGDatos.CurrentPageIndex = 0
        DGDatos.DataBind()
        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
      Finally
        ' Only a non-empty result saves the paging preference under the user name and page path;
        ' an empty result is rebound with no source.
        If DGDatos.Items.Count > 0 Then
          EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
        Else
          DGDatos.DataSource = Nothing
          DGDatos.DataBind()
        End If
      End Try
    End If

    myController = Nothing  'Destruye la instancia de la clase
  End Sub

  ''' <summary>
  ''' Maps IDBodega and Nombre to A-qualified columns and passes others unchanged. Example: lblSort
  ''' empty, click Nombre: no match, ASC, lblSort "Nombre"; click again: match, DESC, lblSort
  ''' cleared; a third click sorts ASC again.
  ''' </summary>
  Private Sub refreshGrid(ByVal _CampoOrdena As String)
    Dim myController As AreaCajon_Class = New AreaCajon_Class
    Dim myData As DataSet

    Select Case _CampoOrdena
      Case "IDBodega" : myController.CampoOrdena = "A.IDBodega"
      Case "Nombre" : myController.CampoOrdena = "A.Nombre"
      Case Else : myController.CampoOrdena = _CampoOrdena
    End Select
    ' Stores the unmapped expression so DGDatos_PageIndexChanged can re-sort the same way.
    ViewState("CampoOrdena") = _CampoOrdena

    If _CampoOrdena = lblSort.Text Then
      lblSort.Text = Nothing
      myController.TipoOrdena = "DESC"
    Else
      lblSort.Text = _CampoOrdena
      myController.TipoOrdena = "ASC"
    End If

    If Trim(txtBusqueda.Text) = Nothing Then
      myData = myController.Selecciona(False)
    Else
      myController.CampoBusca = myController.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
      myController.ValorBusca = Trim(txtBusqueda.Text)
      myData = myController.SeleccionaBusca(False)
    End If

    If myController.Err Then
      DisplayError(Me, myController.ErrorStr, False)
    Else
      DGDatos.DataSource = myData

      Try
        chkPaginacion.Enabled = True
        DGDatos.DataBind()
        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
      Catch ex As Exception
        DGDatos.CurrentPageIndex = 0
        DGDatos.DataBind()
        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
      Finally
        If DGDatos.Items.Count > 0 Then
          EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
        Else
          DGDatos.DataSource = Nothing
          DGDatos.DataBind()
        End If
      End Try
    End If

    myController = Nothing 'Destruye la instancia de la clase
  End Sub

  ''' <summary>
  ''' Restores the stored paging choice into chkPaginacion before AllowPaging is set from it.
  ''' </summary>
  Private Sub InicializaPaginacion()
    IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

    If chkPaginacion.Checked = False Then DGDatos.AllowPaging = False Else DGDatos.AllowPaging = True
  End Sub

  ''' <summary>
  ''' The dropdown must be filled before IniciaBusqueda restores the saved search into it; if
  ''' filling fails, search and paging are not restored.
  ''' </summary>
  Private Sub IniciaCamposGrid()
    Dim myController As AreaCajon_Class = New AreaCajon_Class

    myController.ComboBusqueda(ddlBusqueda, False)
    If myController.Err Then
      DisplayError(Me, myController.ErrorStr, False)
    Else
      IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
      InicializaPaginacion()
    End If

    myController = Nothing 'Destruye la instancia de la clase
  End Sub

  Private Sub ValidaPermisos()
    Dim myController As Seguridad_Class = New Seguridad_Class
    ' Each postback deletes the cookie before checking access; the Alta button appears only with
    ' the Alta permission.
    If Page.IsPostBack Then myController.EliminaCookie(Page)
    If Not myController.Valida(User.Identity.Name, Session("Rol"), Sistemas.LORSANIX, SubSistemas.ALM, FAM.ALM_AreaCajon) Then
      Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
    Else
      cmdAlta.Visible = myController.Valida(User.Identity.Name, Session("Rol"), Sistemas.LORSANIX, SubSistemas.ALM, FAM.ALM_AreaCajon, Accion.Alta)
    End If
    myController = Nothing 'Destruye la instancia de la clase
  End Sub

  Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    'Introducir aquí el código de usuario para inicializar la página
    ValidaPermisos()

    ' lblUsuario is set only on first load; later handlers read the user name back from the label.
    If Not Page.IsPostBack Then
      lblUsuario.Text = User.Identity.Name
      IniciaCamposGrid()
      refreshGrid()
    End If
  End Sub

  Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
    refreshGrid(e.SortExpression)
  End Sub

  Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
    ' Rebinds only when EscribeBusqueda returns True.
    If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
      refreshGrid()
    End If
  End Sub

  Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
    DGDatos.CurrentPageIndex = e.NewPageIndex
    Dim campo As String = CType(ViewState("CampoOrdena"), String)
    If campo = Nothing Then
      refreshGrid()
    Else
      ' Preset lblSort so the toggle in refreshGrid keeps the current direction.
      If lblSort.Text = campo Then lblSort.Text = Nothing Else lblSort.Text = campo
      refreshGrid(campo)
    End If
  End Sub

  Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' Any search text turns paging off; blank text turns it back on.
    If Trim(txtBusqueda.Text) = Nothing Then DGDatos.AllowPaging = True Else DGDatos.AllowPaging = False
  End Sub

  Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
    ' Uses the parameterless refreshGrid, so any column sort returns to the default order.
    If chkPaginacion.Checked = False Then DGDatos.AllowPaging = False Else DGDatos.AllowPaging = True
    refreshGrid()
  End Sub

  Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
    Select Case e.Item.ItemType
      Case ListItemType.Footer
        ' The footer is bound after the data rows, so Items.Count gives the rows shown on the
        ' current page, not the total.
        e.Item.Cells(0).Text = "Registros:"
        e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
    End Select
  End Sub

End Class
