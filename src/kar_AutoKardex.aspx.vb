' Shows a stock movement listing for one warehouse and company over a date range in a DataGrid.
' Page_Load checks permissions on every request. On the first request it fills the form from the
' query string and session, then binds the grid. Paging toggles and page changes call refreshGrid
' again, which reads its filters back from the text boxes, so InicializaForma must run before the
' first refreshGrid. After a bind that yields rows, VistaReporte applies the current user's saved
' column visibility, keyed by the report name that Page_Load stores.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class kar_AutoKardex
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaKardex As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConfiguracion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreReporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosiciones As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreColumnas As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Looks up saved column settings for the current user and txtNombreReporte. Each saved row
    ''' gives a column index, which must lie within DGDatos.Columns, and a visibility flag. When
    ''' nothing is saved, it passes each column index and header, with a comma separator, to
    ''' ConcatenaCadena and accumulates the results in txtPosiciones and txtNombreColumnas.
    ''' </summary>
    Private Sub VistaReporte()
        Dim objVistaReporte As New VistaReporte_Class
        Dim dtsVistaReporte As System.Data.DataSet
        Dim dtbVistaReporte As DataTable
        Dim dtrowItem As DataRow
        Dim i As Integer = 0

        objVistaReporte.IDUsuario = User.Identity.Name.Trim
        objVistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        dtsVistaReporte = objVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not objVistaReporte.Err Then
            dtbVistaReporte = dtsVistaReporte.Tables(0)
            If dtbVistaReporte.Rows.Count > 0 Then
                For Each dtrowItem In dtbVistaReporte.Rows
                    ' Rows are read through the counter i rather than dtrowItem, so i must advance
                    ' exactly once per row, at the end of the loop body.
                    objVistaReporte.Posicion = CInt(dtbVistaReporte.Rows(i)("Posicion"))
                    objVistaReporte.Visible = CStr(dtbVistaReporte.Rows(i)("Visible"))
                    ' Only the exact text "SI" shows a column; any other value hides it.
                    If objVistaReporte.Visible = "SI" Then
                        DGDatos.Columns(objVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(objVistaReporte.Posicion).Visible = False
                    End If
                    i = i + 1
                Next dtrowItem
            Else
                txtPosiciones.Text = ""
                txtNombreColumnas.Text = ""
                For i = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = General_Module.ConcatenaCadena(txtPosiciones.Text, CStr(i), ",")
                    txtNombreColumnas.Text = General_Module.ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim, ",")
                Next
            End If
        Else
            Common_Class.DisplayError(Me, objVistaReporte.ErrorStr, False)
        End If
        objVistaReporte = Nothing
    End Sub
    ''' <summary>
    ''' Re-queries on every call, because the bound data is not kept across postbacks. CLng and
    ''' CDate throw if the text boxes hold missing or unparsable values.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objKardex As New Kardex_Class
        Dim dtsKardex As System.Data.DataSet

        objKardex.IDBodega = CLng(txtIDBodega.Text)
        objKardex.IDCompania = CLng(txtIDCompania.Text)
        objKardex.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        objKardex.FechaFinal = CDate(txtFechaFinal.Text.Trim)
        dtsKardex = objKardex.AutoSelecciona
        If Not objKardex.Err Then
            chkPaginacion.Enabled = True
            cmdConfiguracion.Disabled = False
            DGDatos.DataSource = dtsKardex
            ' DataBind throws when CurrentPageIndex is past the last page of the new data, for
            ' example after paging is re-enabled on a shorter result. The Catch resets to the
            ' first page and binds again.
            Try
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        Else
            Common_Class.DisplayError(Me, objKardex.ErrorStr, False)
        End If
        objKardex = Nothing
    End Sub
    Private Sub InicializaForma()

        ' Round-tripping through CLng normalises the warehouse id and throws if the IDBodega
        ' parameter is missing or non-numeric.
        txtIDBodega.Text = CStr(CLng(Page.Request.QueryString.Get("IDBodega")))
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        ' The date values are stored as raw text here and parsed only later, in refreshGrid.
        txtFechaKardex.Text = Page.Request.QueryString.Get("FechaKardex")
        txtFechaInicial.Text = Page.Request.QueryString.Get("FechaInicial")
        txtFechaFinal.Text = Page.Request.QueryString.Get("FechaFinal")

    End Sub
    ''' <summary>
    ''' Redirects to the invalid-access page unless Valida allows the user and session role. On
    ''' postbacks, EliminaCookie is called before validation.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        Dim blnAllowRead As Boolean

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        blnAllowRead = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 34, 5)

        If Not blnAllowRead Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            objSeguridad = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The permission check runs before anything else on every request. The request path becomes
    ''' the report name that VistaReporte uses as its key, so it is set before the grid is first
    ''' bound.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            Call InicializaForma()
            Call refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Switches paging to match the checkbox, then rebinds, since AllowPaging only takes effect on
    ''' the next DataBind.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after all items, so Items.Count here is the number of rows
                ' shown; with paging on, that is the rows on the current page, not the whole
                ' result.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
            Case ListItemType.Item
                Dim dblValue As Double
                If IsNumeric(e.Item.Cells(3).Text) Then dblValue = CDbl((e.Item.Cells(3).Text))
        End Select
    End Sub

    ''' <summary>
    ''' The new page index is applied before re-querying because refreshGrid binds using
    ''' CurrentPageIndex.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid()
    End Sub

End Class
