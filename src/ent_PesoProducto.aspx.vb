' Records weighings of a product in a table kept in Session("Pesos"), shows them in DGDatos with a
' running total in txtPesoTotal, and deletes or prints label files for the rows the user checks.
' The first load checks access and puts an empty keyed table in the session, and each later
' postback reads and writes that same table. Accepting a weight first checks that the product's
' CriterioSurtido says it is weighed, then appends a row and, if asked, prints it. Printing is two
' steps in a fixed order: Imprimir fills the label string and extension, then GeneraArchivo gets
' the label ID and writes the file.
Imports System.Web.UI.WebControls

Partial Public Class ent_PesoProducto
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code "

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

#Region " Metodos  NO generados por el Diseñador de Web Forms "

    ''' <summary>
    ''' Builds the empty table stored in Session("Pesos"). The primary key is the pair (Detalle,
    ''' Peso), so Borrar must supply both values to find a row, and adding a second row with the
    ''' same pair would throw.
    ''' </summary>
    Private Function CreaTabla() As DataTable

        Dim _Tabla As DataTable
        Dim CamposTabla(1) As DataColumn
        Dim CampoTabla As DataColumn

        _Tabla = New DataTable()

        CampoTabla = New DataColumn("Detalle", GetType(System.Int32))
        _Tabla.Columns.Add(CampoTabla)
        CamposTabla(0) = CampoTabla

        CampoTabla = New DataColumn("Peso", GetType(System.Double))
        _Tabla.Columns.Add(CampoTabla)
        CamposTabla(1) = CampoTabla

        _Tabla.PrimaryKey = CamposTabla

        Return _Tabla

    End Function

    ''' <summary>
    ''' Fills _IDEtiqueta only when the lookup succeeds and returns True; on error it shows the
    ''' message and returns False, leaving the caller's ID untouched. The bodega and compania boxes
    ''' are converted implicitly to Long here.
    ''' </summary>
    Private Function ConfiguracionProductoIngreso(ByRef _IDEtiqueta As Integer) _
        As Boolean

        Dim _ConfiguracionProductoIngreso As ConfiguracionProductoIngreso_Class
        Dim _IDBodega As Long
        Dim _IDCompania As Long
        Dim _IDProducto As String
        Dim _Continua As Boolean

        _ConfiguracionProductoIngreso = New ConfiguracionProductoIngreso_Class
        _IDBodega = txtIDBodega.Text
        _IDCompania = txtIDCompania.Text
        _IDProducto = txtProductoID.Text.Trim
        _Continua = False

        With _ConfiguracionProductoIngreso
            .IDBodega = _IDBodega
            .IDCompania = _IDCompania
            .IDProducto = _IDProducto
            .SeleccionaProceso()
            If Not .Err Then
                _Continua = True
                _IDEtiqueta = .IDEtiqueta
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        _ConfiguracionProductoIngreso = Nothing

        Return _Continua
    End Function

    ''' <summary>
    ''' Runs only after the label string and extension exist. It takes the label ID from
    ''' ConfiguracionProductoIngreso, then writes a product-type label file under the current user's
    ''' name. A failure in either step shows an error and returns False.
    ''' </summary>
    Private Function GeneraArchivo(ByVal _Extension As String, _
                                   ByVal _CadenaEtiqueta As String) As Boolean

        Dim _GeneraEtiqueta As GeneraEtiqueta_Class
        Dim _Usuario As String
        Dim _IDEtiqueta As Integer
        Dim _GeneraArchivo As Boolean

        _GeneraEtiqueta = New GeneraEtiqueta_Class
        _Usuario = User.Identity.Name
        If ConfiguracionProductoIngreso(_IDEtiqueta) Then
            With _GeneraEtiqueta
                .GeneraArchivo(_Usuario, _
                               _IDEtiqueta, _
                               GeneraEtiqueta_Class.TipoEtiqueta.Producto, _
                               _Extension, _
                               _CadenaEtiqueta, _
                               1)
                If .Err Then
                    Common_Class.DisplayError(Me, .ErrorStr, False)
                    _GeneraArchivo = False
                Else
                    _GeneraArchivo = True
                End If
            End With
        Else
            _GeneraArchivo = False
        End If

        Return _GeneraArchivo
    End Function

    ''' <summary>
    ''' _CadenaEtiqueta and _Extension are ByRef outputs filled by GeneraEtiqueta_Class.Producto,
    ''' and GeneraArchivo needs both afterwards.
    ''' </summary>
    Private Function Imprimir(ByVal _Detalle As Integer, _
                              ByVal _Peso As Double, _
                              ByRef _CadenaEtiqueta As String, _
                              ByRef _Extension As String) As Boolean

        Dim _GeneraEtiqueta As GeneraEtiqueta_Class
        Dim _IDBodega As Long
        Dim _IDCompania As Long
        Dim _IDProducto As String
        Dim _Imprimir As Boolean

        _GeneraEtiqueta = New GeneraEtiqueta_Class
        ' An empty bodega box equals Nothing in a VB string comparison, so _IDBodega stays 0
        ' rather than failing the conversion.
        If txtIDBodega.Text <> Nothing Then _IDBodega = txtIDBodega.Text
        _IDCompania = txtIDCompania.Text
        _IDProducto = txtProductoID.Text.Trim

        With _GeneraEtiqueta
            .Producto(_IDBodega, _
                        _IDCompania, _
                        _IDProducto, _
                        _CadenaEtiqueta, _
                        _Detalle, _
                        _Peso, _
                        _Extension)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
                _Imprimir = False
            Else
                _Imprimir = True
            End If
        End With

        Return _Imprimir
    End Function

    ''' <summary>
    ''' Removes the row matching both key values, subtracts its weight from the total and stores the
    ''' table again. Any exception, including a pair that matches no row, returns False, and
    ''' Session("Pesos") is reassigned only on success.
    ''' </summary>
    Private Function Borrar(ByVal _Detalle As Integer, _
                            ByVal _Peso As Double) As Boolean
        Dim _Tabla As DataTable
        Dim _Renglon As DataRow
        Dim _Key(1) As Object

        _Tabla = CreaTabla()
        _Tabla = Session("Pesos")
        Try
            _Key(0) = _Detalle
            _Key(1) = _Peso
            _Renglon = _Tabla.Rows.Find(_Key)
            _Tabla.Rows.Remove(_Renglon)
            ' String minus Double is numeric in VB, so "12.5" minus 2.25 leaves "10.25". This runs
            ' before cmdBorrar rebinds, so the footer shows the new total.
            txtPesoTotal.Text -= _Peso
            Borrar = True
            Session("Pesos") = _Tabla
        Catch ex As Exception
            Borrar = False
            Common_Class.DisplayError(Me, ex.Message, False)
        Finally
            _Tabla = Nothing
        End Try
    End Function

    ''' <summary>
    ''' AndAlso skips GeneraArchivo when Imprimir fails, and the success message appears only when
    ''' both steps succeed.
    ''' </summary>
    Private Sub Imprime(ByVal _Detalle As Integer, ByVal _Peso As Double)

        Dim _CadenaEtiqueta As String
        Dim _Extension As String


        If Imprimir(_Detalle, _Peso, _CadenaEtiqueta, _Extension) AndAlso _
            GeneraArchivo(_Extension, _CadenaEtiqueta) Then

            Common_Class.DisplayMsg(Me, _
                        "Recepcion de partida con peso", _
                        "Impresión completada con exito", _
                        False)

        End If


    End Sub

    ''' <summary>
    ''' Appends one weighing and returns its Detalle and Peso ByRef so the caller can print that
    ''' row. An empty table leaves _Last at 0, so the first row gets Detalle 1.
    ''' </summary>
    Private Function Aceptar(ByRef _Detalle As Integer, ByRef _Peso As Double) As Boolean

        Dim _Tabla As DataTable
        Dim _Renglon As DataRow
        Dim _Last As Integer

        _Tabla = CreaTabla()
        _Tabla = Session("Pesos")
        _Last = _Tabla.Rows.Count
        If _Last > 0 Then
            _Last = CInt(_Tabla.Compute("Max(Detalle)", String.Empty))
        End If

        Try
            _Renglon = _Tabla.NewRow
            ' Detalle is the highest existing Detalle plus one, so it does not repeat after a
            ' removal.
            _Detalle = _Last + 1

            ' Rounding to two decimals means the grid shows the same value that is stored, so
            ' Borrar can rebuild the key from the cell text. For example, 7.456 is stored and
            ' shown as 7.46.
            _Peso = Math.Round(CDbl(txtPeso.Text), 2)
            _Renglon(0) = _Detalle
            _Renglon(1) = _Peso
            _Tabla.Rows.Add(_Renglon)
            Dim dv As DataView = New DataView(_Tabla)

            Try
                ' The total is updated before DataBind because the footer, filled in
                ' DGDatos_ItemDataBound, reads txtPesoTotal.Text. With "10" and 2.5 the box
                ' becomes "12.5".
                txtPesoTotal.Text += _Peso
                DGDatos.DataSource = dv
                DGDatos.DataBind()
                txtPeso.Text = Nothing
                Aceptar = True
            Catch ex As Exception
                Aceptar = False
                Common_Class.DisplayError(Me, ex.Message, False)
            Finally
                ' The table goes back into the session even when binding fails, so the new row is
                ' kept.
                Session("Pesos") = _Tabla
                dv = Nothing
            End Try
        Catch ex As Exception
            Aceptar = False
            Common_Class.DisplayError(Me, ex.Message, False)
        Finally
            _Tabla = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resets the session table to an empty keyed table. It runs only on the first load of the
    ''' page.
    ''' </summary>
    Private Sub InicioGrid()
        Dim dt As DataTable

        Session("Pesos") = Nothing
        dt = CreaTabla()
        Session("Pesos") = dt

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _Seguridad As Seguridad_Class

        _Seguridad = New Seguridad_Class

        ' A failed check redirects away before the first-load setup runs. The numeric arguments
        ' are passed as they stand.
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 44, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
            ' Starts the running total at "0", which Aceptar and Borrar then add to and subtract
            ' from.
            txtPesoTotal.Text = 0
            InicioGrid()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after all data rows, so Items.Count is the number of
                ' weighings shown.
                e.Item.Cells(0).Text = "Total registros:  " & DGDatos.Items.Count.ToString()
                e.Item.Cells(1).Text = "Total peso:  " & txtPesoTotal.Text
        End Select
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim _CriterioSurtido As CriterioSurtido_Class
        Dim _Detalle As Integer
        Dim _Peso As Double

        _CriterioSurtido = New CriterioSurtido_Class
        _CriterioSurtido.IDCompania = txtIDCompania.Text
        _CriterioSurtido.IDProducto = txtProductoID.Text
        _CriterioSurtido.SeleccionaProceso()

        If _CriterioSurtido.Err Then
            Common_Class.DisplayError(Me, _CriterioSurtido.ErrorStr, False)
        Else
            If txtIDBodega.Text <> Nothing Then
                txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            End If
            txtProductoDesc.Text = Producto_Class.readIndex(txtIDCompania.Text, txtProductoID.Text.Trim)
            ' Only the exact text "SI" allows weighing; any other value shows the "not weighed"
            ' error, and no row is added.
            If _CriterioSurtido.Pesar = "SI" Then
                If Aceptar(_Detalle, _Peso) Then
                    If chAceptarImprimir.Checked Then
                        Imprime(_Detalle, _Peso)
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, "El producto seleccionado no se pesa", False)
            End If
        End If
        _CriterioSurtido = Nothing
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Dim _ArrayIndex As Long
        Dim _Continue As Long
        Dim _Detalle As Integer
        Dim _Peso As Double
        Dim _dt As DataTable
        Dim _marca As Boolean
        Dim _Documento As Boolean


        _marca = False
        _Documento = False
        _ArrayIndex = DGDatos.Items.Count
        _Continue = 0
        For _Continue = 0 To (_ArrayIndex - 1)
            ' The checkbox is taken from Controls(1) of the last cell in each row, and cells 0 and
            ' 1 hold the Detalle and Peso text that form the table key.
            If CType(DGDatos.Items(_Continue).Cells(DGDatos.Columns.Count - 1).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then
                _marca = True
                _Detalle = CType(DGDatos.Items(_Continue).Cells(0).Text, Integer)
                _Peso = CType(DGDatos.Items(_Continue).Cells(1).Text, Double)
                _Documento = Borrar(_Detalle, _Peso)
                If Not _Documento Then
                    ' The loop stops at the first failed delete, and the grid is then not rebound,
                    ' although rows removed before the failure stay removed.
                    Exit For
                End If
            End If
        Next
        ' _marca tells apart "nothing checked", which shows a message, from "checked, but a delete
        ' failed", where Borrar has already shown the error.
        If _marca Then
            If _Documento Then
                _dt = Session("Pesos")
                Dim dv As DataView = New DataView(_dt)
                Try
                    DGDatos.DataSource = dv
                    DGDatos.DataBind()
                Catch ex As Exception
                    Common_Class.DisplayError(Me, ex.Message, False)
                Finally
                    _dt = Nothing
                    dv = Nothing
                End Try
            End If
        Else
            Common_Class.DisplayMsg(Me, _
                         "Impresion de peso de productos", _
                        "Seleccionar al menos un peso del producto", _
                        False)
        End If

    End Sub

    Private Sub cmdImprimir_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImprimir.ServerClick
        Dim _ArrayIndex As Long
        Dim _Continue As Long
        Dim _Detalle As Integer
        Dim _Peso As Double
        Dim _Imprimir1 As Boolean
        Dim _GeneraArchivo As Boolean
        Dim _marca As Boolean
        Dim _CadenaEtiqueta As String
        Dim _Extension As String

        _marca = False
        _Imprimir1 = False
        _ArrayIndex = DGDatos.Items.Count

        For _Continue = 0 To (_ArrayIndex - 1)
            If CType(DGDatos.Items(_Continue).Cells(DGDatos.Columns.Count - 1).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then
                _marca = True
                _Detalle = CType(DGDatos.Items(_Continue).Cells(0).Text, Integer)
                _Peso = CType(DGDatos.Items(_Continue).Cells(1).Text, Double)
                ' Each checked row calls Imprimir with the same ByRef variables, and the loop
                ' stops at the first failure.
                _Imprimir1 = Imprimir(_Detalle, _Peso, _CadenaEtiqueta, _Extension)
                If Not _Imprimir1 Then
                    Exit For
                End If
            End If
        Next

        If _marca Then
            If _Imprimir1 Then
                ' GeneraArchivo runs once after the loop, using whatever string and extension the
                ' Imprimir calls left in the shared variables.
                _GeneraArchivo = GeneraArchivo(_Extension, _CadenaEtiqueta)

                If _GeneraArchivo Then

                    Common_Class.DisplayMsg(Me, _
                                "Impresion de peso de productos", _
                                "Impresión completada con exito", _
                                False)
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, _
                        "Impresion de peso de productos", _
                        "Seleccionar al menos un peso del producto", _
                        False)
        End If

    End Sub

    Private Sub cmdRegresar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegresar.ServerClick, cmdRegresar3.ServerClick
        ' Clears the session table before leaving so that a later visit starts from an empty grid.
        Session("Pesos") = Nothing
        Response.Redirect("/LORSANIX/Index.aspx")
    End Sub

End Class
