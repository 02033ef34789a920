' Lists the sets waiting for a location (task type PorAsignarUbicacion) in one warehouse and lets
' the user assign a location to the rows they check. On the first load the page checks
' permissions, restores this user's last filter values, resolves the descriptive names and binds
' the grid. Filters are saved again only when a query returns rows. The sort column and direction
' live in ViewState, so every refresh keeps the last sort. The assign button calls Asignacion for
' each checked row, stops at the first failure, and refreshes the grid only when every call
' succeeded.
Option Strict On
Option Explicit On

Imports System
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls

Public Class ent_AsignacionUbicacion
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Task type codes passed to Conjunto_Class as IDTipoTarea; this page only queries
    ''' PorAsignarUbicacion (2).
    ''' </summary>
    Private Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Persists seven filter fields under keys built from the page's absolute path plus a field
    ''' suffix, scoped to the user in lblUsuario; ObtieneValores reads the same keys back. Company
    ''' and container type are not stored, so they are never restored.
    ''' </summary>
    Private Sub EscribeValores()
        Dim oVariablesPC As New VariablesPC_Class

        oVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        oVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        oVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso", txtDocumentoIngreso.Text)
        oVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        oVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDestino", txtIDDestino.Text)
        oVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        oVariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".LoteInterno", txtLoteInterno.Text)
        ' Err is checked once, after all seven writes, so one message covers any failed write.
        If oVariablesPC.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

    ''' <summary>
    ''' Copies the filter textboxes into _Conjunto and binds the grid to the query result. Only
    ''' IDBodega is always set, and it is reached only through AplicaFiltro, which requires a
    ''' non-empty warehouse; the other filters apply only when their box has text.
    ''' </summary>
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)
        Dim dsDatos As DataSet

        '-------------------------------- Area de filtros
        _Conjunto.IDBodega = CInt(CLng(txtIDBodega.Text))
        If txtIDCompania.Text <> "" Then _Conjunto.IDCompania = CInt(CLng(txtIDCompania.Text))
        If txtIDConjunto.Text <> "" Then
            _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If txtDocumentoIngreso.Text <> "" Then
            _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If txtIDProducto.Text <> "" Then _Conjunto.IDProducto = txtIDProducto.Text.Trim
        ' Runs before the CInt conversions below, so non-numeric container or location text ends
        ' the refresh with a message instead of a conversion error.
        If (txtIDTipoContenedor.Text <> "" AndAlso Not IsNumeric(txtIDTipoContenedor.Text)) OrElse (txtIDUbicacion.Text <> "" AndAlso Not IsNumeric(txtIDUbicacion.Text)) Then
            DisplayError(Me, "El tipo de contenedor y la ubicacion deben ser numericos")
            Exit Sub
        End If
        If txtIDTipoContenedor.Text <> "" Then _Conjunto.IDTipoContenedor = CInt(txtIDTipoContenedor.Text)
        If txtIDDestino.Text <> "" Then _Conjunto.IDDestino = txtIDDestino.Text.Trim
        If txtLoteInterno.Text <> "" Then
            _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        If txtIDUbicacion.Text <> "" Then _Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        '-------------------------------- Area de filtros

        _Conjunto.IDTipoTarea = TipoTarea.PorAsignarUbicacion

        dsDatos = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)
        If _Conjunto.Err Then
            DisplayError(Me, _Conjunto.ErrorStr)
        Else
            DGDatos.DataSource = dsDatos
            DGDatos.DataBind()
            ' Filters are saved only when rows came back, so an empty search leaves the previously
            ' stored values in place.
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

    End Sub

