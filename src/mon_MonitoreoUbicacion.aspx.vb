' Lists the storage locations of the session's company in a grid, filtered by Bodega, Nave, Area,
' Sector, Pasillo, Lado and Ubicacion ids, and shows the detail of a single location when one is
' chosen. Page_Load checks page access on every request. On first load, InicializaForma fills the
' filter boxes from the query string, looks up their names, checks warehouse permission and binds
' the grid. Later postbacks from the filter button, column sort, paging and the paging checkbox
' all go through AplicaFiltro, which rebinds through one of the two refreshGrid overloads. The
' chosen sort column and direction persist in ViewState("CampoOrdena") and
' ViewState("TipoOrdena"), while lblSort remembers the last ascending click so that a repeated
' click flips to DESC.
Imports System.Data
Imports System.Web
Imports System.Web.Mail
Imports System.Array
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoUbicacion : Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each ID box is both a filter input and the key used to look up the text in its matching
    ''' Nombre box. The ...U boxes, txtPosX, txtPosY and txtCapacidad only display the single
    ''' location read by Coordenadas.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNaveU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAreaU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSectorU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasilloU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLadoU As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Columns 0 and 1 are shown only while no warehouse filter is set (see VisualizaBodega), and
    ''' the footer places its record count to match.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression of the last ascending click, or empty after a repeated click
    ''' turned the order to DESC; refreshGrid(String) compares against it.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasillo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Toggles DGDatos.AllowPaging; it is re-enabled before every bind and handed to
    ''' Common_Class.RevisaTamanoGrid together with the grid.
    ''' </summary>
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'NOTA: el Diseñador de Web Forms requiere esta llamada de método
    'No la modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración de marcador de posición.
    'No la elimine ni la mueva.
    Private designerPlaceholderDeclaration As System.Object

#End Region


