' Lists the output documents of one warehouse that are ready to ship, and lets the user assign
' lots to the documents checked in the grid. Everything depends on the warehouse ID typed in
' txtIDBodega. cmdAceptar looks up the warehouse name and calls refreshGrid, which builds a
' DocumentoSalida_Class query from the company in Session("Cia"), the optional search filter from
' filtra and the sort kept in lblSort. ordenaGrid rewrites lblSort when a header is clicked and
' reloads the grid. cmdAsigna gathers the checked IDs into one list, hands it to AsignaDocumento
' and reloads the grid on success.
Option Strict Off

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class asg_AsignacionLote
    'CodeBehind
    Inherits System.Web.UI.Page

    'Declaracion de variables
#Region "Variables"

#End Region

#Region "Inicializa página"
    'Llamada requerida por el Diseñador de Web Forms.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

#Region "Procedimientos generales"
    'Descripción: Filtra el recordset según la entrada del usuario
    Private Sub filtra(ByRef _DocumentoSalida As DocumentoSalida_Class)
        ' Only one criterion is applied, picked by the dropdown text. An unlisted option clears
        ' the search box instead, as does a non-numeric value for IDTipoSalida.
        If txtBusqueda.Text <> Nothing Then
            Select Case ddlBusqueda.SelectedItem.Text
                Case "DocumentoReferencia", "DocumenReferencia"
                    _DocumentoSalida.DocumentoReferencia = txtBusqueda.Text.Trim()
                Case "IDDocumentoSalida"
                    _DocumentoSalida.IDDocumentoSalida = txtBusqueda.Text.Trim()
                Case "IDTipoSalida"
                    Dim idTipo As Integer
                    If Integer.TryParse(txtBusqueda.Text.Trim(), idTipo) Then
                        _DocumentoSalida.IDTipoSalida = idTipo
                    Else
                        txtBusqueda.Text = Nothing
                    End If
                Case "IDDestino"
                    _DocumentoSalida.IDDestino = txtBusqueda.Text.Trim()
                Case Else
                    txtBusqueda.Text = Nothing
            End Select
        End If

    End Sub

    'Descripción: Llena información en el DataGrid
    Private Sub refreshGrid()
        ' The query object is rebuilt on every call, so the grid always reflects the current
        ' warehouse, search and sort controls.
        Dim myDocumentoSalida As New DocumentoSalida_Class
        myDocumentoSalida.CampoOrdena = "DS.IDDocumentoSalida"

        ' Without a numeric warehouse ID the grid is shown empty.
        If Not IsNumeric(txtIDBodega.Text) Then
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Exit Sub
        End If
        myDocumentoSalida.IDBodega = CLng(txtIDBodega.Text)
        myDocumentoSalida.IDCompania = CLng(Session("Cia"))
        myDocumentoSalida.IDUsuario = User.Identity.Name

        filtra(myDocumentoSalida)

        ' The sort column is the text before the first space of lblSort. For "IDDocumentoSalida
        ' ASC" the space is at position 18, so Mid returns the 17 characters "IDDocumentoSalida".
        ' This overrides the default set above, so lblSort must always hold a column name and a
        ' direction separated by a space.
        myDocumentoSalida.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        ' The direction is ASC whenever that text appears anywhere in lblSort, and DESC otherwise.
        myDocumentoSalida.TipoOrdena = CStr(IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC"))

        ' Only documents from the PorEmbarcar query are fetched, with ArmaEmbarqueAutomatico set
        ' to "NO".
        myDocumentoSalida.ArmaEmbarqueAutomatico = "NO"
        Dim ds As DataSet = myDocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.PorEmbarcar)

        If myDocumentoSalida.Err Then
            DisplayError(Me, myDocumentoSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' If the first bind throws, for example because the stored page index no longer fits
            ' the returned rows, the grid goes back to the first page and binds again.
            Try
                DGDatos.DataBind()
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        myDocumentoSalida = Nothing
    End Sub

    'Descripción: Cambia el campo de ordenamiento
    Private Sub ordenaGrid(ByVal _Sort As String)
        ' Clicking the column already named in lblSort flips its direction, and any other column
        ' starts ascending. With "IDDocumentoSalida ASC", clicking IDDocumentoSalida gives
        ' "IDDocumentoSalida DESC", while clicking IDDestino gives "IDDestino ASC". The match is a
        ' substring test on the whole label.
        Dim nSort As String

        If InStr(lblSort.Text, _Sort) > 0 Then
            If InStr(lblSort.Text, " ASC") > 0 Then
                nSort = _Sort & " DESC"
            Else
                nSort = _Sort & " ASC"
            End If
        Else
            nSort = _Sort & " ASC"
        End If

        lblSort.Text = nSort
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Sends the whole quoted, comma-separated ID list from cmdAsigna as IDDocumentoSalida in a
    ''' single AsignaLote call, for the company in session and the warehouse in txtIDBodega. On
    ''' error it shows the message and returns False.
    ''' </summary>
    Private Function AsignaDocumento(ByVal _IDDocumentoSalida As String) As Boolean
        Dim myAsigna As New AsignaExistencia_Class

        myAsigna.IDCompania = CLng(Session("Cia"))
        myAsigna.IDBodega = CLng(txtIDBodega.Text)
        myAsigna.IDDocumentoSalida = _IDDocumentoSalida
        myAsigna.AsignaLote()

        If myAsigna.Err Then
            DisplayError(Me, myAsigna.ErrorStr, False)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Fills the search dropdown. The first item's text is the "DocumenReferencia" spelling that
    ''' filtra also accepts.
    ''' </summary>
    Private Sub LlenaCombo()
        ddlBusqueda.Items.Clear()
        ddlBusqueda.Items.Add("DocumenReferencia")
        ddlBusqueda.Items.Add("IDDocumentoSalida")
        ddlBusqueda.Items.Add("IDTipoSalida")
        ddlBusqueda.Items.Add("IDDestino")
    End Sub

    'Descripción: valida se el usuario tiene acceso a la página
    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            seguridad.EliminaCookie(Page)
        End If

        ' A user who passes the first check can assign. A user who fails it but passes the second
        ' sees the grid without the assign button. A user who fails both is redirected to the
        ' invalid-access page.
        If seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 21, 5) Then
            cmdAsigna.Visible = True
        Else
            If Not seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 21, 1) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Else
                cmdAsigna.Visible = False
            End If
        End If
        seguridad = Nothing
    End Sub

#End Region

#Region "Eventos de la forma"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ' Permissions are checked on every request, postbacks included, before any other work.
        ValidaPermisos()

        'Con este bloque se evitan múltiples accesos a la base de datos
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name()

            LlenaCombo()

            ' The default sort is set only on the first load. The grid stays empty until a
            ' warehouse is accepted.
            lblSort.Text = "IDDocumentoSalida ASC"
        End If

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ordenaGrid(e.SortExpression)
    End Sub

#End Region

#Region "Eventos del grid"
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' At footer time, Items.Count covers only the rows bound on the current page.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
#End Region

#Region "Eventos de controles"

#End Region

#Region "Eventos de los botones"
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' An empty warehouse box clears the name and the grid instead of querying.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            refreshGrid()
        Else
            txtNombreBodega.Text = Nothing
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
    End Sub

    Private Sub cmdAsigna_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAsigna.ServerClick
        'Recorre el ciclo por cada renglón del Grid
        Dim k As Long = DGDatos.Items.Count
        Dim i As Long
        Dim chk As CheckBox
        Dim Lista As String = Nothing
        Dim TieneMarcados As Boolean = False
        Dim OK As Boolean = True

        For i = 0 To k - 1

            ' The checkbox is taken as the second control in the last column's cell, and the
            ' document ID comes from the first cell.
            chk = DGDatos.Items(i).Cells(DGDatos.Columns.Count - 1).Controls(1)
            If chk.Checked Then
                If TieneMarcados = False Then
                    ' Each ID is wrapped in single quotes with any embedded quote doubled, so IDs
                    ' A1 and O'B give 'A1','O''B'.
                    Lista = "'" & DGDatos.Items(i).Cells(0).Text.Replace("'", "''") & "'"
                Else
                    Lista = Lista & ",'" & DGDatos.Items(i).Cells(0).Text.Replace("'", "''") & "'"
                End If
                TieneMarcados = True
            End If

        Next

        If TieneMarcados Then
            ' On failure AsignaDocumento has already shown the error, so neither the reload nor
            ' the success message follows.
            If Not AsignaDocumento(Lista) Then
                OK = False
            End If
            If OK Then
                'Recarga el grid 
                refreshGrid()
                DisplayMsg(Me, "Asignación de lote", "Exito en el proceso de asignación de lote", False)
            End If
        Else
            DisplayMsg(Me, "Asignación de lote", "Seleccionar al menos un documento de salida", False)
        End If

    End Sub

#End Region

End Class
