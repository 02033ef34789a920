' Shows the products still to be loaded for one master label and lets the user set the load of the
' selected products to zero. On first load, Inicializa reads the warehouse, dock, shipment and
' label from the query string and the company from the session, then fills the grid through
' AplicaFiltro, refreshGrid and Grid. ViewState keeps the sort field and direction across
' postbacks. lblSort keeps the last column clicked, so a second click on the same column reverses
' the order. Permissions are checked on every request before anything else runs.
Imports System.Web.UI.WebControls
Public Class sld_RegistraFaltanteCargaCamionDet
    Inherits System.Web.UI.Page

#Region "Variables"
    Dim _Err As Boolean
    Dim _ErrStr As String
#End Region

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEtiquetaMaestra As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDetalleEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegistraCargaCero As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Procedimientos"
    ''' <summary>
    ''' Appends to msgError (passed ByRef) and never clears it, so one message can collect the
    ''' failures of several products. The product's company and ID go before the error text so the
    ''' user can tell which row failed.
    ''' </summary>
    Private Sub RegistraCargaCeroProducto(ByVal IDCompania As Int64, ByVal IDProducto As String, EtiquetaMaestra As String, ByRef msgError As String)
        Dim o As New CargaCamion_Class

        o.RegistraCargaACero(EtiquetaMaestra, User.Identity.Name, txtIDBodega.Text, IDCompania, IDProducto, Session("Rol"))
        If o.Err Then
            msgError &= "IDCompania,IDProducto " & IDCompania.ToString & "," & IDProducto & " "
            msgError &= o.ErrorStr

        End If


    End Sub
    ''' <summary>
    ''' Sets the label on the query object and asks for the products still to be loaded for that
    ''' label. If the query reports an error, the message is shown and the grid keeps its old rows.
    ''' If a bind throws, for example because the stored page index is past the last page of a
    ''' smaller result, the grid goes back to page 0 and binds again. The DataSet is disposed
    ''' whichever branch ran.
    ''' </summary>
    Private Sub Grid(ByVal _RegistroSurtido As RegistroSurtido_Class)
        Dim _Ds As DataSet
        _RegistroSurtido.EtiquetaMaestra = txtEtiquetaMaestra.Text.Trim
        _Ds = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.ProductosPorCargarParaEtiqueta)

        If _RegistroSurtido.Err Then
            Common_Class.DisplayError(Me, _RegistroSurtido.ErrorStr, False)
        Else
            DGDatos.DataSource = _Ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try


        End If

        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If

    End Sub


    ''' <summary>
    ''' The column names IDProducto and NombreProducto become the qualified database columns. Any
    ''' other sort expression is passed on unchanged. Worked example: on first load lblSort is
    ''' "IDProducto", so clicking that column gives DESC and clears lblSort. A second click gives
    ''' ASC and sets lblSort again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim o As New RegistroSurtido_Class
        With o

            Select Case _CampoOrdena


                Case Is = "IDProducto"
                    .CampoOrdena = "RS.IDProducto"
                Case Is = "NombreProducto"
                    .CampoOrdena = "P.Nombre"

                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select

            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' These values are saved so that later rebinds (paging, the paging checkbox, a reload
            ' after zeroing) keep this order.
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena

            Grid(o)

        End With
        o = Nothing
    End Sub
    ''' <summary>
    ''' Rebinds with the saved sort. When nothing is saved yet, it sorts ascending by product ID and
    ''' sets lblSort so the first click on that column reverses the order.
    ''' </summary>
    Private Sub refreshGrid()

        Dim o As New RegistroSurtido_Class
        With o
            .CampoOrdena = "RS.IDProducto"
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDProducto"
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            Grid(o)
        End With
        o = Nothing
    End Sub
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' In VB an empty string equals Nothing, so an empty sort expression also goes to
        ' refreshGrid(), which keeps the last column sort.
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

    End Sub
    Private Sub Inicializa()

        ' Values missing from the query string come back as Nothing, and the checks below treat
        ' them like empty text.
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        End If


        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        txtIDAnden.Text = Page.Request.QueryString.Get("IDAnden")
        ' Called even when the warehouse or dock is empty.
        txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)

        txtIDEmbarque.Text = Page.Request.QueryString.Get("IDEmbarque")
        txtIDDetalleEmbarque.Text = Page.Request.QueryString.Get("IDDetalleEmbarque")
        txtEtiquetaMaestra.Text = Page.Request.QueryString.Get("EtiquetaMaestra")

        ' The grid is filled only when both the shipment detail and the label are present and at
        ' least one of warehouse, dock or shipment is present. Otherwise the page opens with an
        ' empty grid.
        If (txtIDBodega.Text <> Nothing Or txtIDAnden.Text <> Nothing Or txtIDEmbarque.Text <> Nothing) And txtIDDetalleEmbarque.Text <> Nothing And txtEtiquetaMaestra.Text <> Nothing Then
            AplicaFiltro()
        End If
    End Sub
    Private Sub ValidaPermisos()
        Dim o As New Seguridad_Class
        With o
            ' On a postback the cookie is removed before the validation below runs.
            If Page.IsPostBack Then
                .EliminaCookie(Page)
            End If

            ' When the user's role fails the check, the user is sent to the invalid-access page
            ' and the rest of the page does not load.
            If Not .Valida(User.Identity.Name, Session("Rol"), 1, 2, 61) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            End If
        End With

        o = Nothing

    End Sub

#End Region

#Region "Eventos"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' Query-string values and the first bind are done only on the first request. Postbacks
        ' rely on the text boxes and ViewState to keep them.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If


    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so this counts the rows on the page
                ' being shown, not the whole result.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select


    End Sub
    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        AplicaFiltro(e.SortExpression)

    End Sub
    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Rebinding without a field keeps the last column sort (the product-ID sort until one is chosen).
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' Paging can be switched off to show every row. The grid is then bound again with the saved
    ''' sort.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

    Private Sub cmdRegistraCargaCero_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegistraCargaCero.ServerClick
        ' Only rows on the current grid page are scanned, so checks on other pages are not seen.
        Dim _iRows As Int64 = DGDatos.Items.Count
        Dim _iRow As Int64
        Dim _IDProducto As String
        Dim _IDCompania As Int64
        Dim _checksSeleccionados As Boolean = False
        Dim _msgError As String = Nothing
        For _iRow = 0 To _iRows - 1

            ' The selection checkbox is expected at control index 1 of the last cell. The company
            ' ID is in cell 0 and the product ID in cell 1. Cell 0's text is converted implicitly
            ' to Int64.
            If CType(DGDatos.Items(_iRow).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                _checksSeleccionados = True
                _IDCompania = DGDatos.Items(_iRow).Cells(0).Text
                _IDProducto = DGDatos.Items(_iRow).Cells(1).Text

                ' A failing product does not stop the loop: the remaining checked rows are still
                ' processed, and their errors are added to the same message.
                RegistraCargaCeroProducto(_IDCompania, _IDProducto, txtEtiquetaMaestra.Text.Trim(), _msgError)
            End If
        Next


        ' If nothing was checked, no service call is made and the user is asked to select a
        ' product.
        If _checksSeleccionados Then
            If _msgError = Nothing Then
                Common_Class.DisplayMsg(Me, "Carga a Cero", "Exito en el proceso", False)
                ' The grid is reloaded only when every selected product succeeded, and it keeps the
                ' last column sort.
                Call refreshGrid()
            Else
                Common_Class.DisplayMsg(Me, "Carga a Cero", "Ocurrio un error al registrar la carga a cero. " & _msgError, False)
            End If

        Else
            Common_Class.DisplayMsg(Me, "Carga a Cero", "Seleccionar al menos un producto", False)
        End If
    End Sub
#End Region
End Class
