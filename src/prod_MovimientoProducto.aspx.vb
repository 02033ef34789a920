' Shows product movements in a grid, filtered by warehouse, product, transaction type, quality
' state, unit of measure and a single day. A click on the filter button or a change of the type
' dropdown calls AplicaFiltro, which checks warehouse permission and then calls refreshGrid.
' refreshGrid chooses Transaccion or Historico from the dropdown text. Each query routine fills
' the description boxes, binds the grid and leaves its outcome in _Err and _ErrorStr, which
' refreshGrid reads next. Page_Load checks access on every request and fills the dropdown and the
' company and user fields only on the first load.
Imports System.Web
Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class prod_MovimientoProducto
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUnidadMedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUnidadMedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoTransaccion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstadoCalidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUnidadMedida As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlTipo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtFecha As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdFecha As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox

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
    ''' Outcome of the last Transaccion or Historico call. Those routines set both fields on every
    ''' run, and refreshGrid reads them right afterwards to decide whether to show an error.
    ''' </summary>
    Dim _Err As Boolean
    Dim _ErrorStr As String

    ''' <summary>
    ''' Builds a HistTransConjunto_Class filter from the text boxes. A field is assigned only when
    ''' its box has text, so blank boxes leave that property unset. Each lookup box gets the
    ''' matching description, or is cleared when its ID is blank.
    ''' </summary>
    Private Sub Historico()
        Dim objSel As New HistTransConjunto_Class


        If Trim(txtIDBodega.Text) <> vbNullString Then
            ' CLng raises a conversion exception on non-numeric text, and nothing in this routine
            ' catches it.
            objSel.IDBodega = CLng(txtIDBodega.Text)
        End If


        If txtIDProducto.Text <> vbNullString Then
            objSel.IDProducto = Trim(txtIDProducto.Text)
            txtNombreProducto.Text = Producto_Class.readIndex(Session("Cia"), Trim(txtIDProducto.Text))
        Else
            txtNombreProducto.Text = vbNullString
        End If

        If txtIDTipoTransaccion.Text <> vbNullString Then
            objSel.IDTipoTransaccion = CInt(txtIDTipoTransaccion.Text)
            txtNombreTipoTransaccion.Text = TipoTransaccion_Class.readIndex(CLng(txtIDTipoTransaccion.Text))
        Else
            txtNombreTipoTransaccion.Text = vbNullString
        End If

        If txtIDEstadoCalidad.Text <> vbNullString Then
            ' The code is stored trimmed and uppercased, but the description lookup gets it
            ' trimmed in the case the user typed.
            objSel.IDEstadoCalidad = CStr(txtIDEstadoCalidad.Text.Trim.ToUpper)
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            txtNombreEstadoCalidad.Text = vbNullString
        End If

        If txtIDUnidadMedida.Text <> vbNullString Then
            objSel.IDUnidadMedida = CInt(txtIDUnidadMedida.Text)
            txtNombreUnidadMedida.Text = UnidadMedida_Class.readIndex(CInt(txtIDUnidadMedida.Text))
        Else
            txtNombreUnidadMedida.Text = vbNullString
        End If

        If txtFecha.Text <> vbNullString Then
            ' For a date D, the start is D 00:00:00 and the end, set below, is D 23:59:59, so the
            ' filter covers exactly that one calendar day.
            objSel.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFecha.Text.Trim), 0, 0, 0)
        End If

        If txtFecha.Text <> vbNullString Then
            objSel.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFecha.Text.Trim), 23, 59, 59)
        End If

        ' The company always comes from the session rather than from the read-only company box,
        ' and the signed-in user name goes along with the query.
        objSel.IDCompania = CLng(Session("Cia"))
        objSel.IDUsuarioFirmado = User.Identity.Name
        ' DataSource is assigned before Err is checked. On failure DataBind is skipped, so the
        ' grid still shows the rows it rendered before.
        DGDatos.DataSource = objSel.Selecciona(HistTransConjunto_Class.OpcionConsulta.MovimientoHistorico)

        If Not objSel.Err Then
            _Err = False
            _ErrorStr = Nothing

            ' The dropdown is re-enabled only after a query succeeds.
            ddlTipo.Enabled = True
            DGDatos.DataBind()
        Else
            _Err = True
            _ErrorStr = objSel.ErrorStr
        End If

        objSel = Nothing
    End Sub

    ''' <summary>
    ''' Same filter building as Historico, but on TransConjunto_Class. Only Consulta = 1 picks
    ''' MovimientoTransaccion; any other value picks MovimientoTransaccionHistorico.
    ''' </summary>
    Private Sub Transaccion(ByVal Consulta As Integer)
        'Consulta: 	1 = Consulta en Existencia Actual
        '			2 = Consulta con Existencia Original

        Dim objSel As New TransConjunto_Class

        If Trim(txtIDBodega.Text) <> vbNullString Then
            objSel.IDBodega = CLng(txtIDBodega.Text)
        End If

        If txtIDProducto.Text <> vbNullString Then
            objSel.IDProducto = Trim(txtIDProducto.Text)
            txtNombreProducto.Text = Producto_Class.readIndex(Session("Cia"), Trim(txtIDProducto.Text))
        Else
            txtNombreProducto.Text = vbNullString
        End If

        If txtIDTipoTransaccion.Text <> vbNullString Then
            objSel.IDTipoTransaccion = CInt(txtIDTipoTransaccion.Text)
            txtNombreTipoTransaccion.Text = TipoTransaccion_Class.readIndex(CLng(txtIDTipoTransaccion.Text))
        Else
            txtNombreTipoTransaccion.Text = vbNullString
        End If

        If txtIDEstadoCalidad.Text <> vbNullString Then
            objSel.IDEstadoCalidad = CStr(txtIDEstadoCalidad.Text.Trim.ToUpper)
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            txtNombreEstadoCalidad.Text = vbNullString
        End If

        If txtIDUnidadMedida.Text <> vbNullString Then
            objSel.IDUnidadMedida = CInt(txtIDUnidadMedida.Text)
            txtNombreUnidadMedida.Text = UnidadMedida_Class.readIndex(CInt(txtIDUnidadMedida.Text))
        Else
            txtNombreUnidadMedida.Text = vbNullString
        End If


        If txtFecha.Text <> vbNullString Then
            objSel.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFecha.Text.Trim), 0, 0, 0)
        End If

        If txtFecha.Text <> vbNullString Then
            objSel.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFecha.Text.Trim), 23, 59, 59)
        End If

        objSel.IDCompania = CLng(Session("Cia"))
        objSel.IDUsuarioFirmado = User.Identity.Name

        If Consulta = 1 Then
            DGDatos.DataSource = objSel.Selecciona(TransConjunto_Class.OpcionConsulta.MovimientoTransaccion)
        Else
            DGDatos.DataSource = objSel.Selecciona(TransConjunto_Class.OpcionConsulta.MovimientoTransaccionHistorico)
        End If

        If Not objSel.Err Then
            _Err = False
            _ErrorStr = Nothing

            ddlTipo.Enabled = True
            DGDatos.DataBind()
        Else
            _Err = True
            _ErrorStr = objSel.ErrorStr
        End If

        objSel = Nothing
    End Sub

    ''' <summary>
    ''' Dispatches on the dropdown's text values, so these literals must match the items added in
    ''' Page_Load. "Transacción" gives Transaccion(1), "Transacción/Histórico" gives Transaccion(2),
    ''' and anything else, including "Histórico", falls through to Historico.
    ''' </summary>
    Private Sub refreshGrid()
        If ddlTipo.SelectedValue = "Transacción" Then
            Transaccion(1)
        ElseIf ddlTipo.SelectedValue = "Transacción/Histórico" Then
            Transaccion(2)
        Else
            Historico()
        End If

        ' The query routine has already set the flags, so the only effect here is to show
        ' _ErrorStr when the query failed.
        If Not _Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If


        ' The timestamp updates whether or not the query succeeded.
        lblTimeStamp.Text = Now.ToString
    End Sub

    ''' <summary>
    ''' Gates every query on warehouse permission. ValidaPermisoBodega returns an empty string when
    ''' access is allowed and a message otherwise. A blank warehouse box skips the check and clears
    ''' the warehouse name.
    ''' </summary>
    Private Sub AplicaFiltro()
        Dim _ValError As String

        If Trim(txtIDBodega.Text) <> vbNullString Then
            _ValError = ValidaPermisoBodega(CLng(txtIDBodega.Text), CLng(Session("Cia")), User.Identity.Name)

            If _ValError = vbNullString Then
                ' The warehouse name is looked up only after permission passes, so a denied
                ' warehouse keeps its previous name box content.
                txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            End If
        Else
            _ValError = vbNullString
            txtNombreBodega.Text = vbNullString
        End If


        If _ValError = vbNullString Then
            refreshGrid()
        Else
            ' Binding Nothing empties the grid, so rows from an earlier query are not left on
            ' screen next to a denied warehouse.
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, _ValError, False)
        End If

    End Sub

    ''' <summary>
    ''' Checks the user's role against the fixed codes below and redirects to the invalid-access
    ''' page on failure. Response.Redirect with a single argument ends the current request, so
    ''' Page_Load stops there.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Security As New Seguridad_Class

        If Page.IsPostBack Then
            ' On postbacks the security cookie is removed before Valida runs.
            _Security.EliminaCookie(Page)
        End If

        '1=Usuario, 4=Presentación, 15=Opción
        If Not _Security.Valida(User.Identity.Name, Session("Rol"), 1, 4, 15) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Security = Nothing
    End Sub

    ''' <summary>
    ''' ValidaPermisos runs first on every request, so a user without access never reaches the setup
    ''' below or the event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()

        ' Items are added only on the first load because view state restores them on postback;
        ' adding them again would duplicate the three entries.
        If Not Page.IsPostBack Then
            ddlTipo.Items.Add("Transacción")
            ddlTipo.Items.Add("Transacción/Histórico")
            ddlTipo.Items.Add("Histórico")
            ' Session values are copied into the boxes for display only. The queries read
            ' Session("Cia") directly.
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
            lblUsuario.Text = User.Identity.Name
        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Fills the footer with a row count. The footer is bound after the data rows, so
    ''' DGDatos.Items.Count at that point equals the number of data rows rendered in the grid.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub ddlTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlTipo.SelectedIndexChanged
        ' Changing the view type re-runs the whole filter, including the warehouse permission
        ' check, rather than only refreshGrid.
        AplicaFiltro()
    End Sub

End Class
