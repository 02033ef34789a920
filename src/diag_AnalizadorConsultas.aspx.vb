' A web page that lets a privileged user type a SQL statement and either show its result set in a
' sortable, pageable grid or run it as a change command. Every load checks permissions first. On
' postback, work runs only when the session value "Ejecuta" is "SI", and the radio list picks
' between the query and execute paths. The sort column and direction are kept in ViewState, so
' paging and the paging checkbox re-run the query in the same order. Inicializa shows or hides the
' result controls.
Option Explicit On
Imports System.Data.SqlClient

Public Class diag_AnalizadorConsultas
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' These values are compared with rblTipoAnalisis.SelectedValue: 1 shows the result set in the
    ''' grid, 2 runs the statement without results.
    ''' </summary>
    Enum TipoAnalisis
        Consulta = 1
        Procesa = 2
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No debe eliminarse ni moverse.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método
    'No debe eliminarse ni moverse.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs the text through AgregaEliminaModifica. On success there is no result set to show, so
    ''' it clears the box and hides the grid.
    ''' </summary>
    Private Sub Ejecuta()
        With New SentenciaSQL_Class
            .SentenciaSql = txtSentenciaSQL.Text.Trim
            .AgregaEliminaModifica()
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                txtSentenciaSQL.Text = Nothing
                Inicializa(False)
                Common_Class.DisplayMsg(Me, "Analizador Consultas", "Ejecucion de proceso completado con exito", False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Re-runs the current text with any sort stored in ViewState. It is used for a new query, for
    ''' paging and for the paging checkbox.
    ''' </summary>
    Private Sub refreshGrid()

        With New SentenciaSQL_Class
            If Not ViewState("CampoOrdena") Is Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If

            .SentenciaSql = txtSentenciaSQL.Text.Trim
            Dim ds As DataSet = .Selecciona
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = ds
                ' If binding fails, for example because the kept page index is past the pages of a
                ' smaller result, it goes back to page 0 and binds again. The Finally block shows
                ' the grid either way.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                Finally
                    Inicializa(True)
                End Try

            End If
        End With
    End Sub

    ''' <summary>
    ''' Sort toggle: the first click on column X stores X in lblSort and sorts ASC. A second click
    ''' on X clears lblSort and sorts DESC, and a third click sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        With New SentenciaSQL_Class
            .CampoOrdena = _CampoOrdena
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                .TipoOrdena = "DESC"

            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' Stored so that later calls to refreshGrid() without a column keep this order.
            ViewState("CampoOrdena") = _CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena

            .SentenciaSql = txtSentenciaSQL.Text.Trim
            Dim ds As DataSet = .Selecciona
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = ds

                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                Finally
                    Inicializa(True)
                End Try

            End If
        End With

    End Sub
    Private Sub Inicializa(ByVal bVisible As Boolean)
        chkPaginacion.Visible = bVisible
        DGDatos.Visible = bVisible 'Si bVisible es False se envia la variable visible de la pantalla = false
        lblResultadoConsulta.Visible = bVisible
    End Sub


    ''' <summary>
    ''' On postback the cookie is removed before validation. If Valida rejects the user, role and
    ''' fixed option arguments, the user is redirected away.
    ''' </summary>
    Private Sub ValidaPermisos()
        With New Seguridad_Class
            If Page.IsPostBack Then
                .EliminaCookie(Page)
            End If

            If Not .Valida(User.Identity.Name, CInt(Session("Rol")), TipoServicio.Personal, TipoOpcion.Privilegiado, 64) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            End If

        End With
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            Inicializa(False)
        Else
            ' Clearing the flag afterwards stops later postbacks, such as sort or page clicks,
            ' from running the statement again.
            If Session("Ejecuta") = "SI" Then
                If rblTipoAnalisis.SelectedValue = TipoAnalisis.Consulta Then
                    ' A new query drops any earlier sort so that an old column is not applied to a
                    ' different result.
                    ViewState("CampoOrdena") = Nothing
                    lblSort.Text = Nothing
                    refreshGrid()

                Else
                    Ejecuta()
                End If
                Session("Ejecuta") = Nothing

            End If

        End If

    End Sub

    Private Sub cmdLimpia_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpia.ServerClick
        txtSentenciaSQL.Text = Nothing
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        refreshGrid(e.SortExpression)

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The page index must be set before rebinding so that the grid shows the requested page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        With e
            Select Case .Item.ItemType
                Case ListItemType.Footer
                    .Item.Cells(0).Text = "Registros:"
                    ' The footer counts every row in the first table of the bound DataSet, not
                    ' only the rows on the current page.
                    .Item.Cells(1).Text = CType(DGDatos.DataSource, DataSet).Tables(0).Rows.Count.ToString
            End Select
        End With
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Changing AllowPaging needs a fresh bind before the grid shows the new layout.
        refreshGrid()
    End Sub

End Class
