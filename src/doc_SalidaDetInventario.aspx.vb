' Adds output-document detail lines for one product from its grouped inventory in a warehouse. On
' first load the company, warehouse, document and product come from the query string, their
' descriptions are shown, and refreshGrid binds the inventory groups. When the user accepts, every
' grid row whose quantity box holds a number becomes a new DetalleSalida_Class record.
' AsignaPropiedades fills that record from the row, and MaxDetalleSalida gives it the next free
' detail ID for the document. The enums supply the fixed initial state codes written into each new
' line.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Class doc_SalidaDetInventario
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'Llamada requerida por el Diseñador de Web Forms de ASP.NET
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: la siguiente declaración de marcador de posición es requerida por el Diseñador de Web Forms.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método de marcador de posición
    'No se debe modificar mediante el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Only the numeric values of these enums matter; they are stored as the initial state of each
    ''' new detail line.
    ''' </summary>
    Private Enum EstadoAsignacion
        PorAsignar = 1
    End Enum
    Private Enum EstadoSurtido
        PorSurtir = 1
    End Enum
    Private Enum EstadoEmpaque
        SinEmpacar = 1
    End Enum
    Private Enum EstadoCarga
        PorCargar = 1
    End Enum
    Private Enum Procedencia
        CapturadoPorElUsuario = 2
    End Enum
    Private Enum TipoInicia
        Agrega
        Modifica
    End Enum

    Private Sub refreshGrid()
        Dim objConjunto As New Conjunto_Class
        Dim dsDatos As DataSet

        ' CLng throws if the company or warehouse box does not hold a number, which can happen
        ' when query string values are missing or malformed.
        objConjunto.IDBodega = CLng(txtBodegaID.Text)
        objConjunto.IDProducto = txtProductoID.Text.Trim
        objConjunto.IDCompania = CLng(txtCompaniaID.Text)
        dsDatos = objConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaInventarioAgrupado)
        If objConjunto.Err Then
            Common_Class.DisplayError(Me, objConjunto.ErrorStr)
        Else
            DGDatos.DataSource = dsDatos
            DGDatos.DataBind()
        End If

        objConjunto = Nothing
        ' The dataset is released after binding, because the grid keeps its own bound items.
        If Not (dsDatos Is Nothing) Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    Private Function MaxDetalleSalida() As Long
        Dim objDB As New DBNew_Class
        Dim lngMax As Long
        Dim strSQL As String

        strSQL = "  SELECT ISNULL(MAX(IDDETALLESALIDA),0)+1 FROM DETALLESALIDA(NOLOCK)"
        strSQL = strSQL & " WHERE IDCOMPANIA=" & CLng(Me.txtCompaniaID.Text.ToString.Trim).ToString & " "
        ' Single quotes are doubled so the document ID stays inside its SQL string literal.
        strSQL = strSQL & " AND IDDOCUMENTOSALIDA='" & Me.txtDocto.Text.ToString.Trim.Replace("'", "''") & "'"
        lngMax = objDB.ObtienePrimerDato(strSQL)

        Return lngMax
    End Function
    ''' <summary>
    ''' The arguments come from grid cell text, so VB converts them to Integer and Double when the
    ''' call is made.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _DetalleSalida As DetalleSalida_Class, _
            ByRef IDTipoContenedor As Integer, ByRef IDEstadoCalidad As String, _
            ByRef Cantidad As Double, ByRef LoteProveedor As String)

        _DetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        ' This query runs once for each added row, after the previous row was inserted, so rows
        ' added in one click get consecutive IDs.
        _DetalleSalida.IDDetalleSalida = MaxDetalleSalida()
        ' Every line starts with sub-detail 1 and zero progress quantities; only the required
        ' quantity comes from the user.
        _DetalleSalida.IDSubDetalleSalida = 1
        _DetalleSalida.IDCompania = CLng(txtCompaniaID.Text.Trim)
        _DetalleSalida.IDProducto = txtProductoID.Text.Trim
        _DetalleSalida.IDEstadoCalidad = IDEstadoCalidad.Trim
        _DetalleSalida.CantidadRequerida = Cantidad
        _DetalleSalida.IDTipoContenedor = IDTipoContenedor
        _DetalleSalida.Lote = LoteProveedor
        _DetalleSalida.IDTipoLote = "LoteProveedor"
        _DetalleSalida.IDEstadoAsignacion = EstadoAsignacion.PorAsignar
        _DetalleSalida.IDEstadoSurtido = EstadoSurtido.PorSurtir
        _DetalleSalida.IDEstadoEmpaque = EstadoEmpaque.SinEmpacar
        _DetalleSalida.IDEstadoCarga = EstadoCarga.PorCargar
        _DetalleSalida.IDProcedencia = Procedencia.CapturadoPorElUsuario
        _DetalleSalida.CantidadImportada = 0
        _DetalleSalida.CantidadAsignada = 0
        _DetalleSalida.CantidadXPresurtir = 0
        _DetalleSalida.CantidadPresurtida = 0
        _DetalleSalida.CantidadSurtida = 0
        _DetalleSalida.CantidadEmpacada = 0
        _DetalleSalida.CantidadCargada = 0
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.Page.IsPostBack = False Then
            Me.txtCompaniaID.Text = Me.Page.Request.QueryString.Get("idCompania").Trim
            Me.txtCompaniaDesc.Text = CStr(Me.Session("CiaDesc"))
            Me.txtBodegaID.Text = Me.Page.Request.QueryString.Get("idBodega").Trim
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtBodegaID.Text))
            Me.txtDocto.Text = Me.Page.Request.QueryString.Get("idDocumentoSalida").Trim
            Me.txtProductoID.Text = Me.Page.Request.QueryString.Get("idProducto").Trim
            Me.txtProductoDesc.Text = Producto_Class.readIndex(CLng(Me.txtCompaniaID.Text), Me.txtProductoID.Text)
            refreshGrid()
        End If
        ' The button disables itself to block a second submit, and since a disabled button does
        ' not submit, the postback reference is called explicitly.
        cmdAceptar.Attributes.Add("onclick", " this.disabled = true; " + ClientScript.GetPostBackEventReference(cmdAceptar, ""))
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim fila As Long
        Dim registro As Long = DGDatos.Items.Count
        Dim txtCant As TextBox
        Dim objDetalleSalida As DetalleSalida_Class
        Dim blnOk As Boolean = False

        For fila = 0 To registro - 1
            ' The quantity TextBox is taken as the second control in column 6; columns 0, 3 and 2
            ' supply container type, quality state and lot.
            txtCant = CType(DGDatos.Items(CInt(fila)).Cells(6).Controls(1), TextBox)
            ' Any numeric text, including zero, produces a line; rows with empty or non-numeric
            ' boxes are skipped.
            If IsNumeric(txtCant.Text) Then
                blnOk = True
                objDetalleSalida = New DetalleSalida_Class
                AsignaPropiedades(objDetalleSalida, _
                    DGDatos.Items(CInt(fila)).Cells(0).Text, _
                    DGDatos.Items(CInt(fila)).Cells(3).Text, _
                    txtCant.Text, _
                    DGDatos.Items(CInt(fila)).Cells(2).Text)
                objDetalleSalida.Agrega()
                ' Each row reports its own result and a failed insert does not stop the loop, so
                ' earlier rows stay saved.
                If objDetalleSalida.Err Then
                    Common_Class.DisplayError(Me, objDetalleSalida.ErrorStr)
                Else
                    Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", True)
                End If
                objDetalleSalida = Nothing
            End If
        Next

        ' The warning appears only when no row had a numeric quantity.
        If blnOk = False Then
            Common_Class.DisplayMsg(Me, "Control de Calidad", "Seleccionar al menos un registro")
        End If
    End Sub
End Class
