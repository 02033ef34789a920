' Shows a per-user breakdown of transactions for one warehouse and company, with each row's share
' of a given total. Page_Load checks permissions on every request. On first load it records the
' user name, then Inicializa loads the filters from stored per-user values or the query string,
' fills the header names, and refreshGrid binds the grid. Sort, page and paging-toggle events all
' rebind through refreshGrid, and ViewState and lblSort carry the chosen sort between postbacks.
' During each bind, DGDatos_ItemDataBound computes row percentages and uses txtPorcentaje as a
' running accumulator for the footer.
Option Strict Off
Option Explicit On
Imports System.Data
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls

Public Class prod_ProductividadUsuarioSalidaDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    Private Enum TipoTransaccion
        Surtido = 5
        VerificaCarga = 6
        Salida = 7
    End Enum

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Stores the current type and total under the user name, using the same keys ObtieneValores
    ''' reads. A later visit without those query-string values therefore gets them back.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Variables As New VariablesPC_Class()

        Variables.Escribe(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx.IDTipoTransaccion", txtIDTipoTransaccion.Text)
        Variables.Escribe(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx.Total", txtTotal.Text)
        If Variables.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Rebinds using the sort saved in ViewState by refreshGrid(String). When no sort has been
    ''' saved yet, it sorts ascending by user and then by type.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Tabla As New TransConjunto_Class
        Dim ds As DataSet

        '----- Ordena -------
        Tabla.CampoOrdena = "Trans.IDUsuario, Trans.IDTipoTransaccion"
        ' lblSort takes the default field list only while no column sort is stored, so that
        ' refreshGrid(String) has a previous sort to compare clicks against.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Tabla.CampoOrdena
        Tabla.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Tabla.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Tabla.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        '--- Aplica filtros ----
        '- Existencias -
        Tabla.IDBodega = CLng(txtIDBodega.Text)
        Tabla.IDCompania = CLng(txtIDCompania.Text)
        ' The start date is set to 00:00:00 and the end date to 23:59:59, so every transaction on
        ' the final day falls inside the range.
        If txtFechaInicial.Text <> Nothing Then Tabla.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim()), 0, 0, 0)
        If txtFechaFinal.Text <> Nothing Then Tabla.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim()), 23, 59, 59)
        ' A positive type sets the type filter and uses the per-type grouping; for example, type 5
        ' queries only that type. Zero or a negative value leaves the type filter unset and uses
        ' the other grouping option.
        If CInt(SSi(txtIDTipoTransaccion.Text, Nothing, txtIDTipoTransaccion.Text)) > 0 Then
            Tabla.IDTipoTransaccion = CInt(txtIDTipoTransaccion.Text)
            ds = Tabla.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuario)
        Else
            ds = Tabla.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorSalida)
        End If

        '----------- Pasa datos a la tabla --------------
        If Tabla.Err Then
            Common_Class.DisplayError(Me, Tabla.ErrorStr, False)
        Else

            DGDatos.DataSource = ds

            ' DataBind throws when CurrentPageIndex is beyond the pages of the new result, for
            ' example after the data shrinks. The catch resets to the first page and binds again.
            Try
                ' Muestra paginas
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                ' Si hay algun error, a la primer pagina
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Si hay registros, escribe los valores
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    ' De lo contrario, limpia el datagrid
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ' DataBind has already built the grid items by this point, so the DataSet is not needed
        ' for the rest of the request.
        Tabla = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sort variant of the no-argument refreshGrid. Repeated clicks on the same column toggle the
    ''' direction. For example, clicking IDUsuario gives ASC and sets lblSort to "IDUsuario". A
    ''' second click gives DESC and clears lblSort, and a third click gives ASC again. The resolved
    ''' field and direction go to ViewState, so later paging keeps this order.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Tabla As New TransConjunto_Class
        Dim ds As DataSet

        '----- Ordena -------
        Select Case _CampoOrdena
            Case "IDUsuario"
                ' The bare column name is qualified with the Trans table; any other sort
                ' expression is passed through unchanged.
                Tabla.CampoOrdena = "Trans.IDUsuario"
            Case Else
                Tabla.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Tabla.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Tabla.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = Tabla.CampoOrdena
        ViewState("TipoOrdena") = Tabla.TipoOrdena

        '------------------- Aplica filtros ------------------
        '- Existencias -
        Tabla.IDBodega = CLng(txtIDBodega.Text)
        Tabla.IDCompania = CLng(txtIDCompania.Text)
        If txtFechaInicial.Text <> Nothing Then Tabla.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim()), 0, 0, 0)
        If txtFechaFinal.Text <> Nothing Then Tabla.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim()), 23, 59, 59)
        If CInt(SSi(txtIDTipoTransaccion.Text, Nothing, txtIDTipoTransaccion.Text)) > 0 Then
            Tabla.IDTipoTransaccion = CInt(txtIDTipoTransaccion.Text)
            ds = Tabla.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuario)
        Else
            ds = Tabla.Selecciona(TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorSalida)
        End If

        '----------- Pasa datos a la tabla --------------
        If Tabla.Err Then
            Common_Class.DisplayError(Me, Tabla.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                ' Muestra paginas
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                ' Si hay algun error, a la primer pagina
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Si hay registros, escribe los valores
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    ' De lo contrario, limpia el datagrid
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        Tabla = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The query string takes precedence for the type and total, with the stored values as a
    ''' fallback. The warehouse, company and dates come only from stored values. lblUsuario must
    ''' already hold the user name, because every lookup is keyed by it.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Variables As New VariablesPC_Class()

        '------------- Obtiene los siguientes valores de la base de datos --------
        txtIDBodega.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx.IDBodega")
        txtIDCompania.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx.IDCompania")
        txtIDTipoTransaccion.Text = Me.Page.Request.QueryString.Get("IDTipoTransaccion")
        If txtIDTipoTransaccion.Text = Nothing Then txtIDTipoTransaccion.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx.IDTipoTransaccion")
        txtFechaInicial.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx.FechaInicial")
        txtFechaFinal.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx.FechaFinal")
        txtTotal.Text = Me.Page.Request.QueryString.Get("Total")
        If txtTotal.Text = Nothing Then txtTotal.Text = Variables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx.Total")

        Variables = Nothing
    End Sub

    Private Sub Inicializa()
        ObtieneValores()

        '--------------- Encabezado -------------
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        ' A type of zero means no type filter, which matches the branch refreshGrid takes for a
        ' non-positive type.
        If CInt(txtIDTipoTransaccion.Text) = 0 Then
            txtNombreTipoTransaccion.Text = "Todas las transacciones"
        Else
            txtNombreTipoTransaccion.Text = TipoTransaccion_Class.readIndex(CInt(txtIDTipoTransaccion.Text))
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class
        ' On postbacks the cookie is removed before validation runs; the first load skips this
        ' step.
        If Me.Page.IsPostBack Then seguridad.EliminaCookie(Me.Page)
        ' Validation uses the user name, the role from Session and fixed arguments. On failure,
        ' Response.Redirect sends the user to the invalid-access page.
        If seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 48) = False Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, before any control event runs. Setup and the first
    ''' bind happen only on the initial load. Postbacks depend on the text boxes keeping their
    ''' values and on the event handlers calling refreshGrid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Put user code to initialize the page here
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The column's SortExpression drives the direction toggle in refreshGrid(String).
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Rebinding through refreshGrid() also keeps the last column sort.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Indica la nueva pagina a visualizar
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Asigna los datos
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' Evento disparado durante el enlace de datos cada fila de la tabla

        Select Case e.Item.ItemType
            ' Resetting the accumulator at the header makes each bind start its sum at zero, so
            ' rebinding never double-counts.
            Case ListItemType.Header
                ' Inicializa el porcentaje total
                txtPorcentaje.Text = 0

            ' Column 6 shows column 5 as a percentage of txtTotal, rounded to 2 places. For
            ' example, 30 of a total of 120 gives 25. The running sum rounds both terms to
            ' nDECIMALES before adding them. The cell indices must match the column layout in the
            ' markup.
            Case ListItemType.Item
                ' Calcula el porcentaje de items del grid
                e.Item.Cells(6).Text = Math.Round(CDbl(e.Item.Cells(5).Text) / CDbl(txtTotal.Text) * 100, 2)
                ' Calcula el porcentaje total
                txtPorcentaje.Text = Math.Round(CDbl(txtPorcentaje.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)

            ' Alternating rows need the same calculation as regular rows, or every other row would
            ' be left out of the percentages and the sum.
            Case ListItemType.AlternatingItem
                ' Calcula el porcentaje de items del grid
                e.Item.Cells(6).Text = Math.Round(CDbl(e.Item.Cells(5).Text) / CDbl(txtTotal.Text) * 100, 2)
                ' Calcula el porcentaje total
                txtPorcentaje.Text = Math.Round(CDbl(txtPorcentaje.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)

            ' The footer is created after the data rows, so Items.Count here counts the rows bound
            ' in this pass, which is only the current page when paging is on.
            Case ListItemType.Footer
                ' Cuenta el numero de registros
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                ' Escribe totales
                e.Item.Cells(5).Text = "Total: " & txtTotal.Text
                ' Escribe el porcentaje total
                e.Item.Cells(6).Text = Math.Round(CDbl(txtPorcentaje.Text), 2)

        End Select

    End Sub

    ''' <summary>
    ''' AllowPaging is changed before the rebind so the new setting takes effect in this response.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' Asigna los datos
        refreshGrid()
    End Sub
End Class
