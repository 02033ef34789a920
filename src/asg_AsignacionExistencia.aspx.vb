' Lists outbound documents for a warehouse so that stock can be assigned to the selected ones, and
' lets users who lack the assign permission view the list without the assign button. Page_Load
' checks permissions on every request. On the first request it also seeds the search dropdown and
' the default sort text in lblSort. Entering a warehouse triggers refreshGrid, which builds a
' DocumentoSalida_Class query from the warehouse, the session company, the user, the optional
' filter and lblSort. Sort clicks rewrite lblSort before refreshing. cmdAsigna assigns each
' checked row in turn and then reloads the grid.
Option Explicit On
Public Class asg_AsignacionExistencia
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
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

    Private Sub filtra(ByRef _DocumentoSalida As DocumentoSalida_Class)

        ' An empty search box leaves the query unfiltered; only one property is set, chosen by the
        ' text of the selected search field.
        If txtBusqueda.Text = Nothing Then 'No Hay filtro
            Exit Sub
        End If

        Select Case ddlBusqueda.SelectedItem.Text
            Case "DocumentoReferencia"
                _DocumentoSalida.DocumentoReferencia = CType(txtBusqueda.Text.Trim, String)
            Case "IDDocumentoSalida"
                _DocumentoSalida.IDDocumentoSalida = CType(txtBusqueda.Text.Trim, String)
            Case "IDTipoSalida"
                Dim intTipoSalida As Integer
                ' If the text is not an integer, the error is shown but the refresh still goes
                ' ahead with no type filter.
                If Integer.TryParse(txtBusqueda.Text.Trim, intTipoSalida) Then
                    _DocumentoSalida.IDTipoSalida = intTipoSalida
                Else
                    Common_Class.DisplayError(Me, "IDTipoSalida debe ser un número entero", False)
                End If
            Case "IDDestino"
                _DocumentoSalida.IDDestino = CType(txtBusqueda.Text.Trim, String)
            Case Else
                ' Any unlisted field clears the search box, so the next refresh is unfiltered too.
                txtBusqueda.Text = Nothing
        End Select

    End Sub

    Private Sub refreshGrid()

        Dim DocumentoSalida As New DocumentoSalida_Class
        DocumentoSalida.CampoOrdena = "DS.IDDocumentoSalida"
        DocumentoSalida.IDBodega = txtIDBodega.Text
        DocumentoSalida.IDCompania = Session("Cia")
        DocumentoSalida.IDUsuario = User.Identity.Name

        filtra(DocumentoSalida)
        ' The field is the text of lblSort before its first space, so "IDDocumentoSalida DESC"
        ' gives "IDDocumentoSalida". The direction is DESC unless "ASC" appears anywhere in
        ' lblSort.
        DocumentoSalida.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        DocumentoSalida.TipoOrdena = IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC")
        
        DocumentoSalida.AsignaExistenciaAutomatico = "NO"
        Dim dts As DataSet = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.AsignaExistencias)


        If DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, DocumentoSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = dts
            ' If binding throws, the grid is reset to its first page and bound once more. A second
            ' failure is not caught.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        DocumentoSalida = Nothing

    End Sub

    Private Sub ordenaGrid(ByVal _Sort As String)
        Dim strOrden As String
        ' The match is by substring. Clicking the column already in lblSort flips ASC to DESC and
        ' back; any other column starts ascending. For example, "IDDocumentoSalida ASC" becomes
        ' "IDDocumentoSalida DESC".
        If InStr(lblSort.Text, _Sort) > 0 Then
            If InStr(lblSort.Text, " ASC") > 0 Then
                strOrden = _Sort & " DESC"
            Else
                strOrden = _Sort & " ASC"
            End If
        Else
            strOrden = _Sort & " ASC"
        End If
        lblSort.Text = strOrden
        refreshGrid()
    End Sub
    
    ''' <summary>
    ''' Returns False after showing the class error, so that the caller can stop its loop. It
    ''' returns True otherwise.
    ''' </summary>
    Private Function AsignaDocumento(ByVal _IDDocumentoSalida As String) As Boolean

        Dim AsignaExistencia As New AsignaExistencia_Class
        AsignaExistencia.IDDocumentoSalida = _IDDocumentoSalida
        AsignaExistencia.AsignaDocumento()

        If AsignaExistencia.Err Then
            Common_Class.DisplayError(Me, AsignaExistencia.ErrorStr, False)
            AsignaDocumento = False
        Else
            AsignaDocumento = True
        End If

    End Function

    Private Sub LlenaCombo()

        ddlBusqueda.Items.Clear()
        ddlBusqueda.Items.Add("DocumentoReferencia")
        ddlBusqueda.Items.Add("IDDocumentoSalida")
        ddlBusqueda.Items.Add("IDTipoSalida")
        ddlBusqueda.Items.Add("IDDestino")

    End Sub

    Private Sub ValidaPermisos()

        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If
        '1 Parametros ( cia->instalacion->sistema)
        '2 Modulo de Bodega
        '21 Salidas de mercancia
        '5 Tiene permiso de Editar/Asignar
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 21, 5) Then
            ' Without permission 5 the user still sees the page, with the assign button hidden, if
            ' permission 1 passes; otherwise the user is redirected away.
            If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 21, 1) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Else
                cmdAsigna.Visible = False
            End If
        Else
            cmdAsigna.Visible = True
        End If

        Seguridad = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            LlenaCombo()

            lblSort.Text = "IDDocumentoSalida ASC"

        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ordenaGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType

            Case ListItemType.Footer
                ' The footer is bound after the item rows, so Items.Count holds the number of rows
                ' on the current grid page.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' The grid is filled only once a warehouse id is given. Clearing that id also empties the
        ' grid and the warehouse name.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            refreshGrid()
        Else
            txtNombreBodega.Text = Nothing
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
    End Sub

    Private Sub cmdAsigna_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAsigna.ServerClick


        Dim Renglon As Long
        Dim strIDDocumento As String

        Dim AlMenosUno As Boolean = False
        Dim Todas As Boolean = True


        Renglon = DGDatos.Items.Count
        For i As Long = 0 To Renglon - 1
            ' The row's checkbox is the second control in the next-to-last column, and column 0
            ' holds the document id.
            If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox).Checked Then
                AlMenosUno = True
                strIDDocumento = DGDatos.Items(i).Cells(0).Text
                ' Assignment stops at the first failure. Documents assigned before it stay
                ' assigned, and the success message is skipped.
                If Not AsignaDocumento(strIDDocumento) Then
                    Todas = False
                    Exit For
                End If
            End If
        Next

        If AlMenosUno Then
            If Todas Then
                'Despliega Msgbox
                Common_Class.DisplayMsg(Me, "Asignación de existencias", "Exito en el proceso de asignación de existencias", False)
            End If
        Else
            'Despliega msgbox  al menos debio seleccionar uno.
            Common_Class.DisplayMsg(Me, "Asignación de existencias", "Seleccionar al menos un documento de salida", False)
        End If

        ' The grid is reloaded in every case, so it shows the state after assignment.
        refreshGrid()

    End Sub

End Class
