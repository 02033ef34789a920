''' <summary>
''' Shows, for one warehouse, a grid of shipment detail rows from DetalleEmbarque_Class using the
''' PorSurtirDoctoSalida query, with column sorting and optional paging. Page_Load checks access on
''' every request, then on first load sets the default sort and takes the warehouse from the
''' BodegaID query string. Every sort, page change, paging toggle or accept click ends in
''' refreshGrid, which builds the query from the warehouse box, session company, current user and
''' the sort text held in lblSort.
''' </summary>
Public Class sld_SurtidoEmbarques
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseptulador de Web Forms "

    'El Diseptulador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodegaID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseptulador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseptulador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Queries and rebinds on every call, keeping no rows between postbacks; when the query sets
    ''' Err, the message is shown and the grid is left unbound.
    ''' </summary>
    Private Sub refreshGrid()
        Dim myDatos As New DetalleEmbarque_Class
        Dim dsDatos As DataSet

        myDatos.IDCompania = Session.Item("Cia")
        myDatos.IDBodega = txtBodegaID.Text
        myDatos.IDUsuario = User.Identity.Name
        ' lblSort always holds a field, one space and a direction, as written by Page_Load and
        ' OrdenaGrid; from "DE.IDEmbarque ASC" the field taken is "DE.IDEmbarque".
        myDatos.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        myDatos.TipoOrdena = IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC")

        dsDatos = myDatos.Selecciona(DetalleEmbarque_Class.TipoConsulta.PorSurtirDoctoSalida)

        If myDatos.Err Then
            Common_Class.DisplayError(Me, myDatos.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        'Limpiar memoria
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Toggles direction when the clicked expression already appears in lblSort, otherwise starts
    ''' ascending: from "DE.IDEmbarque ASC", clicking DE.IDEmbarque gives "DE.IDEmbarque DESC", and
    ''' clicking another column X gives "X ASC".
    ''' </summary>
    Private Sub OrdenaGrid(ByVal _Sort As String)
        Dim _Orden As String
        If (InStr(lblSort.Text, _Sort)) > 0 Then
            If InStr(lblSort.Text, " ASC") > 0 Then
                _Orden = _Sort & " DESC"
            Else
                _Orden = _Sort & " ASC"
            End If
        Else
            _Orden = _Sort & " ASC"
        End If
        Me.lblSort.Text = _Orden
        refreshGrid()
    End Sub

    Private Sub InicializaForma()
        txtBodegaID.Text = Page.Request.QueryString.Get("BodegaID")
        ' With no BodegaID in the query string the grid stays empty until the user accepts a
        ' warehouse.
        If txtBodegaID.Text <> vbNullString Then
            txtBodegaDesc.Text = Bodega_Class.readIndex(txtBodegaID.Text)
            refreshGrid()
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim myUser As New Seguridad_Class
        If (Page.IsPostBack) Then
            Call myUser.EliminaCookie(Page)
        End If
        ' Se validan permisos de acceso a la pantalla
        If (Not myUser.Valida(Me.User.Identity.Name, Session.Item("Rol"), 1, 2, 55, 5)) Then
            ' Response.Redirect with one argument ends the response, so a user failing the check
            ' gets no grid and no event handler runs.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        myUser = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Esta carga sólo abrirse la primera vez
        If (Not Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            ' Must be set before InicializaForma, because refreshGrid parses this text into field
            ' and direction.
            lblSort.Text = "DE.IDEmbarque ASC"
            InicializaForma()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        OrdenaGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after the rows, so this counts only rows on the current page:
                ' with 25 rows and a page size of 10, the last page shows 5.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        txtBodegaDesc.Text = Bodega_Class.readIndex(txtBodegaID.Text)
        refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' refreshGrid must follow, since a new AllowPaging value shows only on the next DataBind.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

End Class
