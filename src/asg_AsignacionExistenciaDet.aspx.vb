' Shows the detail lines of a single outbound document, whose id comes from the documentoSalidaID
' query-string value. ddlTipo chooses whether the lines shown are those without assigned stock,
' those with it, or both. The dropdown is filled and the grid bound on the first request only.
' After that, each change of selection rebinds the grid.
Option Explicit On


Public Class asg_AsignacionExistenciaDet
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

    Private Sub refreshGrid()

        Dim Detallesalida As New DetalleSalida_Class

        Detallesalida.IDDocumentoSalida = Request.QueryString.Get("documentoSalidaID")
        Dim dts As DataSet

        ' Each option text maps to one query type. A value outside the three leaves dts as
        ' Nothing, which binds an empty grid unless the class reports an error.
        Select Case ddlTipo.SelectedValue
            Case "Sin Asignación"
                dts = Detallesalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesSinAsignaciondeExistencias)
            Case "Con Asignación"
                dts = Detallesalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesConAsignaciondeExistencias)
            Case "Con/Sin Asignación"
                dts = Detallesalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesConSinAsignaciondeExistencias)

        End Select


        If Detallesalida.Err Then
            Common_Class.DisplayError(Me, Detallesalida.ErrorStr, False)

        Else
            DGDatos.DataSource = dts
            DGDatos.DataBind()

        End If

    End Sub

    Private Sub Inicializa()

        ' Items are added without clearing, which is why this runs only on the first request. "Sin
        ' Asignación" is selected by default.
        ddlTipo.Items.Add("Sin Asignación")
        ddlTipo.Items.Add("Con Asignación")
        ddlTipo.Items.Add("Con/Sin Asignación")

    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not Page.IsPostBack Then

            Inicializa()

            refreshGrid()

        End If

    End Sub
    Private Sub ddlTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipo.SelectedIndexChanged

        refreshGrid()

    End Sub


    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Footer
                ' The footer row is bound after the item rows, so the count covers the rows bound
                ' on this page.
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString

        End Select
    End Sub
End Class
