' Code-behind for a page that links income documents to the transport reception named by the
' IDRecepcion query value, and unlinks them. DGDatos shows rows from the
' SeleccionaPendientesSinAndenConModPatio query for the selected bodega and session company,
' optionally narrowed by a search field. DGDatos1 shows the documents already linked to the
' reception. The two command buttons walk the checked rows of one grid and add or delete one link
' per row through RecepcionDoctoIngreso_Class, then refresh both grids. Each grid keeps its sort
' column and direction in its own ViewState keys, while lblSort is shared by both grids.
Option Explicit On
Imports WMSClass
Imports AccesoBD

Public Class rec_DocumentoIngresoPatio
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo elimine o modifique utilizando el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


#Region " Mantenimiento de Grids "
    ''' <summary>
    ''' Rebinds DGDatos without changing the sort; it uses the sort saved in ViewState, or
    ''' IDDocumentoIngreso ascending when none was saved yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim ObjDocumentoIngreso As New DocumentoIngreso_Class
        Dim objDocumentosDB As DataSet
        ObjDocumentoIngreso.CampoOrdena = "IDDocumentoIngreso"
        ' Only before any column was clicked, lblSort is seeded with the default column, so a
        ' first click on IDDocumentoIngreso sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = ObjDocumentoIngreso.CampoOrdena
        ObjDocumentoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            ObjDocumentoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            ObjDocumentoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' The bodega filter comes from ddlBodega, so LlenaComboBodega must have run before the
        ' first call.
        ObjDocumentoIngreso.IDBodega = ddlBodega.SelectedValue
        ObjDocumentoIngreso.IDCompania = Session("Cia")

        ' An empty or all-blank search box means no search filter; otherwise ddlBusqueda's index
        ' picks the field through ComboSeleccion, and the trimmed text is the value.
        If Trim(txtBusqueda.Text) = vbNullString Then
            objDocumentosDB = ObjDocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio)
        Else
            ObjDocumentoIngreso.CampoBusca = ObjDocumentoIngreso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ObjDocumentoIngreso.ValorBusca = Trim(txtBusqueda.Text)
            objDocumentosDB = ObjDocumentoIngreso.SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio)
        End If

        If ObjDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, ObjDocumentoIngreso.ErrorStr)
        Else
            DGDatos.DataSource = objDocumentosDB
            ' If binding throws, as a DataGrid does when CurrentPageIndex lies past the last page
            ' of the new data, the grid returns to page 0 and binds again.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        ObjDocumentoIngreso = Nothing
        ' The DataSet is released once bound; it is Nothing only if the query call returned none.
        If Not objDocumentosDB Is Nothing Then
            objDocumentosDB.Dispose()
            objDocumentosDB = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Handles a header click on DGDatos. The first click on a column sorts ascending and the next
    ''' click on the same column sorts descending.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ObjDocumentoIngreso As New DocumentoIngreso_Class
        Dim objDocumentosDB As DataSet

        ' Four sort keys are qualified with the DI alias, and any other key passes through
        ' unchanged; for example, "IDBodega" becomes "DI.IDBodega".
        Select Case _CampoOrdena
            Case "IDBodega" : ObjDocumentoIngreso.CampoOrdena = "DI.IDBodega"
            Case "IDTipoIngreso" : ObjDocumentoIngreso.CampoOrdena = "DI.IDTipoIngreso"
            Case "IDEstadoIngreso" : ObjDocumentoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case "IDOrigen" : ObjDocumentoIngreso.CampoOrdena = "DI.IDOrigen"
            Case Else : ObjDocumentoIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the unqualified key of the last ascending sort. A repeat click clears it,
        ' so a third click is ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            ObjDocumentoIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ObjDocumentoIngreso.TipoOrdena = "ASC"
        End If
        ' The qualified column and its direction are saved so that later calls to refreshGrid()
        ' without a key keep this order.
        ViewState("CampoOrdena") = ObjDocumentoIngreso.CampoOrdena
        ViewState("TipoOrdena") = ObjDocumentoIngreso.TipoOrdena


        ObjDocumentoIngreso.IDBodega = ddlBodega.SelectedValue
        ObjDocumentoIngreso.IDCompania = Session("Cia")

        If Trim(txtBusqueda.Text) = vbNullString Then
            objDocumentosDB = ObjDocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio)
        Else
            ObjDocumentoIngreso.CampoBusca = ObjDocumentoIngreso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ObjDocumentoIngreso.ValorBusca = Trim(txtBusqueda.Text)
            objDocumentosDB = ObjDocumentoIngreso.SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesSinAndenConModPatio)
        End If

        If ObjDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, ObjDocumentoIngreso.ErrorStr)
        Else
            DGDatos.DataSource = objDocumentosDB

            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If

        ObjDocumentoIngreso = Nothing
        If Not objDocumentosDB Is Nothing Then
            objDocumentosDB.Dispose()
            objDocumentosDB = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Rebinds DGDatos1 with the links of the reception in txtIDRecepcion. It uses the sort kept
    ''' under the ViewState keys ending in 1, or RDI.IDDocumentoIngreso ascending.
    ''' </summary>
    Private Sub refreshGrid1()
        Dim ObjRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim objDocumentosDB As DataSet
        ObjRecepcionDoctoIngreso.CampoOrdena = "RDI.IDDocumentoIngreso"
        ' This writes the same shared lblSort. In Reinicia, refreshGrid runs afterwards, so on
        ' first load lblSort ends as IDDocumentoIngreso.
        If ViewState("CampoOrdena1") Is Nothing Then lblSort.Text = ObjRecepcionDoctoIngreso.CampoOrdena
        ObjRecepcionDoctoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena1") IsNot Nothing Then
            ObjRecepcionDoctoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena1"))
            ObjRecepcionDoctoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena1"))
        End If

        ObjRecepcionDoctoIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        objDocumentosDB = ObjRecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)

        If ObjRecepcionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, ObjRecepcionDoctoIngreso.ErrorStr)
        Else
            DGDatos1.DataSource = objDocumentosDB
            Try
                DGDatos1.DataBind()
            Catch ex As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
            End Try
        End If
        ObjRecepcionDoctoIngreso = Nothing
        If Not objDocumentosDB Is Nothing Then
            objDocumentosDB.Dispose()
            objDocumentosDB = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Sorts DGDatos1 the same way refreshGrid sorts DGDatos, with the same DI-qualified mapping,
    ''' but it saves to the separate ViewState keys.
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)
        Dim ObjRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim objDocumentosDB As DataSet

        Select Case _CampoOrdena
            Case "IDBodega" : ObjRecepcionDoctoIngreso.CampoOrdena = "DI.IDBodega"
            Case "IDTipoIngreso" : ObjRecepcionDoctoIngreso.CampoOrdena = "DI.IDTipoIngreso"
            Case "IDEstadoIngreso" : ObjRecepcionDoctoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case "IDOrigen" : ObjRecepcionDoctoIngreso.CampoOrdena = "DI.IDOrigen"
            Case Else : ObjRecepcionDoctoIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' The comparison uses the lblSort shared with DGDatos, so a key last clicked ascending in
        ' either grid turns descending here.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            ObjRecepcionDoctoIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ObjRecepcionDoctoIngreso.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena1") = ObjRecepcionDoctoIngreso.CampoOrdena
        ViewState("TipoOrdena1") = ObjRecepcionDoctoIngreso.TipoOrdena

        ObjRecepcionDoctoIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        objDocumentosDB = ObjRecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)

        If ObjRecepcionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, ObjRecepcionDoctoIngreso.ErrorStr)
        Else
            DGDatos1.DataSource = objDocumentosDB
            Try
                DGDatos1.DataBind()
            Catch ex As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
            End Try
        End If
        ObjRecepcionDoctoIngreso = Nothing
        If Not objDocumentosDB Is Nothing Then
            objDocumentosDB.Dispose()
            objDocumentosDB = Nothing
        End If
    End Sub
#End Region

#Region " Actualización de Publicaciones "

    ''' <summary>
    ''' Refreshes the reception grid first and then the document grid. Each button handler and the
    ''' bodega change call this after their work.
    ''' </summary>
    Private Sub Reinicia()
        refreshGrid1()
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Rebuilds txtListaDocumentos as a comma-joined list of the document IDs now linked to the
    ''' reception, through ConcatenaCadena. It returns True whenever the query succeeded, including
    ''' when no rows came back.
    ''' </summary>
    Private Function ListaDocumentos() As Boolean
        Dim ObjDocumento As New RecepcionDoctoIngreso_Class
        Dim objDocumentosDB As DataSet
        Dim objtable As DataTable
        Dim i_docto As Integer = 0
        Dim resultado As Boolean = False

        ' The list is cleared first, so it ends empty if the query fails or finds nothing.
        txtListaDocumentos.Text = vbNullString
        ObjDocumento.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        objDocumentosDB = ObjDocumento.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)
        If ObjDocumento.Err Then
            Common_Class.DisplayError(Me, ObjDocumento.ErrorStr)
        Else
            resultado = True
            objtable = objDocumentosDB.Tables(0)
            If objtable.Rows.Count > 0 Then
                'se genera una variable para almacenar los IDs de documento y poderlos desasociar posteriormente
                For Each row As DataRow In objtable.Rows
                    ' Each row is read by the running index i_docto, which moves in step with the
                    ' For Each loop.
                    ObjDocumento.IDDocumentoIngreso = objtable.Rows(i_docto)("IDDocumentoIngreso")
                    txtListaDocumentos.Text = ConcatenaCadena(txtListaDocumentos.Text, ObjDocumento.IDDocumentoIngreso, ",")
                    i_docto += 1
                Next
            End If
        End If
        ObjDocumento = Nothing
        If Not objDocumentosDB Is Nothing Then
            objDocumentosDB.Dispose()
            objDocumentosDB = Nothing
        End If
        If Not objtable Is Nothing Then
            objtable.Dispose()
            objtable = Nothing
        End If
        Return resultado

    End Function

    ''' <summary>
    ''' Adds one reception-document link through Agrega. On success it rebuilds the ID list and
    ''' returns that result; on failure it shows the error and returns False.
    ''' </summary>
    Private Function AsociaDocumento(ByVal _IDDocumentoIngreso As String) As Boolean
        Dim ObjDocumento As New RecepcionDoctoIngreso_Class
        Dim resultado As Boolean = False

        ObjDocumento.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        ObjDocumento.IDDocumentoIngreso = _IDDocumentoIngreso
        ObjDocumento.Agrega()

        If ObjDocumento.Err Then
            Common_Class.DisplayError(Me, ObjDocumento.ErrorStr)
        Else
            resultado = ListaDocumentos()
        End If
        ObjDocumento = Nothing
        Return resultado
    End Function

    ''' <summary>
    ''' Deletes the link between the reception and this document through Elimina. It then reports
    ''' and returns in the same way as AsociaDocumento.
    ''' </summary>
    Private Function DesasociaDocumento(ByVal _IDDocumentoIngreso As String) As Boolean
        Dim ObjDocumento As New RecepcionDoctoIngreso_Class
        Dim resultado As Boolean = False

        ObjDocumento.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        ObjDocumento.IDDocumentoIngreso = _IDDocumentoIngreso
        ObjDocumento.Elimina()
        If ObjDocumento.Err Then
            Common_Class.DisplayError(Me, ObjDocumento.ErrorStr)
        Else
            resultado = ListaDocumentos()
        End If
        ObjDocumento = Nothing
        Return resultado

    End Function
