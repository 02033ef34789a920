''' <summary>
''' Shows outbound-document counts and transaction counts by type for a warehouse and company,
''' optionally limited by dates, and each transaction type's share of the total. On first load or a
''' filter click, the dates are checked, the warehouse name is looked up, and three count routines
''' run in order: documents, then transactions with the general options, then the same transactions
''' with the user-based options. Each routine stores its outcome in the shared _Err and _ErrorStr
''' fields, and refreshGrid stops at the first failure. After all succeed, the percentages are
''' computed and the filter values are saved per user and page path, so the next first load restores
''' them.
''' </summary>
Public Class prod_ProductividadUsuarioSalida
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Transaction type identifiers. One is assigned to IDTipoTransaccion before each per-type
    ''' count, and the number is passed to the count class as it stands.
    ''' </summary>
    Private Enum TipoTransaccion
        Surtido = 5
        VerificaCarga = 6
        Salida = 7
    End Enum

#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region "Variables para propiedades"

    ''' <summary>
    ''' Outcome of the most recent count routine. refreshGrid reads it after each call to decide
    ''' whether to run the next one.
    ''' </summary>
    Private _Err As Boolean
    ''' <summary>
    ''' Message copied from the failing count object for refreshGrid to display. It is set to
    ''' Nothing on success.
    ''' </summary>
    Private _ErrorStr As String

#End Region

