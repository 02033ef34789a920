Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI.WebControls
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Class diag_ConjSurtidosEnAlmacen
    Inherits System.Web.UI.Page

    Protected WithEvents lblTimeStamp As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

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

    REM Despliega el listado de conjuntos en esta bodega/almacen (que se refelja en _Session("IDBodega")
    Private Sub refreshGrid()

        Dim myConjunto As New Conjunto_Class
        Dim myDataSet As DataSet


        ' lblSort is reset to IDConjunto while no column sort was chosen, so a later header click on IDConjunto sorts it DESC.
        myConjunto.CampoOrdena = "IDConjunto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = myConjunto.CampoOrdena
        myConjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            myConjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            myConjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' txtIDBodega must hold a number, or a message is shown and the query does not run.
        If Not IsNumeric(txtIDBodega.Text) Then
            Common_Class.DisplayError(Me, "La bodega debe ser numerica", False)
            Exit Sub
        End If
        myConjunto.IDBodega = CType(txtIDBodega.Text, Long)
        ' The company comes from the session, not from txtIDCompania, so editing that box has no
        ' effect on the query.
        myConjunto.IDCompania = CType(Session("Cia"), Long)

        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        myDataSet = myConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSurtidosEnAlmacen)

        If myConjunto.Err Then
            Common_Class.DisplayError(Me, myConjunto.ErrorStr, False)

        Else

            DGDatos.DataSource = myDataSet

            REM Si DataBind lanza una exception de vb.net, entonces
            REM asumimos que la CurrentPageIndex es muy alta (se sale
            REM fuera de rango), y reseteamos el indice a cero

            Try
                ' The paging checkbox is enabled only after a query has succeeded.
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If

        myConjunto = Nothing
        lblTimeStamp.Text = Now.ToString
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim myConjunto As New Conjunto_Class
        Dim myDataSet As DataSet


        ' Grid sort expressions are mapped to table-qualified columns. Any other expression is
        ' passed through unchanged.
        Select Case _CampoOrdena
            Case "IDUbicacion"
                myConjunto.CampoOrdena = "C.IDUbicacion"
            Case "IDProducto"
                myConjunto.CampoOrdena = "C.IDProducto"
            Case "Nombre"
                myConjunto.CampoOrdena = "P.Nombre"
            Case Else
                myConjunto.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice sorts it DESC and clears lblSort, so a third click sorts
        ' it ASC again. The comparison uses the raw sort expression, not the prefixed column name.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            myConjunto.TipoOrdena = "DESC"

        Else
            lblSort.Text = _CampoOrdena
            myConjunto.TipoOrdena = "ASC"

        End If
        ViewState("CampoOrdena") = myConjunto.CampoOrdena
        ViewState("TipoOrdena") = myConjunto.TipoOrdena

        myConjunto.IDBodega = CType(txtIDBodega.Text, Long)
        myConjunto.IDCompania = CType(Session("Cia"), Long)

        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        myDataSet = myConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSurtidosEnAlmacen)

        If myConjunto.Err Then
            Common_Class.DisplayError(Me, myConjunto.ErrorStr, False)

        Else

            DGDatos.DataSource = myDataSet

            REM Si DataBind lanza una exception de vb.net, entonces
            REM asumimos que la CurrentPageIndex es muy alta (se sale
            REM fuera de rango), y reseteamos el indice a cero

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If

        myConjunto = Nothing
        lblTimeStamp.Text = Now.ToString
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name() _
        , CType(Session("Rol"), Integer) _
        , Aplicacion.Aplicaciones.LORSANIX _
        , Aplicacion.SubAplicaciones.LORSANIX_Stock _
        , Aplicacion.Paginas.diag_ConjSurtidosEnAlmacen) Then
            ' Response.Redirect ends the response, so the rest of Page_Load does not run.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This runs on every request, postbacks included, and Load fires before the button and
        ' grid events.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name()

            txtIDCompania.Text = CType(Session("Cia"), String)
            txtNombreCompania.Text = CType(Session("CiaDesc"), String)

        End If
    End Sub


    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before refreshGrid, because DataBind renders whatever
        ' CurrentPageIndex holds. The reload also keeps the last clicked sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType


            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after the rows, so this count is final. With paging on it
                ' counts only the rows of the current page.
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            ' AllowPaging is set before refreshGrid rebinds, so the new setting applies to this
            ' render.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        Call refreshGrid()
    End Sub

End Class
