''' <summary>
''' Shows a per-product restocking report and turns the rows a user checks into a new outgoing
''' document. On first load the page fills in the user's first warehouse and the session's company.
''' The filter button and column sorting run a SQL query whose day window comes from the drop-down,
''' and each bind copies the suggested amount into an editable quantity box. Generating validates
''' the grid, takes a folio, adds the header and one detail per checked row, then sends the same
''' rows to the InterfazEasyWMS service.
''' </summary>
Public Class Rep_InventarioSugerido
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' _err and _errorStr are overwritten by each step of the generation path, and _err is tested
    ''' after each step. _IDDocto carries the folio from AsignaPropiedades to AgregaDetalles and the
    ''' success message.
    ''' </summary>
    Public _err As Boolean
    Public _errorStr As String
    Public _IDDocto As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' Must run before InicializaForma, which looks up the warehouse name only when this
            ' call has filled txtIDBodega.
            _usuarioBodega()
            InicializaForma()
        End If
    End Sub

    Private Function _usuarioBodega() As Boolean

        Dim _usuario As String = User.Identity.Name()
        Dim _UsuarioBodegaCia As New UsuarioBodegaCompania_Class
        Dim _dataset As DataSet

        _UsuarioBodegaCia.IDUsuario = _usuario
        ' Only the first warehouse row returned for the user is used. With no rows or an error,
        ' both boxes stay empty and generation later stops with the missing-warehouse message.
        _dataset = _UsuarioBodegaCia.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If _UsuarioBodegaCia.Err = False Then
            If _dataset.Tables(0).Rows.Count > 0 Then

                txtIDBodega.Text = _dataset.Tables(0).Rows(0).Item("IDBodega")
                txtNombreBodega.Text = _dataset.Tables(0).Rows(0).Item("Nombre")

            End If
        End If

        If Not (_dataset Is Nothing) Then
            _dataset.Dispose()
            _dataset = Nothing
        End If
    End Function

    Private Function _creaCadenaConsulta(ByVal _campoOrdena As String) As String
        Dim _cadena As String

        ' Per product the query returns Desplazamiento, the quantity picked in documents within
        ' the day window. InventarioAlmGral is stock outside the three listed locations, excluding
        ' sets tied to task types 1, 8 or 13. InventarioEasy is stock inside those locations, and
        ' Sugerido is Desplazamiento minus InventarioAlmGral: 120 picked against 45 in stock gives
        ' 75, and surplus stock gives a negative value. Both joins are inner, so a product missing
        ' either figure is absent, and InventarioEasy is NULL when those locations hold none.
        _cadena = " SELECT  * FROM  ("
        _cadena += "  SELECT  P.IDProducto ,P.Nombre NombreProducto, Sum(Det.CantidadSurtida) Desplazamiento, SUM(C.Cantidad) InventarioAlmGral,("
        _cadena += " 	SELECT SUM(cantidad) FROM Conjunto CJ"
        _cadena += "  	    WHERE CJ.IDUbicacion  IN(100000,100001,100002)"
        _cadena += "  	    AND  CJ.IDProducto=p.IDProducto "
        _cadena += "  	GROUP BY CJ.IDProducto ) InventarioEasy,Sum(Det.CantidadSurtida)-SUM(C.Cantidad) Sugerido"
        _cadena += "  FROM Producto P (NOLOCK) "
        _cadena += " 	INNER JOIN (SELECT C.IDProducto, C.IDCompania, SUM(C.Cantidad) Cantidad FROM Conjunto C (NOLOCK) "
        _cadena += "  	WHERE C.IDConjunto NOT IN("
        _cadena += "  				SELECT IDConjunto FROM ConjuntoTarea "
        _cadena += "  				WHERE IDTipoTarea IN(1,8,13)) "
        _cadena += "  	AND C.IDUbicacion NOT IN(100000,100001,100002) GROUP BY C.IDProducto, C.IDCompania) C ON P.IDProducto =C.IDProducto AND C.IDCompania =P.IDCompania "
        ' Val takes the leading number of the drop-down value, giving 0 for non-numeric text. SQL
        ' Server subtracts that many days from GETDATE(), so "30" keeps documents from the last 30
        ' days measured from the current time of day.
        _cadena += "   INNER JOIN (SELECT Det.IDProducto, Doc.IDCompania, SUM(Det.CantidadSurtida) CantidadSurtida FROM DocumentoSalida Doc (NOLOCK)"
        _cadena += "  INNER JOIN DetalleSalida Det (NOLOCK) ON  Doc.IDDocumentoSalida=Det.IDDocumentoSalida"
        'la propiedad personalizada indica el número de días
        _cadena += " 	WHERE Doc.FechaDocumento >= GETDATE()- " & CLng(Val(cmbTipoPromedio.SelectedValue))
        _cadena += " 	GROUP BY Det.IDProducto, Doc.IDCompania) Det ON Det.IDProducto = C.IDProducto AND Det.IDCompania = C.IDCompania"
        _cadena += " GROUP BY P.IDProducto ,P.Nombre)Inventario  WHERE 1=1"


        ' One page-wide direction, kept in lblSort between postbacks, alternates rather than
        ' tracking each column. An empty label gives DESC and records it; the next sort gives ASC
        ' and clears it, even on a different column. With no sort column, no ORDER BY is added and
        ' lblSort is untouched.
        If Not _campoOrdena = Nothing Then
            _cadena += " ORDER BY " & _nombreColumna(_campoOrdena)

            If lblSort.Text = Nothing Then
                _cadena += " DESC"
                lblSort.Text = "DESC"

            Else
                lblSort.Text = _campoOrdena
                _cadena += " ASC"
                lblSort.Text = Nothing

            End If
        End If

        Return _cadena
    End Function

    ''' <summary>
    ''' Quotes each dot-separated part as a bracketed identifier so the sort expression cannot
    ''' extend the ORDER BY clause. One outer pair of brackets is stripped and doubled closing
    ''' brackets undone, then every closing bracket is doubled inside new brackets. "Nombre" and
    ''' "[Nombre]" both give "[Nombre]", "P.Nombre" gives "[P].[Nombre]", and "a]b" gives "[a]]b]",
    ''' which comes back unchanged if passed in again.
    ''' </summary>
    Private Function _nombreColumna(ByVal _campo As String) As String
        Dim _partes() As String = _campo.Split("."c)
        Dim _parte As String

        For _p As Integer = 0 To _partes.Length - 1
            _parte = _partes(_p).Trim()
            If _parte.StartsWith("[") AndAlso _parte.EndsWith("]") AndAlso _parte.Length >= 2 Then
                _parte = _parte.Substring(1, _parte.Length - 2).Replace("]]", "]")
            End If
            _partes(_p) = "[" & _parte.Replace("]", "]]") & "]"
        Next

        Return String.Join(".", _partes)
    End Function


    Private Sub InicializaForma()
        ' The company comes only from the session. If "Cia" is missing the box is empty, and the
        ' CLng in SecuenciaDoctoSalida then throws.
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        If Not txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        End If

    End Sub


    Public Sub GeneraSALIDA()
        Dim _DocumentoSalida As New DocumentoSalida_Class()
        Dim _DetalleSalida As New DetalleSalida_Class()

        _err = False
        _errorStr = Nothing

        ' The header is added only with a warehouse, some row checked and a quantity in every
        ' checked row.
        Dim _existeSeleccion As Boolean = False
        ' Cells 7, 6 and 0 hold the check box, the quantity box and the product ID. When several
        ' checked rows lack a quantity, only the last one is reported, because each overwrites
        ' _errorStr.
        For Each _item As DataGridItem In DGDatos.Items
            If CType(_item.Cells(7).Controls(1), CheckBox).Checked Then
                _existeSeleccion = True
                If Not IsNumeric(CType(_item.Cells(6).Controls(1), TextBox).Text) Then
                    _err = True
                    _errorStr = "Falta la cantidad del producto " & _item.Cells(0).Text
                End If
            End If
        Next
        If Not _existeSeleccion Then
            _err = True
            _errorStr = "No hay productos seleccionados.."
        ElseIf txtIDBodega.Text = Nothing Then
            _err = True
            _errorStr = "Falta la bodega"
        End If

        'invoca asignación
        If _err = False Then
            AsignaPropiedades(_DocumentoSalida)
        End If

        'Invoca metodo de agrega..
        If _err = False Then
            ' _err is tested again because SecuenciaDoctoSalida, reached through
            ' AsignaPropiedades, sets it from the sequence result. A folio failure therefore stops
            ' before the header is added.
            _DocumentoSalida.Agrega()
        End If

        If _err Then
            Common_Class.DisplayError(Me, _errorStr, False)
        ElseIf _DocumentoSalida.Err = False Then
            'Agrega Detalles de salida
            AgregaDetalles(_DetalleSalida)
            If _err = False Then
                Common_Class.DisplayMsg(Me, "Exito..", "Documento creado satisfactoriamente " + _IDDocto, False)
            Else
                Common_Class.DisplayError(Me, _errorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        End If

        _DetalleSalida = Nothing
        _DocumentoSalida = Nothing
    End Sub


    Private Function SecuenciaDoctoSalida() As String

        Dim _secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoSalida)
        Dim _foliosecuencia As String

        ' Both boxes must hold whole numbers. CLng throws on empty or non-numeric text instead of
        ' setting _err.
        _secuencia.IDBodega = CLng(txtIDBodega.Text)
        _secuencia.IDCompania = CLng(txtIDCompania.Text)

        _foliosecuencia = _secuencia.GeneraSecuencia()

        If _secuencia.Err = True Then
            _err = True
            _errorStr = _secuencia.ErrorStr
        Else
            _err = False
            _errorStr = Nothing
        End If

        _secuencia = Nothing

        SecuenciaDoctoSalida = _foliosecuencia

    End Function

    Private Sub AsignaPropiedades(ByVal _DocumentoSalida As DocumentoSalida_Class)
        ' Keeps the folio so the details and the success message use the same value. The type,
        ' destination and back-order type are fixed, and all three dates are today.
        _IDDocto = SecuenciaDoctoSalida()
        _DocumentoSalida.IDDocumentoSalida = _IDDocto
        _DocumentoSalida.IDBodega = txtIDBodega.Text
        _DocumentoSalida.IDCompania = txtIDCompania.Text
        _DocumentoSalida.IDTipoSalida = 1
        _DocumentoSalida.IDDestino = "NIKKO"
        _DocumentoSalida.IDTipoBackOrder = 2
        _DocumentoSalida.FechaDocumento = General_Module.ConvierteFecha(Now.Date())
        _DocumentoSalida.FechaFin = General_Module.ConvierteFecha(Now.Date())
        _DocumentoSalida.FechaInicio = General_Module.ConvierteFecha(Now.Date())
    End Sub

    ''' <summary>
    ''' Reuses one DetalleSalida_Class for every checked row, so every property, including the
    ''' zeroed progress quantities, is set again each time. IDDetalleSalida is the grid index plus
    ''' one, not a running count: checking rows 0 and 2 gives details 1 and 3. A failed Agrega ends
    ''' the loop, and details added before it are not removed here. The service is called only when
    ''' every detail succeeded, and any reply other than "1" becomes the error text.
    ''' </summary>
    Private Sub AgregaDetalles(ByVal _DetalleSalida As DetalleSalida_Class)
        Dim _r As Integer = 0
        Dim _i As Integer = 0
        Dim _txtBox As TextBox
        Dim _salidaseasy As New List(Of SalidasEasy_Class)
        Dim _easy As New InterfazEasyWMS
        Dim _msg As String
        Dim _existeSeleccion As Boolean

        _existeSeleccion = False

        For _r = 0 To DGDatos.Items.Count - 1
            'verifica check para saber si se agrega o no al detalle
            If CType(DGDatos.Items(_r).Cells(7).Controls(1), CheckBox).Checked Then
                _existeSeleccion = True
                _txtBox = DGDatos.Items(_r).Cells(6).Controls(1)

                _DetalleSalida.IDDocumentoSalida = _IDDocto

                'Para primer renglón el id detallesalida pasar 1 y el SubId 1
                _DetalleSalida.IDDetalleSalida = _r + 1
                _DetalleSalida.IDSubDetalleSalida = 1
                _DetalleSalida.IDCompania = CLng(txtIDCompania.Text)
                _DetalleSalida.IDProducto = DGDatos.Items(_r).Cells(0).Text

                ' GeneraSALIDA has checked that the quantity is a number.
                _DetalleSalida.CantidadRequerida = CDbl(_txtBox.Text)
                _DetalleSalida.IDEstadoCalidad = "A"


                _DetalleSalida.CantidadImportada = 0
                _DetalleSalida.CantidadAsignada = 0
                _DetalleSalida.CantidadXPresurtir = 0
                _DetalleSalida.CantidadPresurtida = 0
                _DetalleSalida.CantidadSurtida = 0
                _DetalleSalida.CantidadEmpacada = 0
                _DetalleSalida.CantidadCargada = 0

                _DetalleSalida.Agrega()

                _err = _DetalleSalida.Err
                _errorStr = _DetalleSalida.ErrorStr

                If _err Then
                    Exit For
                End If

                'prepara datos de salida para WS easy
                _salidaseasy.Add(New SalidasEasy_Class)
                ' _i counts only rows that reached this point, so it always indexes the item just
                ' added, even when unchecked rows are skipped.
                _salidaseasy(_i).IDDocumentoSalida = _IDDocto
                _salidaseasy(_i).productCode = DGDatos.Items(_r).Cells(0).Text

                _salidaseasy(_i).idEstadoCalidad = "A"
                _salidaseasy(_i).descripcion = Nothing
                _salidaseasy(_i).comment = Nothing

                _salidaseasy(_i).cantidad = _txtBox.Text

                _i += 1

            End If
        Next

        If _existeSeleccion = True Then
            If _err = False Then
                _msg = _easy.SalidasPorProducto(_salidaseasy)
                If Not _msg = "1" Then
                    _err = True
                    _errorStr = _msg
                Else
                    _err = False
                End If
            End If
        Else
            ' Not reached from GeneraSALIDA, which adds no header when no box is checked.
            _err = True
            _errorStr = "No hay productos seleccionados.."

        End If


        _easy = Nothing
    End Sub

    Private Sub RecorreGrid()
        Dim _l As Long

        ' Runs after every bind, so filtering or sorting again replaces quantities the user typed
        ' with the query's values.
        For _l = 0 To DGDatos.Items.Count - 1
            ' A DataGrid renders an empty cell as "&nbsp;", so rows with no suggestion get an
            ' empty box instead of that text.
            CType(DGDatos.Items(_l).Cells(6).Controls(1), TextBox).Text = IIf(DGDatos.Items(_l).Cells(5).Text = "&nbsp;", Nothing, DGDatos.Items(_l).Cells(5).Text)
        Next


    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        RefreshGrid(e.SortExpression)
    End Sub

    Private Sub RefreshGrid(Optional ByVal _campoOrdena As String = Nothing)
        Dim _db As New DBNew_Class
        Dim _dset As DataSet

        _dset = _db.ObtienConsulta(_creaCadenaConsulta(_campoOrdena))

        DGDatos.DataSource = _dset
        DGDatos.DataBind()

        RecorreGrid()

        _dset = Nothing
    End Sub

    ''' <summary>
    ''' Leaves lblSort as it is, so the next column sort continues the current direction
    ''' alternation.
    ''' </summary>
    Private Sub cmdAplicaFiltro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.Click
        RefreshGrid()
    End Sub

    Private Sub cmdGenerarSalida_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGenerarSalida.Click
        GeneraSALIDA()
    End Sub

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtIDBodega control.
    '''</summary>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreBodega control.
    '''</summary>
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdBodega control.
    '''</summary>
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtIDCompania control.
    '''</summary>
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNombreCompania control.
    '''</summary>
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmbTipoPromedio control.
    '''</summary>
    Protected WithEvents cmbTipoPromedio As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmdAplicaFiltro control.
    '''</summary>
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdGenerarSalida control.
    '''</summary>
    Protected WithEvents cmdGenerarSalida As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DGDatos control.
    '''</summary>
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''Button3 control.
    '''</summary>
    Protected WithEvents Button3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''lblSort control.
    '''</summary>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cmdRegresar3 control.
    '''</summary>
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
