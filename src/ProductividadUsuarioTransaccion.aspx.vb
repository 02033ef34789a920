' Shows the records of one user and one transaction type in a DataGrid, filtered by the IDBodega,
' IDCompania and date range that ObtieneValores reads from the query string and from stored
' per-user values into hidden text boxes. The ddlTipo dropdown chooses between current
' transactions (two Selecciona options) and the historical set. Each query routine builds a filter
' object from those text boxes, binds the result, or shows the object's error. Sort state lives in
' lblSort, which holds the last ascending field so a second click gives DESC. ViewState keys
' CampoOrdena and SortPrevio let paging replay the last sort.
Imports System.web.ui.webcontrols

Partial Public Class prod_ProductividadUsuarioTransaccion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    Private Enum Tipo
        TransConjunto
        HistTransConjunto
    End Enum
  
    ''' <summary>
    ''' Default historical query, ascending by HTC.IDConjunto. Because lblSort gets the qualified
    ''' name, a later click on "IDConjunto" does not match it and sorts ASC again.
    ''' </summary>
    Private Sub Historico()
    
        Dim oHisTransConjunto As New HistTransConjunto_Class
        Dim oDataSet As DataSet

        oHisTransConjunto.CampoOrdena = "HTC.IDConjunto"
        lblSort.Text = oHisTransConjunto.CampoOrdena
        oHisTransConjunto.TipoOrdena = "ASC"

        ' CLng throws on empty or non-numeric text, so ObtieneValores must have filled these boxes
        ' with numbers.
        oHisTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        oHisTransConjunto.IDCompania = CLng(txtIDCompania.Text)
        oHisTransConjunto.IDUsuario = Me.txtIDUsuario.Text.Trim
        oHisTransConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text
        ' In VB a string compared with Nothing behaves like "", so an empty box leaves the date
        ' filter at the object's default.
        If Me.txtFechaInicial.Text <> Nothing Then
            ' The start date is pinned to 00:00:00 and the end date to 23:59:59, so the whole
            ' final day is included.
            oHisTransConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            oHisTransConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        oDataSet = oHisTransConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccion)
        ' On failure the grid keeps its previous binding and only the error is shown.
        If oHisTransConjunto.Err Then
            Common_Class.DisplayError(Me, oHisTransConjunto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = oDataSet
            ' DataBind throws when CurrentPageIndex is beyond the new page count, for example page
            ' 4 kept while the new result has 2 pages. The retry binds again from page 0.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        ' The grid is rebound from a fresh query whenever it needs data, so the DataSet is
        ' released right after binding.
        oHisTransConjunto = Nothing
        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Maps a grid sort expression to the HTC-qualified column and passes any other expression
    ''' through unchanged. Clicking IDProducto three times gives ASC (lblSort="IDProducto"), then
    ''' DESC (lblSort cleared), then ASC again.
    ''' </summary>
    Private Sub Historico(ByVal _CampoOrdena As String)
    
        Dim oHisTransConjunto As New HistTransConjunto_Class
        Dim oDataSet As DataSet

        Select Case _CampoOrdena
     
            Case "IDConjunto"
          
                oHisTransConjunto.CampoOrdena = "HTC.IDConjunto"
            
            Case "IDTipoTransaccion"
          
                oHisTransConjunto.CampoOrdena = "HTC.IDTipoTransaccion"
            
            Case "IDProducto"
          
                oHisTransConjunto.CampoOrdena = "HTC.IDProducto"
            
            Case "IDUbicacion"
          
                oHisTransConjunto.CampoOrdena = "HTC.IDUbicacion"
            
            Case Else
          
                oHisTransConjunto.CampoOrdena = _CampoOrdena
            
        End Select
    
        ' Clearing lblSort after a DESC sort makes the next click on the same field sort ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oHisTransConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oHisTransConjunto.TipoOrdena = "ASC"
        End If

        oHisTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        oHisTransConjunto.IDCompania = CLng(txtIDCompania.Text)
        oHisTransConjunto.IDUsuario = Me.txtIDUsuario.Text.Trim
        oHisTransConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text
        If Me.txtFechaInicial.Text <> Nothing Then
            oHisTransConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            oHisTransConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        oDataSet = oHisTransConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccion)
        If oHisTransConjunto.Err Then
            Common_Class.DisplayError(Me, oHisTransConjunto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = oDataSet
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        oHisTransConjunto = Nothing
        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same flow as Historico, but uses TransConjunto_Class with the TC prefix. bGeneral picks the
    ''' PorUsuarioTipoTransaccionTH option instead of PorUsuarioTipoTransaccion.
    ''' </summary>
    Private Sub Transaccion(ByVal bGeneral As Boolean)
    
        Dim oTransConjunto As New TransConjunto_Class
        Dim oDataSet As DataSet

        oTransConjunto.CampoOrdena = "TC.IDConjunto"
        lblSort.Text = oTransConjunto.CampoOrdena
        oTransConjunto.TipoOrdena = "ASC"

        oTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        oTransConjunto.IDCompania = CLng(txtIDCompania.Text)
        oTransConjunto.IDUsuario = Me.txtIDUsuario.Text.Trim
        oTransConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text
        If Me.txtFechaInicial.Text <> Nothing Then
            oTransConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            oTransConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        ' ddlTipo "General" passes True and "Vigente" passes False.
        If bGeneral = True Then
            oDataSet = oTransConjunto.Selecciona(TransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccionTH)
        Else
            oDataSet = oTransConjunto.Selecciona(TransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccion)
        End If
        If oTransConjunto.Err Then
            Common_Class.DisplayError(Me, oTransConjunto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = oDataSet
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        oTransConjunto = Nothing
        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Sorted variant of Transaccion, with the same ASC/DESC toggle on lblSort as
    ''' Historico(_CampoOrdena).
    ''' </summary>
    Private Sub Transaccion(ByVal bGeneral As Boolean, ByVal _CampoOrdena As String)
    
        Dim oTransConjunto As New TransConjunto_Class
        Dim oDataSet As DataSet

        Select Case _CampoOrdena
     
            Case "IDConjunto"
          
                oTransConjunto.CampoOrdena = "TC.IDConjunto"
            
            Case "IDTipoTransaccion"
          
                oTransConjunto.CampoOrdena = "TC.IDTipoTransaccion"
            
            Case "IDProducto"
          
                oTransConjunto.CampoOrdena = "TC.IDProducto"
            
            Case "IDUbicacion"
          
                oTransConjunto.CampoOrdena = "TC.IDUbicacion"
            
            Case Else
          
                oTransConjunto.CampoOrdena = _CampoOrdena
            
        End Select
    
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oTransConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oTransConjunto.TipoOrdena = "ASC"
        End If

        oTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        oTransConjunto.IDCompania = CLng(txtIDCompania.Text)
        oTransConjunto.IDUsuario = Me.txtIDUsuario.Text.Trim
        oTransConjunto.IDTipoTransaccion = txtIDTipoTransaccion.Text
        If Me.txtFechaInicial.Text <> Nothing Then
            oTransConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If Me.txtFechaFinal.Text <> Nothing Then
            oTransConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        If bGeneral = True Then
            oDataSet = oTransConjunto.Selecciona(TransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccionTH)
        Else
            oDataSet = oTransConjunto.Selecciona(TransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccion)
        End If
        If oTransConjunto.Err Then
            Common_Class.DisplayError(Me, oTransConjunto.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = oDataSet
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        oTransConjunto = Nothing
        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Removing CampoOrdena means later page changes fall back to the default sort. A dropdown
    ''' value outside the three cases runs no query and leaves the grid as it was.
    ''' </summary>
    Private Sub refreshGrid()
        Dim sTipo As String = ddlTipo.SelectedValue
        ViewState.Remove("CampoOrdena")
    
        ' These strings must match the item texts added in Inicializa exactly, including the
        ' accent in "Histórico".
        Select Case sTipo
            Case "General"
                Transaccion(True)
            Case "Vigente"
                Transaccion(False)
            Case "Histórico"
                Historico()
        End Select
    
    End Sub

    ''' <summary>
    ''' Leaves ViewState untouched; the sort handler and the paging handler manage CampoOrdena
    ''' themselves.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim sTipo As String = ddlTipo.SelectedValue
    
        Select Case sTipo
            Case "General"
                Transaccion(True, _CampoOrdena)
            Case "Vigente"
                Transaccion(False, _CampoOrdena)
            Case "Histórico"
                Historico(_CampoOrdena)
        End Select
    
    End Sub

    ''' <summary>
    ''' Stored values are looked up by the user in lblUsuario and a key of NombreForma plus a
    ''' suffix. With NombreForma=Forma1, the key is "Forma1.IDBodega". lblUsuario must be set before
    ''' this runs.
    ''' </summary>
    Private Sub ObtieneValores()
   
        Dim oVariablesPC As New VariablesPC_Class

        txtIDBodega.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDBodega")
        txtIDCompania.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDCompania")
        Me.txtIDUsuario.Text = Me.Page.Request.QueryString.Get("IDUsuario")
        ' A transaction type given in the query string takes precedence. The stored value is read
        ' only when the query string gives none.
        Me.txtIDTipoTransaccion.Text = Me.Page.Request.QueryString.Get("IDTipoTransaccion")
        If Me.txtIDTipoTransaccion.Text = Nothing Then
            Me.txtIDTipoTransaccion.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDTipoTransaccion")
        End If
        Me.txtFechaInicial.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".FechaInicial")
        Me.txtFechaFinal.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".FechaFinal")
        Me.txtURLOrigen.Text = Me.Page.Request.QueryString.Get("UrlOrigen")
        Me.txtUrl.Text = Me.Page.Request.QueryString.Get("UrlOrigen")
        Me.txtNombreForma.Text = Me.Page.Request.QueryString.Get("NombreForma")
   
        oVariablesPC = Nothing
  
    End Sub

    ''' <summary>
    ''' Must run only on the first load, because Items.Add appends and a second run would duplicate
    ''' the dropdown entries.
    ''' </summary>
    Private Sub Inicializa()
        ObtieneValores()
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        ' CInt throws on empty text. The value 0 is shown as all transactions instead of being
        ' looked up.
        If CInt(txtIDTipoTransaccion.Text) = 0 Then
            txtNombreTipoTransaccion.Text = "Todas las transacciones"
        Else
            txtNombreTipoTransaccion.Text = TipoTransaccion_Class.readIndex(txtIDTipoTransaccion.Text)
        End If
        Me.ddlTipo.Items.Add("General")
        Me.ddlTipo.Items.Add("Vigente")
        Me.ddlTipo.Items.Add("Histórico")
    End Sub

    Private Sub ValidaPermisos()
    
        Dim oSeguridad As New Seguridad_Class


        ' Runs before the permission check on every postback.
        If Me.Page.IsPostBack Then   'este sucede con el botón abajo ("regresar") que siempre querrá terminar
            oSeguridad.EliminaCookie(Me.Page)
        End If
        ' The user name, the session role and three fixed numbers decide access. A failed check
        ' redirects, so the page never binds data.
        If Not oSeguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 4, 44) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
    
        oSeguridad = Nothing
    
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. lblUsuario is filled before Inicializa because
    ''' ObtieneValores uses it as the lookup key.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        'Introducir aquí el código de usuario para inicializar la página
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = Me.User.Identity.Name
            Inicializa()
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' lblSort is saved as SortPrevio before refreshGrid changes it, so paging can restore it and
    ''' get the same direction. After a second click on IDProducto, SortPrevio="IDProducto" and the
    ''' result is DESC.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ViewState("SortPrevio") = lblSort.Text
        ViewState("CampoOrdena") = e.SortExpression
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex

        ' Restoring lblSort to SortPrevio makes refreshGrid repeat the same toggle. With
        ' SortPrevio="IDProducto", the field matches again, so the new page is still sorted DESC.
        If ViewState("CampoOrdena") IsNot Nothing Then
            lblSort.Text = CStr(ViewState("SortPrevio"))
            refreshGrid(CStr(ViewState("CampoOrdena")))
        Else
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            ' The footer is created after the data rows, so Items.Count here is the number of rows
            ' on the current page, not the full result when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The grid must have at least four columns, or Cells(3) throws.
                e.Item.Cells(3).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Turning paging on or off rebinds with the default sort, because refreshGrid without
    ''' arguments clears CampoOrdena.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Switching between General, Vigente and Histórico also resets to the default sort.
    ''' </summary>
    Private Sub ddlTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlTipo.SelectedIndexChanged
        refreshGrid()
    End Sub
End Class
