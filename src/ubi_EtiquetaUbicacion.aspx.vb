' Serves a page that filters warehouse locations into a grid, sorts the grid by column header
' clicks, and prints labels for the rows whose checkbox is ticked. Every filter or sort request
' goes through AplicaFiltro. It fills the description boxes and checks warehouse permission, then
' calls one of the two refreshGrid overloads, which copy the text boxes into a Ubicacion_Class
' query. The sort direction is kept between postbacks in the text of lblSort. Printing calls
' ImprimeEtiqueta for each checked row with the same label string and extension passed by
' reference, then hands the result to GeneraArchivo only if every row succeeded.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class ubi_EtiquetaUbicacion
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
    ''' Rebinds the grid with the current filters and no explicit sort order. It does not read or
    ''' change lblSort, so the next header click still toggles against the last sorted column.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Obj As New Ubicacion_Class
        With _Obj
            '-------------------------------------
            'FILTROS
            '-------------------------------------
            If Trim(txtIDBodega.Text) <> Nothing Then
                ' In VB an empty string equals Nothing, so a blank box means no filter. Only the
                ' warehouse box is trimmed before the test, so a whitespace-only warehouse counts
                ' as blank, while a space in the other boxes is passed on as a filter value.
                .IDBodega = CType(txtIDBodega.Text, Long)
                ' The warehouse description is refreshed here as well, so it matches the ID that
                ' was actually used for the query.
                txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
            Else
                txtNombreBodega.Text = Nothing
            End If
            If txtIDNave.Text <> Nothing Then
                .IDNave = txtIDNave.Text
            End If
            If txtIDArea.Text <> Nothing Then
                .IDArea = txtIDArea.Text
            End If
            If txtIDSector.Text <> Nothing Then
                .IDSector = txtIDSector.Text
            End If
            If txtIDPasillo.Text <> Nothing Then
                .IDPasillo = Trim(txtIDPasillo.Text)
            End If
            If txtIDLado.Text <> Nothing Then
                .IDLado = txtIDLado.Text
            End If
            If txtIDUsoUbicacion.Text <> Nothing Then
                .IDUsoUbicacion = txtIDUsoUbicacion.Text
            End If
            If txtIDTipoUbicacion.Text <> Nothing Then
                .IDTipoUbicacion = txtIDTipoUbicacion.Text
            End If
            If txtIDUbicacion.Text <> Nothing Then
                .IDUbicacion = CType(txtIDUbicacion.Text, Long)
            End If
            '-------------------------------------
            'SELECCIONA DATOS
            '------------------------------------
            .IDCompania = CType(Session("Cia"), Integer)
            ' The query is scoped by the session company and the signed-in user name, as well as
            ' by the on-screen filters.
            .IDUsuario = User.Identity.Name()
            ' The data source is assigned before the error check, but DataBind runs only on
            ' success, so on failure the grid keeps showing the rows from its last bind.
            DGDatos.DataSource = .SeleccionaBuscaGeneral()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataBind()
            End If
        End With
        _Obj = Nothing
    End Sub
    ''' <summary>
    ''' Same query as the parameterless overload, plus an ORDER BY column and direction taken from
    ''' the clicked header's sort expression.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Obj As New Ubicacion_Class
        Dim _DS As DataSet
        With _Obj
            '-------------------------------------
            'ARMA ORDENAMIENTO
            '-------------------------------------
            Select Case _CampoOrdena
                ' Known header keys are mapped to their U-prefixed column. Any other expression is
                ' passed on unchanged as the sort field.
                Case "IDNave"
                    .CampoOrdena = "U.IDNave"
                Case "IDArea"
                    .CampoOrdena = "U.IDArea"
                Case "IDSector"
                    .CampoOrdena = "U.IDSector"
                Case "IDPasillo"
                    .CampoOrdena = "U.IDPasillo"
                Case "IDLado"
                    .CampoOrdena = "U.IDLado"
                Case "IDUsoUbicacion"
                    .CampoOrdena = "U.IDUsoUbicacion"
                Case "IDTipoUbicacion"
                    .CampoOrdena = "U.IDTipoUbicacion"
                Case "IDUbicacion"
                    .CampoOrdena = "U.IDUbicacion"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            'VERIFICA SI ES LA MISMA COLUMNA PARA PONER DESC
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            '-------------------------------------
            'FILTROS
            '-------------------------------------
            If Trim(txtIDBodega.Text) <> Nothing Then
                .IDBodega = CType(txtIDBodega.Text, Long)
                txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
            Else
                txtNombreBodega.Text = Nothing
            End If
            If txtIDNave.Text <> Nothing Then
                .IDNave = txtIDNave.Text
            End If
            If txtIDArea.Text <> Nothing Then
                .IDArea = txtIDArea.Text
            End If
            If txtIDSector.Text <> Nothing Then
                .IDSector = txtIDSector.Text
            End If
            If txtIDPasillo.Text <> Nothing Then
                .IDPasillo = Trim(txtIDPasillo.Text)
            End If
            If txtIDLado.Text <> Nothing Then
                .IDLado = txtIDLado.Text
            End If
            If txtIDUsoUbicacion.Text <> Nothing Then
                .IDUsoUbicacion = txtIDUsoUbicacion.Text
            End If
            If txtIDTipoUbicacion.Text <> Nothing Then
                .IDTipoUbicacion = txtIDTipoUbicacion.Text
            End If
            If txtIDUbicacion.Text <> Nothing Then
                .IDUbicacion = CType(txtIDUbicacion.Text, Long)
            End If
            '-------------------------------------
            'SELECCIONA DATOS
            '-------------------------------------
            .IDCompania = CType(Session("Cia"), Integer)
            .IDUsuario = User.Identity.Name()
            ' Unlike the other overload, the result is held in _DS and attached to the grid only
            ' after Err is checked.
            _DS = .SeleccionaBuscaGeneral()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = _DS
                DGDatos.DataBind()
            End If
        End With
        _Obj = Nothing
    End Sub

    ''' <summary>
    ''' Passes the accumulated label text and extension to GeneraEtiqueta_Class under the page's
    ''' stored user name. It returns False, after showing the error on the page, when the generator
    ''' reports Err.
    ''' </summary>
    Private Function GeneraArchivo(ByVal _Extension As String, ByVal _CadenaEtiqueta As String) As Boolean

        Dim _EtiObj As New GeneraEtiqueta_Class
        Dim _Usuario As String = Me.lblUsuario.Text.Trim
        Dim _IDE As Integer = 0
        ' The location label type, the zero ID and the final 1 are fixed for every call from this
        ' page.
        _EtiObj.GeneraArchivo(_Usuario, _IDE, GeneraEtiqueta_Class.TipoEtiqueta.Ubicacion, _Extension, _CadenaEtiqueta, 1)
        If _EtiObj.Err Then
            Common_Class.DisplayError(Me, _EtiObj.ErrorStr, False)
            GeneraArchivo = False
        Else
            GeneraArchivo = True
        End If


    End Function

   

    ''' <summary>
    ''' Asks GeneraEtiqueta_Class for one location's label. The label text and extension come back
    ''' through the ByRef parameters, so the caller's variables carry them into the next call and
    ''' into GeneraArchivo.
    ''' </summary>
    Private Function ImprimeEtiqueta(ByVal _IDBodega As Long, _
                                      ByVal _IDUbicacion As Long, _
                                      ByVal _IDUsoUbicacion As Integer, _
                                      ByVal _IDTipoUbicacion As Integer, _
                                      ByRef _CadenaEtiqueta As String, ByRef _Extension As String) As Boolean
        Dim _EtiObj As New GeneraEtiqueta_Class
        ' The company comes from the session, read here as Long, while the grid query reads it as
        ' Integer.
        Dim _IDCompania As Long = CType(Session("Cia"), Long)

        _EtiObj.Ubicacion(_IDBodega, _IDCompania, _IDUbicacion, _IDUsoUbicacion, _IDTipoUbicacion, _CadenaEtiqueta, _Extension)

        If _EtiObj.Err Then
            Common_Class.DisplayError(Me, _EtiObj.ErrorStr, False)
            ImprimeEtiqueta = False
        Else
            ImprimeEtiqueta = True
        End If
    End Function

    ''' <summary>
    ''' Single entry point for filtering and sorting. With no sort field it uses the unsorted
    ''' refresh, and with one it uses the sorting overload.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        Dim _Error As String
        '-------------------------------------
        'FILTROS
        '-------------------------------------
        If Trim(txtIDBodega.Text) <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
            ' Only the warehouse permission check can stop the refresh. The other branches only
            ' fill description boxes.
            _Error = ValidaPermisoBodega(CType(txtIDBodega.Text, Long), CType(Session("Cia"), Long), User.Identity.Name())
        Else
            _Error = Nothing
            txtNombreBodega.Text = Nothing
        End If
        If txtIDNave.Text <> Nothing Then
            txtNombreNave.Text = Nave_Class.readIndex(CType(txtIDBodega.Text, Long), CType(txtIDNave.Text, Long))
        Else
            txtNombreNave.Text = Nothing
        End If

        If txtIDArea.Text <> Nothing Then
            ' Each lower level's lookup receives the higher-level IDs typed on screen, in order:
            ' warehouse, ship, area, sector, then aisle.
            txtNombreArea.Text = Area_Class.readIndex(CType(txtIDBodega.Text, Long), SSi(txtIDNave.Text, Nothing, txtIDNave.Text), CType(txtIDArea.Text, Long))
        Else
            txtNombreArea.Text = Nothing
        End If
        If txtIDSector.Text <> Nothing Then
            txtNombreSector.Text = Sector_Class.readIndex(CType(txtIDBodega.Text, Long), SSi(txtIDNave.Text, Nothing, txtIDNave.Text), SSi(txtIDArea.Text, Nothing, txtIDArea.Text), CType(txtIDSector.Text, Long))
        Else
            txtNombreSector.Text = Nothing
        End If
        If txtIDPasillo.Text <> Nothing Then
            txtNombrePasillo.Text = Pasillo_Class.readIndex(CType(txtIDBodega.Text, Long), SSi(txtIDNave.Text, Nothing, txtIDNave.Text), SSi(txtIDArea.Text, Nothing, txtIDArea.Text), SSi(txtIDSector.Text, Nothing, txtIDSector.Text), CType(txtIDPasillo.Text.Trim, String))
        Else
            txtNombrePasillo.Text = Nothing
        End If
        If txtIDUsoUbicacion.Text <> Nothing Then
            txtNombreUso.Text = EntidadC_Class.readIndex(CType(txtIDUsoUbicacion.Text, Integer), EntidadC_Class.Entidad.UsoUbicacion)
        Else
            txtNombreUso.Text = Nothing
        End If
        If txtIDTipoUbicacion.Text <> Nothing Then
            txtNombreTipo.Text = EntidadC_Class.readIndex(CType(txtIDTipoUbicacion.Text, Integer), EntidadC_Class.Entidad.TipoUbicacion)
        Else
            txtNombreTipo.Text = Nothing
        End If
        ' When permission is refused the grid is not requeried, and the message is shown instead.
        If _Error = Nothing Then
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            Common_Class.DisplayError(Me, _Error, False)
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim _Sec As New Seguridad_Class
        ' On postbacks the security cookie is removed before access is checked again.
        If Page.IsPostBack Then _Sec.EliminaCookie(Page)
        If Not _Sec.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 215, 5) Then
            ' Redirecting sends the user away when the role lacks access to this page, so no
            ' handler below runs for them.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        _Sec = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The access check runs on every request, first load and postbacks alike, before any
        ' handler.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' The user and company fields are filled only on first load. View state keeps them on
            ' later postbacks, and GeneraArchivo reads lblUsuario from there.
            lblUsuario.Text = User.Identity.Name()
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        'ejecuta el ordenamiento
        AplicaFiltro(CType(e.SortExpression, String))
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count at this point is the
                ' number of rows shown.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub


    Private Sub cmdImprimir_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimir.ServerClick
        Dim _CadenaEtiqueta As String = ""
        Dim _Extension As String = ""
        Dim _IDBodega As Long
        Dim _IDUbicacion As Long
        Dim _IDUsoUbicacion As Integer
        Dim _IDTipoUbicacion As Integer
        ' Loops over every grid row. Only rows whose checkbox in the last column is ticked are
        ' printed.
        Dim _CuentaSeleccionados As Long = DGDatos.Items.Count()
        Dim _IDX As Long
        Dim _SelSiImprime As Boolean = False
        Dim _ImprimioTodo As Boolean = True
        For _IDX = 0 To _CuentaSeleccionados - 1
            If CType(CType(DGDatos.Items(_IDX).Cells(DGDatos.Columns.Count - 1).Controls(1), WebControls.CheckBox).Checked, Boolean) Then
                _SelSiImprime = True
                ' The IDs are read from fixed cell positions: warehouse 0, location 2, use 10 and
                ' type 12. Reordering the grid columns would change what is parsed here.
                _IDBodega = CType(DGDatos.Items(_IDX).Cells(0).Text, Long)
                _IDUbicacion = CType(DGDatos.Items(_IDX).Cells(2).Text, Long)
                _IDUsoUbicacion = CType(DGDatos.Items(_IDX).Cells(10).Text, Integer)
                _IDTipoUbicacion = CType(DGDatos.Items(_IDX).Cells(12).Text, Integer)
                If Not ImprimeEtiqueta(_IDBodega, _IDUbicacion, _IDUsoUbicacion, _IDTipoUbicacion, _CadenaEtiqueta, _Extension) Then
                    _ImprimioTodo = False
                    ' Printing stops at the first failed label, and no file is generated for the
                    ' labels already built.
                    Exit For

                End If
            End If
        Next

        If _SelSiImprime Then
            If _ImprimioTodo Then
                GeneraArchivo(_Extension, _CadenaEtiqueta)

                If _ImprimioTodo Then
                    ' Requerying rebinds the grid, which clears the ticked checkboxes after a
                    ' successful print.
                    AplicaFiltro()
                    Common_Class.DisplayMsg(Me, "Etiqueta de ubicacion", "Impresión completada con exito", False)
                End If
            End If
        Else
            ' Shown when no row was ticked. In that case neither ImprimeEtiqueta nor GeneraArchivo
            ' is called.
            Common_Class.DisplayMsg(Me, "Etiqueta de ubicacion", "Seleccionar al menos una ubicacion", False)
        End If
    End Sub
End Class