#Region " Rutinas Generales "

    ''' <summary>
    ''' Shows the first two grid columns when the warehouse box is empty and hides them when it
    ''' holds a value. In VB, comparing a String to Nothing with = is also true for an empty string,
    ''' so a blank box counts as no filter.
    ''' </summary>
    Private Sub VisualizaBodega()
        If Me.txtIDBodega.Text = Nothing Then
            DGDatos.Columns(0).Visible = True
            DGDatos.Columns(1).Visible = True
        Else
            DGDatos.Columns(0).Visible = False
            DGDatos.Columns(1).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rebinds the grid with the current filter boxes and the sort saved in ViewState. When no sort
    ''' was ever chosen, it orders by warehouse and then location, ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oCta As New Ubicacion_Class
        Dim lds As DataSet

        ' The default order is written to lblSort, so the first column click after this always
        ' sorts ASC. Paging, the checkbox and the filter button all come back here and keep any
        ' column sort.
        oCta.CampoOrdena = "U.IDBodega, U.IDUbicacion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oCta.CampoOrdena
        oCta.TipoOrdena = "ASC"
        ' ViewState holds the column name already mapped for the query (e.g. U.IDNave), not the
        ' grid's sort expression, so it is passed on unchanged.
        If ViewState("CampoOrdena") IsNot Nothing Then
            oCta.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oCta.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' se asigna el contenido de la forma a la clase
        If Me.txtIDBodega.Text <> Nothing Then oCta.IDBodega = CLng(Me.txtIDBodega.Text)
        ' Each filter is copied only when its box is non-empty. CLng and CInt raise an exception
        ' on non-numeric text, and nothing in this method handles it.
        If Me.txtIDNave.Text <> Nothing Then oCta.IDNave = CLng(Me.txtIDNave.Text)
        If Me.txtIDArea.Text <> Nothing Then oCta.IDArea = CLng(Me.txtIDArea.Text)
        If Me.txtIDSector.Text <> Nothing Then oCta.IDSector = CLng(Me.txtIDSector.Text)
        ' Pasillo is kept as trimmed text, unlike the numeric levels; Lado is trimmed before CInt.
        If Me.txtIDPasillo.Text <> Nothing Then oCta.IDPasillo = CStr(Me.txtIDPasillo.Text.Trim)
        If Me.txtIDLado.Text <> Nothing Then oCta.IDLado = CInt(Me.txtIDLado.Text.Trim)
        If Me.txtIDUbicacion.Text <> Nothing Then oCta.IDUbicacion = CLng(Me.txtIDUbicacion.Text)
        ' The company always comes from the session, never from the form, and the user name goes
        ' along with the query.
        oCta.IDCompania = CInt(Session("Cia"))
        oCta.IDUsuario = User.Identity.Name

        ' se obtiene el dataset pedido 
        lds = oCta.SeleccionaBuscaGeneral()
        ' On a data error the grid is not rebound; only the message is displayed.
        If Not oCta.Err Then
            DGDatos.DataSource = lds
            ' If DataBind fails, for example because CurrentPageIndex 5 is kept after a narrower
            ' filter leaves only 2 pages, the catch retries from page 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' An empty result is rebound with no source so the grid renders blank. Otherwise
                ' the warehouse columns are shown or hidden to match the filter.
                If DGDatos.Items.Count > 0 Then VisualizaBodega() Else DGDatos.DataSource = Nothing : DGDatos.DataBind()
            End Try
        Else
            Common_Class.DisplayError(Me, oCta.ErrorStr, False)
        End If

        ' Every call runs a new query, so the DataSet is not kept beyond this bind.
        oCta = Nothing
        If Not lds Is Nothing Then
            lds.Dispose()
            lds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Works like refreshGrid(), but first maps the clicked column's sort expression to its
    ''' U.-prefixed column and toggles the direction. It then stores both in ViewState so that later
    ''' paging, filtering and checkbox postbacks keep this order.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oCta As New Ubicacion_Class
        Dim lds As DataSet

        ' se asignan los atributos que se van a querer ordenar
        Select Case _CampoOrdena
            Case "IDBodega"
                oCta.CampoOrdena = "U.IDBodega"
            Case "IDUbicacion"
                oCta.CampoOrdena = "U.IDUbicacion"
            Case "IDNave"
                oCta.CampoOrdena = "U.IDNave"
            Case "IDArea"
                oCta.CampoOrdena = "U.IDArea"
            Case "IDSector"
                oCta.CampoOrdena = "U.IDSector"
            Case "IDPasillo"
                oCta.CampoOrdena = "U.IDPasillo"
            Case "IDLado"
                oCta.CampoOrdena = "U.IDLado"
            Case "IDUsoUbicacion"
                oCta.CampoOrdena = "U.IDUsoUbicacion"
            Case "IDTipoUbicacion"
                oCta.CampoOrdena = "U.IDTipoUbicacion"
            Case "IDEstadoUbicacion"
                oCta.CampoOrdena = "U.IDEstadoUbicacion"
            ' Unlisted expressions reach the query unchanged, so a grid column's SortExpression
            ' must already be a valid ordering term.
            Case Else
                oCta.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking IDNave sets lblSort to IDNave and sorts ASC. Clicking IDNave again matches,
        ' clears lblSort and sorts DESC. A third click no longer matches, so it sorts ASC again.
        ' Clicking a different column always starts at ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oCta.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oCta.TipoOrdena = "ASC"
        End If
        ' Saved after the toggle so that refreshGrid() reproduces this exact order on every later
        ' postback.
        ViewState("CampoOrdena") = oCta.CampoOrdena
        ViewState("TipoOrdena") = oCta.TipoOrdena

        ' se asigna el contenido de la forma a la clase
        If Me.txtIDBodega.Text <> Nothing Then oCta.IDBodega = CLng(Me.txtIDBodega.Text)
        If Me.txtIDNave.Text <> Nothing Then oCta.IDNave = CLng(Me.txtIDNave.Text)
        If Me.txtIDArea.Text <> Nothing Then oCta.IDArea = CLng(Me.txtIDArea.Text)
        If Me.txtIDSector.Text <> Nothing Then oCta.IDSector = CLng(Me.txtIDSector.Text)
        If Me.txtIDPasillo.Text <> Nothing Then oCta.IDPasillo = CStr(Me.txtIDPasillo.Text.Trim)
        If Me.txtIDLado.Text <> Nothing Then oCta.IDLado = CInt(Me.txtIDLado.Text.Trim)
        If Me.txtIDUbicacion.Text <> Nothing Then oCta.IDUbicacion = CLng(Me.txtIDUbicacion.Text)
        oCta.IDCompania = CInt(Session("Cia"))
        oCta.IDUsuario = User.Identity.Name

        ' se obtiene el dataset pedido
        lds = oCta.SeleccionaBuscaGeneral()
        ' Error display, the page-0 retry and the blank-result handling are the same as in
        ' refreshGrid().
        If Not oCta.Err Then
            DGDatos.DataSource = lds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then VisualizaBodega() Else DGDatos.DataSource = Nothing : DGDatos.DataBind()
            End Try
        Else
            Common_Class.DisplayError(Me, oCta.ErrorStr, False)
        End If

        oCta = Nothing
        If Not lds Is Nothing Then
            lds.Dispose()
            lds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Empties the single-location detail boxes so that coordinates from an earlier lookup do not
    ''' stay on screen when no location is selected or access is refused.
    ''' </summary>
    Private Sub LimpiaCoordenadas()
        Me.txtIDNaveU.Text = Nothing
        Me.txtIDAreaU.Text = Nothing
        Me.txtIDSectorU.Text = Nothing
        Me.txtIDPasilloU.Text = Nothing
        Me.txtIDLadoU.Text = Nothing
        Me.txtPosX.Text = Nothing
        Me.txtPosY.Text = Nothing
        Me.txtCapacidad.Text = Nothing
    End Sub

    ''' <summary>
    ''' Reads one location by warehouse and location id. SeleccionaProceso fills the object's own
    ''' properties rather than returning data, and those are copied into the detail boxes. Both
    ''' boxes go through CLng, so both must hold numbers.
    ''' </summary>
    Private Sub Coordenadas()
        Dim oCta As New Ubicacion_Class

        ' se asignan los atributos que se van a querer seleccionar
        oCta.IDBodega = CLng(Me.txtIDBodega.Text)
        oCta.IDUbicacion = CLng(Me.txtIDUbicacion.Text)
        ' se obtiene el dataset pedido
        oCta.SeleccionaProceso()
        ' On error the detail boxes keep whatever they held before.
        If Not oCta.Err Then
            Me.txtIDNaveU.Text = CStr(oCta.IDNave)
            Me.txtIDAreaU.Text = CStr(oCta.IDArea)
            Me.txtIDSectorU.Text = CStr(oCta.IDSector)
            Me.txtIDPasilloU.Text = CStr(oCta.IDPasillo)
            Me.txtIDLadoU.Text = CStr(oCta.IDLado)
            Me.txtPosX.Text = CStr(oCta.PosX)
            Me.txtPosY.Text = CStr(oCta.PosY)
            Me.txtCapacidad.Text = CStr(oCta.Capacidad)
        Else
            Common_Class.DisplayError(Me, oCta.ErrorStr, False)
        End If
        oCta = Nothing
    End Sub

    ''' <summary>
    ''' Postback entry point. It rechecks warehouse access, refreshes the name beside each id, loads
    ''' or clears the location detail, and rebinds with either the saved sort or a newly clicked
    ''' column. A non-empty _AccOK is treated as a refusal message.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        Dim _AccOK As String

        ' revisa que el usuario tenga permiso de ver información de esta bodega
        If Trim(Me.txtIDBodega.Text) <> Nothing Then
            Me.txtNombreBodega.Text = CStr(Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text)))
            ' The result is read as a message: Nothing or an empty string lets the grid load, and
            ' anything else is displayed as an error.
            _AccOK = General_Module.ValidaPermisoBodega(CLng(Me.txtIDBodega.Text), CLng(Session("Cia")), User.Identity.Name)
        Else
            _AccOK = Nothing
            Me.txtNombreBodega.Text = Nothing
        End If

        ' Each name is looked up only when both its own id and the warehouse id are present.
        ' Parent levels are passed through SSi before CLng, so a blank parent box does not reach
        ' CLng directly.
        If Me.txtIDNave.Text = Nothing OrElse Trim(Me.txtIDBodega.Text) = Nothing Then
            Me.txtNombreNave.Text = Nothing
        Else
            Me.txtNombreNave.Text = CStr(Nave_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(Me.txtIDNave.Text)))
        End If
        If Me.txtIDArea.Text = Nothing OrElse Trim(Me.txtIDBodega.Text) = Nothing Then
            Me.txtNombreArea.Text = Nothing
        Else
            Me.txtNombreArea.Text = CStr(Area_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(Me.txtIDArea.Text)))
        End If
        If Me.txtIDSector.Text = Nothing OrElse Trim(Me.txtIDBodega.Text) = Nothing Then
            Me.txtNombreSector.Text = Nothing
        Else
            Me.txtNombreSector.Text = CStr(Sector_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(SSi(Me.txtIDArea.Text, Nothing, Me.txtIDArea.Text)), CLng(Me.txtIDSector.Text)))
        End If
        If Me.txtIDPasillo.Text = Nothing OrElse Trim(Me.txtIDBodega.Text) = Nothing Then
            Me.txtNombrePasillo.Text = Nothing
        Else
            Me.txtNombrePasillo.Text = CStr(Pasillo_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(SSi(Me.txtIDArea.Text, Nothing, Me.txtIDArea.Text)), CLng(SSi(Me.txtIDSector.Text, Nothing, Me.txtIDSector.Text)), CStr(Me.txtIDPasillo.Text.Trim)))
        End If
        ' Detail boxes are filled only for a specific location the user may see; in every other
        ' case they are cleared.
        If Me.txtIDUbicacion.Text <> Nothing AndAlso _AccOK = Nothing Then
            Coordenadas()
        Else
            LimpiaCoordenadas()
        End If

        If _AccOK = Nothing Then
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            ' A refusal resets to page 0 and unbinds the grid, so rows from a previously allowed
            ' warehouse do not remain visible.
            DGDatos.CurrentPageIndex = 0 : DGDatos.DataSource = Nothing : DGDatos.DataBind()
            Common_Class.DisplayError(Me, _AccOK, False)
        End If
    End Sub

    Private Sub InicializaForma()
        '****************************************************************
        '*  Descripcion: Esta sub inicializa la forma con los parametros recibidos
        '*  Origen:      mon_MonitoreoUbicacion.aspx
        '*  Llamado por: Page_Load
        '*  Llama a:     Bodega_Class.readIndex()
        '*               General_Module.SSi()
        '*               Nave_Class.readIndex()
        '*               Area_Class.readIndex()
        '*               Sector_Class.readIndex()
        '*               Pasillo_Class.readIndex()
        '*               Coordenadas()
        '*               refreshGrid()
        '*  Fecha de creacion: 23 de Marzo del 2011
        '*****************************************************************
        Dim _AccOK As String

        ' The company shown comes from the same session Cia value used for queries and permission
        ' checks.
        Me.txtIDCompania.Text = CStr(Session("Cia"))
        Me.txtNombreCompania.Text = CStr(Session("CiaDesc"))
        'Item seleccionado de los parametros
        Me.txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ' Everything below depends on IDBodega being in the query string; without it no name,
        ' detail or grid is loaded until the filter button is used. Lado is only read into its
        ' box, since it has no name to look up.
        If Me.txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = CStr(Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text)))
            ' revisa que el usuario tenga permiso de ver información de esta bodega
            _AccOK = General_Module.ValidaPermisoBodega(CLng(Me.txtIDBodega.Text), CLng(Session("Cia")), User.Identity.Name)
            ' revisa si el filtro es por nave
            Me.txtIDNave.Text = Page.Request.QueryString.Get("IDNave")
            If Me.txtIDNave.Text <> Nothing Then
                Me.txtNombreNave.Text = CStr(Nave_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(Me.txtIDNave.Text)))
            End If
            ' revisa si el filtro es por area
            Me.txtIDArea.Text = Page.Request.QueryString.Get("IDArea")
            If Me.txtIDArea.Text <> Nothing Then
                Me.txtNombreArea.Text = CStr(Area_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(Me.txtIDArea.Text)))
            End If
            ' revisa si el filtro es por sector
            Me.txtIDSector.Text = Page.Request.QueryString.Get("IDSector")
            If Me.txtIDSector.Text <> Nothing Then
                Me.txtNombreSector.Text = CStr(Sector_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(SSi(Me.txtIDArea.Text, Nothing, Me.txtIDArea.Text)), CLng(Me.txtIDSector.Text)))
            End If
            ' revisa si el filtro es por pasillo
            Me.txtIDPasillo.Text = Page.Request.QueryString.Get("IDPasillo")
            If Me.txtIDPasillo.Text <> Nothing Then
                Me.txtNombrePasillo.Text = CStr(Pasillo_Class.readIndex(CLng(Me.txtIDBodega.Text), CLng(SSi(Me.txtIDNave.Text, Nothing, Me.txtIDNave.Text)), CLng(SSi(Me.txtIDArea.Text, Nothing, Me.txtIDArea.Text)), CLng(SSi(Me.txtIDSector.Text, Nothing, Me.txtIDSector.Text)), CStr(Me.txtIDPasillo.Text.Trim)))
            End If
            ' revisa si el filtro es por lado
            Me.txtIDLado.Text = Page.Request.QueryString.Get("IDLado")

            ' revisa si el filtro es por ubicacion
            Me.txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
            If Me.txtIDUbicacion.Text <> Nothing AndAlso _AccOK = Nothing Then
                Coordenadas()
            End If

            ' invoca al refresh del grid
            If _AccOK = Nothing Then
                refreshGrid()
            Else
                ' On refusal only the message appears, and the grid is not bound on first load.
                Common_Class.DisplayError(Me, _AccOK, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs on first loads and postbacks alike, so access is checked again before any event handler
    ''' acts. A failed check redirects, and Response.Redirect ends the current request.
    ''' </summary>
    Private Sub ValidaPermisos()
        '*******************************************************************************************
        '*  Descripcion: Esta sub válida que el usuario tenga acceso al pagina
        '                 mon_MonitoreoUbicacion.aspx
        '*  Origen:      mon_MonitoreoUbicacion.aspx
        '*  Llamado por: Page_Load
        '*  Llama a:     No llama a otras subs o funciones
        '*  Fecha de creacion: 22 de Marzo del 2011
        '*******************************************************************************************
        Dim sCmd As New Seguridad_Class
        ' si esta postback, remueve la cookie del file de seguridad
        If Me.Page.IsPostBack Then
            sCmd.EliminaCookie(Me.Page)
        End If
        ' checa si el usuario tiene acceso a esta página
        If Not sCmd.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 40) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        sCmd = Nothing
    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Button, sort, paging and checkbox handlers run after Load, so on postback they read the
    ''' filter boxes as restored from view state and posted values rather than the query string.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            ' asignacion de valores
            Me.lblUsuario.Text = User.Identity.Name
            'Carga de Variables en Item
            InicializaForma()
        End If

    End Sub
    ' ---------------------------------------------------------------------------------------
    ' -- Aplica el filtro de ubicaciones de la compania
    ' ---------------------------------------------------------------------------------------
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The clicked SortExpression goes through AplicaFiltro, so permission and names are rechecked
    ''' before refreshGrid(String) toggles the direction.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new index is set before rebinding; if the result has shrunk meanwhile, refreshGrid falls
    ''' back to page 0.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer is created after the item rows during DataBind, so DGDatos.Items.Count holds the
    ''' rows of the current page only, not the whole result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Uses the same test as VisualizaBodega, which hides columns 0 and 1 when a
                ' warehouse is set. The label therefore goes to cells 2 and 3 in that case and to
                ' cells 0 and 1 otherwise.
                If Me.txtIDBodega.Text <> Nothing Then
                    ' en caso de que se que sean los registros de una bodega especifica
                    e.Item.Cells(2).Text = "Registros:"
                    e.Item.Cells(3).Text = DGDatos.Items.Count.ToString
                Else
                    ' en caso de que se que sean todos los registros de la compana
                    e.Item.Cells(0).Text = "Registros:"
                    e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                End If
        End Select
    End Sub

    ''' <summary>
    ''' AllowPaging is changed before AplicaFiltro rebinds, so the new setting takes effect on this
    ''' same postback.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()
    End Sub

#End Region

End Class
