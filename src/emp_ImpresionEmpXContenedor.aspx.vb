' Lists the shipments that have at least one packing label recorded, filtered by a shipment-ID
' prefix, with a mark for those whose output lines are all invoiced. Page_Load sends users with no
' session role away; on the first request it fills the warehouse from the user's first warehouse
' row and the company from the session. Applying the filter or changing the grid page goes through
' refreshGrid, which calls EmpaquesXEmbarque to build and run the query and then binds the
' DataGrid. EmpaquesXEmbarque sets the _Err and _ErrorStr fields, and refreshGrid reads them right
' after the call, so the two must stay in that order.
Imports System.Data.SqlClient
Imports System.Data
Public Class emp_ImpresionEmpXContenedor
    Inherits System.Web.UI.Page

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFiltro As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDoctoSalida As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputSubmit
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents Button3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblOrdena As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    Private CampoOrdena As String
    Private TipoOrdena As String
    Private Comando As Object
    Private _EsTransaccion As Boolean = False
    Private _Err As Boolean
    Private _ErrorStr As String

    Private Sub ValidaPermisosListoCierre()
        ' Only a missing "Rol" value sends the user away; the role's value itself is not checked.
        ' The one-argument Response.Redirect ends the response, so the rest of Page_Load does not
        ' run.
        If Session("Rol") = Nothing Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
    End Sub


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisosListoCierre()

        ' The user, warehouse and company fields are filled on the first request only; on
        ' postbacks the controls keep their posted values.
        If Not Page.IsPostBack Then
            _usuarioBodega()
            lblUsuario.Text = User.Identity.Name
            InicializaFormaListoCierre()
        End If
    End Sub

    Private Sub InicializaFormaListoCierre()
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        Dim Var As New VariablesPC_Class
        Dim myBD As New DBNew_Class

        ' Going back to page 0 keeps a new, shorter result from leaving the grid on a page index
        ' it no longer has.
        DGDatos.CurrentPageIndex = 0
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Items.Count counts only the rows bound on the current grid page, not the whole
                ' query result.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Function EmpaquesXEmbarque(ByVal filtro As String) As DataSet
        Dim objDB As Object
        Dim strSQL As String
        Dim rs As DataSet

        ' The connection comes from TipoDB under the "strConnSQL" key, and the dataset's table is
        ' named "RegistroSurtido".
        objDB = TipoDB("strConnSQL")
        strSQL = "  select IDEmbarque,IDBodega,IDCompania,IDTipoEmbarque,FechaSurtido,FechaEntrega,"
        strSQL = strSQL & "  CASE "
        ' The lines left without an invoice (a null invoice turns into the placeholder) are counted
        ' over the shipment's output documents and the documents that name one of them as
        ' DocumentoAlternativo. The shipment is marked 'Facturado 100%' only when that count is
        ' zero. A shipment with no output documents also counts zero and gets the mark.
        strSQL = strSQL & "  WHEN (select count(isnull(FacturaCliente,'XXXSinFactura'))  from DetalleSalida DetS where DetS.iddocumentosalida in ("
        strSQL = strSQL & "  select iddocumentosalida from documentosalida where documentoalternativo in ("
        strSQL = strSQL & " select iddocumentosalida from detallesalida where idembarque = embarque.IDEmbarque)"
        strSQL = strSQL & " union all"
        strSQL = strSQL & " select iddocumentosalida from detallesalida where idembarque = embarque.IDEmbarque)"
        strSQL = strSQL & " and isnull(FacturaCliente,'XXXSinFactura') = 'XXXSinFactura')=0"
        strSQL = strSQL & " THEN 'Facturado 100%'"
        strSQL = strSQL & " ELSE ''"
        strSQL = strSQL & " END as Pendiente "
        strSQL = strSQL & " from embarque  "
        strSQL = strSQL & " where idembarque in "
        strSQL = strSQL & " (select IDEmbarque from "
        ' A shipment qualifies when any row in the current or history RegistroSurtido table has a
        ' packing label. UNION and GROUP BY yield each shipment once.
        strSQL = strSQL & " (select * from RegistroSurtido union select * from histRegistroSurtido) r  where EtiquetaEmpaque is not null  group by IDEmbarque) "
        ' Doubling the quotes keeps the typed text a literal. The trailing % makes it a prefix
        ' match, so "EM1" matches "EM1001", and an empty box matches every labelled shipment.
        strSQL = strSQL & " and IDEmbarque like '" & txtFiltro.Text.Trim.Replace("'", "''") & "%'"

        ' If either the sort field or the sort direction is Nothing, the list shows the latest
        ' fill date first.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY FechaSurtido desc"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' With _EsTransaccion set, the query runs on the shared Comando object; otherwise the
        ' database object uses its own command.
        If _EsTransaccion Then
            rs = objDB.SeleccionaDB(strSQL, "RegistroSurtido", Comando)
        Else
            rs = objDB.SeleccionaDB(strSQL, "RegistroSurtido")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return rs
    End Function

    Private Sub refreshGrid()
        Dim regSurtido As New RegistroSurtido_Class
        Dim ds As DataSet
        Dim varFiltro As String = Nothing

        varFiltro = " and IDEmbarque like '" & txtFiltro.Text.Trim & "%'"

        ds = EmpaquesXEmbarque(varFiltro)

        ' On error, only the message is shown and the grid is not rebound here.
        If _Err Then
            Common_Class.DisplayError(Me, _ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        End If

        ' When no rows were bound, the grid is rebound with no source so that it renders empty.
        If DGDatos.Items.Count < 1 Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

        ' Disposing is done only after binding, because the grid has by then built its items from
        ' the data.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Function _usuarioBodega() As Boolean
        Dim userID As String = User.Identity.Name
        Dim rs As DataSet

        Dim usuarioBodegaCompania As New UsuarioBodegaCompania_Class
        usuarioBodegaCompania.IDUsuario = userID

        ' Only the first warehouse row is used. If the query fails or returns no rows, the
        ' warehouse boxes stay empty.
        rs = usuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not usuarioBodegaCompania.Err Then
            If rs.Tables(0).Rows.Count > 0 Then
                txtIDBodega.Text = rs.Tables(0).Rows(0).Item("IDBodega")
                txtNombreBodega.Text = rs.Tables(0).Rows(0).Item("Nombre")
            End If
        End If

        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
    End Function

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
End Class