#Region "Métodos Privados"

    ''' <summary>
    ''' Stores the four filter boxes under keys made from the page path plus a suffix, scoped to the
    ''' user in lblUsuario. It runs only after every count succeeds, so a failed query leaves the
    ''' earlier saved values untouched. ObtieneValores reads back only the warehouse and the dates,
    ''' and Inicializa takes the company from the session.
    ''' </summary>
    Private Sub EscribeValores()

        Dim vPag As New VariablesPC_Class

        vPag.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        vPag.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        vPag.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaInicial", txtFechaInicial.Text)
        vPag.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaFinal", txtFechaFinal.Text)

        If vPag.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Fills the percentage boxes from the totals already on the page. The check for a positive
    ''' total avoids dividing by zero; at zero the percentage boxes are cleared.
    ''' Example: 200 general and 50 picking transactions give 25% for picking, and the general row
    ''' always shows 100%.
    ''' </summary>
    Private Sub Porcentaje()
        Dim Base As Double
        Dim PorSurtido As Double
        Dim PorVerificaCarga As Double
        Dim PorSalida As Double

        If CType(txtGeneral.Text, Double) > 0 Then
            Base = 100
            ' Only the general boxes filled by TransConjuntoTipoTransaccion feed the percentages.
            ' The per-user boxes ending in U get no percentage.
            PorSurtido = (CType(txtSurtido.Text, Double) / CType(txtGeneral.Text, Double)) * Base
            PorVerificaCarga = (CType(txtVerificaCarga.Text, Double) / CType(txtGeneral.Text, Double)) * Base
            PorSalida = (CType(txtSalida.Text, Double) / CType(txtGeneral.Text, Double)) * Base

            txtGeneralP.Text = CStr(Math.Round(Base, 2)) & "%"
            ' Math.Round keeps two decimals. For example, 1 picking out of 3 general gives 33.33%.
            txtSurtidoP.Text = CStr(Math.Round(PorSurtido, 2)) & "%"
            txtVerificaCargaP.Text = CStr(Math.Round(PorVerificaCarga, 2)) & "%"
            txtSalidaP.Text = CStr(Math.Round(PorSalida, 2)) & "%"
        Else
            txtGeneralP.Text = String.Empty
            txtSurtidoP.Text = String.Empty
            txtVerificaCargaP.Text = String.Empty
            txtSalidaP.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Runs the same four counts as TransConjuntoTipoTransaccion, but with the user-based count
    ''' options, and writes them into the boxes ending in U. One count object is reused: warehouse,
    ''' company and dates are set once, and only IDTipoTransaccion changes before each per-type
    ''' call. Each count runs only while Err is still false.
    ''' </summary>
    Private Sub TransConjuntoUsuario()
        Dim dblGeneral As Double
        Dim dblSurtido As Double
        Dim dblVerificaCarga As Double
        Dim dblSalida As Double
        Dim dtmFechaHoraInicial As DateTime
        Dim dtmFechaHoraFinal As DateTime

        Dim ms As TransConjunto_Class

        ms = New TransConjunto_Class
        ms.IDBodega = CType(txtIDBodega.Text, Long)
        ms.IDCompania = CType(txtIDCompania.Text, Long)

        ' A blank date box leaves that bound unset on the count object. A start date is pinned to
        ' 00:00:00 and an end date to 23:59:59, so the same day on both ends covers that whole
        ' day.
        If txtFechaInicial.Text <> Nothing Then
            dtmFechaHoraInicial = General_Module.AgregaHoraAFecha(General_Module.ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
            ms.FechaHoraInicial = dtmFechaHoraInicial
        End If

        If txtFechaFinal.Text <> Nothing Then
            dtmFechaHoraFinal = General_Module.AgregaHoraAFecha(General_Module.ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
            ms.FechaHoraFinal = dtmFechaHoraFinal
        End If

        dblGeneral = ms.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorSalida)
        ' The box is filled before Err is checked, so after a failure it shows whatever the call
        ' returned.
        txtGeneralU.Text = CStr(dblGeneral)

        If Not ms.Err Then
            ms.IDTipoTransaccion = TipoTransaccion.Surtido
            dblSurtido = ms.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
            txtSurtidoU.Text = CStr(dblSurtido)

            If Not ms.Err Then
                ms.IDTipoTransaccion = TipoTransaccion.VerificaCarga
                dblVerificaCarga = ms.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
                txtVerificaCargaU.Text = CStr(dblVerificaCarga)

                If Not ms.Err Then
                    ms.IDTipoTransaccion = TipoTransaccion.Salida
                    dblSalida = ms.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorTipoTransaccion)
                    txtSalidaU.Text = CStr(dblSalida)
                End If

            End If
        End If

        ' Err reflects only the last call made, because the chain stops at the first failure.
        If ms.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = True
            _ErrorStr = ms.ErrorStr
        End If

        ms = Nothing
    End Sub

    ''' <summary>
    ''' Counts transactions with the general outbound option and then each transaction type in turn.
    ''' The results go into the boxes that Porcentaje later divides.
    ''' </summary>
    Private Sub TransConjuntoTipoTransaccion()
        Dim dblGeneral As Double
        Dim dblSurtido As Double
        Dim dblVerificaCarga As Double
        Dim dblSalida As Double
        Dim dtmFechaHoraInicial As DateTime
        Dim dtmFechaHoraFinal As DateTime

        Dim ms As TransConjunto_Class

        ms = New TransConjunto_Class
        ms.IDBodega = CType(txtIDBodega.Text, Long)
        ms.IDCompania = CType(txtIDCompania.Text, Long)

        ' Same date handling as in TransConjuntoUsuario: start at 00:00:00, end at 23:59:59, and a
        ' blank box leaves that bound unset.
        If txtFechaInicial.Text <> Nothing Then
            dtmFechaHoraInicial = General_Module.AgregaHoraAFecha(General_Module.ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
            ms.FechaHoraInicial = dtmFechaHoraInicial
        End If

        If txtFechaFinal.Text <> Nothing Then
            dtmFechaHoraFinal = General_Module.AgregaHoraAFecha(General_Module.ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
            ms.FechaHoraFinal = dtmFechaHoraFinal
        End If

        ' This total is the divisor for every percentage Porcentaje shows.
        dblGeneral = ms.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTipoTransaccionSalida)
        txtGeneral.Text = CStr(dblGeneral)

        If Not ms.Err Then
            ms.IDTipoTransaccion = TipoTransaccion.Surtido
            dblSurtido = ms.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
            txtSurtido.Text = CStr(dblSurtido)

            If Not ms.Err Then
                ms.IDTipoTransaccion = TipoTransaccion.VerificaCarga
                dblVerificaCarga = ms.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
                txtVerificaCarga.Text = CStr(dblVerificaCarga)

                If Not ms.Err Then
                    ms.IDTipoTransaccion = TipoTransaccion.Salida
                    dblSalida = ms.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaPorTipoTransaccion)
                    txtSalida.Text = CStr(dblSalida)
                End If

            End If
        End If

        If ms.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = True
            _ErrorStr = ms.ErrorStr
        End If

        ms = Nothing
    End Sub

    ''' <summary>
    ''' Counts outbound documents in six categories for the warehouse and company. No dates are set
    ''' on this object, so the date filter does not limit these counts. Each category runs only
    ''' while Err is false, so boxes for categories not reached keep their earlier text.
    ''' </summary>
    Private Sub DocumentoSalida()
        Dim Bodega As Long
        Dim Compania As Long
        Dim dblTotal As Double
        Dim dblAsignados As Double
        Dim dblFalAsignacion As Double
        Dim dblProcesoNoEmb As Double
        Dim dblProcesoEmb As Double
        Dim dblFacturados As Double

        Dim ds As DocumentoSalida_Class
        ds = New DocumentoSalida_Class

        Bodega = CType(txtIDBodega.Text, Long)
        Compania = CType(txtIDCompania.Text, Long)

        ds.IDBodega = Bodega
        ds.IDCompania = Compania
        dblTotal = ds.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.TotalDoctos)
        txtTotal.Text = CStr(dblTotal)

        If ds.Err = False Then
            dblAsignados = ds.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosAsignados)
            txtAsignados.Text = CStr(dblAsignados)

            If ds.Err = False Then
                dblFalAsignacion = ds.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFalAsignacion)
                txtFaltanteAsignados.Text = CStr(dblFalAsignacion)

                If ds.Err = False Then
                    dblProcesoNoEmb = ds.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosProcesoNoEmb)
                    txtProcesoNoEmbarque.Text = CStr(dblProcesoNoEmb)

                    If ds.Err = False Then
                        dblProcesoEmb = ds.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosProcesoEmb)
                        txtProcesoEmbarque.Text = CStr(dblProcesoEmb)

                        If ds.Err = False Then
                            dblFacturados = ds.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFacturados)
                            txtFacturados.Text = CStr(dblFacturados)
                        End If

                    End If
                End If
            End If
        End If

        ' The page fields take the result of the last category queried, and the message is copied
        ' only on failure.
        If ds.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = True
            _ErrorStr = ds.ErrorStr
        End If

        ds = Nothing
    End Sub

    ''' <summary>
    ''' Runs the three count routines in sequence, and each one overwrites _Err before the next
    ''' check. Any failure shows _ErrorStr and skips both the percentages and saving the filter.
    ''' </summary>
    Private Sub refreshGrid()

        DocumentoSalida()
        If _Err = False Then
            TransConjuntoTipoTransaccion()
            If Not _Err Then
                TransConjuntoUsuario()
                If Not _Err Then
                    Porcentaje()
                    EscribeValores()
                Else
                    Common_Class.DisplayError(Me, _ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

    End Sub

    ''' <summary>
    ''' Without a warehouse id nothing is queried. Otherwise the warehouse name is looked up and all
    ''' counts are refreshed.
    ''' </summary>
    Private Sub AplicaFiltro()

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Validates the optional dates before filtering; with both blank it filters at once. A blank
    ''' start counts as DateTime.MinValue and a blank end as DateTime.MaxValue, so a single given
    ''' date always passes the order check. When both are given, start must be on or before end, and
    ''' equal dates are allowed.
    ''' </summary>
    Private Sub VerificaFiltro()
        Dim ok1 As Boolean = True
        Dim ok2 As Boolean = True
        Dim fecha1 As DateTime
        Dim fecha2 As DateTime

        If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
            AplicaFiltro()
        Else

            If txtFechaInicial.Text <> Nothing Then
                ok1 = General_Module.ValidaFecha(txtFechaInicial.Text.Trim)
            End If

            If txtFechaFinal.Text <> Nothing Then
                ok2 = General_Module.ValidaFecha(txtFechaFinal.Text.Trim)
            End If

            ' When both dates are malformed, only the start-date error is shown.
            If ok1 Then
                If ok2 Then

                    If txtFechaInicial.Text <> Nothing Then fecha1 = General_Module.ConvierteFecha(txtFechaInicial.Text.Trim) Else fecha1 = DateTime.MinValue
                    If txtFechaFinal.Text <> Nothing Then fecha2 = General_Module.ConvierteFecha(txtFechaFinal.Text.Trim) Else fecha2 = DateTime.MaxValue

                    If fecha1 <= fecha2 Then
                        AplicaFiltro()
                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Restores the warehouse and dates saved by EscribeValores for the user in lblUsuario, so
    ''' Page_Load sets that label before this runs.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim vPag As New VariablesPC_Class

        txtIDBodega.Text = vPag.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtFechaInicial.Text = vPag.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaInicial")
        txtFechaFinal.Text = vPag.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaFinal")

        vPag = Nothing

    End Sub

    ''' <summary>
    ''' First-load setup: the company comes from the session and then the saved filter values are
    ''' loaded. The filter runs automatically only when a saved warehouse id exists.
    ''' </summary>
    Private Sub Inicializa()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        ObtieneValores()
        If txtIDBodega.Text <> Nothing Then
            VerificaFiltro()
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. On a postback the security cookie is removed
    ''' before the access check, and a failed check redirects away from the page.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim vSeg As New Seguridad_Class

        If Page.IsPostBack = True Then
            vSeg.EliminaCookie(Me.Page)
        End If

        'Aqui valida el acceso a la pagina 
        If vSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 48) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        vSeg = Nothing

    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()

        ' The user label and the saved filter load only on the first request. Later requests
        ' change the results only through the filter button.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' Validates and recounts using whatever the filter boxes hold now.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        VerificaFiltro()
    End Sub

End Class
