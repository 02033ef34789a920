' Lets a user pick a warehouse, list its outbound documents awaiting shipment in a filterable,
' sortable grid, tick some of them and release their lot assignments. Page_Load checks permissions
' on every request, and on first load it fills the search list and sets the default sort text in
' lblSort. The Aceptar button and the grid's sort event both end in refreshGrid. refreshGrid
' builds a DocumentoSalida_Class query from the warehouse box, the session company, the user, the
' filter from filtra and the sort text in lblSort. The Asigna button joins the ids of ticked rows
' into one quoted, comma-separated string and passes it to DesAsignaDocumento, refreshing the grid
' only when that succeeds.
Option Explicit On

Imports System.Web.UI.WebControls

Public Class asg_DesAsignacionLote
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Puts the search text into the one query property chosen in ddlBusqueda. Comparing with
    ''' Nothing treats an empty box like Nothing, so an empty box adds no filter.
    ''' </summary>
    Private Sub filtra(ByRef _DocumentoSalida As DocumentoSalida_Class)
        If txtBusqueda.Text <> Nothing Then
            Select Case ddlBusqueda.SelectedItem.Text.ToString
                Case "DocumentoReferencia"
                    _DocumentoSalida.DocumentoReferencia = txtBusqueda.Text.Trim
                Case "IDDocumentoSalida"
                    _DocumentoSalida.IDDocumentoSalida = txtBusqueda.Text.Trim
                Case "IDTipoSalida"
                    ' IDTipoSalida requires numeric input; other text clears the box.
                    If IsNumeric(txtBusqueda.Text.Trim) Then
                        _DocumentoSalida.IDTipoSalida = CInt(txtBusqueda.Text.Trim)
                    Else
                        txtBusqueda.Text = Nothing
                    End If
                Case "IDDestino"
                    _DocumentoSalida.IDDestino = txtBusqueda.Text.Trim
                ' Any other choice clears the search text, so the grid is not filtered.
                Case Else
                    txtBusqueda.Text = Nothing
            End Select
        End If
    End Sub

    Private Sub refreshGrid()
        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim _Tabla As DataSet
        'Filtra
        _DocumentoSalida.CampoOrdena = "DS.IDDocumentoSalida"
        ' Without a numeric warehouse id the grid is shown empty.
        If Not IsNumeric(txtIDBodega.Text) Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Exit Sub
        End If
        _DocumentoSalida.IDBodega = CLng(txtIDBodega.Text)
        _DocumentoSalida.IDCompania = CLng(Session("Cia"))
        _DocumentoSalida.IDUsuario = User.Identity.Name()
        filtra(_DocumentoSalida)
        'Ordena
        _DocumentoSalida.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ", CompareMethod.Binary) - 1)
        _DocumentoSalida.TipoOrdena = CStr(IIf(InStr(lblSort.Text, "ASC", CompareMethod.Binary) > 0, "ASC", "DESC")).ToString()
        _DocumentoSalida.ArmaEmbarqueAutomatico = "NO"
        ' Asks for documents still to be shipped, with automatic shipment building turned off. On
        ' error the grid keeps its previous data.
        _Tabla = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.PorEmbarcar)
        If _DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = _Tabla
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                'Quiere decir que la última acción reduce el paginado del grid en un
                'número de filas tal que ya no existe la página. Hay que regresar el
                'índice del DGD a la primer página y reenviar los datos
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If
        _DocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Clicking the column already named in lblSort flips its direction, and any other column
    ''' starts ascending. For example, with "IDDestino ASC", clicking IDDestino gives "IDDestino
    ''' DESC", while clicking DocumentoReferencia gives "DocumentoReferencia ASC".
    ''' </summary>
    Private Sub ordenaGrid(ByVal _Sort As String)
        Dim Orden As String
        If InStr(lblSort.Text, _Sort) > 0 Then
            If InStr(lblSort.Text, " ASC") > 0 Then
                Orden = _Sort & " DESC"
            Else
                Orden = _Sort & " ASC"
            End If
        Else
            Orden = _Sort & " ASC"
        End If
        lblSort.Text = Orden
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Releases lots for every id in the list in one call. On failure it shows the error itself and
    ''' returns False, so callers only have to check the result.
    ''' </summary>
    Private Function DesAsignaDocumento(ByVal _IDDocumentoSalida As String) As Boolean
        Dim _AsignaExistencia As New AsignaExistencia_Class
        _AsignaExistencia.IDCompania = CLng(Session("Cia"))
        _AsignaExistencia.IDDocumentoSalida = _IDDocumentoSalida
        _AsignaExistencia.DesAsignaLote()
        If _AsignaExistencia.Err Then
            Common_Class.DisplayError(Me, _AsignaExistencia.ErrorStr, False)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Wraps a value in single quotes and doubles any quote inside it. For example, O'Neil becomes
    ''' 'O''Neil'. Nothing is treated as an empty value.
    ''' </summary>
    Private Shared Function CitaValor(ByVal _Valor As String) As String
        If _Valor Is Nothing Then _Valor = String.Empty
        Return "'" & _Valor.Replace("'", "''") & "'"
    End Function

    Private Sub LlenaCombo()
        ddlBusqueda.Items.Clear()
        ddlBusqueda.Items.Add("DocumentoReferencia")
        ddlBusqueda.Items.Add("IDDocumentoSalida")
        ddlBusqueda.Items.Add("IDTipoSalida")
        ddlBusqueda.Items.Add("IDDestino")
    End Sub

    ''' <summary>
    ''' Element 5 gives full access and shows the Asigna button. Without it, element 1 still opens
    ''' the page but hides the button. With neither, the user is sent to the invalid-access page. On
    ''' postbacks the cookie is removed before checking.
    ''' </summary>
    Private Sub ValidaPermisos()
        '1,2,21,5 - @IDAplicacion, @IDModulo, @IDOpcion, @IDElemento
        Dim _Seguridad As New Seguridad_Class
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Me.Page)
        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 21, 5) = False Then
            If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 21, 1) = False Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Else
                cmdAsigna.Visible = False
            End If
        Else
            cmdAsigna.Visible = True
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Seguridad
        ValidaPermisos()
        '
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombo()
            ' Must be set before any refresh, since refreshGrid reads the field name from this
            ' text.
            lblSort.Text = "IDDocumentoSalida ASC"
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ordenaGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' When the footer is bound, Items holds the rows already bound, so the count shown is the
    ''' number of rows on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Shows the warehouse name for the typed id, then reloads the grid. The grid is left empty
    ''' when the id is not numeric.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(sender As Object, e As EventArgs) Handles cmdAceptar.ServerClick
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        Else
            txtNombreBodega.Text = Nothing
        End If
        refreshGrid()
    End Sub

    Private Sub cmdAsigna_ServerClick(sender As Object, e As EventArgs) Handles cmdAsigna.ServerClick
        'Recorre el arreglo de registros del DataGrid con el objeto de dataset
        Dim _Recorre As Long
        Dim _IDDocumentoSalida As String = Nothing
        Dim _Primer As Boolean = False
        Dim _Todo As Boolean = True
        ' The checkbox is the second control in the grid's last column, and the document id is the
        ' text of the first cell. For example, ticking rows with ids 12 and 15 gives '12','15'.
        For _Recorre = 0 To DGDatos.Items.Count - 1
            'Si hay elementos seleccionados
            If CType(DGDatos.Items(_Recorre).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                'Procede  a realizar las desasignaciones
                If Not _Primer Then
                    _IDDocumentoSalida = CitaValor(DGDatos.Items(_Recorre).Cells(0).Text)
                Else
                    _IDDocumentoSalida = _IDDocumentoSalida & "," & CitaValor(DGDatos.Items(_Recorre).Cells(0).Text)
                End If
                _Primer = True
            End If
        Next
        ' _Todo turns false only when the release call fails. In that case the error is already
        ' shown and the grid is not refreshed.
        If _Primer Then
            'Desasigna
            If Not DesAsignaDocumento(_IDDocumentoSalida) Then _Todo = False
            'Conclusión
            If _Todo Then
                refreshGrid()
                Common_Class.DisplayMsg(Me, "Desasignación de existencias", "Exito en el proceso de desasignación de lote", False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Desasignación de existencias", "Seleccionar al menos un documento de salida", False)
        End If
    End Sub
End Class
