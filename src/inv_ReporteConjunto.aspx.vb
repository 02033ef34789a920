' Shows a read-only inventory count report for one warehouse, filtered by inventory state and
' location taken from the query string. On a first request Page_Load checks access rights, then
' Inicializa fills the text boxes from the query string and session, and refreshGrid reads those
' boxes back to query CuentaInventario_Class and bind the grid. The text boxes are the state
' shared between these steps, so Inicializa must run before refreshGrid. vistaGrid hides the
' columns of count stages the chosen state does not reach.
Imports System.Web.UI

Public Class inv_ReporteConjunto
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The values are the numeric state ids passed in the IDEstadoInventario query parameter;
    ''' refreshGrid matches against these names, while Inicializa and vistaGrid test the same ids as
    ''' raw numbers.
    ''' </summary>
    Enum EstadoInventario
        Todas = 0
        PrimerConteo = 1
        SegundoConteo = 2
        TercerConteo = 3
        CuartoConteo = 4
        PrimerConteoEnProceso = 5
        SegundoConteoEnProceso = 6
        TercerConteoEnProceso = 7
        CuartoConteoEnProceso = 8
        Inventariada = 10
        EnProcesoAjuste = 11
        Ajustada = 12
    End Enum

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtListaEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox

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
    ''' Assumes the grid has at least 14 columns. For state 2, columns 10 and 11 stay visible while
    ''' 8, 12 and 13 are hidden; states 0, 10, 12 and any other id take Case Else and leave columns
    ''' 10 to 13 all visible.
    ''' </summary>
    Private Sub vistaGrid(ByVal iEstadoInventario As Integer)
        Dim i As Integer
        ' Showing columns 10 to 13 first means each call starts from the same layout; column 8 is
        ' only ever hidden here, never shown again.
        For i = 10 To 13
            DGDatos.Columns(i).Visible = True
        Next


        Select Case iEstadoInventario
            Case 1
                ' Vista columnas hasta Primer Conteo
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(11).Visible = False ' Fecha Segundo Recuento
                DGDatos.Columns(12).Visible = False ' Fecha Tercer Conteo
                DGDatos.Columns(13).Visible = False ' Fecha Cuarto Conteo

            Case 2
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(12).Visible = False ' Fecha Tercer Conteo
                DGDatos.Columns(13).Visible = False ' Fecha Cuarto Conteo

            Case 3
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(13).Visible = False ' Fecha Cuarto Conteo

            Case 4
                DGDatos.Columns(8).Visible = False

            Case Else

        End Select


    End Sub

    Private Sub refreshGrid()
        Dim CInv_o As New CuentaInventario_Class
        Dim ds As DataSet

        CInv_o.IDBodega = txtIDBodega.Text
        CInv_o.ListaEstadoInventario = txtListaEstadoInventario.Text.Trim
        CInv_o.IDUbicacion = txtIDUbicacion.Text

        ' Todas, Inventariada and Ajustada use the same InventarioConteo4 query as CuartoConteo,
        ' so only the state list set in Inicializa tells them apart. An id that matches no case,
        ' such as 5 or 11, leaves ds as Nothing, so the grid binds to nothing unless CInv_o
        ' reports an error.
        Select Case CInt(txtIDEstadoInventario.Text)
            Case EstadoInventario.Todas
                ds = CInv_o.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.PrimerConteo
                ds = CInv_o.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo1)
            Case EstadoInventario.SegundoConteo
                ds = CInv_o.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo2)
            Case EstadoInventario.TercerConteo
                ds = CInv_o.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo3)
            Case EstadoInventario.CuartoConteo
                ds = CInv_o.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.Inventariada
                ds = CInv_o.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.Ajustada
                ds = CInv_o.Selecciona(CuentaInventario_Class.OpcionConsulta.InventarioConteo4)
            Case Else

        End Select

        ' Failures come back as a flag and message on CInv_o rather than as an exception; on error
        ' the grid keeps its earlier binding, but the timestamp below is still updated.
        If CInv_o.Err Then
            Common_Class.DisplayError(Me, CInv_o.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' Column visibility is set before DataBind so the rows render with the final layout.
            vistaGrid(CInt(txtIDEstadoInventario.Text))
            DGDatos.DataBind()
        End If

        lblTimeStamp.Text = Now.ToString

        CInv_o = Nothing

    End Sub

    Private Sub Inicializa()

        txtIDBodega.Text = Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        ' Routes the session company id through Long before converting it back to text.
        txtIDCompania.Text = CStr(CLng(Session("Cia")))
        txtNombreCompania.Text = Session("CiaDesc")
        txtIDEstadoInventario.Text = Request.QueryString.Get("IDEstadoInventario")
        ' The text is compared with 0 through implicit conversion. A positive id gets its display
        ' name from EntidadC_Class; an empty id shows the all-states label and becomes "0", so the
        ' later CInt calls in this method and in refreshGrid receive a number.
        If txtIDEstadoInventario.Text <> Nothing AndAlso txtIDEstadoInventario.Text > 0 Then
            txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoInventario.Text), EntidadC_Class.Entidad.EstadoInventario)
        Else
            txtNombreEstadoInventario.Text = "Todos los estados"
            If txtIDEstadoInventario.Text = Nothing Then txtIDEstadoInventario.Text = "0"
        End If

        ' Each count stage also lists its in-process state, so stage 2 gives "2,6". Ajustada (12)
        ' lists states 11 and 12. Todas leaves the list empty.
        Select Case CInt(txtIDEstadoInventario.Text)
            Case 0
                txtListaEstadoInventario.Text = Nothing
            Case 1
                txtListaEstadoInventario.Text = 1 & "," & 5
            Case 2
                txtListaEstadoInventario.Text = 2 & "," & 6
            Case 3
                txtListaEstadoInventario.Text = 3 & "," & 7
            Case 4
                txtListaEstadoInventario.Text = 4 & "," & 8
            ' State 10 has no paired state, so its list is just "10"; ids with no case here, such
            ' as 5, leave the box at its previous value.
            Case 10
                txtListaEstadoInventario.Text = 10
            Case 12
                txtListaEstadoInventario.Text = 11 & "," & 12
        End Select

        txtIDUbicacion.Text = Request.QueryString.Get("IDUbicacion")
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Seg_o As New Seguridad_Class

        'Persistencia de datos
        If Page.IsPostBack Then
            ' On postbacks the only work done here is deleting the cookie through Seg_o.
            Seg_o.EliminaCookie(Page)
        End If

        'Revision de derechos de acceso a la opcion
        If Not Seg_o.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.SO.Windows, Seguridad_Class.Application.Web, Seguridad_Class.OpcionMenu.invCuentaInventarioPor) Then
            ' If the access check fails the user is sent to the invalid-access page, and the
            ' report is never loaded.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Seg_o = Nothing
        End If

        ' The report is queried only on the first request; after a postback the grid shows
        ' whatever the page state keeps.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()
        End If

    End Sub

End Class
