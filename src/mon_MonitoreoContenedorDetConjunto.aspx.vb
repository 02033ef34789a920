' Shows a grid of records for the container named in the query string, with a footer row count and
' a rounded total of column 6. On first load, Page_Load stores the user and page path.
' ObtieneValores then reads this user's saved warehouse and company IDs, looks up their names,
' takes IDContenedor and calls refreshGrid. Binding fires DGDatos_ItemDataBound for each row: the
' header resets txtTotalCantidad, each data row adds to it through CeldaGrid, and the footer shows
' it. After a non-empty bind, VistaReporte applies the user's saved column visibility, and
' toggling paging rebinds through refreshGrid.
Option Explicit On

Imports System.Web.HttpUtility
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoContenedorDetConjunto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Reads the column settings saved for this user and this page's path. Each row's Posicion
    ''' indexes DGDatos.Columns: a Visible value of "SI" shows that column and any other value hides
    ''' it. A Posicion past the last column would throw. With no saved rows, it instead writes the
    ''' indices and header texts of the currently visible columns into txtPosiciones and
    ''' txtNombreColumnas, joined with ",".
    ''' </summary>
    Private Sub VistaReporte()
        Dim VistaReporte_Cls As New VistaReporte_Class
        Dim dsDatos As DataSet
        Dim Tabla As DataTable
        Dim Renglon As Integer = 0

        VistaReporte_Cls.IDUsuario = User.Identity.Name.Trim
        VistaReporte_Cls.NombreReporte = txtNombreReporte.Text.Trim

        dsDatos = VistaReporte_Cls.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not VistaReporte_Cls.Err Then
            Tabla = dsDatos.Tables(0)

            If Tabla.Rows.Count > 0 Then
                For Each Fila As DataRow In Tabla.Rows
                    ' Renglon is advanced in step with the loop, so it always points at the same
                    ' row as Fila.
                    VistaReporte_Cls.Posicion = CInt(Tabla.Rows(Renglon).Item("Posicion"))
                    VistaReporte_Cls.Visible = CStr(Tabla.Rows(Renglon).Item("Visible"))
                    If VistaReporte_Cls.Visible = "SI" Then
                        DGDatos.Columns(VistaReporte_Cls.Posicion).Visible = True
                    Else
                        DGDatos.Columns(VistaReporte_Cls.Posicion).Visible = False
                    End If
                    Renglon += 1
                Next
            Else
                ' The lists are cleared first so each call builds them from scratch instead of
                ' appending to earlier values.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For Renglon = 0 To DGDatos.Columns.Count - 1
                    If DGDatos.Columns(Renglon).Visible Then
                        txtPosiciones.Text = General_Module.ConcatenaCadena(txtPosiciones.Text, CStr(Renglon), ",")
                        txtNombreColumnas.Text = General_Module.ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(Renglon).HeaderText.Trim, ",")
                    End If
                Next
            End If
        Else
            Common_Class.DisplayError(Me, VistaReporte_Cls.ErrorStr, False)
        End If
        VistaReporte_Cls = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Loads the records for txtIDContenedor and binds them to the grid. If binding throws, for
    ''' example because CurrentPageIndex is past the last page after the data shrank, it binds again
    ''' from page 0.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Conjunto_Cls As New Conjunto_Class
        Dim dsDatos As DataSet
        Conjunto_Cls.IDContenedor = txtIDContenedor.Text
        dsDatos = Conjunto_Cls.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)

        If Conjunto_Cls.Err Then
            Common_Class.DisplayError(Me, Conjunto_Cls.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Saved column visibility is applied only when rows exist. An empty result is
                ' rebound with no source so the grid shows nothing.
                If DGDatos.Items.Count > 0 Then
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try

        End If
        ' The timestamp is updated on the error path too.
        lblTimeStamp.Text = Now.ToString
        Conjunto_Cls = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

    End Sub
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' The grid renders empty cells as "&nbsp;", which CDbl cannot parse, so those rows add
        ' nothing.
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            ' Both the running total and the cell are rounded to nDECIMALES before adding. The sum
            ' is kept as text, so CDbl parses it again for each row.
            txtTotalCantidad.Text = Math.Round(CDbl(txtTotalCantidad.Text), General_Module.nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), General_Module.nDECIMALES)
        End If

    End Sub

    Private Sub ObtieneValores()
        Dim VariablesPC_Cls As New VariablesPC_Class

        txtIDBodega.Text = VariablesPC_Cls.ObtieneValor(lblUsuario.Text, "/LORSANIX/Monitoreo/mon_MonitoreoContenedor.aspx.IDBodega")
        ' CLng throws if the stored value is empty or not numeric.
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = VariablesPC_Cls.ObtieneValor(lblUsuario.Text, "/LORSANIX/Monitoreo/mon_MonitoreoContenedor.aspx.IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        ' refreshGrid filters the records by this query-string value.
        txtIDContenedor.Text = Me.Page.Request.QueryString.Get("IDContenedor")
        refreshGrid()

        VariablesPC_Cls = Nothing
    End Sub
    Private Sub Inicializa()
        ObtieneValores()
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString
            Inicializa()
            ' This runs after Inicializa, so the grid has already been bound by the time it is
            ' called.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)

        End If
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Header
                ' The header is bound before the item rows, so every bind starts the total from
                ' zero.
                txtTotalCantidad.Text = CStr(0)
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The count and the total cover only the rows bound in this pass, which with
                ' paging is just the current page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                ' The "Total: " label is written only while column 9 is visible.
                If e.Item.Cells(9).Visible Then
                    e.Item.Cells(2).Text = "Total: "
                End If
                e.Item.Cells(6).Text = Math.Round(CDbl(txtTotalCantidad.Text), General_Module.nDECIMALES)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' AllowPaging only takes effect on the next bind, so the grid is reloaded here.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

End Class
