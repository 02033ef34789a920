' Shows a grid of quality-state changes (origin state, destination state and movement type per
' warehouse and company) to users who pass the permission check. Page_Load checks permissions on
' every request; only the first request fills the warehouse and company boxes and binds the grid,
' while later postbacks rebind through the filter button or a column sort. Both refreshGrid
' overloads go through _EstadosCalidad, which builds the SQL, runs it and copies the data layer's
' error state into _Err and _ErrorStr. The refresh methods read those two fields right after the
' query to choose between showing the error and binding the data.
Imports System.Drawing
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Public Class CambioCalidad
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Dim ArregloDocumentos(999) As String
    Dim TotalDocumentos As Integer

#Region " Error Handlers "

    ''' <summary>
    ''' Error flag and message from the most recent query. Each query method overwrites them, so
    ''' they must be read straight after the call they belong to.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

#End Region
    Private Sub refreshGrid()
        Dim xDts As DataSet

        xDts = _EstadosCalidad()

        ' On error the grid is not rebound and keeps its previous contents.
        If _Err Then
            Common_Class.DisplayError(Me, _ErrorStr, False)
        Else
            DGDatos.DataSource = xDts
            DGDatos.DataBind()
        End If

        ' The DataSet is disposed after DataBind, because the grid has already built its rows from
        ' it.
        If xDts IsNot Nothing Then
            xDts.Dispose()
            xDts = Nothing
        End If
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim xDts As DataSet

        xDts = _EstadosCalidad(_CampoOrdena)

        If _Err Then
            Common_Class.DisplayError(Me, _ErrorStr, False)
        Else
            DGDatos.DataSource = xDts
            DGDatos.DataBind()
        End If

        If xDts IsNot Nothing Then
            xDts.Dispose()
            xDts = Nothing
        End If
    End Sub
    Private Sub ValidaPermisos()
        Dim Segu As New Seguridad_Class

        ' On a postback, EliminaCookie is called before Valida.
        If Page.IsPostBack Then Segu.EliminaCookie(Me.Page)
        ' If validation fails, the user is redirected and the rest of this method is skipped.
        If Not Segu.Valida(User.Identity.Name, Session("Rol"), 1, 2, 12, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Segu = Nothing
    End Sub

    Private Function _EstadosCalidad(Optional ByVal _CampoOrdena As String = Nothing) As DataSet
        Dim sqlStr As String
        Dim db As Object
        Dim Dts As DataSet

        db = TipoDB("strConnSQL")

        sqlStr = " SELECT CC.IDBodega, B.Nombre, CC.IDCompania, CC.IDEstadoCalidadOrigen, (select nombre from EstadoCalidad where idestadocalidad=cc.IDEstadoCalidadOrigen) Nombre, "
        sqlStr &= " CC.IDEstadoCalidadDestino, (select nombre from EstadoCalidad where idestadocalidad=cc.IDEstadoCalidadDestino) Nombre, "
        sqlStr &= " TipoMovimiento"
        sqlStr &= " FROM CambiosCalidad CC INNER JOIN Bodega B on CC.IDBodega=B.IDBodega, EstadoCalidad E"
        ' The GROUP BY collapses the rows repeated by the comma join with EstadoCalidad E, so each
        ' change appears once. The ORDER BY text is appended with no leading space, which relies
        ' on this line ending in a space.
        sqlStr &= " group by cc.IDBodega, B.Nombre, CC.IDCompania,IDEstadoCalidadOrigen,IDEstadoCalidaddestino,TipoMovimiento "

        ' With no sort field, lblSort is cleared. As a result the next column sort starts from
        ' DESC.
        If _CampoOrdena = Nothing Then
            lblSort.Text = Nothing
            sqlStr &= "Order by IDEstadoCalidadOrigen ASC"
        Else
            ' lblSort keeps the direction between postbacks and flips on every sort, whatever the
            ' column. For example, "" becomes DESC, DESC becomes ASC, and ASC becomes DESC.
            If lblSort.Text = "DESC" Then
                lblSort.Text = "ASC"
            Else
                lblSort.Text = "DESC"
            End If

            ' The sort expression comes from the grid's column and is bracket-quoted before it is
            ' concatenated into the SQL.
            sqlStr &= "Order by " & _CampoOrden(_CampoOrdena) & " " & (lblSort.Text)
        End If

        Dts = db.SeleccionaDB(sqlStr, "CambioCalidad")

        _Err = db.Err
        _ErrorStr = db.ErrorStr

        db = Nothing

        Return Dts
    End Function
    Private Function _CampoOrden(ByVal campo As String) As String
        ' Quotes each dot-separated part. Existing outer brackets are stripped and inner "]" is
        ' doubled, so "CC.IDBodega" becomes "[CC].[IDBodega]", "[Nombre]" stays "[Nombre]", and
        ' "a]b" becomes "[a]]b]".
        Dim partes() As String = campo.Split("."c)
        For i As Integer = 0 To partes.Length - 1
            partes(i) = "[" & partes(i).Trim().TrimStart("["c).TrimEnd("]"c).Replace("]", "]]") & "]"
        Next
        Return String.Join(".", partes)
    End Function
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ValidaPermisos()

        If Not (Page.IsPostBack) Then
            _usuarioBodega()
            InicializaForma()
            refreshGrid()
        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count here is the number of
                ' rows shown.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString()
        End Select
    End Sub

    Private Function _SeleccionaExistencia(ByVal EdoCal As String) As DataSet
        Dim Dts As DataSet

        ' The destinations are queried only when the count is positive. If the count is zero or
        ' the count query fails, Dts is never assigned and the function returns Nothing.
        If (_CuentaEstadoCalidad(EdoCal)) > 0 Then
            Dim sqlStr As String
            Dim db As Object

            db = TipoDB("strConnSQL")

            ' Single quotes in EdoCal are doubled so that the value stays inside the SQL string
            ' literal.
            sqlStr = "SELECT IDEstadoCalidadDestino from CambiosCalidad where IDEstadoCalidadOrigen='" & Replace(EdoCal, "'", "''") & "'"

            Dts = db.SeleccionaDB(sqlStr, "CambioCalidad")

            _Err = db.Err
            _ErrorStr = db.ErrorStr

            db = Nothing
        End If

        Return Dts
    End Function
    Private Function _CuentaEstadoCalidad(ByVal EdoCal As String) As Double
        Dim Dts As DataSet
        Dim Dtb As DataTable
        Dim sqlStr As String
        Dim db As Object

        ' The result defaults to 0 and stays 0 on a query error or an empty result.
        _CuentaEstadoCalidad = 0

        db = TipoDB("strConnSQL")

        sqlStr = "SELECT Count(*) AS nRegistros"
        sqlStr += " FROM CambiosCalidad"
        sqlStr += " WHERE IDEstadoCalidadOrigen = '" & Replace(EdoCal, "'", "''") & "'"

        Dts = db.SeleccionaDB(sqlStr, "CambioCalidad")

        If Not db.err Then
            Dtb = Dts.Tables(0)

            If Dtb.Rows.Count > 0 Then
                ' A NULL count gives Nothing, which converts to 0 as a Double.
                _CuentaEstadoCalidad = IIf(Dtb.Rows(0).IsNull("nRegistros"), Nothing, Dtb.Rows(0)("nRegistros"))
            End If
        Else
            _Err = db.Err
            _ErrorStr = db.ErrorStr
        End If

        If Dts IsNot Nothing Then
            Dts.Dispose()
            Dts = Nothing
        End If
        If Dtb IsNot Nothing Then
            Dtb.Dispose()
            Dtb = Nothing
        End If
    End Function

    Private Function _usuarioBodega() As Boolean
        Dim Usr As String = User.Identity.Name
        Dim oBod As New UsuarioBodegaCompania_Class
        Dim dts As DataSet

        oBod.IDUsuario = Usr
        dts = oBod.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If oBod.Err = False Then
            ' Only the first warehouse row is used. On an error or an empty result, both text
            ' boxes keep their current values.
            If dts.Tables(0).Rows.Count > 0 Then
                txtIDBodega.Text = dts.Tables(0).Rows(0).Item("IDBodega")
                txtNombreBodega.Text = dts.Tables(0).Rows(0).Item("Nombre")
            End If
        End If

        If dts IsNot Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
    End Function

    Private Sub InicializaForma()
        ' The company ID and name come from session values that were set elsewhere.
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
    End Sub
End Class
