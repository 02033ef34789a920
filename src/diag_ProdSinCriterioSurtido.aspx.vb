' Lists the products returned by Producto_Class.Selecciona with the SinCriterioSurtido query for
' the session's company in a sortable, optionally paged DataGrid, and creates CriterioSurtido
' records with fixed values for the rows the user checks. Page_Load checks permissions on every
' request, then either fills the grid on the first request or, on a postback where txtConfirma
' holds SI, runs RecorreProducto. The Aceptar button only opens a confirmation window, so the
' inserts happen on a later postback. Both refreshGrid overloads share the sort state held in
' ViewState (field and direction) and lblSort (last clicked column).
Imports AnexGlobales
Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Data.OleDb

Public Class diag_ProdSinCriterioSurtido
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Enum TipoReposicion
        Conjunto = 1
        Caja = 2
        Pieza = 3
    End Enum
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid in the last column sort (IDProducto ascending until one is chosen) and
    ''' stores IDProducto in lblSort while no column sort was chosen, so an earlier sort choice is kept when paging, filtering or
    ''' after inserts.
    ''' </summary>
    Private Sub refreshGrid()
        '******************************************************************
        'crea objeto de la clase Producto_Class
        Dim obj As New Producto_Class
        '******************************************************************
        'Inicializa campo de ordenamiento
        obj.CampoOrdena = "IDProducto"
        ' lblSort is seeded with IDProducto so that the first header click on IDProducto counts as
        ' a repeat and sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = obj.CampoOrdena
        obj.TipoOrdena = "ASC"
        ' ViewState holds the qualified field set by the sort overload, for example P.Nombre, so
        ' the sort survives paging and filtering.
        If ViewState("CampoOrdena") IsNot Nothing Then
            obj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            obj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        '******************************************************************
        obj.IDCompania = CLng(Session("Cia"))
        Dim ds As DataSet = obj.Selecciona(Producto_Class.TipoConsulta.SinCriterioSurtido)
        '******************************************************************
        If obj.Err Then
            DisplayError(Me, obj.ErrorStr)
        Else
            DGDatos.DataSource = ds
            ' Binding can fail when the stored page index no longer exists for the returned rows,
            ' for example after rows drop out following inserts; the grid is then rebound from
            ' page 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        '*************************************************************************
        ' libera los recursos del objeto
        '*************************************************************************
        obj = Nothing
        '*************************************************************************
        'refresca el time stamp
        lblTimeStamp.Text = Now.ToString()
    End Sub
    ''' <summary>
    ''' Handles a header click by mapping the grid's sort expression to a qualified column and
    ''' toggling direction against lblSort; unknown expressions pass through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        '******************************************************************
        'crea objeto de la clase Producto_Class
        Dim obj As New Producto_Class
        '******************************************************************
        'Obtiene campo de ordenamiento
        Select Case _CampoOrdena
            Case "IDProducto"
                obj.CampoOrdena = "P.IDProducto"
            Case "Nombre"
                obj.CampoOrdena = "P.Nombre"
            Case "IDTipoProducto"
                obj.CampoOrdena = "P.IDTipoProducto"
            Case "IDLineaVenta"
                obj.CampoOrdena = "P.IDLineaVenta"
            Case "IDDefinicionAlmacenaje"
                obj.CampoOrdena = "P.IDDefinicionAlmacenaje"
            Case Else
                obj.CampoOrdena = _CampoOrdena
        End Select
        ' Example: clicking Nombre stores Nombre in lblSort and sorts ASC; a second click matches,
        ' clears lblSort and sorts DESC; a third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            obj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            obj.TipoOrdena = "ASC"
        End If
        ' Stored so the parameterless refreshGrid reuses this sort on later postbacks.
        ViewState("CampoOrdena") = obj.CampoOrdena
        ViewState("TipoOrdena") = obj.TipoOrdena
        '******************************************************************
        obj.IDCompania = CLng(Session("Cia"))
        Dim ds As DataSet = obj.Selecciona(Producto_Class.TipoConsulta.SinCriterioSurtido)
        '******************************************************************
        If obj.Err Then
            DisplayError(Me, obj.ErrorStr)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        '*************************************************************************
        ' libera los recursos del objeto
        '*************************************************************************
        obj = Nothing
        '*************************************************************************
        'refresca el time stamp
        lblTimeStamp.Text = Now.ToString()
    End Sub

    ''' <summary>
    ''' Sets the fixed values used for every new record; ConfirmarAlta shows these values to the
    ''' user before the inserts run.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _CriterioSurtido As CriterioSurtido_Class)
        _CriterioSurtido.AplicaTipoContenedor = "NO"
        _CriterioSurtido.TipoContenedorObligatorio = "NO"
        _CriterioSurtido.AplicaEstadoCalidad = "SI"
        _CriterioSurtido.EstadoCalidadObligatorio = "SI"
        _CriterioSurtido.AplicaLote = "NO"
        _CriterioSurtido.LoteObligatorio = "NO"
        _CriterioSurtido.IDTipoLote = "Ninguno"
        _CriterioSurtido.AplicaArmado = "NO"
        _CriterioSurtido.ArmadoObligatorio = "NO"
        _CriterioSurtido.AplicaCaducidad = "NO"
        _CriterioSurtido.CaducidadObligatoria = "NO"
        _CriterioSurtido.DiasCaducidad = 0
        _CriterioSurtido.GeneraMovPiezas = "NO"
        _CriterioSurtido.VerificaProductoSurtido = "NO"
        _CriterioSurtido.VerificaProductoCarga = "NO"
        _CriterioSurtido.Pesar = "NO"
        _CriterioSurtido.PorcentajeCancelacion = 0
        _CriterioSurtido.PorcentajeSurtidoAdicional = 0
    End Sub
    ''' <summary>
    ''' Returns False after showing the error so RecorreProducto can stop at the first failed
    ''' insert.
    ''' </summary>
    Private Function AltaCriterioSurtido(ByVal _IDCompania As Long, ByVal _IDProducto As String) As Boolean
        '******************************************************************
        'crea objeto de la clase CriterioSurtido_Class
        Dim obj As New CriterioSurtido_Class
        '******************************************************************
        'Pasa valores para llenar propiedades del objeto
        AsignaPropiedades(obj)
        'Asigna llave primaria
        obj.IDCompania = _IDCompania
        obj.IDProducto = _IDProducto
        obj.Agrega()
        If obj.Err Then
            DisplayError(Me, obj.ErrorStr)
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Walks the rows of the currently bound page and inserts a record for each checked row; rows
    ''' on other pages are not visited.
    ''' </summary>
    Private Sub RecorreProducto()
        Dim RowsCount As Long = DGDatos.Items.Count, i As Long
        Dim IDProducto As Long
        Dim Nombre As String
        Dim Exito As Boolean = False
        For i = 0 To RowsCount - 1
            ' The selection checkbox is read from the last grid column, at control index 1 of that
            ' cell.
            If CType(DGDatos.Items(CInt(i)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                IDProducto = CLng(DGDatos.Items(CInt(i)).Cells(0).Text)
                Nombre = DGDatos.Items(CInt(i)).Cells(1).Text
                Exito = AltaCriterioSurtido(IDProducto, Nombre)
                ' On a failure the loop stops, but records inserted for earlier rows are kept.
                If Not Exito Then
                    Exit For
                End If
            End If
        Next
        ' Exito reflects only the last processed row; when no row is checked it stays False, so
        ' the grid is not refreshed and txtConfirma is not reset.
        If Exito Then
            refreshGrid()
            ' Resetting to NO prevents Page_Load from repeating the inserts on the next postback.
            txtConfirma.Text = "NO"
            DisplayMsg(Me, "Producto sin Criterio Surtido", "Alta de criterio surtido completado con exito")
        End If
    End Sub
    ''' <summary>
    ''' Only shows the confirmation dialog; the inserts run later from Page_Load when txtConfirma
    ''' arrives as SI.
    ''' </summary>
    Private Sub ConfirmarAlta()
        Dim titulo As String = "Alta Criterio Surtido"
        Dim aceptar As String = "Aceptar"
        Dim cancelar As String = "Cancelar"
        Dim msg As String = "¿Desea ingresar a criterio surtido para los productos seleccionados con los valores siguientes:?"
        msg &= "AplicaTipoContenedor = NO, "
        msg &= "TipoContenedorObligatorio = NO, "
        msg &= "AplicaEstadoCalidad = SI, "
        msg &= "EstadoCalidadObligatorio = SI, "
        msg &= "AplicaLote = NO, "
        msg &= "LoteObligatorio = NO, "
        msg &= "IDTipoLote = Ninguno, "
        msg &= "AplicaArmado = NO, "
        msg &= "ArmadoObligatorio = NO, "
        msg &= "AplicaCaducidad = NO, "
        msg &= "CaducidadObligatoria = NO, "
        msg &= "DiasCaducidad = NULL, "
        msg &= "GeneraMovPiezas = NO, "
        msg &= "VerificaProductoSurtido = NO, "
        msg &= "VerificaProductoCarga = NO, "
        msg &= "Pesar = NO, "
        msg &= "PorcentajeCancelacion = NULL, "
        msg &= "PorcentajeSurtidoAdicional = NULL"
        confirmWindow(Me, titulo, aceptar, cancelar, msg)
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        ' On postbacks EliminaCookie is called before the permission check runs.
        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If
        ' Access needs the Desplegar action on the ProductosSinRestriccionSurtido module for the
        ' session role; otherwise Response.Redirect sends the user to the invalid-access page.
        If Not (Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Enums.Acciones.Desplegar, _
           Enums.Sistemas.SCE, Enums.Modulos.ProductosSinRestriccionSurtido)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        '*************************************************************
        Seguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            'Inicializa controles de la forma
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
            txtConfirma.Text = "NO"
            refreshGrid()
        Else
            ' Page_Load runs before control events, so the inserts and grid refresh happen before
            ' any button handler of the same postback.
            If txtConfirma.Text = "SI" Then
                RecorreProducto()
            End If
        End If
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub
    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index is set first because refreshGrid binds with whatever CurrentPageIndex
        ' the grid holds.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after the item rows, so Items.Count is the number of rows on the
            ' current page, not the total when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Turning paging off binds every returned row on one page; the grid is rebound so the
        ' change shows at once.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Opens the confirmation window only; nothing is inserted in this handler.
        ConfirmarAlta()
    End Sub
End Class
