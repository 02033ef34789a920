' Shows one user's transactions grouped by transaction type for a warehouse, a company and an
' optional date range, with totals in the grid footer. The filters come from per-user stored
' variables under the consolidated productivity page's keys, and an IDUsuario query string value
' overrides the stored user. Page_Load checks permissions on every request. Only on the first
' request does it record the login name, fill the filters and display names, and bind the grid.
' Sort, page and paging-toggle postbacks rebind through one of the two refreshGrid overloads,
' which keep the chosen sort in ViewState and lblSort.
Imports System.Web.UI.WebControls

Public Class prod_ProductividadUsuarioConsolidadoDetTipoTransaccion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotal As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClaseTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreClaseTransaccion As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' The stored ClaseTransaccion integer is matched against these values to pick the query option
    ''' in refreshGrid and the display name in Inicializa; a value outside 0 to 3 matches no case.
    ''' </summary>
    Private Enum TipoTransaccion
        General = 0
        Ingreso = 1
        MovimientoInterno = 2
        Salida = 3
    End Enum

    ''' <summary>
    ''' Stores the user ID being shown under the consolidated page's IDUsuario key for the logged-in
    ''' user, so a later visit without the query string falls back to it; a write failure only shows
    ''' an error and the page continues.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Variables As VariablesPC_Class

        Variables = New VariablesPC_Class

        Variables.Escribe(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.IDUsuario", txtIDUsuario.Text)
        If Variables.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Used on first load, page changes and the paging toggle. It reuses any sort saved in
    ''' ViewState by the sorting overload; otherwise it orders by user then transaction type,
    ''' ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Conjunto As TransConjunto_Class
        Dim DS As DataSet

        Conjunto = New TransConjunto_Class
        Conjunto.CampoOrdena = "Trans.IDUsuario, Trans.IDTipoTransaccion"
        ' lblSort gets the default expression only while no sort is saved, so the first header
        ' click never matches it and always sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Conjunto.CampoOrdena
        Conjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Conjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Conjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' CLng throws if the stored warehouse or company text is empty or not numeric.
        Conjunto.IDBodega = CLng(txtIDBodega.Text)
        Conjunto.IDCompania = CLng(txtIDCompania.Text)

        Conjunto.IDUsuario = txtIDUsuario.Text.Trim
        ' An empty text box equals Nothing in VB, so that bound stays unset. The start date gets
        ' 00:00:00 and the end date 23:59:59, so a range from one day to the same day covers that
        ' whole day.
        If txtFechaInicial.Text <> Nothing Then
            Conjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            Conjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        ' Each transaction class selects its own grouped query; with no matching case DS is never
        ' assigned.
        Select Case CInt(txtClaseTransaccion.Text)
            Case TipoTransaccion.General
                DS = Conjunto.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioIMS)
            Case TipoTransaccion.Ingreso
                DS = Conjunto.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorIngreso)
            Case TipoTransaccion.MovimientoInterno
                DS = Conjunto.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorMovtoInterno)
            Case TipoTransaccion.Salida
                DS = Conjunto.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorSalida)
        End Select
        If Conjunto.Err Then
            Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)

        Else
            DGDatos.DataSource = DS
            ' If binding fails, for example because the current page index is past the last page
            ' after the data shrank or paging changed, the grid returns to page 0 and binds again.
            ' Finally writes the user ID back whether or not the first bind succeeded.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                EscribeValores()
            End Try

        End If

        Conjunto = Nothing
        ' DataBind has already built the grid items, so the DataSet is not needed after this
        ' point.
        If DS IsNot Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Handles header sorts. "IDUsuario" is mapped to its table-qualified column; any other
    ''' expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Conjunto As TransConjunto_Class
        Dim DS As DataSet

        Conjunto = New TransConjunto_Class
        Select Case _CampoOrdena
            Case "IDUsuario"
                Conjunto.CampoOrdena = "Trans.IDUsuario"
            Case Else
                Conjunto.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the last expression sorted ascending. Clicking "X" sorts ascending and
        ' sets lblSort to "X". Clicking "X" again sorts descending and clears lblSort, so a third
        ' click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Conjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Conjunto.TipoOrdena = "ASC"
        End If
        ' Saving the qualified column and direction lets the no-argument refreshGrid keep this
        ' order when the page changes.
        ViewState("CampoOrdena") = Conjunto.CampoOrdena
        ViewState("TipoOrdena") = Conjunto.TipoOrdena

        Conjunto.IDBodega = CLng(txtIDBodega.Text)
        Conjunto.IDCompania = CLng(txtIDCompania.Text)

        Conjunto.IDUsuario = txtIDUsuario.Text.Trim
        If txtFechaInicial.Text <> Nothing Then
            Conjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            Conjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        Select Case CInt(txtClaseTransaccion.Text)
            Case TipoTransaccion.General
                DS = Conjunto.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioIMS)
            Case TipoTransaccion.Ingreso
                DS = Conjunto.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorIngreso)
            Case TipoTransaccion.MovimientoInterno
                DS = Conjunto.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorMovtoInterno)
            Case TipoTransaccion.Salida
                DS = Conjunto.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorSalida)
        End Select
        If Conjunto.Err Then
            Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)

        Else
            DGDatos.DataSource = DS
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                EscribeValores()
            End Try

        End If

        Conjunto = Nothing
        If DS IsNot Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Every key is read for the user in lblUsuario, so lblUsuario must be set before this runs, as
    ''' Page_Load does.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Variables As VariablesPC_Class

        Variables = New VariablesPC_Class
        txtIDBodega.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.IDBodega")
        txtIDCompania.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.IDCompania")
        txtClaseTransaccion.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.ClaseTransaccion")

        txtIDUsuario.Text = Page.Request.QueryString.Get("IDUsuario")
        ' A missing query string value returns Nothing, and an empty one also equals Nothing, so
        ' both fall back to the stored user ID.
        If txtIDUsuario.Text = Nothing Then
            txtIDUsuario.Text = (Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.IDUsuario"))
        End If
        txtFechaInicial.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.FechaInicial")
        txtFechaFinal.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx.FechaFinal")
        Variables = Nothing

    End Sub

    ''' <summary>
    ''' The IDs must be loaded first because the warehouse, company and user names are looked up
    ''' from them; CLng and CInt throw on empty stored values.
    ''' </summary>
    Private Sub Inicializa()

        ObtieneValores()

        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))

        Select Case CInt(txtClaseTransaccion.Text)
            Case TipoTransaccion.General
                txtNombreClaseTransaccion.Text = "General"
            Case TipoTransaccion.Ingreso
                txtNombreClaseTransaccion.Text = "Recibo"
            Case TipoTransaccion.MovimientoInterno
                txtNombreClaseTransaccion.Text = "Movimiento Interno"
            Case TipoTransaccion.Salida
                txtNombreClaseTransaccion.Text = "Salida"
        End Select
        txtNombreUsuario.Text = Usuario_Class.readIndex(txtIDUsuario.Text.Trim)

    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks. On a postback it first removes a cookie through
    ''' EliminaCookie, then checks the user name and session role against the fixed arguments and
    ''' redirects on failure. A missing Session("Rol") converts to 0.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim security As Seguridad_Class

        security = New Seguridad_Class()
        If Page.IsPostBack Then security.EliminaCookie(Page)

        If Not (security.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 48)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        security = Nothing

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The grid is rebuilt from ViewState on postbacks, so only the first request reads the stored
    ''' values and queries the data; the event handlers below rebind as needed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        refreshGrid(e.SortExpression)

    End Sub

    ''' <summary>
    ''' The new index must be set before refreshGrid so that DataBind renders the requested page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub

    ''' <summary>
    ''' Keeps a running total of the third column in txtTotal for each bind. The header resets it to
    ''' 0, then each normal and alternating row adds its value, so rows showing 3 and 5 give "Total:
    ''' 8". CDbl throws if that cell's text is not numeric.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Header

                txtTotal.Text = 0

            Case ListItemType.Item

                txtTotal.Text = CDbl(txtTotal.Text) + CDbl(e.Item.Cells(2).Text)

            Case ListItemType.AlternatingItem

                txtTotal.Text = CDbl(txtTotal.Text) + CDbl(e.Item.Cells(2).Text)

            Case ListItemType.Footer

                ' Only rows bound in this pass are counted and summed, so with paging on, both
                ' footer figures cover the page shown rather than the whole result.
                e.Item.Cells(0).Text = "Registros: " + Me.DGDatos.Items.Count.ToString()
                e.Item.Cells(2).Text = "Total: " + txtTotal.Text

        End Select

    End Sub

    ''' <summary>
    ''' Switches paging on or off and rebinds. If the kept page index no longer fits, the catch in
    ''' refreshGrid resets it to the first page.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()

    End Sub
End Class
