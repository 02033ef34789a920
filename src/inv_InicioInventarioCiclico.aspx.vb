' Lists the inventory locations of a warehouse, filtered by the nave, area, sector, pasillo, lado
' and ubicacion text boxes, and starts a cyclic inventory on the locations checked in the grid.
' The filter button, paging, the pagination checkbox and the start-type radio list all go through
' AplicaFiltro, which fills the name and coordinate boxes and then rebinds the grid. Header clicks
' go to the refreshGrid overload that takes a sort expression. The chosen sort column and
' direction are kept in ViewState and lblSort, so later rebinds keep them. Accepting the selection
' calls InicioInventarioCiclico once per checked row, passes one transaction object by reference
' through every call, and ends with one closing call.
Option Explicit On
Imports Proceso.Inventario_Class
Partial Class inv_InicioInventarioCiclico
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Its single value is sent as the IDEstadoInventario filter when the first start-type option
    ''' is selected.
    ''' </summary>
    Private Enum EstadoInventario
        AjusteInventarioTerminado = 12
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid with the sort saved in ViewState, or the default order when none is saved.
    ''' txtIDBodega is always converted with CLng, so an empty or non-numeric warehouse throws
    ''' before the query runs.
    ''' </summary>
    Private Sub refreshGrid()

        Dim ubic As New UbicacionInventario_Class
        Dim ds As DataSet

        With ubic

            ' This default order is also stored in lblSort. It never equals a column
            ' SortExpression, so the first header click after a filter always sorts ascending while no column sort was chosen.
            .CampoOrdena = "U.IDBodega, U.IDUbicacion"
            ' lblSort is reset only while no column sort is saved, so after a header click it
            ' keeps the value the toggle in the other overload depends on.
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = ubic.CampoOrdena
            .TipoOrdena = "ASC"
            ' These ViewState keys are written only by the overload that takes a sort expression.
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If

            .IDBodega = CLng(txtIDBodega.Text)
            ' In VB a string compared with Nothing is compared as an empty string, so an empty box
            ' leaves that filter unset on the query object.
            If Not txtIDNave.Text = Nothing Then
                .IDNave = CLng(txtIDNave.Text)
            End If
            If Not txtIDArea.Text = Nothing Then
                .IDArea = CLng(txtIDArea.Text)
            End If
            If Not txtIDSector.Text = Nothing Then
                .IDSector = CLng(txtIDSector.Text)
            End If
            If Not txtIDPasillo.Text = Nothing Then
                ' Pasillo stays a trimmed string, while every other level is converted to a number
                ' and IDLado to an Integer.
                .IDPasillo = txtIDPasillo.Text.Trim
            End If
            If Not txtIDLado.Text = Nothing Then
                .IDLado = CInt(txtIDLado.Text.Trim)
            End If
            If Not txtIDUbicacion.Text = Nothing Then
                .IDUbicacion = CLng(txtIDUbicacion.Text)
            End If

            ' Index 0 adds the state filter; any other index, including -1 when nothing is
            ' selected, leaves the state unfiltered.
            If rblTipoInicio.SelectedIndex = 0 Then
                .IDEstadoInventario = EstadoInventario.AjusteInventarioTerminado
            End If

            ds = .Selecciona(UbicacionInventario_Class.OpcionConsulta.InicioInventario)

            ' On a query error the grid is not rebound and keeps its previous rows.
            If .Err Then
                DisplayError(Me, .ErrorStr)
            Else
                DGDatos.DataSource = ds
                ' With paging on, DataBind throws when CurrentPageIndex is past the new page count
                ' (for example page 5 is shown and the new filter yields 2 pages); the catch
                ' returns to the first page and binds again.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                End Try
            End If
        End With
        ubic = Nothing
    End Sub

    ''' <summary>
    ''' Maps a header sort expression to the column name with the U. prefix; any expression not
    ''' listed is used unchanged. Clicking the same header repeatedly alternates: the first click
    ''' sets lblSort to IDNave with ASC, the second matches lblSort, clears it and uses DESC, and
    ''' the third sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim ubic As New UbicacionInventario_Class
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                ubic.CampoOrdena = "U.IDBodega"

            Case "IDUbicacion"
                ubic.CampoOrdena = "U.IDUbicacion"

            Case "IDNave"
                ubic.CampoOrdena = "U.IDNave"
            Case "IDArea"
                ubic.CampoOrdena = "U.IDArea"
            Case "IDSector"
                ubic.CampoOrdena = "U.IDSector"
            Case "IDPasillo"
                ubic.CampoOrdena = "U.IDPasillo"
            Case "IDLado"
                ubic.CampoOrdena = "U.IDLado"
            Case "IDUsoUbicacion"
                ubic.CampoOrdena = "U.IDUsoUbicacion"
            Case "IDTipoUbicacion"
                ubic.CampoOrdena = "U.IDTipoUbicacion"
            Case "IDEstadoUbicacion"
                ubic.CampoOrdena = "U.IDEstadoUbicacion"

            Case Else
                ubic.CampoOrdena = _CampoOrdena
        End Select

        ' The comparison uses the raw header expression, not the mapped column, because lblSort
        ' stores the raw expression.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ubic.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ubic.TipoOrdena = "ASC"
        End If
        ' The mapped column and direction are saved so the parameterless refreshGrid reuses them
        ' after paging, filtering or accepting.
        ViewState("CampoOrdena") = ubic.CampoOrdena
        ViewState("TipoOrdena") = ubic.TipoOrdena

        With ubic
            .IDBodega = CLng(txtIDBodega.Text)
            If Not txtIDNave.Text = Nothing Then
                .IDNave = CLng(txtIDNave.Text)
            End If
            If Not txtIDArea.Text = Nothing Then
                .IDArea = CLng(txtIDArea.Text)
            End If
            If Not txtIDSector.Text = Nothing Then
                .IDSector = CLng(txtIDSector.Text)
            End If
            If Not txtIDPasillo.Text = Nothing Then
                .IDPasillo = txtIDPasillo.Text.Trim
            End If
            If Not txtIDLado.Text = Nothing Then
                .IDLado = CInt(txtIDLado.Text.Trim)
            End If
            If Not txtIDUbicacion.Text = Nothing Then
                .IDUbicacion = CLng(txtIDUbicacion.Text)
            End If
            If rblTipoInicio.SelectedIndex = 0 Then
                .IDEstadoInventario = EstadoInventario.AjusteInventarioTerminado
            End If


            ds = .Selecciona(UbicacionInventario_Class.OpcionConsulta.InicioInventario)

            If .Err Then
                DisplayError(Me, .ErrorStr)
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
        End With
        ubic = Nothing

    End Sub

    ''' <summary>
    ''' Looks up the user assigned to the location, then calls IniciaInventarioCiclico with the
    ''' warehouse, location, start and end flags, and the transaction object by reference, so
    ''' cmdAceptar can pass the same object through a sequence of calls. Returns False after showing
    ''' the error when the call sets Err.
    ''' </summary>
    Private Function InicioInventarioCiclico(ByVal _IDUbicacion As Long, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim invent As New Inventario_Class
        Dim idbodega As Integer

        ' The CLng result is narrowed into an Integer, so a warehouse ID above 2,147,483,647
        ' raises an OverflowException.
        idbodega = CLng(txtIDBodega.Text)
        invent.IDUsuario = RegresaUsuario(_IDUbicacion)


        invent.IniciaInventarioCiclico(idbodega, _IDUbicacion, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If invent.Err Then
            DisplayError(Me, invent.ErrorStr)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the first value of IDUsuario1 from the UbicacionInventario row for this warehouse
    ''' and location. The numeric IDs are concatenated into the SQL text, and NOLOCK reads without
    ''' taking shared locks.
    ''' </summary>
    Private Function RegresaUsuario(ByVal _IDUbicacion As Long) As String
        Dim dbnew As New DBNew_Class
        Dim SQL As String = Nothing
        Dim IDBodega As Integer

        IDBodega = CLng(txtIDBodega.Text)

        SQL = "select IDUsuario1 from UbicacionInventario (NOLOCK) where IDBodega=" & IDBodega & " and IDUbicacion=" & _IDUbicacion

        Return dbnew.ObtienePrimerDato(SQL)

    End Function

    ''' <summary>
    ''' Clears the location detail boxes when the filter has no single location.
    ''' </summary>
    Private Sub LimpiaCoordenadas()
        txtIDNaveU.Text = Nothing
        txtIDAreaU.Text = Nothing
        txtIDSectorU.Text = Nothing
        txtIDPasilloU.Text = Nothing
        txtIDLadoU.Text = Nothing
        txtPosX.Text = Nothing
        txtPosY.Text = Nothing
        txtCapacidad.Text = Nothing
    End Sub

    ''' <summary>
    ''' Loads one location by warehouse and location ID and copies its coordinates and capacity into
    ''' the detail boxes; on error the boxes keep their previous values.
    ''' </summary>
    Private Sub Coordenadas()

        Dim ubic As New Ubicacion_Class

        With ubic
            .IDBodega = CLng(txtIDBodega.Text)
            .IDUbicacion = CLng(txtIDUbicacion.Text)

            .SeleccionaProceso()

            If Not .Err Then
                txtIDNaveU.Text = .IDNave
                txtIDAreaU.Text = .IDArea
                txtIDSectorU.Text = .IDSector
                txtIDPasilloU.Text = .IDPasillo
                txtIDLadoU.Text = .IDLado
                txtPosX.Text = .PosX
                txtPosY.Text = .PosY
                txtCapacidad.Text = .Capacidad
            Else
                DisplayError(Me, .ErrorStr)
            End If
        End With
        ubic = Nothing

    End Sub

    ''' <summary>
    ''' Each level's name is looked up only when that level's box has a value, keyed by the
    ''' warehouse and the higher levels. Then the location details are filled or cleared, and the
    ''' grid is rebound last.
    ''' </summary>
    Private Sub AplicaFiltro()

        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        If Not txtIDNave.Text = Nothing Then
            txtNombreNave.Text = Nave_Class.readIndex(CLng(txtIDBodega.Text), CLng(txtIDNave.Text))
        Else
            txtNombreNave.Text = Nothing
        End If
        If Not txtIDArea.Text = Nothing Then
            txtNombreArea.Text = Area_Class.readIndex(CLng(txtIDBodega.Text), CLng(General_Module.SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(txtIDArea.Text))
        Else
            txtNombreArea.Text = Nothing
        End If
        If Not txtIDSector.Text = Nothing Then
            txtNombreSector.Text = Sector_Class.readIndex(CLng(txtIDBodega.Text), CLng(General_Module.SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(General_Module.SSi(txtIDArea.Text, Nothing, txtIDArea.Text)), CLng(txtIDSector.Text))
        Else
            txtNombreSector.Text = Nothing
        End If
        If Not txtIDPasillo.Text = Nothing Then
            txtNombrePasillo.Text = Pasillo_Class.readIndex(CLng(txtIDBodega.Text), CLng(General_Module.SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(General_Module.SSi(txtIDArea.Text, Nothing, txtIDArea.Text)), CLng(General_Module.SSi(txtIDSector.Text, Nothing, txtIDSector.Text)), txtIDPasillo.Text.Trim)
        Else
            txtNombrePasillo.Text = Nothing
        End If

        If Not txtIDUbicacion.Text = Nothing Then
            Coordenadas()
        Else
            LimpiaCoordenadas()
        End If

        refreshGrid()

    End Sub

    ''' <summary>
    ''' On a postback the cookie is deleted before checking. A user without execute rights is
    ''' redirected, and Response.Redirect ends the response, so the rest of the request does not
    ''' run. For other users, a second check with the extra argument 5 decides whether the filter
    ''' button is visible.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class
        If Page.IsPostBack Then
            seg.EliminaCookie(Page)
        End If

        If Not seg.Valida(User.Identity.Name, Session.Item("Rol"), Proceso.Enums.ModulesDralanixSistemV3.Inventario, Proceso.Enums.SMOpciones.Ejecucion, Proceso.Enums.SubMenu_Inventario.InicioInventarioCiclico) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAplicaFiltro.Visible = seg.Valida(User.Identity.Name, Session.Item("Rol"), Proceso.Enums.ModulesDralanixSistemV3.Inventario, Proceso.Enums.SMOpciones.Ejecucion, Proceso.Enums.SubMenu_Inventario.InicioInventarioCiclico, 5)

        End If
        seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Runs first on every request, postbacks included, before any handler.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
        End If

        ' If no control named chkAsigAll is found, FindControl returns Nothing and the next line
        ' throws a NullReferenceException. The onclick passes the checkbox's ClientID to the
        ' client-side SelectAll function.
        Dim chkSeleccion As CheckBox = FindControl("chkAsigAll")
        chkSeleccion.Attributes.Add("onclick", "javascript:SelectAll('" & chkSeleccion.ClientID & "')")

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Paging goes through AplicaFiltro, which rebinds with the last column sort, so any header
        ' sort is kept.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count holds the rows of the current page
    ''' only, not the full result when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(2).Text = "Registros:"
                e.Item.Cells(3).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' AllowPaging must be set before AplicaFiltro rebinds, so the new setting applies to that
    ''' bind.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()
    End Sub

    Private Sub rblTipoInicio_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblTipoInicio.SelectedIndexChanged
        ' The grid is refreshed only when a warehouse is entered, because refreshGrid converts
        ' txtIDBodega without checking it.
        If Not txtIDBodega.Text = Nothing Then
            AplicaFiltro()
        End If
    End Sub

    ''' <summary>
    ''' For example, with rows for locations 1 and 3 checked, the calls are (1, SI, NO), then (3,
    ''' NO, NO), then the closing (3, NO, SI). The loop stops at the first failed call, and after a
    ''' failure no closing call is made.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Dim grid As DataGrid = DGDatos

        ' Items holds only the rows of the visible page, so checked rows on other pages are not
        ' processed.
        Dim det As Long = grid.Items.Count
        Dim x As Long
        Dim idubic As Long
        Dim inicio As String = "SI"
        Dim fin As String = "NO"
        ' Starts as Nothing and is passed by reference through every call, so whatever a call
        ' stores in it is handed to the next one.
        Dim Transaccion As Object
        Dim selec As Boolean = False
        Dim resultado As Boolean = False

        For x = 0 To det - 1
            ' The row checkbox is taken from Controls(1) of the last cell, and the location ID
            ' from the text of cell 2.
            If CType(CType(grid.Items(CInt(x)).Cells(grid.Columns.Count - 1), System.Web.UI.WebControls.TableCell).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then
                selec = True
                idubic = CLng(grid.Items(CInt(x)).Cells(2).Text)
                resultado = InicioInventarioCiclico(idubic, inicio, fin, Transaccion)
                If Not resultado Then
                    Exit For
                Else
                    inicio = "NO"
                    fin = "NO"
                End If
            End If
        Next

        If selec Then
            If resultado Then
                inicio = "NO"
                fin = "SI"
                resultado = InicioInventarioCiclico(idubic, inicio, fin, Transaccion)
                If resultado Then
                    ' The grid is rebound with the saved sort only after the closing call
                    ' succeeds.
                    refreshGrid()
                    DisplayMsg(Me, "Inicio Inventario Ciclico", "Inicio de inventario ciclico completado con exito")
                End If
            End If
        Else
            DisplayMsg(Me, "Inicio Inventario Ciclico", "Seleccionar al menos una ubicacion")
        End If
    End Sub
End Class
