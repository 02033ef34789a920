''' <summary>
''' Displays, in the DGDatos grid, the rows that RegistroSurtido_Class.Selecciona returns for the
''' PorCargarCargandoCargadaEtiquetaMaestra query, filtered by the shipment and shipment-detail IDs
''' in the text boxes. Page_Load checks permissions on every request. On the first request it also
''' fills the header fields from the query string and session, then binds the grid. Sorting, paging
''' and the paging checkbox each rebind through one of the two refreshGrid overloads. The chosen
''' sort column and direction are kept in ViewState, so later rebinds reuse them, while lblSort
''' holds the last ascending-sorted column so that clicking the same header can flip the direction.
''' </summary>
Public Class mon_MonitoreoCargaEtiquetaMaestra
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Keeps the last column sort (RS.EtiquetaMaestra ascending until one is chosen) and resets
    ''' lblSort until a column sort is chosen, so paging or switching paging keeps any column sort chosen before.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objRegistroSurtido As New RegistroSurtido_Class
        objRegistroSurtido.CampoOrdena = "RS.EtiquetaMaestra"
        ' With no stored sort, lblSort is preset so that the first click on the EtiquetaMaestra
        ' header matches it in the overload below and sorts descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "EtiquetaMaestra"
        objRegistroSurtido.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objRegistroSurtido.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objRegistroSurtido.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        objRegistroSurtido.IDEmbarque = Trim(txtIDEmbarque.Text)
        objRegistroSurtido.IDDetalleEmbarque = txtIDDetalleEmbarque.Text
        Dim ds As DataSet = objRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.PorCargarCargandoCargadaEtiquetaMaestra)

        If objRegistroSurtido.Err Then
            Common_Class.DisplayError(Me, objRegistroSurtido.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' If DataBind throws, for example because the current page index no longer fits the
            ' row count, the grid drops to the first page and binds again; a second failure is not
            ' caught.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        objRegistroSurtido = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objRegistroSurtido As New RegistroSurtido_Class
        Dim ds As DataSet

        ' Turns a header's sort expression into the qualified column name the query sorts by; any
        ' other expression is passed through unchanged.
        Select Case _CampoOrdena
            Case "EtiquetaMaestra"
                objRegistroSurtido.CampoOrdena = "RS.EtiquetaMaestra"
            Case "IDEstadoRegistroSurtido"
                objRegistroSurtido.CampoOrdena = "RS.IDEstadoRegistroSurtido"
            Case "SecuenciaCarga"
                objRegistroSurtido.CampoOrdena = "SecuenciaCarga"
            Case "IDDestino"
                objRegistroSurtido.CampoOrdena = "DocS.IDDestino"
            Case Else
                objRegistroSurtido.CampoOrdena = _CampoOrdena
        End Select

        ' Toggles the direction. Clicking IDDestino gives ASC and sets lblSort to "IDDestino",
        ' clicking it again gives DESC and clears lblSort, and a third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objRegistroSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objRegistroSurtido.TipoOrdena = "ASC"
        End If
        ' The qualified name, such as "DocS.IDDestino", is stored, and the parameterless
        ' refreshGrid uses it directly as CampoOrdena.
        ViewState("CampoOrdena") = objRegistroSurtido.CampoOrdena
        ViewState("TipoOrdena") = objRegistroSurtido.TipoOrdena
        objRegistroSurtido.IDEmbarque = Trim(txtIDEmbarque.Text)
        objRegistroSurtido.IDDetalleEmbarque = txtIDDetalleEmbarque.Text
        ds = objRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.PorCargarCargandoCargadaEtiquetaMaestra)

        If objRegistroSurtido.Err Then
            Common_Class.DisplayError(Me, objRegistroSurtido.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        objRegistroSurtido = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    Private Sub Inicializa()

        ' The warehouse name is looked up only when IDBodega is present in the query string.
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        End If

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        txtIDAnden.Text = Page.Request.QueryString.Get("IDAnden")
        ' The dock name is looked up with whatever warehouse and dock IDs were read, even empty
        ' ones.
        txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)

        txtIDEmbarque.Text = Page.Request.QueryString.Get("IDEmbarque")
        txtIDDetalleEmbarque.Text = Page.Request.QueryString.Get("IDDetalleEmbarque")

        ' The grid loads on first visit only if a warehouse or a dock is given, or if both the
        ' shipment and the shipment-detail IDs are non-empty.
        If txtIDBodega.Text <> Nothing Or txtIDAnden.Text <> Nothing Or (txtIDEmbarque.Text <> Nothing And txtIDDetalleEmbarque.Text <> Nothing) Then
            refreshGrid()
        End If

    End Sub
    Private Sub ValidaPermisos()
        Dim objLogin As New Seguridad_Class

        ' On postbacks, EliminaCookie runs before the role check.
        If Page.IsPostBack Then
            objLogin.EliminaCookie(Page)
        End If

        ' A failed check redirects, which ends the request before any grid work.
        If Not (objLogin.Valida(User.Identity.Name, Session("Rol"), 1, 4, 49)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objLogin = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()
        If Not Page.IsPostBack Then

            Me.lblUsuario.Text = User.Identity.Name()
            Inicializa()
        End If
    End Sub
    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub dgDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index has to be set before rebinding so that DataBind shows that page.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' The paging mode is switched before the rebind, and the rebind keeps the stored sort.
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

        Call refreshGrid()
    End Sub


End Class
