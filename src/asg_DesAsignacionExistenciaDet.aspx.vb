' Shows the detail lines of one output document and lets the user remove assigned stock from the
' checked lines. The document ID arrives in the DocumentoSalidaID query string and is kept in
' lblDocumentoSalida. refreshGrid loads the lines with the DesAsignaExistencia query, using the
' sort kept in lblSort, which ordenaGrid toggles when a header is clicked. cmdDesasigna walks the
' grid and calls DesasignarDetalle once for each checked line, then reloads the grid.
' ValidaPermisos runs on every request and hides the unassign button from users who fail the first
' permission check.
Option Strict Off

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class asg_DesAsignacionExistenciaDet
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
    'Descripción: Llena información en el DataGrid
    Private Sub refreshGrid()
        Dim myDetalle As New DetalleSalida_Class()

        myDetalle.IDDocumentoSalida = lblDocumentoSalida.Text.Trim()
        ' The sort column is the text before the first space of lblSort, so "IDProducto ASC" sorts
        ' by IDProducto. The direction is ASC whenever that text appears in the label.
        myDetalle.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        myDetalle.TipoOrdena = CStr(IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC"))
        Dim ds As DataSet = myDetalle.Selecciona(DetalleSalida_Class.TipoConsulta.DesAsignaExistencia)

        If myDetalle.Err Then
            DisplayError(Me, myDetalle.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' If the first bind throws, for example because the stored page index no longer fits
            ' the rows, the grid is reset to the first page and bound again.
            Try
                DGDatos.DataBind()
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        myDetalle = Nothing
    End Sub

    'Descripción: Cambia el campo de ordenamiento
    Private Sub ordenaGrid(ByVal _Sort As String)
        ' Clicking the column already in lblSort flips its direction, and any other column starts
        ' ascending. For example, "IDProducto ASC" becomes "IDProducto DESC". The match is a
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

    'Descripción: Desasigna existencia a un detalle de salida
    Public Function DesasignarDetalle(ByVal _IDDetalleSalida As Long, ByVal _IDSubdetalleSalida As Long) As Boolean
        ' Unassigns one line, identified by the document in lblDocumentoSalida plus the detail and
        ' subdetail IDs. On error it shows the message and returns False.
        Dim myAsigna As New AsignaExistencia_Class()

        myAsigna.IDDocumentoSalida = lblDocumentoSalida.Text.Trim()
        myAsigna.IDDetalleSalida = _IDDetalleSalida
        myAsigna.IDSubDetalleSalida = _IDSubdetalleSalida

        myAsigna.DesAsignaDetalleSalida()

        If myAsigna.Err = False Then
            'Desasignó el registro
            Return True
        Else
            DisplayError(Me, myAsigna.ErrorStr, False)
            Return False
        End If
    End Function

    'Descripción: valida se el usuario tiene acceso a la página
    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            seguridad.EliminaCookie(Page)
        End If

        ' Passing the first check shows the unassign button. Passing only the second shows the
        ' page without it. Failing both redirects to the invalid-access page.
        If seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 22, 5) Then
            cmdDesasigna.Visible = True
        Else
            If Not seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 22, 1) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Else
                cmdDesasigna.Visible = False
            End If
        End If
        seguridad = Nothing
    End Sub
#End Region

#Region "Eventos de la forma"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        'Con este bloque se evitan múltiples accesos a la base de datos
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name()
            lblSort.Text = "IDProducto ASC"
            ' On the first load the document ID is read from the query string, and the grid is
            ' filled immediately.
            lblDocumentoSalida.Text = Page.Request.QueryString.Get("DocumentoSalidaID")
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ordenaGrid(e.SortExpression)
    End Sub
#End Region

#Region "Eventos del grid"

    Private Sub cmdDesasigna_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDesasigna.ServerClick
        'Recorre el ciclo por cada renglón del Grid
        Dim k As Long = DGDatos.Items.Count
        Dim i, idDetalleSalida, idSubDetalleSalida As Long
        Dim hayMarcadosparaDesasignar, errorDesasignar As Boolean
        Dim chkBox As HtmlInputCheckBox

        hayMarcadosparaDesasignar = False
        errorDesasignar = False

        For i = 0 To k - 1
            chkBox = DGDatos.Items(i).Cells(DGDatos.Columns.Count - 1).Controls(1)
            ' The detail and subdetail IDs are read with CLng from cells 1 and 2 of every row,
            ' checked or not.
            idDetalleSalida = CLng(DGDatos.Items(i).Cells(1).Text)
            idSubDetalleSalida = CLng(DGDatos.Items(i).Cells(2).Text)
            If chkBox.Checked Then
                hayMarcadosparaDesasignar = True
                ' Lines are unassigned one call at a time, and the loop stops at the first
                ' failure. Lines processed before the failure stay unassigned, and the grid is not
                ' reloaded.
                If DesasignarDetalle(idDetalleSalida, idSubDetalleSalida) = False Then
                    errorDesasignar = True
                    Exit For
                End If
            End If
        Next

        If hayMarcadosparaDesasignar Then
            If Not errorDesasignar Then
                'Recarga el grid 
                refreshGrid()
                DisplayMsg(Me, "Desasignación de existencias", "Exito en el proceso de desasignación de existencias", False)
            End If
        Else
            DisplayMsg(Me, "Desasignación de existencias", "Seleccionar al menos un documento de salida", False)
        End If

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer shows a single label holding the count of rows bound on the current
                ' page.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub
#End Region
End Class