#Region " Functions Above Grid "
    ''' <summary>
    ''' Default sort is C.IDConjunto ascending; a sort stored in ViewState by the other overload
    ''' takes precedence, so filtering or assigning keeps the column order the user chose.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oConjunto As New Conjunto_Class

        oConjunto.CampoOrdena = "C.IDConjunto"
        oConjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oConjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oConjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(oConjunto)
        oConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Maps a grid sort expression to a "C."-qualified column; unknown expressions pass through
    ''' unchanged. lblSort keeps the raw expression of the last ascending sort. Clicking IDProducto
    ''' three times gives ASC (lblSort = "IDProducto"), then DESC (lblSort cleared), then ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oConjunto As New Conjunto_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDConjunto"
                oConjunto.CampoOrdena = "C.IDConjunto"
            Case "IDDestino"
                oConjunto.CampoOrdena = "C.IDDestino"
            Case "IDProducto"
                oConjunto.CampoOrdena = "C.IDProducto"
            Case "IDEstadoCalidad"
                oConjunto.CampoOrdena = "C.IDEstadoCalidad"
            Case "IDUbicacion"
                oConjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                oConjunto.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oConjunto.TipoOrdena = "ASC"
        End If
        ' Stores the qualified column and direction so the parameterless overload can repeat this
        ' sort.
        ViewState("CampoOrdena") = oConjunto.CampoOrdena
        ViewState("TipoOrdena") = oConjunto.TipoOrdena
        Grid(oConjunto)

        oConjunto = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the name boxes from their IDs and then the grid. With no warehouse, it only clears
    ''' the warehouse name and the grid is not queried. The product name needs the company too,
    ''' because Producto_Class.readIndex takes both IDs.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If txtIDBodega.Text <> "" Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            If txtIDCompania.Text <> "" Then
                txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
            Else
                txtNombreCompania.Text = Nothing
            End If
            If txtIDProducto.Text <> "" AndAlso txtIDCompania.Text <> "" Then
                txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
            Else
                txtNombreProducto.Text = Nothing
            End If
            If txtIDDestino.Text.Trim <> "" Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If

            ' In VB a string compared with Nothing is also equal when it is "", so an empty sort
            ' expression keeps the last column sort.
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Adds column 10 of a data row to the running total kept as text in txtTotalCantidad. Both the
    ''' total and the cell are rounded to nDECIMALES before adding, so the sum is of rounded
    ''' quantities.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        ' An empty cell renders as "&nbsp;", which CDbl cannot convert, so such rows add nothing.
        If CType(e.Item.Cells(10).Text, String) <> "&nbsp;" Then
            txtTotalCantidad.Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES))
        End If
    End Sub


#End Region

#Region " Functions Below Grid "
    ''' <summary>
    ''' Assigns a location to one set, passing the current user name and the role held in
    ''' Session("Rol"). On failure it shows the class's error text and returns False, which stops
    ''' the caller's loop.
    ''' </summary>
    Private Function Asignacion(ByVal _IDConjunto As String) As Boolean
        Dim oUbicacion As New Ubica_Class

        Dim IDUsuario As String = User.Identity.Name
        Dim IDRol As Integer = CInt(Session("Rol"))

        oUbicacion.AsignaUbicacion(_IDConjunto, IDUsuario, IDRol)
        If oUbicacion.Err Then
            DisplayError(Me, oUbicacion.ErrorStr)
            oUbicacion = Nothing
            Return False
        Else
            oUbicacion = Nothing
            Return True
        End If
    End Function

#End Region

#Region " Read/Write "
    ''' <summary>
    ''' Fills the filter boxes from the values EscribeValores saved for this user and page path.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim oVariablesPC As New VariablesPC_Class

        txtIDBodega.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDConjunto.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
        txtDocumentoIngreso.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso")
        txtIDProducto.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        txtIDDestino.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
        txtIDUbicacion.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        txtLoteInterno.Text = oVariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".LoteInterno")
        oVariablesPC = Nothing
    End Sub

#End Region

#Region " Form Initialization "
    ''' <summary>
    ''' The company comes from the session rather than the stored values, so every first load resets
    ''' it to the session company.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))

        ObtieneValores()
    End Sub
#End Region

#Region " Security "
    ''' <summary>
    ''' Runs on every request. On a postback, the cookie is removed through Seguridad_Class before
    ''' the user and role are validated. Failing validation redirects to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            oSeguridad.EliminaCookie(Me.Page)
        End If

        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 17, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        oSeguridad = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Initial filtering happens only on the first load. Postbacks refresh the grid through the
        ' button and sort handlers.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            InicializaForma()
            AplicaFiltro()
        End If
    End Sub

#Region " Command Button Clicks "

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

#End Region

#Region "Funcionalidad del DataGrid"
    ''' <summary>
    ''' Passing the column's sort expression makes AplicaFiltro use the toggling refreshGrid
    ''' overload.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' During DataBind the header comes first, then the rows, then the footer. That order lets the
    ''' header reset the total, each row add to it, and the footer show it with the row count.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidad.Text = CStr(0)
            Case ListItemType.Item, ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                e.Item.Cells(3).Text = "Total: "
                e.Item.Cells(10).Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES))
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Reads each row's checkbox from the last grid column and the set ID from the first cell. Rows
    ''' are processed in grid order.
    ''' </summary>
    Private Sub cmdAsignaUbicacion_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAsignaUbicacion.ServerClick
        'Valida seleccion en el grid
        Dim lCount As Long = DGDatos.Items.Count

        Dim IDConjunto As String
        Dim lCnt As Long
        Dim lSel As Boolean = False
        Dim lRes As Boolean = False
        For lCnt = 0 To lCount - 1
            If CType(DGDatos.Items(CInt(lCnt)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                lSel = True
                IDConjunto = DGDatos.Items(CInt(lCnt)).Cells(0).Text
                ' lRes holds the result of the last call made. Because the loop exits on the first
                ' False, lRes is True only when every checked row succeeded. Rows assigned before
                ' a failure stay assigned, but the grid is not refreshed.
                lRes = Asignacion(IDConjunto)
                If Not lRes Then
                    Exit For
                End If

            End If
        Next lCnt

        ' With no checked row, no assignment is attempted and the user is asked to select at least
        ' one pallet.
        If lSel Then
            If lRes Then
                AplicaFiltro()
                DisplayMsg(Me, "Asignacion de ubicacion", "Asignacion de ubicacion completado con exito")
            End If
        Else
            DisplayMsg(Me, "Asignacion de ubicacion", "Seleccionar al menos un pallet")
        End If

    End Sub
End Class
