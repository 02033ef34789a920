' Shows, in a sortable and optionally paged grid, the sets returned by Conjunto_Class for one
' container ID. On the first request the container, warehouse and company IDs are read from the
' query string or from per-user page variables keyed by the NombreForma query value, and the
' warehouse and company names are looked up before the first bind. Sort clicks, page changes and
' the paging checkbox each rebind through one of the two refreshGrid overloads. Those overloads
' share the chosen sort through ViewState and lblSort, and every bind that yields rows saves the
' container ID back for a later visit.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class con_ContenedorDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Textbox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteInterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtURLOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreForma As System.Web.UI.WebControls.TextBox

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Procedimientos Locales "

    ''' <summary>
    ''' Stores the container ID for the user in lblUsuario under the key NombreForma plus
    ''' ".IDContenedor", so NombreForma=frmA gives "frmA.IDContenedor". ObtieneValores reads this
    ''' key back when the query string has no IDContenedor.
    ''' </summary>
    Private Sub EscribeValores()
        Dim mivar_pc As New VariablesPC_Class

        mivar_pc.Escribe(lblUsuario.Text, _
            Me.Page.Request.QueryString.Get("NombreForma") & ".IDContenedor", txtIDContenedor.Text)

        If mivar_pc.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    Private Sub refreshGrid()
        Dim Conjunto As New Conjunto_Class
        Dim dsReporte As DataSet

        ' This keeps the last column sort (IDConjunto ascending until one is chosen), so paging or
        ' toggling paging keeps a column sort the user chose. Because lblSort becomes IDConjunto while no column sort was chosen,
        ' the next click on that column sorts descending.
        Conjunto.CampoOrdena = "IDConjunto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Conjunto.CampoOrdena
        Conjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Conjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Conjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Conjunto.IDContenedor = Trim(txtIDContenedor.Text)
        dsReporte = Conjunto.SeleccionaBuscaGeneral(False)

        If Conjunto.Err Then
            Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsReporte
            ' If binding throws, for example because CurrentPageIndex is past the last page of the
            ' new result, the page index is reset to 0 and the bind is retried once.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' The container ID is saved only when rows were shown. An empty result is rebound
                ' to Nothing so the grid renders with no rows.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Handles a sort click. IDProducto and IDUbicacion are mapped to the "C."-qualified names, and
    ''' any other expression is passed through unchanged. Clicking the column already held in
    ''' lblSort sorts descending and clears lblSort, so the next click on it goes back to ascending.
    ''' For example, clicking IDProducto three times gives ASC, then DESC, then ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Conjunto As New Conjunto_Class
        Dim dsReporte As DataSet

        Select Case _CampoOrdena
            Case "IDProducto"
                Conjunto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                Conjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                Conjunto.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw sort expression while ViewState holds the mapped name, so this
        ' toggle compares the unmapped values.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Conjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Conjunto.TipoOrdena = "ASC"
        End If
        ' These values are saved so that refreshGrid() without arguments, used for paging and the
        ' paging checkbox, reuses the same order.
        ViewState("CampoOrdena") = Conjunto.CampoOrdena
        ViewState("TipoOrdena") = Conjunto.TipoOrdena
        Conjunto.IDContenedor = Trim(txtIDContenedor.Text)
        dsReporte = Conjunto.SeleccionaBuscaGeneral(False)

        If Conjunto.Err Then
            Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsReporte
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' The query-string IDContenedor takes priority over the saved value. Both txtURLOrigen and
    ''' txtUrl receive the UrlOrigen value.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim mivar_pc As New VariablesPC_Class

        txtIDBodega.Text = mivar_pc.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDBodega")
        txtIDCompania.Text = mivar_pc.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDCompania")
        txtIDContenedor.Text = Me.Page.Request.QueryString.Get("IDContenedor")

        ' In Visual Basic an empty string compares equal to Nothing, so both a missing and an
        ' empty IDContenedor fall back to the saved page variable.
        If txtIDContenedor.Text = Nothing Then
            txtIDContenedor.Text = mivar_pc.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDContenedor")
        End If

        txtURLOrigen.Text = Me.Page.Request.QueryString.Get("UrlOrigen")
        txtUrl.Text = Me.Page.Request.QueryString.Get("UrlOrigen")
        txtNombreForma.Text = Me.Page.Request.QueryString.Get("NombreForma")

        mivar_pc = Nothing
    End Sub

    ''' <summary>
    ''' Needs lblUsuario to be set first, because ObtieneValores keys its lookups on it. A name is
    ''' looked up only when its ID is nonempty, and CLng throws if the stored ID is not numeric.
    ''' </summary>
    Private Sub Inicializa()
        ObtieneValores()

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        End If
        If txtIDCompania.Text <> Nothing Then
            txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        End If

        refreshGrid()
    End Sub

#End Region

#Region " Eventos "

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialization runs only on the first request. Postbacks keep the text boxes, lblSort
        ' and the sort held in ViewState.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = Me.User.Identity.Name
            Inicializa()

            ' Both ID boxes are passed the session "Cia" value together with the text box, after
            ' the grid has already been bound.
            Common_Class.LongitudTextConjunto(Session.Item("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session.Item("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding. refreshGrid() then reapplies the sort
        ' saved in ViewState.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging is set to match the checkbox before rebinding. If the current page no longer
        ' fits, the retry in refreshGrid falls back to the first page.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

#End Region

End Class
