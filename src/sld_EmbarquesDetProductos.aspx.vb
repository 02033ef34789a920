Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class sld_EmbarquesDetProductos
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el método siguiente.
    'Se debe modificar mediante el Diseñador de Web Forms. 
    'No lo modifique con el editor de código.

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub _refreshGrid()
        Dim _DetalleEmbarque As New DetalleSalida_Class
        Dim _Ds As DataSet

        _DetalleEmbarque.IDEmbarque = Me.Page.Request.QueryString.Get("IDEmbarque")
        _DetalleEmbarque.IDDetalleEmbarque = CInt(Me.Page.Request.QueryString.Get("IDDetalleEmbarque"))
        If _DetalleEmbarque.IDDetalleEmbarque = 0 Then
            _Ds = _DetalleEmbarque.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDocumentoEmbarque)
        Else
            _Ds = _DetalleEmbarque.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarque)
        End If
        If Not _DetalleEmbarque.Err Then
            DGDatos.DataSource = _Ds
            DGDatos.DataBind()
        Else
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        End If
        _DetalleEmbarque = Nothing
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _Seguridad As New Seguridad_Class
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 1, 4, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        If Not Page.IsPostBack Then
            _refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
