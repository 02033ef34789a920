''' <summary>
''' Shows an inventory-by-location report for one warehouse. On the first request Page_Load checks
''' the user's permission, then Inicializa copies the warehouse, state and location from the query
''' string and session into text boxes and builds a state list. refreshGrid then reads those boxes
''' back, runs the query and binds DGDatos. Inicializa must run before refreshGrid, because
''' refreshGrid converts txtIDEstadoInventario with CInt. Postbacks delete a cookie and re-validate,
''' but do not run the query again.
''' </summary>
Public Class inv_ReporteUbicacion
    Inherits System.Web.UI.Page

#Region " Declaraciones "
    ''' <summary>
    ''' State codes used both to choose the query and to build the state list. Counts 1-4 each have
    ''' an in-process code four higher (1 pairs with 5, 4 pairs with 8).
    ''' </summary>
    Enum EstadoInventario

        Todas = 0   'Todas
        PrimerConteo = 1
        SegundoConteo = 2
        TercerConteo = 3
        CuartoConteo = 4

        PrimerConteoEnProceso = 5
        SegundoConteoEnProceso = 6
        TercerConteoEnProceso = 7
        CuartoConteoEnProceso = 8


        Inventariada = 10
        EnProcesoAjuste = 11
        Ajustada = 12

    End Enum

