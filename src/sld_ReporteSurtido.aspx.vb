Imports System.Web.UI.WebControls

Public Class sld_ReporteSurtido
    Inherits System.Web.UI.Page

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

    ''' <summary>
    ''' Reads its keys from the text boxes, so it must run only after Page_Load has filled them.
    ''' </summary>
    Private Sub refreshGrid()

        Dim x As New DetalleTareaSurtido_Class
        Dim ds As DataSet

        x.IDCompania = CLng(txtCompaniaID.Text)
        x.IDEmbarque = txtEmbarque.Text.Trim
        x.IDDetalleEmbarque = CLng(txtDetalleEmbarque.Text)
        ds = x.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasDeEmbarque)

        ' On error the grid keeps its previous binding, but the timestamp below is still
        ' refreshed.
        If x.Err Then
            Common_Class.DisplayError(Me, x.ErrorStr)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        End If


        lblTimeStamp.Text = Now.ToString

        x = Nothing
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If


    End Sub

#Region "Validacion Permisos"
    Private Sub ValidaPermisos()
        'Empezamos validaciones de seguridad 
        Dim x As New Seguridad_Class
        If Me.Page.IsPostBack Then
            x.EliminaCookie(Me.Page)
        End If

        'SubEmpresa = 1, Módulo = 4, Pantalla = 38
        If Not x.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 38) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        x = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Validamos permisos de acceso a la pagina 
        ValidaPermisos()

        ' Postbacks keep these values from view state.
        If Me.Page.IsPostBack = False Then

            lblUsuario.Text = User.Identity.Name
            txtEmbarque.Text = Me.Page.Request.QueryString.Get("EmbarqueID").Trim()
            ' Going through CLng makes a non-numeric value fail here rather than in the query.
            txtDetalleEmbarque.Text = CStr(CLng(Me.Page.Request.QueryString.Get("DetalleEmbarqueID")))
            txtIDBodega.Text = CStr(CLng(Me.Page.Request.QueryString.Get("BodegaID")))
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            txtCompaniaID.Text = CStr(CLng(Session("Cia")))
            txtCompaniaDesc.Text = CStr(Session("CiaDesc"))

            refreshGrid()

        End If

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after all data rows, so Items.Count here equals the number
                ' of rows shown.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()

        End Select

    End Sub
End Class
