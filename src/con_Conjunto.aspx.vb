' Lists pallets for a container, filtered by warehouse, company, container, container type,
' location and quality state, and then shows or hides grid columns from a layout saved per user
' and report. Page_Load checks permissions on every request; on the first load it fills the
' company fields from the session and sets the report name from the URL path. The filter button
' runs AplicaFiltro, which fills in display names for the entered ids, may derive the container
' type, and then calls refreshGrid. refreshGrid binds DGDatos and, when rows come back, calls
' VistaReporte to apply the saved layout.
Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls

Public Class con_Conjunto
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada al método
        'No lo modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region "Forms Functions"

    ''' <summary>
    ''' Looks up the saved column layout for the current user and report name. Each returned row
    ''' gives a column index and a visibility flag, and only the exact text "SI" shows the column.
    ''' An index outside DGDatos.Columns makes the indexer throw.
    ''' </summary>
    Private Sub VistaReporte()
        Dim VistaReporte As New VistaReporte_Class
        Dim reader As DataSet
        Dim reader2 As DataTable
        Dim i As Integer = 0

        VistaReporte.IDUsuario = User.Identity.Name.Trim()
        VistaReporte.NombreReporte = txtNombreReporte.Text.Trim()

        reader = VistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not VistaReporte.Err Then
            reader2 = reader.Tables(0)
            If reader2.Rows.Count > 0 Then
                For Each row As DataRow In reader2.Rows
                    ' i moves in step with the For Each, so Rows(i) is always the current row.
                    VistaReporte.Posicion = CInt(reader2.Rows(i)("Posicion"))
                    VistaReporte.Visible = CStr(reader2.Rows(i)("Visible"))
                    If VistaReporte.Visible = "SI" Then
                        DGDatos.Columns(VistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(VistaReporte.Posicion).Visible = False
                    End If
                    i = i + 1
                Next
            Else
                ' With no saved layout, the indexes and header texts of the columns visible now
                ' are joined with "," through ConcatenaCadena into the two text boxes.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For i = 0 To DGDatos.Columns.Count - 1
                    If DGDatos.Columns(i).Visible Then
                        txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(i), ",")
                        txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim(), ",")
                    End If
                Next
            End If
        Else
            Common_Class.DisplayError(Me, VistaReporte.ErrorStr, False)
        End If
        VistaReporte = Nothing
    End Sub
    ''' <summary>
    ''' Adds a filter value only when its text box is not empty. Empty boxes leave that property
    ''' unset.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Conjunto As New Conjunto_Class()

        If Not txtIDBodega.Text = Nothing Then
            ' Non-numeric text throws at CLng, and a value beyond the Integer range overflows at
            ' CInt.
            Conjunto.IDBodega = CInt(CLng(txtIDBodega.Text))
        End If
        If Not txtIDCompania.Text = Nothing Then
            Conjunto.IDCompania = CInt(CLng(txtIDCompania.Text))
        End If
        If Not txtIDContenedor.Text = Nothing Then
            Conjunto.IDContenedor = Trim(txtIDContenedor.Text)
        End If
        If Not txtIDTipoContenedor.Text = Nothing Then
            Conjunto.IDTipoContenedor = CInt(txtIDTipoContenedor.Text)
        End If
        If Not txtIDUbicacion.Text = Nothing Then
            Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        End If
        If Not txtIDEstadoCalidad.Text = Nothing Then
            Conjunto.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim
        End If

        DGDatos.DataSource = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXContenedor)
        If Not Conjunto.Err Then
            ' The configuration button stays disabled until one query succeeds.
            cmdConfiguracion.Disabled = False
            DGDatos.DataBind()
        Else
            Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
        End If

        ' The layout is applied only when the bind produced rows. Otherwise the grid is bound to
        ' Nothing so it shows empty.
        If DGDatos.Items.Count > 0 Then
            VistaReporte()
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

        lblTimeStamp.Text = Now.ToString()

        Conjunto = Nothing
    End Sub


    ''' <summary>
    ''' Loads the container only when its key count is above zero, and then overwrites the container
    ''' type text box with the container's own type id.
    ''' </summary>
    Private Sub Contenedor()
        Dim Contenedor As New Contenedor_Class()
        Dim iRecCount As Double

        Contenedor.IDContenedor = txtIDContenedor.Text.Trim()

        iRecCount = Contenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)
        If Contenedor.Err Then
            Common_Class.DisplayError(Me, Contenedor.ErrorStr, False)
        Else
            If iRecCount > 0 Then
                Contenedor.SeleccionaProceso()
                If Contenedor.Err Then
                    Common_Class.DisplayError(Me, Contenedor.ErrorStr, False)
                Else
                    txtIDTipoContenedor.Text = CStr(Contenedor.IDTipoContenedor)
                End If
            End If
        End If

        Contenedor = Nothing
    End Sub
    Private Sub AplicaFiltro()
        If Not txtIDBodega.Text = Nothing Then
            ' An empty warehouse id also clears the warehouse name.
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        Else
            txtNombreBodega.Text = Nothing
        End If

        If Not txtIDContenedor.Text = Nothing Then
            ' Runs before the type lookup below, so the type name and the grid filter both use the
            ' derived type id. For example, a typed type 3 is replaced by the container's type
            ' when that container exists.
            Contenedor()
        End If

        If Not txtIDTipoContenedor.Text = Nothing Then
            txtNombreTipoContenedor.Text = EntidadABC_Class.readIndex(CInt(txtIDTipoContenedor.Text), EntidadABC_Class.Entidad.TipoContenedor)
        Else
            txtNombreTipoContenedor.Text = Nothing
        End If

        If Not txtIDEstadoCalidad.Text = Nothing Then
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            txtNombreEstadoCalidad.Text = Nothing
        End If

        refreshGrid()
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        ' On a postback the cookie is removed before validation.
        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        ' Role comes from the session, and any failed validation redirects to the invalid-access
        ' page.
        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 19) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub

#End Region

#Region "Windows Form Designer generated code "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The page path becomes the report name, which VistaReporte uses as the key for saved
            ' layouts.
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString()
            lblTimeStamp.Text = Now.ToString()
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after all items, so Items.Count here is the number of rows
            ' shown.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

#End Region

End Class
