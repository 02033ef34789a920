' Code-behind for a page that lists the master labels of one shipment detail in a sortable,
' optionally paged grid and prints the ticked ones. Page_Load checks access on every request and,
' on the first load only, fills the header fields from the query string and session and binds the
' grid. Both refreshGrid overloads build a DetalleTareaSurtido_Class with a sort field and
' direction and hand it to Grid, which queries and binds. The sort choice lives in ViewState so
' that later rebinds keep it. Printing calls ImprimeEtiqueta once per ticked row and then
' GeneraArchivo once, with the content and extension those calls left behind.
Imports System.Web.UI.WebControls
Imports System.Web.UI

Partial Public Class sld_ImpresionEtqtaMtraEmbarqueDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Writes the label file for the user shown in lblUsuario, with fixed arguments 0 and 1 and the
    ''' CargaCamion label type. It returns False and shows the class's error text when Err is set
    ''' after the call.
    ''' </summary>
    Private Function GeneraArchivo(ByVal _Extension As String, ByVal _CadenaEtiqueta As String) As Boolean
        Dim oGeneraEtiquetaClass As New LORSANIX.GeneraEtiqueta_Class

        Call oGeneraEtiquetaClass.GeneraArchivo(lblUsuario.Text.Trim(), 0, GeneraEtiqueta_Class.TipoEtiqueta.CargaCamion, _Extension, _CadenaEtiqueta, 1)

        If oGeneraEtiquetaClass.Err Then
            Common_Class.DisplayError(Me, oGeneraEtiquetaClass.ErrorStr, False)
            GeneraArchivo = False
        Else
            GeneraArchivo = True
        End If

        oGeneraEtiquetaClass = Nothing
    End Function

    ''' <summary>
    ''' Runs CargaCamion for one master label, using the warehouse and company ids from the text
    ''' boxes. The last two ByRef arguments are passed straight through, so the caller sees whatever
    ''' CargaCamion leaves in them. On Err it shows a message rather than an error and returns
    ''' False.
    ''' </summary>
    Private Function ImprimeEtiqueta(ByVal EtiquetaMaestra As String, ByRef sMsgError As String, ByRef CadenaEtiquetas As String, ByRef sExtension As String)
        Dim oGeneraEtiquetaClass As New LORSANIX.GeneraEtiqueta_Class

        Call oGeneraEtiquetaClass.CargaCamion(CLng(txtIDBodega.Text), CLng(txtIDCompania.Text), lblUsuario.Text.Trim(), EtiquetaMaestra, CadenaEtiquetas, sExtension)

        If oGeneraEtiquetaClass.Err Then
            Common_Class.DisplayMsg(Me, "Imprime etiqueta maestra", oGeneraEtiquetaClass.ErrorStr, False)
            ImprimeEtiqueta = False
        Else
            ImprimeEtiqueta = True
        End If

        oGeneraEtiquetaClass = Nothing
    End Function

    ''' <summary>
    ''' Queries with the shipment ids from the text boxes and the sort already set on the argument.
    ''' When the first DataBind throws, for example because the stored page index no longer fits the
    ''' rows, it moves to the first page and binds once more. A second failure is not caught.
    ''' </summary>
    Private Sub Grid(ByVal DetalleTareaSurtido As DetalleTareaSurtido_Class)
        Dim dtsGrid As DataSet


        DetalleTareaSurtido.IDEmbarque = Trim(txtIDEmbarque.Text())
        DetalleTareaSurtido.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text())

        dtsGrid = DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.EtiquetasDeEmbarqueAplicaCons)

        If DetalleTareaSurtido.Err Then
            Common_Class.DisplayError(Me, DetalleTareaSurtido.ErrorStr, False)
        Else
            DGDatos.DataSource = dtsGrid
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        If Not dtsGrid Is Nothing Then
            dtsGrid.Dispose()
            dtsGrid = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Rebinds using the stored sort, or EtiquetaMaestra ASC when none is stored. When nothing is
    ''' stored, lblSort is set to EtiquetaMaestra, so a first header click on that column sorts it
    ''' DESC.
    ''' </summary>
    Private Sub refreshGrid()
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class

        DetalleTareaSurtido.CampoOrdena = "EtiquetaMaestra"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = DetalleTareaSurtido.CampoOrdena
        DetalleTareaSurtido.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            DetalleTareaSurtido.CampoOrdena = CStr(ViewState("CampoOrdena"))
            DetalleTareaSurtido.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(DetalleTareaSurtido)

        DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Toggles the direction for a header click, using lblSort to remember the last column sorted
    ''' ascending. For example, clicking "X" while lblSort is "X" sorts DESC and clears lblSort.
    ''' Clicking "X" again then sorts ASC and sets lblSort back to "X".
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class


        DetalleTareaSurtido.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            DetalleTareaSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            DetalleTareaSurtido.TipoOrdena = "ASC"
        End If
        ' Stores the choice so that paging, the paging checkbox and the post-print refresh reuse
        ' this order.
        ViewState("CampoOrdena") = DetalleTareaSurtido.CampoOrdena
        ViewState("TipoOrdena") = DetalleTareaSurtido.TipoOrdena
        Grid(DetalleTareaSurtido)

        DetalleTareaSurtido = Nothing
        Dim dtsGrid As DataSet
        If Not dtsGrid Is Nothing Then
            dtsGrid.Dispose()
            dtsGrid = Nothing
        End If

    End Sub

    Private Sub Inicializa()
        ' Ids come from the query string, but the company comes from the session.
        txtIDBodega.Text = Request.QueryString.Get("IDBodega")
        If Not txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        End If
        txtIDCompania.Text = Session.Item("Cia")
        txtNombreCompania.Text = Session.Item("CiaDesc")
        txtIDAnden.Text = Request.QueryString.Get("IDAnden")
        txtNombreAnden.Text = Anden_Class.readIndex(CLng(txtIDBodega.Text), CInt(txtIDAnden.Text))
        txtIDEmbarque.Text = Request.QueryString.Get("IDEmbarque")
        txtIDDetalleEmbarque.Text = Request.QueryString.Get("IDDetalleEmbarque")
        ' The grid loads when any of the first three values is present and IDDetalleEmbarque is
        ' present too.
        If (Not txtIDBodega.Text = Nothing Or Not txtIDAnden.Text = Nothing Or Not txtIDEmbarque.Text = Nothing) And Not txtIDDetalleEmbarque.Text = Nothing Then
            refreshGrid()
        End If
    End Sub
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        ' On postbacks the security cookie is removed before validation.
        If Page.IsPostBack Then
            Call Seguridad.EliminaCookie(Page)
        End If
        ' Requires query access to this screen for the user's session role. Any other result
        ' redirects away before the page's own loading runs.
        If Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), Seguridad_Class.Modulos.Operativo, Seguridad_Class.TipoAcceso.Consulta, Seguridad_Class.Pantallas.ImprimirEtiquetaMtraEmb) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' Set only on first load. Later postbacks rely on the label's persisted value, which
            ' both print helpers read.
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Items.Count at footer time counts only the rows bound to the grid, which means
                ' the current page when paging is on.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString()
        End Select
    End Sub

    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' e.SortExpression is the clicked column's sort field, which refreshGrid compares with
        ' lblSort.
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the old page would be bound again.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Rebinding keeps the last column sort, so a column sort chosen
        ' earlier is kept across pages.
        refreshGrid()
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Rebinds so the paging change takes effect at once.
        refreshGrid()
    End Sub

    Private Sub cmdImprimirEtiqueta_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimirEtiqueta.ServerClick
        Dim Count As Long
        Dim EtiquetaMaestra As String
        Dim Seleccion As Boolean = False
        Dim Apply As Boolean = False
        Dim CadenaEtiquetas As String = Nothing
        Dim Extension, Contenido As String

        ' Unticked rows are skipped, so every ticked row is printed. If no row is ticked, nothing
        ' prints and the "select at least one" message shows.
        For Count = 0 To DGDatos.Items.Count - 1 Step 1
            ' The selection checkbox is the second control in the grid's last cell, and the master
            ' label text is in the first cell.
            If CType(DGDatos.Items(Count).Cells(DGDatos.Columns.Count - 1).Controls.Item(1), CheckBox).Checked Then
                Seleccion = True
                EtiquetaMaestra = DGDatos.Items(Count).Cells(0).Text
                ' The same CadenaEtiquetas, Contenido and Extension variables are passed on every
                ' iteration. The loop stops at the first failed label, and that failure's message
                ' has already been shown.
                Apply = ImprimeEtiqueta(EtiquetaMaestra, CadenaEtiquetas, Contenido, Extension)
                If Not Apply Then
                    Exit For
                End If
            Else
                Continue For
            End If
        Next
        ' The file is generated only when at least one row was ticked and every label processed
        ' succeeded. It uses the Contenido and Extension left by the last ImprimeEtiqueta call.
        If Seleccion Then
            If Apply Then
                Apply = GeneraArchivo(Extension, Contenido)
                If Apply Then
                    Call refreshGrid()
                    Common_Class.DisplayMsg(Me, "Impresión de Etiquetas", "Exito en el proceso", False)
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, "Impresión de Etiquetas", "Seleccionar al menos una etiqueta", False)
        End If
    End Sub

End Class
