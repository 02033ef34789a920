' Lists the contents of one container named in the query string in a grid with a row-count footer.
' Page_Load binds it once, on the first request. The container id is HTML-encoded into
' lblContenedor for display. refreshGrid decodes it back before it goes into the Conjunto_Class
' query.
Imports System.Web.UI.WebControls

Public Class doc_DetalleContenedorSalida
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()

        Dim ConjuntoDet As New Conjunto_Class

        ' Decoding reverses the HtmlEncode done in Page_Load, so the query gets the raw id from
        ' the query string.
        ConjuntoDet.IDContenedor = Server.HtmlDecode(lblContenedor.Text)
        Dim ds As DataSet = ConjuntoDet.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)
        If Not ConjuntoDet.Err Then
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        Else
            Common_Class.DisplayError(Me, ConjuntoDet.ErrorStr, False)
        End If
        ' The time is set whether or not the query failed.
        lblTimeStamp.Text = Now.ToString

        ConjuntoDet = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            lblContenedor.Text = Server.HtmlEncode(Me.Page.Request.QueryString.Get("IDContenedor"))
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' A single footer cell carries both the label and the count, e.g. Registros: 12.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
