' Shows the shipment detail rows that are waiting to be closed by remission for one warehouse, and
' can cancel the picking of a shipment before that list first loads. Page_Load checks permissions
' on every request. On the first request it sets a default sort and calls InicializaForma, which
' reads the query string, may call CancelaSurtido, and then calls refreshGrid. The sort state is
' kept in lblSort as "field direction"; OrdenaGrid writes it and refreshGrid splits it. _Procesa
' and _Rollback share the _ErrorProcesa flag so that CancelaSurtido can tell whether the commit
' succeeded.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports LORSANIX.TipoMensaje
Partial Public Class sld_CierraEmbarqueRemision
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
    ''' Builds the query from the warehouse box, the session company, the user, the sort label and
    ''' the optional shipment and dock boxes. It runs the PorCerrarRemision query and binds the
    ''' result to DGDatos, or shows the class error instead.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleEmbarque = New DetalleEmbarque_Class
        Dim oDS As DataSet

        _DetalleEmbarque.IDBodega = CType(txtBodegaID.Text, Long)
        _DetalleEmbarque.IDCompania = CLng(Session("Cia"))
        _DetalleEmbarque.IDUsuario = User.Identity.Name
        ' lblSort must contain a space. For "DE.IDEmbarque ASC", InStr returns 14, so Mid takes 13
        ' characters and yields "DE.IDEmbarque".
        _DetalleEmbarque.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        ' The direction is ASC whenever "ASC" appears anywhere in the label, otherwise DESC.
        _DetalleEmbarque.TipoOrdena = CStr(IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC"))
        _DetalleEmbarque.CierraEmbarqueAutomatico = "NO"
        If txtIDEmbarque.Text <> Nothing Then
            _DetalleEmbarque.IDEmbarque = Me.txtIDEmbarque.Text
        Else
            _DetalleEmbarque.IDEmbarque = Nothing
        End If
        ' If the dock text is not numeric, an error is shown and the box is cleared, and 0 is
        ' sent, the same value as for an empty box.
        If txtIDAnden.Text <> Nothing Then
            If IsNumeric(txtIDAnden.Text) Then
                _DetalleEmbarque.IDAnden = CType(txtIDAnden.Text, Integer)
            Else
                Common_Class.DisplayError(Me, "El Anden debe ser númerico.", False)
                _DetalleEmbarque.IDAnden = 0
                txtIDAnden.Text = Nothing
            End If
        Else
            _DetalleEmbarque.IDAnden = 0
        End If
        oDS = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.PorCerrarRemision)
        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            DGDatos.DataSource = oDS
            ' A bind that throws, for example when the kept page index is past the last page of a
            ' smaller result, is retried from page 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If
        ' The dataset is disposed only after binding, so the grid has already read its rows.
        If Not oDS Is Nothing Then
            oDS.Dispose()
            oDS = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Clicking the current sort field flips its direction, for example "DE.IDEmbarque ASC" becomes
    ''' "DE.IDEmbarque DESC". Clicking another field starts at ASC. The field test is a substring
    ''' match on the label.
    ''' </summary>
    Private Sub OrdenaGrid(ByVal _Sort As String)
        Dim _newSort As String
        If InStr(lblSort.Text, _Sort) > 0 Then
            If InStr(lblSort.Text, " ASC") > 0 Then _newSort = _Sort & " DESC" Else _newSort = _Sort & " ASC"
        Else
            _newSort = _Sort & " ASC"
        End If

        lblSort.Text = _newSort
        refreshGrid()
    End Sub

    ''' <summary>
    ''' When there is no BodegaID in the query string, no description is loaded and the grid stays
    ''' unbound.
    ''' </summary>
    Private Sub InicializaForma()
        Dim _Bandera As String = Nothing
        txtBodegaID.Text = Page.Request.QueryString.Get("BodegaID")
        _Bandera = Page.Request.QueryString.Get("Bandera")

        If txtBodegaID.Text <> Nothing Then
            txtBodegaDesc.Text = Bodega_Class.readIndex(CType(txtBodegaID.Text, Long))

            ' Any non-empty Bandera value cancels the picking before the refresh, so the grid
            ' already reflects the cancellation.
            If _Bandera <> Nothing Then
                CancelaSurtido()
            End If
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Rolls back a late-bound transaction object. It shows any thrown exception and also the
    ''' object's own error text when Err is set.
    ''' </summary>
    Sub _Rollback(ByRef TransaccionDB As Object)
        Try
            TransaccionDB.rollback
        Catch ex As System.Exception
            Common_Class.DisplayError(Me, ex.Message, False)
        Finally
            If TransaccionDB.Err Then
                Common_Class.DisplayError(Me, TransaccionDB.ErrorStr, False)
            End If
        End Try
    End Sub
    Private _ErrorProcesa As Boolean
    ''' <summary>
    ''' Commits and raises _ErrorProcesa if the commit throws or sets Err. In the Err case it also
    ''' calls _Rollback.
    ''' </summary>
    Sub _Procesa(ByRef TransaccionDB As Object)
        _ErrorProcesa = False
        Try
            TransaccionDB.commit
        Catch ex As System.Exception
            _ErrorProcesa = True
            Common_Class.DisplayError(Me, ex.Message, False)
        Finally
            If TransaccionDB.Err Then
                _ErrorProcesa = True
                _Rollback(TransaccionDB)
                Common_Class.DisplayError(Me, TransaccionDB.ErrorStr, False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the task cancellation and then the picking-detail cancellation on the same command, so
    ''' both share one transaction. A failure in either step rolls back and stops. The success
    ''' message appears only when _Procesa leaves _ErrorProcesa clear.
    ''' </summary>
    Private Sub CancelaSurtido()
        Dim _Tarea = New Tarea_Class
        Dim _DetalleSurtido = New DetalleTareaSurtido_Class
        Dim _IDEmbarque As String
        Dim TransaccionDB As Object

        _IDEmbarque = Page.Request.QueryString.Get("IDEmbarque")
        TransaccionDB = TipoTransaccionDB("strConnSQL")
        _Tarea.Comando = TransaccionDB.cmd
        _Tarea.IDEmbarque = _IDEmbarque
        _Tarea.IDDetalleEmbarque = 1
        _Tarea.Modifica(Tarea_Class.TipoModificacion.CancelaSurtido)
        If _Tarea.Err Then
            _Rollback(TransaccionDB)
            Common_Class.DisplayError(Me, _Tarea.ErrorStr, False)
        Else
            _DetalleSurtido.Comando = TransaccionDB.cmd
            _DetalleSurtido.IDEmbarque = _IDEmbarque
            _DetalleSurtido.IDDetalleEmbarque = 1
            _DetalleSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.CancelaSurtido)
            If _DetalleSurtido.Err Then
                _Rollback(TransaccionDB)
                Common_Class.DisplayError(Me, _DetalleSurtido.ErrorStr, False)
            Else
                _Procesa(TransaccionDB)
                If Not _ErrorProcesa Then
                    Common_Class.DisplayMsg(Me, "Cancela Surtido", "Se cancelo el surtido del embarque con exito", False)
                End If
            End If
        End If
        TransaccionDB = Nothing
        _DetalleSurtido = Nothing
        _Tarea = Nothing
    End Sub
    ''' <summary>
    ''' On a postback the security cookie is removed before the check. A failed Valida redirects,
    ''' and Exit Sub skips the cleanup line.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If


        ' "= Not True" compares against False, so only a False result redirects.
        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 1, 14, TipoAcceso.Ejecuta) = Not True Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        _Seguridad = Nothing
        'Termina validacion de Seguridad.
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' The default sort and initialization run only on the first request; postbacks rely on the
        ' kept label and control state.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            lblSort.Text = "DE.IDEmbarque" & " ASC"
            InicializaForma()

        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        OrdenaGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType

            ' DGDatos.Items holds only the items of the page being rendered, so with paging on the
            ' footer counts the rows on the current page.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

    ''' <summary>
    ''' Rereads the warehouse description from the box and reloads the grid with the current
    ''' filters.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        txtBodegaDesc.Text = Bodega_Class.readIndex(CType(txtBodegaID.Text, Long))
        refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' The grid is rebound so the paging change takes effect at once.
        If not chkPaginacion.Checked = True Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
End Class
