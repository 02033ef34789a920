' Code-behind for a page that picks a date range from kardex records for one warehouse and
' company. On first load it checks the user's role, then fills the company from session values and
' the warehouse and typed dates from the query string. Clicking the apply button runs two queries
' with those same values and fills the start-date and end-date drop-downs. The filter button is
' enabled only when both lists have entries.
#Region "Imports"
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
#End Region

Public Class kar_SumFechaKardex
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Declaraciones"

#End Region

#Region "Metodos y Funciones"
    ''' <summary>
    ''' Runs only on first load. The warehouse name is looked up only when an ID ended up in the
    ''' text box.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDBodega.Text = SSi(Me.Page.Request.QueryString.Get("IDBodega"), Nothing, CLng(Me.Page.Request.QueryString.Get("IDBodega")))
        If txtIDBodega.Text <> vbNullString Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        End If

        ' The dates are copied as raw query-string text and are converted only when the apply
        ' button is clicked.
        txtFechaInicial.Text = Me.Page.Request.QueryString.Get("FechaInicial")
        txtFechaFinal.Text = Me.Page.Request.QueryString.Get("FechaFinal")
    End Sub
#End Region

#Region "Load Page, Links & Commands"

    '********************************************************************
    '*    Load Page
    '********************************************************************
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As New Seguridad_Class
        ' On a postback the cookie is removed before the access check runs.
        If Page.IsPostBack Then s.EliminaCookie(Page)
        ' The user name and session role are checked against the numbers passed here. On failure
        ' the user is sent to the invalid-access page.
        If Not s.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 2, 34, 5) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx") Else s = Nothing
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            txtIDCompania.Text = CStr(Session.Item("Cia"))
            txtNombreCompania.Text = CStr(Session.Item("CiaDesc"))

            InicializaForma()
        End If
    End Sub


    '********************************************************************
    '*    Command Aplica Fecha Fin
    '********************************************************************
    Private Sub cmdAplicaFechaFin_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFechaFin.ServerClick
        Dim obj As New Kardex_Class
        Dim ds As DataSet
        Dim row As DataRow

        ddlFechaFinal.Items.Clear()
        ddlFechaInicial.Items.Clear()

        ' Relies on the ID and date boxes that were filled on first load and kept across
        ' postbacks.
        obj.IDBodega = CLng(txtIDBodega.Text)
        obj.IDCompania = CLng(txtIDCompania.Text)
        obj.FechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)
        obj.FechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
        ' Both queries use the same parameters and differ only in the option. Each result is
        ' checked on its own, so the end-date list is still loaded if the start-date query fails.
        ds = obj.Selecciona(Kardex_Class.OpcionConsulta.ComboKardexIni)
        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr)
        Else
            For Each row In ds.Tables(0).Rows
                ' The first column of each row is read as a date and formatted as display text.
                ddlFechaInicial.Items.Add(ConvierteFechaHora(CDate(row.Item(0).ToString)))
            Next
        End If
        ds = obj.Selecciona(Kardex_Class.OpcionConsulta.ComboKardexFin)
        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr)
        Else
            For Each row In ds.Tables(0).Rows
                ddlFechaFinal.Items.Add(ConvierteFechaHora(CDate(row.Item(0).ToString)))
            Next
        End If
        obj = Nothing

        ' The filter button is only ever enabled here, never disabled. If either list is empty, it
        ' keeps its previous state.
        If ddlFechaInicial.Items.Count > 0 And ddlFechaFinal.Items.Count > 0 Then
            cmdAplicaFiltro.Disabled = False
        End If
    End Sub
#End Region

End Class