#End Region

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtListaEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Metodos y Funciones Locales "

    '------------------------------------------------------------------------------------------------------------------------
    '   Function:   vistaGrid
    '   Tipo:       Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub vistaGrid(ByVal iEstadoInventario As Integer)

        'se hacen visibles las columnas generadas dinamicamente, para poder acceder a ella, estas van de la 15 a la 18
        Dim iColumnaActual As Integer
        ' All four count columns are shown first, so a column hidden by an earlier call does not
        ' stay hidden. The grid must have at least 19 columns, or these indexes fail.
        For iColumnaActual = 15 To 18
            DGDatos.Columns(iColumnaActual).Visible = True
        Next

        ' Column 14+n holds count n, so state n keeps columns 15 to 14+n visible. For example,
        ' state 2 hides 17 and 18 and shows 15-16. States 0, 4, 10 and 12 match no hiding case, so
        ' all four columns stay visible.
        Select Case iEstadoInventario

            Case 1
                DGDatos.Columns(16).Visible = False
                DGDatos.Columns(17).Visible = False
                DGDatos.Columns(18).Visible = False

            Case 2
                DGDatos.Columns(17).Visible = False
                DGDatos.Columns(18).Visible = False

            Case 3
                DGDatos.Columns(18).Visible = False

            Case 4
                'nada

        End Select

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   Function:   refreshGrid
    '   Tipo:       Sub
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub refreshGrid()

        Dim UbicacionI As New UbicacionInventario_Class
        Dim Err As Boolean

        Dim ds As DataSet

        UbicacionI.IDBodega = txtIDBodega.Text
        ' For state 0 this is an empty string, because Inicializa set the box to Nothing and a
        ' TextBox returns an empty string in that case.
        UbicacionI.ListaEstadoInventario = txtListaEstadoInventario.Text.Trim
        ' The location is set only when one was given, so the class otherwise keeps its own
        ' default for IDUbicacion.
        If Not txtIDUbicacion.Text = String.Empty Then
            UbicacionI.IDUbicacion = txtIDUbicacion.Text
        End If

        ' States 0, 4, 10 and 12 all use the fourth-count query, which matches vistaGrid leaving
        ' all four columns visible; the state list is what tells these cases apart. Codes 5-8 and
        ' 11 match no case, so ds stays Nothing.
        Select Case CInt(txtIDEstadoInventario.Text)
            Case EstadoInventario.Todas '0
                ds = UbicacionI.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.PrimerConteo '1
                ds = UbicacionI.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo1)
            Case EstadoInventario.SegundoConteo    '2
                ds = UbicacionI.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo2)
            Case EstadoInventario.TercerConteo     '3
                ds = UbicacionI.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo3)
            Case EstadoInventario.CuartoConteo    '4
                ds = UbicacionI.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.Inventariada     '10
                ds = UbicacionI.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.Ajustada     '12
                ds = UbicacionI.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
        End Select

        ' The class reports failure through its Err flag rather than an exception. On error the
        ' message is shown and the grid is not rebound, but the timestamp below is still updated.
        Err = UbicacionI.Err
        If Err Then
            Common_Class.DisplayError(Me, UbicacionI.ErrorStr, False)
        Else
            ' Columns are arranged before DataBind so the rendered grid uses the new visibility;
            ' the state text is converted to Integer when it is passed to vistaGrid.
            DGDatos.DataSource = ds
            'call the function to arrange the grid vista
            vistaGrid(txtIDEstadoInventario.Text)
            'Despliega la informacion
            DGDatos.DataBind()
        End If

        lblTimeStamp.Text = Now.ToString()
        UbicacionI = Nothing
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '   Function:   Inicializa
    '   Tipo:       Sub
    '   Proposito:  Recupera la informacion para DALC y la pasa a la pagina
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Inicializa()

        'Recupera la insformacion de la pagina web
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ' The warehouse name is looked up from the ID just read, so the header shows both.
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        ' The company ID is cast to Long from the session and then stored in the box as text.
        txtIDCompania.Text = CType(Session("Cia"), Long)
        txtNombreCompania.Text = CType(Session("CiaDesc"), String)

        txtIDEstadoInventario.Text = Page.Request.QueryString.Get("IDEstadoInventario")
        ' The name is looked up only for positive codes. A missing code becomes "0" so that the
        ' CInt calls below and in refreshGrid never receive an empty string.
        If Not txtIDEstadoInventario.Text = String.Empty AndAlso CInt(txtIDEstadoInventario.Text) > 0 Then
            txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(txtIDEstadoInventario.Text, EntidadC_Class.Entidad.EstadoInventario)
        Else
            txtNombreEstadoInventario.Text = "Todos los estados"
            If txtIDEstadoInventario.Text = String.Empty Then txtIDEstadoInventario.Text = "0"
        End If

        ' This builds the state filter for the query. Count N lists itself and its in-process
        ' code: stage 3 gives "3,7". Stage 10 gives "10", and stage 12 gives "11,12".
        Select Case CInt(txtIDEstadoInventario.Text)
            Case 0 'Todos='0' ,recuerda que viene '0,1,2,3,4'. Por tal motivo hay que dejar 0 el querystring.
                ' Setting Nothing leaves the box empty, so refreshGrid passes an empty state list
                ' for "all states".
                txtListaEstadoInventario.Text = Nothing

            Case 1 'Primer Conteo
                txtListaEstadoInventario.Text = EstadoInventario.PrimerConteo & "," & EstadoInventario.PrimerConteoEnProceso

            Case 2 'Segundo Conteo
                txtListaEstadoInventario.Text = EstadoInventario.SegundoConteo & "," & EstadoInventario.SegundoConteoEnProceso

            Case 3 'Tercer Conteo
                txtListaEstadoInventario.Text = EstadoInventario.TercerConteo & "," & EstadoInventario.TercerConteoEnProceso

            Case 4 'Cuatro conteo
                txtListaEstadoInventario.Text = EstadoInventario.CuartoConteo & "," & EstadoInventario.CuartoConteoEnProceso


            Case 10 'Inventariada
                ' Inventariada has no in-process partner, so the list holds only its own code.
                txtListaEstadoInventario.Text = EstadoInventario.Inventariada

            Case 12 'Ajustada
                ' The adjusted state pairs with 11, the code just below it, not with a code four
                ' higher as the counts do.
                txtListaEstadoInventario.Text = EstadoInventario.EnProcesoAjuste & "," & EstadoInventario.Ajustada

        End Select
        ' The location is read last; if it is missing, the box is empty and refreshGrid skips
        ' setting it.
        txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")

    End Sub

#End Region

#Region "Procedimientos de Eventos"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Sec As New Seguridad_Class

        ' On a postback the cookie is deleted before validation runs.
        If Page.IsPostBack Then Sec.EliminaCookie(Page)

        'Esta madre siempre va
        If Not Sec.Valida(User.Identity.Name, Session("Rol"), Modulos.Inventario, Submodulo_Inventario.Ubicaciones, Accion_Inventario.Visualizacion) Then
            ' Response.Redirect with one argument ends the response, so nothing below runs for a
            ' user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Sec is released only on the success path.
            Sec = Nothing
        End If

        ' Loading and querying happen only on the first request, so a postback does not run the
        ' query again.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name

            'Recupera la Informacion que se Envia
            Inicializa()

            'Despliega la informacion
            refreshGrid()


        End If
    End Sub
#End Region


End Class