#End Region

    ''' <summary>
    ''' Fills the search-field combo, takes the reception ID from the query string, then binds both
    ''' grids. The grids are bound only if the combo loaded without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim ObjDocumentoIngreso As New DocumentoIngreso_Class
        ObjDocumentoIngreso.ComboBusqueda(ddlBusqueda)
        If ObjDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, ObjDocumentoIngreso.ErrorStr)
        Else
            ' txtIDRecepcion is the source of the reception ID for every later grid refresh and
            ' every link change.
            txtIDRecepcion.Text = Request.QueryString.Get("IDRecepcion")
            Reinicia()
        End If
        ObjDocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Loads the bodegas for the user in lblUsuario and the session company, then preselects the
    ''' one named by the IDBodega query value.
    ''' </summary>
    Private Sub LlenaComboBodega()
        Dim ObjBodega As New UsuarioBodegaCompania_Class

        ObjBodega.IDUsuario = lblUsuario.Text
        ObjBodega.IDCompania = Session("Cia")
        ObjBodega.CargaComboDB(ddlBodega)
        If ObjBodega.Err Then
            Common_Class.DisplayError(Me, ObjBodega.ErrorStr)
        Else
            ' The CLng round trip normalizes the value before the lookup (for example, "007"
            ' becomes "7"). A missing or non-numeric value makes CLng throw.
            ddlBodega.SelectedIndex = Common_Class.BuscaEnCombo(ddlBodega, CStr(CLng(Request.QueryString.Get("IDBodega"))))
        End If
        ObjBodega = Nothing

    End Sub

    ''' <summary>
    ''' On a postback the security cookie is removed first. If the role check fails, the request is
    ''' redirected to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If

        If Not (objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 14, 5)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        objSeguridad = Nothing
    End Sub


    ''' <summary>
    ''' Permissions are checked on every request. The setup runs only on the first load, and its
    ''' order matters: the user name feeds the bodega combo, and the selected bodega feeds the first
    ''' grid query.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            LlenaComboBodega()
            IniciaCamposGrid()
        End If
    End Sub

    ''' <summary>
    ''' Reapplies the search box and bodega to both grids.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Reinicia()
    End Sub


    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' When the footer row binds, the data items are already created, so the count shows the rows
    ''' on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        refreshGrid1(e.SortExpression)
    End Sub

    Private Sub DGDatos1_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " + DGDatos1.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' The grids are refreshed for the newly selected bodega.
    ''' </summary>
    Private Sub ddlBodega_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlBodega.SelectedIndexChanged
        Reinicia()
    End Sub

    ''' <summary>
    ''' Links each checked document in DGDatos to the reception. The loop stops at the first failed
    ''' link, and links already added before the failure stay in place.
    ''' </summary>
    Private Sub cmdAsocia_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAsocia.ServerClick
        Dim li_NumRegistrosGrid As Long
        Dim li_Renglon As Long
        Dim _IDDocumentoIngreso As String
        Dim resultado As Boolean = False
        Dim limpia As Boolean = True

        li_NumRegistrosGrid = DGDatos.Items.Count
        For li_Renglon = 0 To li_NumRegistrosGrid - 1
            ' The selection checkbox is the second control in the last column's cell. The document
            ' ID is the text of the first cell.
            If CType(DGDatos.Items(li_Renglon).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                resultado = True
                _IDDocumentoIngreso = DGDatos.Items(li_Renglon).Cells(0).Text
                If Not AsociaDocumento(_IDDocumentoIngreso) Then
                    limpia = False
                    Exit For
                End If
            End If
        Next
        ' The grids are refreshed only when every checked row was linked, so after a failure the
        ' error shows over the unchanged grids. For example, with rows 1 and 3 checked and row 3
        ' failing, row 1 stays linked and the grids are not rebound. If nothing was checked, a
        ' message asks for a selection.
        If resultado Then
            If limpia Then
                Reinicia()
            End If
        Else
            Common_Class.DisplayMsg(Me, "Asociación de documento", "Seleccionar al menos un documento de ingreso")
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cmdAsocia_ServerClick over DGDatos1, deleting links instead. It follows the same
    ''' rules: stop at the first failure, refresh only when all checked rows succeed, and show a
    ''' message when nothing is checked.
    ''' </summary>
    Private Sub cmdDesasocia_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDesasocia.ServerClick
        Dim li_NumRegistrosGrid As Long
        Dim li_Renglon As Long
        Dim _IDDocumentoIngreso As String
        Dim resultado As Boolean = False
        Dim limpia As Boolean = True

        li_NumRegistrosGrid = DGDatos1.Items.Count
        For li_Renglon = 0 To li_NumRegistrosGrid - 1
            If CType(DGDatos1.Items(li_Renglon).Cells(DGDatos1.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                resultado = True
                _IDDocumentoIngreso = DGDatos1.Items(li_Renglon).Cells(0).Text
                If Not DesasociaDocumento(_IDDocumentoIngreso) Then
                    limpia = False
                    Exit For
                End If
            End If
        Next
        If resultado Then
            If limpia Then
                Reinicia()
            End If
        Else
            Common_Class.DisplayMsg(Me, "Desasociación de documento", "Seleccionar al menos un documento de ingreso")
        End If

    End Sub

End Class
