' Web Forms page that filters records through Conjunto_Class for the session's company and shows
' them in a grid. Page_Load checks the user's role on every request and, on the first load only,
' fills the company fields from session. The filter button runs AplicaFiltro, which looks up
' display names for the entered codes and checks the Bodega permission. If that check passes,
' refreshGrid builds the filter from the text boxes and binds the result to the grid. Session keys
' "Cia", "CiaDesc" and "Rol" are read throughout and must be set before the page is used.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Public Class prod_Conjunto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblTimeStamp As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstadoCalidad As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProducto As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteInterno As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdLoteInterno As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConjunto As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtDocumentoReferencia As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDocumentoReferencia As Global.System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Funciones "
    ''' <summary>
    ''' Each filter property is set only when its text box is not blank. VB treats a Nothing string
    ''' as equal to "", so an empty box leaves that property at its default. Any text in txtIDBodega
    ''' must convert with CLng.
    ''' </summary>
    Private Sub refreshGrid()
        Dim sy As New Conjunto_Class
        '-- Carga los datos desde la Base de Datos de acuerdo al filtro
        If Trim(txtIDBodega.Text) <> Nothing Then sy.IDBodega = CLng(txtIDBodega.Text)
        ' Convert.ToString turns a missing session value into "", so the next test skips the
        ' company filter.
        Dim idCompania As String = Convert.ToString(Session("Cia"))
        If idCompania <> Nothing Then sy.IDCompania = CLng(idCompania)
        If txtIDConjunto.Text <> Nothing Then sy.IDConjunto = Trim(txtIDConjunto.Text)
        If txtIDProducto.Text <> Nothing Then sy.IDProducto = Trim(txtIDProducto.Text)
        If txtDocumentoIngreso.Text <> Nothing Then sy.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        If txtIDUbicacion.Text <> Nothing Then sy.IDUbicacion = txtIDUbicacion.Text
        ' The quality state code is trimmed and upper-cased before filtering, while txtIDUbicacion
        ' is passed as typed.
        If txtIDEstadoCalidad.Text <> Nothing Then sy.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
        If txtLoteInterno.Text <> Nothing Then sy.LoteInterno = Trim(txtLoteInterno.Text)

        '-- Carga el DataSource
        sy.IDUsuario = User.Identity.Name
        DGDatos.DataSource = sy.SeleccionaBuscaGeneral(True)
        ' DataBind runs only when the query succeeded; otherwise the class's error text is
        ' displayed and the grid is not rebound.
        If Not sy.Err Then
            DGDatos.DataBind()
        Else
            Common_Class.DisplayError(Me, sy.ErrorStr, False)
        End If
        ' The timestamp is refreshed whether or not the query failed.
        lblTimeStamp.Text = Now.ToString

        sy = Nothing
    End Sub

    ''' <summary>
    ''' The Bodega permission check decides whether the grid loads, while the product and quality
    ''' state name lookups always run. When the Bodega box is blank, myErr is Nothing, meaning no
    ''' error.
    ''' </summary>
    Private Sub AplicaFiltro()
        '-- Trae los datos adicionales
        Dim myErr As String

        txtIDCompania.Text = Session("Cia")

        If Trim(txtIDBodega.Text) <> Nothing Then
            myErr = ValidaPermisoBodega(txtIDBodega.Text, Session("Cia"), User.Identity.Name)
            ' The Bodega name is looked up only when the permission check returned no message.
            If myErr = Nothing Then txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            myErr = Nothing
            txtNombreBodega.Text = Nothing
        End If
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(Convert.ToString(Session("Cia")), Trim(txtIDProducto.Text))
        Else
            txtNombreProducto.Text = Nothing
        End If
        If txtIDEstadoCalidad.Text <> Nothing Then txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad) Else txtNombreEstadoCalidad.Text = Nothing

        '-- Carga el Grid
        If myErr = Nothing Then
            refreshGrid()
        Else
            ' Binding Nothing empties the grid, so rows from an earlier filter are not left on
            ' screen beside the error.
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, myErr, False)
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim sg As New Seguridad_Class

        ' On postbacks the cookie is removed through Seguridad_Class before the role is validated.
        If Me.Page.IsPostBack Then sg.EliminaCookie(Me.Page)
        ' If validation fails, Response.Redirect ends the response, so no page event code runs for
        ' an unauthorised user.
        If Not sg.Valida(User.Identity.Name, Session("Rol"), 1, 4, 16) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        sg = Nothing
    End Sub

#End Region

#Region " Eventos "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' Permissions are checked on every request, postbacks included. The session-based fields
        ' below are filled only once and then kept by view state.
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer is bound after all data items, so DGDatos.Items.Count already holds the number of
    ''' rows bound. For example, 25 rows gives "Registros:" and "25". The footer must have at least
    ''' two cells.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
#End Region
End Class
