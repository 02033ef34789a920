' Web Forms page that lists outgoing documents for a chosen warehouse and releases the stock
' assigned to the ones the user checks. Page_Load checks permissions on every request, and on
' first load it fills the search list and seeds the sort. The grid is rebuilt by refreshGrid after
' a warehouse is accepted, after a sort or a release, or when the hidden txtRefresh field is
' posted as "SI". The sort state survives postbacks as the text "Field ASC|DESC" in lblSort, which
' both ordenaGrid and refreshGrid depend on.
Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Imports LORSANIX.Common_Class

Public Class asg_DesAsignacionExistencia
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdIndice As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDesasigna As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtRefresh As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Funciones Generales "
    ''' <summary>
    ''' Copies the trimmed search text into the one query property that matches the selected
    ''' criterion. Empty text leaves every filter unset, and non-numeric text for IDTipoSalida is
    ''' ignored. An unrecognised criterion clears the search box instead.
    ''' </summary>
    Private Sub filtra(ByRef _DocumentoSalida As DocumentoSalida_Class)
        If Me.txtBusqueda.Text = Nothing Then Exit Sub
        Select Case Me.ddlBusqueda.SelectedItem.Text
            Case "DocumentoReferencia"
                _DocumentoSalida.DocumentoReferencia = Me.txtBusqueda.Text.Trim
            Case "IDDocumentoSalida"
                _DocumentoSalida.IDDocumentoSalida = Me.txtBusqueda.Text.Trim
            Case "IDTipoSalida"
                Dim lintIDTipoSalida As Integer
                If Integer.TryParse(Me.txtBusqueda.Text.Trim, lintIDTipoSalida) Then
                    _DocumentoSalida.IDTipoSalida = lintIDTipoSalida
                End If
            Case "IDDestino"
                _DocumentoSalida.IDDestino = Me.txtBusqueda.Text.Trim
            Case Else
                Me.txtBusqueda.Text = Nothing
        End Select
    End Sub

    Private Sub refreshGrid()
        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim dtsDatos As DataSet

        ' This default is always replaced further down by the field parsed from lblSort before the
        ' query runs.
        _DocumentoSalida.CampoOrdena = "DS.IDDocumentoSalida"
        ' Requires a numeric warehouse ID in txtIDBodega. With none, the grid is left empty.
        If Me.txtIDBodega.Text = Nothing Then
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
            Exit Sub
        End If
        ' The warehouse text must be numeric for CLng, and the company comes from the session
        ' value "Cia".
        _DocumentoSalida.IDBodega = CLng(Me.txtIDBodega.Text)
        _DocumentoSalida.IDCompania = CLng(Session("Cia"))
        _DocumentoSalida.IDUsuario = User.Identity.Name
        filtra(_DocumentoSalida)

        ' The field is the text before the first space. For example, "IDDocumentoSalida ASC" has
        ' its space at position 18, so Mid takes 17 characters and gives "IDDocumentoSalida" with
        ' direction ASC. lblSort must therefore always contain a space, and Page_Load guarantees
        ' this.
        _DocumentoSalida.CampoOrdena = Mid(lblSort.Text, 1, InStr(Me.lblSort.Text, " ") - 1)
        _DocumentoSalida.TipoOrdena = IIf(InStr(Me.lblSort.Text, "ASC") > 0, "ASC", "DESC")
        ' Maps grid sort expressions to qualified query columns, so "IDPrioridadDestino" sorts by
        ' D.IDPrioridad. Names not listed here, such as IDDocumentoSalida, pass through
        ' unqualified.
        Select Case _DocumentoSalida.CampoOrdena
            Case "IDTipoSalida"
                _DocumentoSalida.CampoOrdena = "DS.IDTipoSalida"
            Case "IDDestino"
                _DocumentoSalida.CampoOrdena = "DS.IDDestino"
            Case "IDPrioridadDestino"
                _DocumentoSalida.CampoOrdena = "D.IDPrioridad"
            Case "IDPrioridad"
                _DocumentoSalida.CampoOrdena = "DS.IDPrioridad"
        End Select

        dtsDatos = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.DesAsignaExistencias)
        If _DocumentoSalida.Err Then
            DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dtsDatos
            ' If binding fails, for example when the current page index is past the end of a
            ' smaller result, the grid rebinds from the first page.
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If
        _DocumentoSalida = Nothing
    End Sub


    ''' <summary>
    ''' Clicking the column already sorted flips its direction, and any other column starts
    ''' ascending. For example, "IDDestino ASC" followed by a click on IDDestino gives "IDDestino
    ''' DESC", and a click on IDPrioridad gives "IDPrioridad ASC". Matching _Sort plus a space at
    ''' position 1 stops "IDPrioridad" from matching "IDPrioridadDestino ASC".
    ''' </summary>
    Private Sub ordenaGrid(ByVal _Sort As String)
        Dim lstrSort As String

        If InStr(Me.lblSort.Text, _Sort & " ") = 1 Then
            If InStr(Me.lblSort.Text, " ASC") > 0 Then
                lstrSort = _Sort & " DESC"
            Else
                lstrSort = _Sort & " ASC"
            End If
        Else
            lstrSort = _Sort & " ASC"
        End If
        Me.lblSort.Text = lstrSort
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Returns False after showing the class error, which lets the caller stop at the first failed
    ''' document.
    ''' </summary>
    Private Function DesasignaDocumento(ByVal _IDDocumentoSalida As String) As Boolean
        Dim _AsignaExistencia As New AsignaExistencia_Class

        _AsignaExistencia.IDDocumentoSalida = _IDDocumentoSalida
        _AsignaExistencia.DesAsignaDocumento()
        If _AsignaExistencia.Err Then
            DisplayError(Me, _AsignaExistencia.ErrorStr, False)
            Return False
        End If
        Return True
    End Function

    Private Sub LlenaCombo()
        'Llena la lista de criterios de busqueda
        '---------------------------------------
        With Me.ddlBusqueda
            ' These item texts must match the Case labels in filtra exactly, or the search is
            ' cleared.
            .Items.Clear()
            .Items.Add("DocumentoReferencia")
            .Items.Add("IDDocumentoSalida")
            .Items.Add("IDTipoSalida")
            .Items.Add("IDDestino")
        End With
    End Sub
#End Region

#Region " Validaciones "
    ''' <summary>
    ''' Full rights (code 5) show the release button. View rights only (code 1) hide it. Neither
    ''' right redirects to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)
        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 22, 5) = False Then ' Acceso denegado, cmdDesasigna's
            If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 22, 1) = False Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Else
                cmdDesasigna.Visible = False
            End If
        Else
            cmdDesasigna.Visible = True
        End If
        _Seguridad = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' The grid is not bound on first load; it stays empty until a warehouse is accepted.
        If Not Page.IsPostBack Then
            'Forma inicial del Web Form
            '--------------------------
            Me.lblUsuario.Text = User.Identity.Name
            Me.txtRefresh.Text = Nothing
            LlenaCombo()
            Me.lblSort.Text = "IDDocumentoSalida ASC"
        ElseIf Me.txtRefresh.Text = "SI" Then 'Cuando se requiera refrescar el grid
            Me.txtRefresh.Text = Nothing
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ordenaGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is created after the data rows, so the count shown is the number of
                ' rows on the current page.
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Looks up the warehouse name for the typed ID and then requeries. An empty ID clears the
        ' name, and refreshGrid then empties the grid.
        If Me.txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))
        Else
            Me.txtNombreBodega.Text = Nothing
        End If
        refreshGrid()
    End Sub


    Private Sub cmdDesasigna_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDesasigna.ServerClick
        Dim lintIndice As Long
        Dim lintIndiceMax As Long
        Dim lstrIDDocumentoSalida As String
        Dim lblnEncontrado As Boolean = False
        Dim lblnExito As Boolean = True

        lintIndiceMax = Me.DGDatos.Items.Count
        For lintIndice = 0 To lintIndiceMax - 1
            ' Expects the last grid column to hold the selection CheckBox at Controls(1) and the
            ' document ID as plain text in the first cell.
            If CType(Me.DGDatos.Items(lintIndice).Cells(Me.DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                lblnEncontrado = True
                lstrIDDocumentoSalida = Me.DGDatos.Items(lintIndice).Cells(0).Text
                If DesasignaDocumento(lstrIDDocumentoSalida) = False Then
                    lblnExito = False
                    ' Stops at the first failure. Documents released earlier in the loop stay
                    ' released, and the grid is not refreshed, so the error from
                    ' DesasignaDocumento stays on screen.
                    Exit For
                End If
            End If
        Next

        ' The success message and refresh happen only when at least one row was checked and every
        ' release succeeded.
        If lblnEncontrado Then
            If lblnExito Then
                refreshGrid()
                DisplayMsg(Me, "Desasignación de existencias", "Exito en el proceso de desasignación de existencias", False)
            End If
        Else
            DisplayMsg(Me, "Desasignación de existencias", "Seleccionar al menos un documento de salida", False)
        End If
    End Sub

End Class
