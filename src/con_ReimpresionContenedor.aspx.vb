' Reprints container labels. The page filters the session company's containers by warehouse,
' container ID or manufacturer/supplier lot, shows them in a sortable grid, and turns the checked
' rows into one label file. Page_Load checks the consult privilege on every request. On first load
' it fills the company from the session and the warehouse and container filter from the query
' string. refreshGrid builds a Contenedor_Class query from the filter boxes and the sort kept in
' ViewState, and its sort overload updates that ViewState before reloading. The print button calls
' Imprimir for each checked row and stops at the first failure; only when every call succeeds does
' it call GeneraArchivo once and reload the grid.
Partial Public Class con_ReimpresionContenedor
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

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

    Private Sub refreshGrid()
        Dim objData As New Contenedor_Class

        ' Comparing a string with Nothing treats Nothing as empty, so an empty box leaves the
        ' property unset, while a box of only spaces passes the test and is sent trimmed to empty.
        If txtIDContenedor.Text <> Nothing Then objData.IDContenedor = Trim(txtIDContenedor.Text)
        If txtIDBodega.Text <> Nothing Then objData.IDBodega = Trim(txtIDBodega.Text)
        objData.IDCompania = Session("Cia")
        objData.CampoOrdena = "C.IDContenedor"
        objData.TipoOrdena = "ASC"
        ' A sort chosen through the grid header overrides the default of ascending by container ID
        ' and survives postbacks.
        If ViewState("CampoOrdena") IsNot Nothing Then
            objData.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objData.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim objDataSet As DataSet
        ' Any lot text switches to the lot search, where container and warehouse filters set above
        ' are still carried in objData; otherwise the general search is used.
        If txtLoteFabricante.Text <> Nothing Or txtLoteProveedor.Text <> Nothing Then
            If txtLoteFabricante.Text <> Nothing Then objData.LoteFabricante = Trim(txtLoteFabricante.Text)
            If txtLoteProveedor.Text <> Nothing Then objData.LoteProveedor = Trim(txtLoteProveedor.Text)
            objDataSet = objData.Selecciona(Contenedor_Class.OpcionConsulta.SeleccionaBuscaPorLote)
        Else
            objDataSet = objData.SeleccionaBuscaGeneral()
        End If

        If objData.Err Then
            Common_Class.DisplayError(Me, objData.ErrorStr, False)
        Else
            DGDatos.DataSource = objDataSet
            ' If binding throws, for instance because the stored page index no longer exists in a
            ' shorter result, the grid is reset to its first page and bound once more.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        objData = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' Sorting the same column twice switches to DESC and clears lblSort, so a third click
        ' sorts ASC again. The sort is kept in ViewState and the filtered view is reloaded with it.
        ViewState("CampoOrdena") = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ViewState("TipoOrdena") = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ViewState("TipoOrdena") = "ASC"
        End If

        ' Clearing the selection keeps a highlighted row from pointing at a different record once
        ' the order changes.
        DGDatos.SelectedIndex = -1
        refreshGrid()
    End Sub

    Private Sub Recupera()
        If txtIDBodega.Text <> Nothing Then
            ' The warehouse name is looked up again on every filter, so it follows whatever ID is
            ' typed.
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If
        refreshGrid()
    End Sub

    Private Function GeneraArchivo(ByVal _Extension As String, ByVal _CadenaEtiqueta As String) As Boolean
        Dim objData As New GeneraEtiqueta_Class
        Dim _IDUsuario As String = lblUsuario.Text.Trim
        Dim _NumeroEtiquetas As Integer = 0

        ' The label text and extension come from the Imprimir calls made just before, and the file
        ' is generated under the current user.
        objData.GeneraArchivo(_IDUsuario, _NumeroEtiquetas, GeneraEtiqueta_Class.TipoEtiqueta.Contenedor, _Extension, _CadenaEtiqueta, 1)

        If objData.Err Then
            Common_Class.DisplayError(Me, objData.ErrorStr, False)
            Return False
        End If

        Return True
    End Function

    Private Function Imprimir(ByVal _IDContenedor As String, ByVal _IDTipoContenedor As Integer, ByRef _CadenaEtiqueta As String, ByRef _Extension As String) As Boolean
        Dim objData As New GeneraEtiqueta_Class
        ' These implicit conversions throw when the warehouse or company box is empty
        ' or not numeric.
        Dim _IDBodega As Long = txtIDBodega.Text
        Dim _IDCompania As Long = txtIDCompania.Text
        Dim _IDUsuario As String = lblUsuario.Text.Trim()
        If Not IsNumeric(txtNumeroEtiquetas.Text) Then
            Common_Class.DisplayMsg(Me, "Impresion de contenedores", "Capturar un número de etiquetas válido", False)
            Return False
        End If
        ' IsNumeric accepts decimals, and this conversion rounds half to even: "2.5" gives 2
        ' labels, "3.7" gives 4.
        Dim _NumeroEtiquetas As Long = txtNumeroEtiquetas.Text

        objData.Contenedor(_IDBodega, _IDCompania, _IDTipoContenedor, _IDContenedor, _IDUsuario, Fix(_NumeroEtiquetas), _CadenaEtiqueta, _Extension)

        If objData.Err Then
            Common_Class.DisplayError(Me, objData.ErrorStr, False)
            Return False
        End If

        Return True
    End Function

    Private Sub InicializaForma()
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        ' Only when the query string names a warehouse does the page also take the container
        ' filter and load the grid; otherwise the grid stays empty until the filter button is
        ' used.
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            txtIDContenedor.Text = Page.Request.QueryString.Get("IDContenedorFiltro")
            Recupera()
        Else
            txtNombreBodega.Text = Nothing
        End If

    End Sub

    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        ' On postbacks a cookie is removed before the privilege check runs again.
        If Page.IsPostBack Then objSeguridad.EliminaCookie(Page)
        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 43, Seguridad_Class.TipoPrivilegio.Consulta) Then
            ' Redirect ends the response by default, so the rest of the page does not run for a
            ' user without the consult privilege.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        objSeguridad = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdImprimir_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimir.ServerClick
        Dim i As Long
        Dim _IDContenedor As String
        Dim _IDTipoContenedor As Integer
        Dim _CadenaEtiqueta As String, _Extension As String

        Dim Selecciona As Boolean = False
        Dim Procesa As Boolean = False

        For i = 0 To DGDatos.Items.Count - 1
            ' The checkbox sits in the last grid column as that cell's second control; the index
            ' depends on the column template layout.
            If CType(CType(DGDatos.Items.Item(i).Cells(DGDatos.Columns.Count - 1), System.Web.UI.WebControls.TableCell).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then
                Selecciona = True

                ' Lee datos del contenedor
                _IDContenedor = DGDatos.Items(i).Cells(0).Text
                ' The type cell text is converted implicitly to Integer, so a non-numeric cell
                ' throws here.
                _IDTipoContenedor = DGDatos.Items(i).Cells(2).Text  ' ID Tipo Contenedor

                ' The label string and extension are passed by reference on every call, so
                ' GeneraArchivo receives whatever the last processed row left in them.
                Procesa = Imprimir(_IDContenedor, _IDTipoContenedor, _CadenaEtiqueta, _Extension)
                If Not Procesa Then Exit For
            End If
        Next

        ' With rows checked but a failed Imprimir, its error is already shown and no file is
        ' generated; with no rows checked the user is asked to select one.
        If Selecciona Then
            If Procesa Then
                Procesa = GeneraArchivo(_Extension, _CadenaEtiqueta)
                If Procesa Then
                    Recupera()
                    Common_Class.DisplayMsg(Me, "Impresion de contenedores", "Impresión completada con exito", False)
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, "Impresion de contenedores", "Seleccionar al menos un contenedor", False)
        End If
    End Sub
End Class
