' Shows an accumulated kardex summary for one warehouse and company between two dates in the
' DGDatos grid. On first load, Page_Load checks permissions, fills the form from the query string
' and session, then calls refreshGrid, which fetches the data through Kardex_Class and binds it.
' After a non-empty bind, VistaReporte applies the user's saved column visibility for this report,
' keyed by the page path held in txtNombreReporte. Paging changes rebind through refreshGrid,
' which rereads the form fields, so those fields must keep the values InicializaForma set.
Imports System.Web.UI.WebControls

Partial Public Class kar_SumAutoKardex
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


#Region " Funciones del Formulario "

    ''' <summary>
    ''' Looks up the saved layout for the current user and report name; each returned row gives a
    ''' grid column index in Posicion and a Visible flag.
    ''' </summary>
    Private Sub VistaReporte()
        Dim obj As New VistaReporte_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim i As Integer = 0

        obj.IDUsuario = User.Identity.Name.Trim
        obj.NombreReporte = txtNombreReporte.Text.Trim

        ds = obj.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If obj.Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    ' The counter i advances once per loop pass, so dt.Rows(i) is the same row as
                    ' row; Posicion must be a valid column index of DGDatos.
                    obj.Posicion = CInt(dt.Rows(i).Item("Posicion"))
                    obj.Visible = CStr(dt.Rows(i).Item("Visible"))

                    ' Only the exact text "SI" shows a column; for example a row with Posicion 3
                    ' and Visible "NO" hides the fourth column.
                    If obj.Visible = "SI" Then
                        DGDatos.Columns(obj.Posicion).Visible = True
                    Else
                        DGDatos.Columns(obj.Posicion).Visible = False
                    End If
                    i = i + 1
                Next
            Else
                ' With no saved layout, this lists every column's index and header, comma
                ' separated.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For i = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(i), ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim, ",")
                Next
            End If
        Else
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        End If

        obj = Nothing
    End Sub

    Private Sub refreshGrid()
        ' ********************************************************************************
        ' Esta conciderado como la función MAIN de la página
        ' ********************************************************************************
        Dim obj As New Kardex_Class
        Dim ds As DataSet

        ' CLng throws if these fields are empty or not numeric, so InicializaForma must have
        ' filled them before the first call.
        obj.IDBodega = CLng(txtIDBodega.Text)
        obj.IDCompania = CLng(txtIDCompania.Text)
        obj.FechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
        obj.FechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)
        obj.IDUsuario = lblUsuario.Text.Trim

        ' Failure is reported through Err and ErrorStr rather than an exception, and ds is used
        ' only when Err is False.
        ds = obj.AcumulaSelecciona

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            chkPaginacion.Enabled = True
            cmdConfiguracion.Disabled = False

            DGDatos.DataSource = ds
            ' A bind can fail when CurrentPageIndex points past the last page of the new data;
            ' resetting to page 0 and binding again recovers.
            Try
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The saved column layout is applied only when rows were bound; otherwise the grid
                ' is cleared.
                If DGDatos.Items.Count > 0 Then
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        obj = Nothing
    End Sub

    Private Sub InicializaForma()
        ' Passing the IDBodega parameter through CLng and back keeps the field numeric; a missing
        ' or non-numeric value throws here.
        txtIDBodega.Text = CStr(CLng(Me.Page.Request.QueryString.Get("IDBodega")))
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        txtFechaInicial.Text = Me.Page.Request.QueryString.Get("FechaInicial")
        txtFechaFinal.Text = Me.Page.Request.QueryString.Get("FechaFinal")
    End Sub

    Private Sub ValidaPermisos()
        Dim sec As New Seguridad_Class

        If Page.IsPostBack = True Then
            sec.EliminaCookie(Page)
        End If

        ' Users who fail the check are redirected, which ends the request before any form setup
        ' runs.
        If Not sec.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 34, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        sec = Nothing
    End Sub

#End Region

#Region " Eventos del Formulario "


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            ' The page path serves as the report name that VistaReporte uses to find the saved
            ' layout.
            txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString
            InicializaForma()
            refreshGrid()
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' The new paging mode takes effect only through the rebind in refreshGrid.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound to the page being shown, so with paging on this
                ' counts the current page, not the whole result.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
            Case ListItemType.Item
                Dim dato As Double
                Double.TryParse(e.Item.Cells(3).Text, dato)
        End Select
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The page index must be set before refreshGrid rebinds, since binding reads
        ' CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

#End Region

End Class
