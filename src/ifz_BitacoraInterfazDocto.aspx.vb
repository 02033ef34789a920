''' <summary>
''' Lets a user run an export interface for one document of the kind named by the IDTipoInterfaz
''' query value: an entry document, a shipment, or an internal movement. On the first request,
''' Page_Load stores that kind in a text box and shows only the inputs that kind uses. On the accept
''' click, the kind is read back from the box and routed to one Valida routine. Each routine counts
''' records by key to confirm the document exists, then calls InterfazPredeterminada on an
''' Interfaz_Class instance. It then marks Session("Interfaz") as "SI" and shows either a success
''' message or the error text.
''' </summary>
Public Class ifz_BitacoraInterfazDocto
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblDocumento As System.Web.UI.WebControls.Label
    Protected WithEvents txtDocumento As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoInterfaz As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Textbox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblRecepcion As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblDetalleEmbarque As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDDetalleEmbarque As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns True when no reception id is entered, or when the reception and entry document pair
    ''' is counted by key in the current table or, failing that, in the history table. A data error,
    ''' or a zero count in both tables, shows a message and returns False. Example: reception R7
    ''' absent from the current table but present in history gives counts 0 then 1, so the result is
    ''' True.
    ''' </summary>
    Private Function ValidaRecepcion() As Boolean
        Dim oRecepcion As New RecepcionDoctoIngreso_Class
        Dim oHistorico As New HistRecepcionDoctoIngreso_Class
        Dim lCuenta As Long
        Dim lCuentaHist As Long
        Dim bExiste As Boolean = False

        ' An empty reception id is accepted without any query, so the interface can run for the
        ' entry document alone.
        If txtIDRecepcion.Text = vbNullString Then
            bExiste = True
        Else
            oRecepcion.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
            oRecepcion.IDDocumentoIngreso = txtDocumento.Text.Trim
            'Busca si existe sin importar si ya se termino la recepcion
            lCuenta = oRecepcion.CuentaPorCondicion(RecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorLlave)
            If oRecepcion.Err Then
                Common_Class.DisplayError(Me, oRecepcion.ErrorStr, False)
            Else
                ' A positive count in the current table settles the check; the history table is
                ' queried only when that count is zero.
                If lCuenta > 0 Then
                    bExiste = True
                Else
                    'Revisa el histórico
                    oHistorico.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
                    oHistorico.IDDocumentoIngreso = txtDocumento.Text.Trim
                    lCuentaHist = oHistorico.CuentaPorCondicion(HistRecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorLlave)
                    If oHistorico.Err Then
                        Common_Class.DisplayError(Me, oHistorico.ErrorStr, False)
                    Else
                        If lCuentaHist > 0 Then
                            bExiste = True
                        Else
                            Common_Class.DisplayError(Me, "No existe la recepcion de transporte con el documento de ingreso", False)
                        End If
                    End If
                End If
            End If
        End If

        'Libera objetos
        oHistorico = Nothing
        oRecepcion = Nothing

        'Regresa resultado
        Return bExiste
    End Function

    ''' <summary>
    ''' Runs the entry-document export only when the document is counted by key and ValidaRecepcion
    ''' passes. ValidaRecepcion shows its own messages, so a False result ends here without a second
    ''' message.
    ''' </summary>
    Private Sub ValidaDocumentoIngreso()
        Dim oInterfazGeneral As New Interfaz_Class
        Dim oDocumentoIngreso As New DocumentoIngreso_Class
        Dim lCuenta As Long

        oDocumentoIngreso.IDDocumentoIngreso = txtDocumento.Text.Trim
        lCuenta = oDocumentoIngreso.CuentaPorCondicion(DocumentoIngreso_Class.TipoCuenta.PorLlave)
        If oDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, oDocumentoIngreso.ErrorStr, False)
        Else
            If lCuenta > 0 Then
                If ValidaRecepcion() Then
                    ' With no reception id, Nothing is passed as the third argument instead of an
                    ' empty string.
                    If txtIDRecepcion.Text = vbNullString Then
                        oInterfazGeneral.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, txtDocumento.Text.Trim, Nothing)
                    Else
                        oInterfazGeneral.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, txtDocumento.Text.Trim, txtIDRecepcion.Text.Trim)
                    End If
                    ' The session flag is set as soon as the interface call returns, before its
                    ' Err flag is checked, so it reads "SI" after a failed run as well as a
                    ' successful one.
                    Session("Interfaz") = "SI"
                    If oInterfazGeneral.Err Then
                        Common_Class.DisplayError(Me, oInterfazGeneral.ErrorStr, True)
                    Else
                        Common_Class.DisplayMsg(Me, "Interfaz", "Interfaz ejecutada con exito", True)
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, "No existe el documento de ingreso", False)
            End If
        End If


        oDocumentoIngreso = Nothing
        oInterfazGeneral = Nothing
    End Sub

    ''' <summary>
    ''' Runs the shipment export when the shipment id and the numeric detail id are counted together
    ''' by key. Parsing comes before any count, so text such as "abc" stops the routine with a
    ''' message and nothing is queried.
    ''' </summary>
    Private Sub ValidaEmbarque()
        Dim oInterfazGeneral As New Interfaz_Class
        Dim oEmbarque As New DetalleEmbarque_Class
        Dim lCuenta As Long

        oEmbarque.IDEmbarque = txtDocumento.Text.Trim
        ' The detail field must hold a whole number; empty or non-numeric text is reported to the
        ' user.
        Dim iDetalle As Integer
        If Not Integer.TryParse(txtIDDetalleEmbarque.Text.Trim, iDetalle) Then
            Common_Class.DisplayError(Me, "El detalle de embarque debe ser numerico", False)
            Return
        End If
        oEmbarque.IDDetalleEmbarque = iDetalle
        lCuenta = oEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaPorLlave)

        If oEmbarque.Err Then
            Common_Class.DisplayError(Me, oEmbarque.ErrorStr, False)
        Else
            If lCuenta > 0 Then
                ' The option is assigned on the interface object before InterfazPredeterminada is
                ' called, so that call runs with it. The detail is passed as the text from the
                ' box, not as the parsed iDetalle.
                oInterfazGeneral.OpcionExportacionEmbarque = 2
                oInterfazGeneral.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, txtDocumento.Text.Trim, txtIDDetalleEmbarque.Text)
                Session("Interfaz") = "SI"
                If oInterfazGeneral.Err Then
                    Common_Class.DisplayError(Me, oInterfazGeneral.ErrorStr, True)
                Else
                    Common_Class.DisplayMsg(Me, "Interfaz", "Interfaz ejecutada con exito", True)
                End If
            Else
                Common_Class.DisplayError(Me, "No existe el embarque", False)
            End If
        End If

        oEmbarque = Nothing
        oInterfazGeneral = Nothing
    End Sub

    ''' <summary>
    ''' The internal-movement export needs only the document id: the count by key gates the call,
    ''' and Nothing fills the third argument.
    ''' </summary>
    Private Sub ValidaDocumentoMovimientoInterno()
        Dim oInterfazGeneral As New Interfaz_Class
        Dim oDocumentoMovimientoInterno As New DocumentoMovimientoInterno_Class
        Dim lCuenta As Long

        oDocumentoMovimientoInterno.IDDocumentoMovimientoInterno = txtDocumento.Text.Trim
        lCuenta = oDocumentoMovimientoInterno.CuentaPorCondicion(DocumentoMovimientoInterno_Class.OpcionCuenta.PorLlave)
        If oDocumentoMovimientoInterno.Err Then
            Common_Class.DisplayError(Me, oDocumentoMovimientoInterno.ErrorStr, False)
        Else
            If lCuenta > 0 Then
                oInterfazGeneral.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, txtDocumento.Text.Trim, Nothing)
                Session("Interfaz") = "SI"
                If oInterfazGeneral.Err Then
                    Common_Class.DisplayError(Me, oInterfazGeneral.ErrorStr, True)
                Else
                    Common_Class.DisplayMsg(Me, "Interfaz", "Interfaz ejecutada con exito", True)
                End If
            Else
                Common_Class.DisplayError(Me, "No existe el documento movimiento interno", False)
            End If
        End If

        oDocumentoMovimientoInterno = Nothing
        oInterfazGeneral = Nothing
    End Sub

    ''' <summary>
    ''' Layout and the kind are set only on the first request. On postbacks, cmdAceptar_ServerClick
    ''' relies on the kind still held in txtIDTipoInterfaz.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If (Page.IsPostBack = False) Then
            txtIDTipoInterfaz.Text = Page.Request.QueryString.Get("IDTipoInterfaz").Trim

            ' A kind that matches none of the three cases leaves the labels and visibility as
            ' declared in the markup.
            Select Case CInt(txtIDTipoInterfaz.Text)
                Case InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion
                    lblDocumento.Text = "Documento Ingreso"
                    lblRecepcion.Visible = True
                    Common_Class.CambioTamano(txtIDRecepcion, 22, 200)
                    ' For entry documents, only the reception inputs stay in use; the shipment
                    ' detail label and box are hidden.
                    lblDetalleEmbarque.Visible = False
                    txtIDDetalleEmbarque.Visible = False
                Case InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion
                    lblDocumento.Text = "Embarque"
                    lblRecepcion.Visible = False
                    txtIDRecepcion.Visible = False
                    lblDetalleEmbarque.Visible = True
                    Common_Class.CambioTamano(txtIDDetalleEmbarque, 22, 50)
                Case InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion
                    lblDocumento.Text = "Documento Movimiento Interno"
                    lblRecepcion.Visible = False
                    txtIDRecepcion.Visible = False
                    lblDetalleEmbarque.Visible = False
                    txtIDDetalleEmbarque.Visible = False
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Dispatches on the kind saved in txtIDTipoInterfaz. Any other value matches no case, so the
    ''' click runs nothing.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(sender As Object, e As System.EventArgs) Handles cmdAceptar.ServerClick
        Select Case CInt(txtIDTipoInterfaz.Text)
            Case InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion
                ValidaDocumentoIngreso()
            Case InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion
                ValidaEmbarque()
            Case InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion
                ValidaDocumentoMovimientoInterno()
        End Select
    End Sub
End Class
