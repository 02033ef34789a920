' Shows the records returned by Ubicacion_Class.SeleccionaBuscaGeneral in a paged, sortable
' DataGrid, filtered by six chained dropdowns (Bodega, Nave, Area, Sector, Pasillo, Lado), each
' filled from the selections above it. On the first request Inicializa fills the chain top to
' bottom, preselecting values from the query string, and then the grid is bound. A change in any
' dropdown refills every list below it, in order, and rebinds the grid. The sort field and
' direction are kept in ViewState, while lblSort records which field the next header click should
' sort descending. The two refreshGrid overloads build the same filters and bind in the same way;
' they differ only in how the sort is chosen.
Imports System
Imports System.Data
Imports System.Web.UI.WebControls

''' <summary>
''' The page has no state fields of its own, so everything carried between postbacks lives in the
''' controls, ViewState and lblSort.
''' </summary>
Public Class comm_UbicacionDatos
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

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
    ''' Binds the grid with the last column sort (the default sort until one is chosen) and the
    ''' current dropdown filters.
    ''' </summary>
    Private Sub refreshGrid()
        Dim myObj As New Ubicacion_Class
        Dim dsDatos As DataSet

        ' Starts from IDUbicacion ascending until a column sort is picked, and paging or changing a
        ' filter keeps a column sort picked earlier. Until then lblSort is set so the next click on IDUbicacion
        ' sorts it descending.
        myObj.CampoOrdena = "IDUbicacion"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = myObj.CampoOrdena
        myObj.TipoOrdena = "ASC"
        ' The overload that takes a field always stores CampoOrdena and TipoOrdena together, so
        ' when the field is present the direction is present too.
        If ViewState("CampoOrdena") IsNot Nothing Then
            myObj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            myObj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' In VB an empty string equals Nothing, so an empty selection or an empty list leaves that
        ' filter property unset on myObj.
        If Me.ddlBodega.SelectedValue <> Nothing Then
            myObj.IDBodega = CInt(Me.ddlBodega.SelectedValue)
        End If
        If Me.ddlNave.SelectedValue <> Nothing Then
            myObj.IDNave = CInt(Me.ddlNave.SelectedValue)
        End If
        If Me.ddlArea.SelectedValue <> Nothing Then
            myObj.IDArea = CInt(Me.ddlArea.SelectedValue)
        End If
        If Me.ddlSector.SelectedValue <> Nothing Then
            myObj.IDSector = CInt(Me.ddlSector.SelectedValue)
        End If
        If Me.ddlPasillo.SelectedValue <> Nothing Then
            ' Pasillo keys are text, so this value is passed through without CInt.
            myObj.IDPasillo = Me.ddlPasillo.SelectedValue
        End If
        If Me.ddlLado.SelectedValue <> Nothing Then
            myObj.IDLado = CInt(Me.ddlLado.SelectedValue)
        End If

        ' If the Session value is missing, CInt converts it to 0.
        myObj.IDCompania = CInt(Session("Cia"))
        myObj.IDUsuario = Me.User.Identity.Name

        dsDatos = myObj.SeleccionaBuscaGeneral()
        ' On error the grid is not rebound, so the page shows the rows it rendered last.
        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsDatos
            ' DataBind throws when CurrentPageIndex is past the last page, for example when the
            ' user is on page index 3 and a new filter returns 15 rows at 10 per page (2 pages);
            ' the catch resets to the first page and binds again.
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        myObj = Nothing
        ' dsDatos stays Nothing when the object returned nothing, and this check keeps Dispose
        ' from being called on it.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Toggles the sort on each header click. With lblSort = "IDUbicacion", clicking IDUbicacion
    ''' clears lblSort and sorts DESC, and the next click sets it again and sorts ASC. Clicking any
    ''' other column always starts at ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim myObj As New Ubicacion_Class
        Dim dsDatos As DataSet

        myObj.CampoOrdena = _CampoOrdena
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            myObj.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            myObj.TipoOrdena = "ASC"
        End If
        ' Stored so that paging, applying the filter and changing a dropdown (all through
        ' refreshGrid()) keep this sort.
        ViewState("CampoOrdena") = myObj.CampoOrdena
        ViewState("TipoOrdena") = myObj.TipoOrdena

        ' This filter building duplicates the parameterless overload, and a change to one must be
        ' made in both.
        If Me.ddlBodega.SelectedValue <> Nothing Then
            myObj.IDBodega = CInt(Me.ddlBodega.SelectedValue)
        End If
        If Me.ddlNave.SelectedValue <> Nothing Then
            myObj.IDNave = CInt(Me.ddlNave.SelectedValue)
        End If
        If Me.ddlArea.SelectedValue <> Nothing Then
            myObj.IDArea = CInt(Me.ddlArea.SelectedValue)
        End If
        If Me.ddlSector.SelectedValue <> Nothing Then
            myObj.IDSector = CInt(Me.ddlSector.SelectedValue)
        End If
        If Me.ddlPasillo.SelectedValue <> Nothing Then
            myObj.IDPasillo = Me.ddlPasillo.SelectedValue
        End If
        If Me.ddlLado.SelectedValue <> Nothing Then
            myObj.IDLado = CInt(Me.ddlLado.SelectedValue)
        End If

        myObj.IDCompania = CInt(Session("Cia"))
        myObj.IDUsuario = Me.User.Identity.Name

        dsDatos = myObj.SeleccionaBuscaGeneral()
        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsDatos
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        myObj = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Every dropdown above Lado must hold a numeric selection, since CInt of an empty value
    ''' throws; an empty list just above leaves Lado empty. The other fillers keep the same rule
    ''' for their parents.
    ''' </summary>
    Private Sub LlenaComboLado()
        If Me.ddlPasillo.SelectedValue = Nothing Then
            Me.ddlLado.Items.Clear()
            Exit Sub
        End If
        Dim myObj As New Lado_Class

        myObj.IDBodega = CInt(Me.ddlBodega.SelectedValue)
        myObj.IDNave = CInt(Me.ddlNave.SelectedValue)
        myObj.IDArea = CInt(Me.ddlArea.SelectedValue)
        myObj.IDSector = CInt(Me.ddlSector.SelectedValue)
        myObj.IDPasillo = Me.ddlPasillo.SelectedValue
        ' CargaComboDB loads the list itself; on error the message is shown and the list is left
        ' as the call left it.
        myObj.CargaComboDB(Me.ddlLado)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If
        myObj = Nothing
    End Sub

    ''' <summary>
    ''' Only the direct parent is checked. The grandparents' CInt calls depend on the chain having
    ''' been filled top to bottom.
    ''' </summary>
    Private Sub LlenaComboPasillo()
        If Me.ddlSector.SelectedValue = Nothing Then
            ' Clearing here means the next filler's check finds an empty value, so calling the
            ' fillers in order empties every list below an empty level.
            Me.ddlPasillo.Items.Clear()
            Exit Sub
        End If
        Dim myObj As New Pasillo_Class

        myObj.IDBodega = CInt(Me.ddlBodega.SelectedValue)
        myObj.IDNave = CInt(Me.ddlNave.SelectedValue)
        myObj.IDArea = CInt(Me.ddlArea.SelectedValue)
        myObj.IDSector = CInt(Me.ddlSector.SelectedValue)
        myObj.CargaComboDB(Me.ddlPasillo)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If
        myObj = Nothing
    End Sub

    Private Sub LlenaComboSector()
        If Me.ddlArea.SelectedValue = Nothing Then
            Me.ddlSector.Items.Clear()
            Exit Sub
        End If
        Dim myObj As New Sector_Class

        myObj.IDBodega = CInt(Me.ddlBodega.SelectedValue)
        myObj.IDNave = CInt(Me.ddlNave.SelectedValue)
        myObj.IDArea = CInt(Me.ddlArea.SelectedValue)
        myObj.CargaComboDB(Me.ddlSector)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If
        myObj = Nothing
    End Sub

    Private Sub LlenaComboArea()
        If Me.ddlNave.SelectedValue = Nothing Then
            Me.ddlArea.Items.Clear()
            Exit Sub
        End If
        Dim myObj As New Area_Class

        myObj.IDBodega = CInt(Me.ddlBodega.SelectedValue)
        myObj.IDNave = CInt(Me.ddlNave.SelectedValue)
        myObj.CargaComboDB(Me.ddlArea)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If
        myObj = Nothing
    End Sub

    Private Sub LlenaComboNave()
        If Me.ddlBodega.SelectedValue = Nothing Then
            Me.ddlNave.Items.Clear()
            Exit Sub
        End If
        Dim myObj As New Nave_Class

        myObj.IDBodega = CInt(Me.ddlBodega.SelectedValue)
        myObj.CargaComboDB(Me.ddlNave)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If
        myObj = Nothing
    End Sub

    ''' <summary>
    ''' The top list depends on no other dropdown, only on the signed-in user and the company from
    ''' Session.
    ''' </summary>
    Private Sub LlenaComboBodega()
        Dim myObj As New UsuarioBodegaCompania_Class

        myObj.IDUsuario = Me.User.Identity.Name
        myObj.IDCompania = CLng(Session("Cia"))
        myObj.CargaComboDB(Me.ddlBodega)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            ' With no IDBodega in the query string, Get returns Nothing and CLng gives 0, so "0"
            ' is searched. The CLng round trip turns "007" into "7" so it matches the item value;
            ' a non-numeric value makes CLng throw.
            Me.ddlBodega.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlBodega, CStr(CLng(Me.Page.Request.QueryString.Get("IDBodega"))))
        End If
        myObj = Nothing
    End Sub

    Private Sub Inicializa()
        ' Each address preset is matched right after its list is filled, before the lists below
        ' it. IDPasillo is only trimmed because aisle keys are text.
        LlenaComboBodega()
        ' Each level is filled only when the level above has a value, so on a first load the lists
        ' below an empty level stay empty.
        If Me.ddlBodega.SelectedValue <> Nothing Then
            LlenaComboNave()
            If Me.Page.Request.QueryString.Get("IDNave") <> Nothing Then
                ' Unlike IDBodega, the lower presets are looked up only when present in the query
                ' string.
                Me.ddlNave.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlNave, CStr(CLng(Me.Page.Request.QueryString.Get("IDNave"))))
            End If
        End If
        If Me.ddlNave.SelectedValue <> Nothing Then
            LlenaComboArea()
            If Me.Page.Request.QueryString.Get("IDArea") <> Nothing Then
                Me.ddlArea.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlArea, CStr(CLng(Me.Page.Request.QueryString.Get("IDArea"))))
            End If
        End If
        If Me.ddlArea.SelectedValue <> Nothing Then
            LlenaComboSector()
            If Me.Page.Request.QueryString.Get("IDSector") <> Nothing Then
                Me.ddlSector.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlSector, CStr(CLng(Me.Page.Request.QueryString.Get("IDSector"))))
            End If
        End If
        If Me.ddlSector.SelectedValue <> Nothing Then
            LlenaComboPasillo()
            If Me.Page.Request.QueryString.Get("IDPasillo") <> Nothing Then
                Me.ddlPasillo.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlPasillo, Trim(Me.Page.Request.QueryString.Get("IDPasillo")))
            End If
        End If
        If Me.ddlPasillo.SelectedValue <> Nothing Then
            LlenaComboLado()
            If Me.Page.Request.QueryString.Get("IDLado") <> Nothing Then
                Me.ddlLado.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlLado, CStr(CLng(Me.Page.Request.QueryString.Get("IDLado"))))
            End If
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On postbacks the lists and grid come back from view state, and only the event handlers
        ' below refill or rebind them.
        If Not Page.IsPostBack Then
            Inicializa()
            Me.refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Rebinds with the current dropdown selections and the stored sort.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' SortExpression is the clicked column's sort field, and it is passed as the field to
        ' toggle.
        Me.refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page must be set before binding. The refresh also keeps the last column
        ' sort.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' The order matters: each filler reads the selection that the call before it has just loaded,
    ''' so a reordering would read stale parent values.
    ''' </summary>
    Private Sub ddlBodega_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlBodega.SelectedIndexChanged
        LlenaComboNave()
        LlenaComboArea()
        LlenaComboSector()
        LlenaComboPasillo()
        LlenaComboLado()
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' As above, starting one level down; the lists above keep their selections.
    ''' </summary>
    Private Sub ddlNave_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlNave.SelectedIndexChanged
        LlenaComboArea()
        LlenaComboSector()
        LlenaComboPasillo()
        LlenaComboLado()
        Me.refreshGrid()
    End Sub

    Private Sub ddlArea_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlArea.SelectedIndexChanged
        LlenaComboSector()
        LlenaComboPasillo()
        LlenaComboLado()
        Me.refreshGrid()
    End Sub

    Private Sub ddlSector_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlSector.SelectedIndexChanged
        LlenaComboPasillo()
        LlenaComboLado()
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' Only Lado depends on Pasillo, so only Lado is refilled before rebinding.
    ''' </summary>
    Private Sub ddlPasillo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlPasillo.SelectedIndexChanged
        LlenaComboLado()
        Me.refreshGrid()
    End Sub

    Private Sub ddlLado_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlLado.SelectedIndexChanged
        ' Lado has no dependent list, so only the grid is rebound.
        Me.refreshGrid()
    End Sub

End Class
