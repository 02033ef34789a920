' Drives a web form for creating, editing, deleting and emailing a transport appointment (cita)
' for a warehouse, company and reception type. On first load it picks a mode from the appointment
' id: "0" means a new appointment, and any other value loads an existing record. It then shows,
' hides and locks fields according to per-field configuration rows and per-warehouse flags. Before
' it redirects to the dock, entry-document, exit-document or shipment pages, it saves every field
' in per-user variables keyed by the page path. When the browser comes back, InicializaForma reads
' those variables back, using the URLOrigen query value to tell which page sent it there. The
' Aceptar button validates the date and period, then saves the appointment through Cita_Class, and
' a new appointment also sends a PDF to the origin's email address.
Imports System.Web.UI

Public Class cit_CitaTransporte_ABC
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level error flag for steps that do not show their own error: MandaMailProveedor,
    ''' CitaDoctoEntrada and cmdMandaMail. A page object is created for each request, so the flag
    ''' starts False on every postback, and only Actualiza reads it, right after sending the mail.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String
    Private _InicioTransaccion As String
    Private _FinTransaccion As String
    Private _TransaccionDB As Object

    ''' <summary>
    ''' Numeric appointment states. The code compares them with the number held in txtIDEstadoCita,
    ''' and Actualiza writes Programada (1) there for every new appointment.
    ''' </summary>
    Protected Enum EstadoCita
        Programada = 1
        CumplidaATiempo = 2
        CumplidaTarde = 3
        Incumplida = 4
        Cancelada = 5
    End Enum

    ''' <summary>
    ''' Reception types, compared with CInt(txtIDTipoRecepcion.Text). Carga (2) is the one value
    ''' that switches the document type to Embarque.
    ''' </summary>
    Protected Enum TipoRecepcion
        Descarga = 1
        Carga = 2
        DescargaCarga = 3
    End Enum

    ''' <summary>
    ''' Document types, stored as their numbers in txtTipoDocumento. That box is saved by
    ''' EscribeValores and passed to AgregaCita and ModificaCita.
    ''' </summary>
    Protected Enum TipoDocumento
        DocumentoEntrada = 1
        DocumentoSalida = 2
        Embarque = 3
    End Enum

    ''' <summary>
    ''' Selects which configuration column IniciaCamposGrid uses. With Agrega (0) it uses Editable
    ''' and applies default values; with Modifica (1) it uses Modificable and applies no defaults.
    ''' Page_Load passes the literal 0 or 1.
    ''' </summary>
    Protected Enum TipoInicia
        Agrega = 0
        Modifica = 1
    End Enum

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each control field below is bound by name to a control in the page markup, so renaming one
    ''' needs the same change in the markup.
    ''' </summary>
    Protected WithEvents cmdAltaCita As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Calendario1 As Global.System.Web.UI.WebControls.Calendar
    Protected WithEvents DGHoraroDia As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Holds the URLOrigen query value. InicializaForma uses it to decide whether to take fresh
    ''' start values or restore the saved variables.
    ''' </summary>
    Protected WithEvents txtURLOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAnden As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPeriodoCita As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the configuration flag AsignaAnden ("SI"/"NO"), filled by ConfiguracionCita. Because
    ''' it is a text box, a later postback can still read it: ConfiguraControles and
    ''' cmdAceptar_ServerClick check it.
    ''' </summary>
    Protected WithEvents txtAsignaAnden As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPeriodo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoRecepcion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoRecepcion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaCita As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaHoraInicio As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaHoraFin As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTransporte As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTipoTransporte As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtIDTipoTransporte As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoTransporte As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUnidadTransporte As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtIDUnidadTransporte As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUnidadTransporte As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblDatosCita As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblOrigen As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtIDOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblDestino As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtIDDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblDatosTransporte As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPlacaTractor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPlacaTractor As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the appointment key. The literal "0" marks a new appointment in every mode test on
    ''' this page. RevisaValores fills it from the query string or from the saved variables.
    ''' </summary>
    Protected WithEvents txtIDCitaTransporte As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' This box and the next two hold the "SI"/"NO" flags that decide which document buttons
    ''' ConfiguraControles shows.
    ''' </summary>
    Protected WithEvents txtAsociaDoctoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAsociaDoctoSalida As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAsociaEmbarque As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCita As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Flags copied from the configuration. When they are "NO", an appointment in state Incumplida
    ''' cannot be changed (this box) or deleted (txtEliminaIncumplida).
    ''' </summary>
    Protected WithEvents txtModificaIncumplida As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoEcoTractor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNoEcoTractor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPlacaRemolque1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPlacaRemolque1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoEcoRemolque1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNoEcoRemolque1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPlacaRemolque2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPlacaRemolque2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoEcoRemolque2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNoEcoRemolque2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNombreOperador As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNombreOperador As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblObsNotas As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblObservacion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtObs As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNota1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNota2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblDocumentos As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAndenHorario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblDocumento As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDocumento As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoDocumento As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblAnden As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtIDAnden As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoRecepcion As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaCita As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoTransporte As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUnidadTransporte As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdOrigen As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDestino As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDoctoEntrada As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDoctoSalida As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEmbarque As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAnden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdMandaMail As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar2 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtEliminaIncumplida As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCitaTransporte As Global.System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Builds the appointment PDF for the given key and mails it to the email address of the origin
    ''' in txtIDOrigen. Any exception is caught and stored in _Err/_ErrorStr rather than shown here,
    ''' so Actualiza decides how to report it. The key comes from Actualiza after AgregaCita and is
    ''' used in both the subject and the body.
    ''' </summary>
    Private Sub MandaMailProveedor(ByRef sIDCitaTransporte As String)
        Dim Origen As New Origen_Class
        Dim Cita As New Cita_Class
        Dim sRemitente As String
        Dim sAsunto As String = "Folio Cita: " & sIDCitaTransporte
        Dim sMensaje As String = "Folio Cita: " & sIDCitaTransporte
        Dim sFilePDF As String


        Try
            Cita.IDBodega = txtIDBodega.Text
            Cita.IDCitaTransporte = sIDCitaTransporte
            ' The PDF is generated before the origin is looked up. A failure in either step goes
            ' to the same Catch, and no mail is sent.
            sFilePDF = Cita.GenerarPDFCita
            Origen.IDOrigen = txtIDOrigen.Text
            Origen.SeleccionaProceso()
            ' The origin's CorreoElectronico becomes the first argument of MandaMail, so an origin
            ' without an address reaches MandaMail with whatever that property holds.
            sRemitente = Origen.CorreoElectronico
            Common_Class.MandaMail(sRemitente, sAsunto, sMensaje, sIDCitaTransporte & ".pdf" & sFilePDF)
            Origen = Nothing
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        Finally
            Origen = Nothing
            Cita = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the appointment in txtIDCitaTransporte and records the current user. On success it
    ''' goes back to the appointment list page; on failure it stays and shows the error from
    ''' Cita_Class.
    ''' </summary>
    Private Sub Elimina()
        Dim Cita As New Cita_Class
        Dim sIDCitaTransporte As String

        sIDCitaTransporte = txtIDCitaTransporte.Text.Trim
        Cita.EliminaCita(sIDCitaTransporte, lblUsuario.Text)
        If Cita.Err Then
            Common_Class.DisplayError(Me, Cita.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Cita/cit_CitaTransporte.aspx")
        End If
        Cita = Nothing
    End Sub

    ''' <summary>
    ''' Copies the form into a Cita_Class before an insert or update. CLng on the company id throws
    ''' if the box is empty or not numeric. The optional ids (transport type, unit, dock, period)
    ''' pass through SSi with Nothing as the alternative.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Cita As Cita_Class)
        _Cita.IDBodega = txtIDBodega.Text
        _Cita.IDCompania = CLng(txtIDCompania.Text)
        _Cita.IDTipoRecepcion = txtIDTipoRecepcion.Text
        _Cita.IDEstadoCita = txtIDEstadoCita.Text
        _Cita.IDTipoTransporte = SSi(txtIDTipoTransporte.Text, Nothing, txtIDTipoTransporte.Text)
        _Cita.IDUnidadTransporte = SSi(txtIDUnidadTransporte.Text, Nothing, txtIDUnidadTransporte.Text)
        _Cita.IDAnden = SSi(txtIDAnden.Text, Nothing, txtIDAnden.Text)
        ' Origin, destination and the plate numbers are trimmed and upper-cased; the economic
        ' numbers are only trimmed.
        _Cita.IDOrigen = txtIDOrigen.Text.Trim.ToUpper
        _Cita.IDDestino = txtIDDestino.Text.Trim.ToUpper
        _Cita.IDPeriodoCita = SSi(txtIDPeriodoCita.Text, Nothing, txtIDPeriodoCita.Text)
        ' Start and end times are converted from the text boxes. When no dock is assigned,
        ' cmdAceptar_ServerClick has just filled them.
        _Cita.FechaHoraInicio = ConvierteFecha(txtFechaHoraInicio.Text.Trim)
        _Cita.FechaHoraFin = ConvierteFecha(txtFechaHoraFin.Text.Trim)
        ' Every free-text field (operator name, observation, two notes) is passed through
        ' BuscaEliminaCadena along with the single-quote character.
        _Cita.NombreOperador = BuscaEliminaCadena("'", txtNombreOperador.Text.Trim)
        _Cita.PlacaTractor = txtPlacaTractor.Text.Trim.ToUpper
        _Cita.PlacaRemolque1 = txtPlacaRemolque1.Text.Trim.ToUpper
        _Cita.PlacaRemolque2 = txtPlacaRemolque2.Text.Trim.ToUpper
        _Cita.NoEcoTractor = txtNoEcoTractor.Text.Trim
        _Cita.NoEcoRemolque1 = txtNoEcoRemolque1.Text.Trim
        _Cita.NoEcoRemolque2 = txtNoEcoRemolque2.Text.Trim
        _Cita.Observacion = BuscaEliminaCadena("'", txtObs.Text.Trim)
        _Cita.Nota1 = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        _Cita.Nota2 = BuscaEliminaCadena("'", txtNota2.Text.Trim)
    End Sub

    ''' <summary>
    ''' Saves the form. Key "0" means insert through AgregaCita followed by the supplier mail; any
    ''' other key means update through ModificaCita. Both paths pass the user, the document type and
    ''' the document list. After a successful insert the form is cleared for another entry. After a
    ''' successful update the page returns to the list.
    ''' </summary>
    Private Sub Actualiza()
        Dim Cita As New Cita_Class
        Dim sIDCitaTransporte As String

        sIDCitaTransporte = txtIDCitaTransporte.Text.Trim
        ' The state is set before AsignaPropiedades runs, so a new appointment is always stored as
        ' Programada (1). An edited appointment keeps the state loaded by AsignaControles.
        If txtIDCitaTransporte.Text = "0" Then
            txtIDEstadoCita.Text = EstadoCita.Programada
        End If
        AsignaPropiedades(Cita)
        If txtIDCitaTransporte.Text = "0" Then
            ' After this call, sIDCitaTransporte is used as the new appointment's key, both in the
            ' mail and in the success message.
            Cita.AgregaCita(lblUsuario.Text.Trim, txtTipoDocumento.Text, txtDocumento.Text, sIDCitaTransporte)
            If Not Cita.Err Then
                MandaMailProveedor(sIDCitaTransporte)
                ' A mail failure is reported but does not undo the insert. The success message
                ' below is still shown, because it depends only on Cita.Err.
                If _Err Then
                    Common_Class.DisplayMsg(Me, "Error", _ErrorStr, False)
                End If
            End If
        Else
            Cita.ModificaCita(sIDCitaTransporte, lblUsuario.Text.Trim, txtTipoDocumento.Text, txtDocumento.Text, txtIDPeriodoCita.Text)
        End If
        If Not Cita.Err Then
            ' The test uses txtIDCitaTransporte, not sIDCitaTransporte, so it still identifies an
            ' insert after AgregaCita. Inicializa clears the fields but keeps the key at "0", so
            ' the next save is also an insert.
            If txtIDCitaTransporte.Text = "0" Then
                Inicializa()
                Common_Class.DisplayMsg(Me, "Ingreso cita de transporte", "Ingreso de cita terminada con exito con clave " & sIDCitaTransporte, False)
            Else
                Common_Class.DisplayMsg(Me, "Modifica cita de transporte", "Modificacion de cita terminada con exito", False)
                Response.Redirect("/LORSANIX/Cita/cit_CitaTransporte.aspx")
            End If
        Else
            Common_Class.DisplayError(Me, Cita.ErrorStr, False)
        End If
        Cita = Nothing
    End Sub

    ''' <summary>
    ''' Saves the fields that this page restores when it is re-entered from a sub-page. It makes 23
    ''' writes, each keyed by user and by the page path plus ".Field", for example
    ''' "&lt;path&gt;.IDBodega". It returns True only if VariablesPC.Err is clear after the last
    ''' write, and every redirect handler goes to its sub-page only on True.
    ''' </summary>
    Private Function EscribeValores() As Boolean
        Dim VariablesPC As New VariablesPC_Class
        Dim bEscribeValores As Boolean = False

        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCitaTransporte", txtIDCitaTransporte.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDTipoRecepcion", txtIDTipoRecepcion.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaCita", txtFechaCita.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDTipoTransporte", txtIDTipoTransporte.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUnidadTransporte", txtIDUnidadTransporte.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDAnden", txtIDAnden.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDOrigen", txtIDOrigen.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino", txtIDDestino.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDPeriodoCita", txtIDPeriodoCita.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaTractor", txtPlacaTractor.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoTractor", txtNoEcoTractor.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaRemolque1", txtPlacaRemolque1.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoRemolque1", txtNoEcoRemolque1.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaRemolque2", txtPlacaRemolque2.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoRemolque2", txtNoEcoRemolque2.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NombreOperador", txtNombreOperador.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Obs", txtObs.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Nota1", txtNota1.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Nota2", txtNota2.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Documento", txtDocumento.Text)
        VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".TipoDocumento", txtTipoDocumento.Text)
        If VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        Else
            bEscribeValores = True
        End If
        Return bEscribeValores
    End Function

    ''' <summary>
    ''' Passes only when no record of non-working days matches the appointment date, that is, when
    ''' the count is 0. A count of 1 or more, or a lookup error, shows a message and returns False.
    ''' </summary>
    Private Function ValidaFechaLaborable() As Boolean
        Dim FechaNoLaborable As New FechaNoLaborable_Class
        Dim lCuentaFechaNoLaborable As Long
        Dim bEsFechaLaborable As Boolean = False

        FechaNoLaborable.FechaNoLaborable = ConvierteFecha(txtFechaCita.Text)
        lCuentaFechaNoLaborable = FechaNoLaborable.CuentaPorCondicion(FechaNoLaborable_Class.OpcionCuenta.CuentaPorFecha)
        If Not FechaNoLaborable.Err Then
            If lCuentaFechaNoLaborable = 0 Then
                bEsFechaLaborable = True
            Else
                Common_Class.DisplayError(Me, "La fecha no es laborable", False)
            End If
        Else
            Common_Class.DisplayError(Me, FechaNoLaborable.ErrorStr, False)
        End If
        FechaNoLaborable = Nothing
        Return bEsFechaLaborable
    End Function

    ''' <summary>
    ''' Rejects dates before today. Date.Today is midnight, so an appointment for today passes and
    ''' one for yesterday fails.
    ''' </summary>
    Private Function ValidaFechaHoy() As Boolean
        Dim bvalidaFechaHoy As Boolean = False
        Dim sFechaHoy As Date = Date.Today
        Dim sFechaCita As Date

        sFechaCita = ConvierteFecha(txtFechaCita.Text.Trim)
        If sFechaCita >= sFechaHoy Then
            bvalidaFechaHoy = True
        Else
            Common_Class.DisplayError(Me, "La fecha de la cita no puede ser menor al dia de hoy", False)
        End If
        Return bvalidaFechaHoy
    End Function

    ''' <summary>
    ''' Fills txtDocumento with the entry documents already linked to this appointment, joined with
    ''' ",". It is called only when an existing appointment is loaded with a reception type other
    ''' than Carga. If no rows are found, it sets _Err and _ErrorStr but shows nothing.
    ''' </summary>
    Private Sub CitaDoctoEntrada()
        Dim CitaDoctoIngreso As New CitaDoctoIngreso_Class, dtsDoctoIngreso As DataSet
        Dim dtDoctoIngreso As DataTable, iContRows As Integer = 0
        Dim sIDCitaTransporte As String

        sIDCitaTransporte = txtIDCitaTransporte.Text.Trim
        CitaDoctoIngreso.IDCitaTransporte = sIDCitaTransporte
        dtsDoctoIngreso = CitaDoctoIngreso.Selecciona(CitaDoctoIngreso_Class.OpcionConsulta.SeleccionaXCita)
        If Not CitaDoctoIngreso.Err Then
            dtDoctoIngreso = dtsDoctoIngreso.Tables(0)
            If dtDoctoIngreso.Rows.Count > 0 Then
                ' iContRows counts up alongside the For Each, so Rows(iContRows) is always the
                ' same row as drdDoctoIngreso.
                For Each drdDoctoIngreso As DataRow In dtDoctoIngreso.Rows
                    CitaDoctoIngreso.IDDocumentoIngreso = dtDoctoIngreso.Rows(iContRows).Item("IDDocumentoIngreso")
                    ' The id is not appended when the whole box already equals it. For example, a
                    ' box holding "5" and a row with id 5 leave the box as "5"; otherwise
                    ' ConcatenaCadena adds the id after a comma.
                    If txtDocumento.Text <> CitaDoctoIngreso.IDDocumentoIngreso Then
                        txtDocumento.Text = ConcatenaCadena(txtDocumento.Text, CitaDoctoIngreso.IDDocumentoIngreso, ",")
                    End If
                    iContRows = iContRows + 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CitaDoctoIngreso para el IDCitaTransporte " & CitaDoctoIngreso.IDCitaTransporte
            End If
        Else
            _Err = CitaDoctoIngreso.Err
            _ErrorStr = CitaDoctoIngreso.ErrorStr
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If
        CitaDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded CitaTransporte_Class into the controls. An id of 0 for transport type, unit,
    ''' dock or period becomes an empty box, so the later "&lt;&gt; Nothing" tests treat it as
    ''' unset.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CitaTransporte As CitaTransporte_Class)
        lblCitaTransporte.Text = _CitaTransporte.IDCitaTransporte
        txtIDCitaTransporte.Text = _CitaTransporte.IDCitaTransporte
        txtIDBodega.Text = _CitaTransporte.IDBodega
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtIDCompania.Text = _CitaTransporte.IDCompania
        txtNombreCompania.Text = _CitaTransporte.NombreCompania
        txtIDTipoRecepcion.Text = _CitaTransporte.IDTipoRecepcion
        txtNombreTipoRecepcion.Text = _CitaTransporte.NombreTipoRecepcion
        txtIDEstadoCita.Text = _CitaTransporte.IDEstadoCita
        txtIDTipoTransporte.Text = IIf(_CitaTransporte.IDTipoTransporte = 0, Nothing, _CitaTransporte.IDTipoTransporte)
        txtNombreTipoTransporte.Text = _CitaTransporte.NombreTipoTransporte
        txtIDUnidadTransporte.Text = IIf(_CitaTransporte.IDUnidadTransporte = 0, Nothing, _CitaTransporte.IDUnidadTransporte)
        txtNombreUnidadTransporte.Text = _CitaTransporte.NombreUnidadTransporte
        txtIDAnden.Text = IIf(_CitaTransporte.IDAnden = 0, Nothing, _CitaTransporte.IDAnden)
        txtNombreAnden.Text = _CitaTransporte.NombreAnden
        txtIDOrigen.Text = _CitaTransporte.IDOrigen
        txtNombreOrigen.Text = _CitaTransporte.NombreOrigen
        txtIDDestino.Text = _CitaTransporte.IDDestino
        txtNombreDestino.Text = _CitaTransporte.NombreDestino
        txtIDPeriodoCita.Text = IIf(_CitaTransporte.IDPeriodoCita = 0, Nothing, _CitaTransporte.IDPeriodoCita)
        ' The appointment date shown is derived from the stored start time, and the full start
        ' time is kept separately in txtFechaHoraInicio.
        txtFechaCita.Text = ConvierteFecha(_CitaTransporte.FechaHoraInicio)
        txtFechaHoraInicio.Text = _CitaTransporte.FechaHoraInicio
        txtFechaHoraFin.Text = IIf(_CitaTransporte.FechaHoraFin = Nothing, Nothing, _CitaTransporte.FechaHoraFin)
        txtPlacaTractor.Text = _CitaTransporte.PlacaTractor
        txtNoEcoTractor.Text = _CitaTransporte.NoEcoTractor
        txtPlacaRemolque1.Text = _CitaTransporte.PlacaRemolque1
        txtNoEcoRemolque1.Text = _CitaTransporte.NoEcoRemolque1
        txtPlacaRemolque2.Text = _CitaTransporte.PlacaRemolque2
        txtNoEcoRemolque2.Text = _CitaTransporte.NoEcoRemolque2
        txtNombreOperador.Text = _CitaTransporte.NombreOperador
        txtObs.Text = _CitaTransporte.Observacion
        txtNota1.Text = _CitaTransporte.Nota1
        txtNota2.Text = _CitaTransporte.Nota2
        ' Reception type Carga (2) gives document type Embarque (3), and no document list is
        ' loaded. Every other type gives DocumentoEntrada (1) and fills txtDocumento from the
        ' linked entry documents. CInt throws if the reception type box is empty.
        If CInt(txtIDTipoRecepcion.Text) = TipoRecepcion.Carga Then
            txtTipoDocumento.Text = TipoDocumento.Embarque
        Else
            txtTipoDocumento.Text = TipoDocumento.DocumentoEntrada
            CitaDoctoEntrada()
        End If
    End Sub

    ''' <summary>
    ''' Loads the appointment by key. On success it fills the form, enables Aceptar and Borrar, and
    ''' then applies ConfiguracionCita, which can disable them again for a missed appointment. The
    ''' order matters: the enabling must come before ConfiguracionCita or it would cancel that
    ''' restriction.
    ''' </summary>
    Private Sub refreshCampos()
        Dim CitaTransporte As New CitaTransporte_Class

        CitaTransporte.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        CitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If CitaTransporte.Err Then
            Common_Class.DisplayError(Me, CitaTransporte.ErrorStr, False)
        Else
            AsignaControles(CitaTransporte)
            cmdAceptar.Disabled = False
            cmdBorrar.Disabled = False
            ConfiguracionCita(False)
        End If
        CitaTransporte = Nothing
    End Sub

    Private Sub MuestraOcultaDocumento(ByVal bVisible As Boolean)
        lblDocumento.Visible = bVisible
        txtDocumento.Visible = bVisible
    End Sub

    ''' <summary>
    ''' The dock label is hidden, but the dock id box is only shrunk through CambioTamano (22×50
    ''' shown, 1×1 hidden), so the box stays in the form.
    ''' </summary>
    Private Sub MuestraOcultaAnden(ByVal bVisible As Boolean)
        lblAnden.Visible = bVisible
        If bVisible Then
            Common_Class.CambioTamano(txtIDAnden, 22, 50)
        Else
            Common_Class.CambioTamano(txtIDAnden, 1, 1)
        End If
    End Sub

    ''' <summary>
    ''' Turns the configuration flags into button visibility, and for missed appointments into
    ''' enabled or disabled buttons. A flag counts as on only when it is exactly "SI"; any other
    ''' value, including empty, hides the button.
    ''' </summary>
    Private Sub ConfiguraControles()
        If txtAsignaAnden.Text = "SI" Then
            cmdAnden.Visible = True
            MuestraOcultaAnden(True)
        Else
            cmdAnden.Visible = False
            MuestraOcultaAnden(False)
        End If
        If txtAsociaDoctoIngreso.Text = "SI" Then
            cmdDoctoEntrada.Visible = True
        Else
            cmdDoctoEntrada.Visible = False
        End If
        If txtAsociaDoctoSalida.Text = "SI" Then
            cmdDoctoSalida.Visible = True
        Else
            cmdDoctoSalida.Visible = False
        End If
        If txtAsociaEmbarque.Text = "SI" Then
            cmdEmbarque.Visible = True
        Else
            cmdEmbarque.Visible = False
        End If
        ' The documents heading and the document field are hidden only when all three document
        ' buttons are hidden.
        If cmdDoctoEntrada.Visible = False And cmdDoctoSalida.Visible = False And cmdEmbarque.Visible = False Then
            lblDocumentos.Visible = False
            MuestraOcultaDocumento(False)
        End If
        If cmdAnden.Visible = False Then
            lblAndenHorario.Visible = False
        End If
        ' Applies only to existing appointments. CInt on the state box throws if the box is empty
        ' when the key is not "0".
        If txtIDCitaTransporte.Text <> "0" Then
            ' Only state Incumplida (4) is restricted. Other states keep whatever enabled state
            ' they already had.
            If CInt(txtIDEstadoCita.Text) = EstadoCita.Incumplida Then
                If txtModificaIncumplida.Text = "NO" Then
                    cmdAnden.Disabled = True
                    cmdDoctoEntrada.Disabled = True
                    cmdDoctoSalida.Disabled = True
                    cmdEmbarque.Disabled = True
                    cmdAceptar.Disabled = True
                Else
                    cmdAnden.Disabled = False
                    cmdDoctoEntrada.Disabled = False
                    cmdDoctoSalida.Disabled = False
                    cmdEmbarque.Disabled = False
                    cmdAceptar.Disabled = False
                End If
                If txtEliminaIncumplida.Text = "NO" Then
                    cmdBorrar.Disabled = True
                Else
                    cmdBorrar.Disabled = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the appointment configuration for the warehouse, company and reception type currently
    ''' in the boxes, copies its six "SI"/"NO" flags into text boxes, and applies them through
    ''' ConfiguraControles. On a lookup error all action buttons are hidden. It must run after those
    ''' three boxes are filled.
    ''' </summary>
    Private Sub ConfiguracionCita(ByVal bTiempoToleracia As Boolean)
        Dim oConfiguracionCita As New ConfiguracionCita_Class

        oConfiguracionCita.IDBodega = txtIDBodega.Text
        oConfiguracionCita.IDCompania = txtIDCompania.Text
        oConfiguracionCita.IDTipoRecepcion = txtIDTipoRecepcion.Text
        oConfiguracionCita.SeleccionaProceso()
        If oConfiguracionCita.Err Then
            OcultaBotones()
            Common_Class.DisplayError(Me, oConfiguracionCita.ErrorStr, False)
        Else
            txtAsignaAnden.Text = oConfiguracionCita.AsignaAnden
            txtAsociaDoctoIngreso.Text = oConfiguracionCita.AsociaDoctoIngreso
            txtAsociaDoctoSalida.Text = oConfiguracionCita.AsociaDoctoSalida
            txtAsociaEmbarque.Text = oConfiguracionCita.AsociaEmbarque
            txtModificaIncumplida.Text = oConfiguracionCita.ModificaIncumplida
            txtEliminaIncumplida.Text = oConfiguracionCita.EliminaIncumplida
            ConfiguraControles()
        End If
        oConfiguracionCita = Nothing
    End Sub

    ''' <summary>
    ''' Checks that appointments apply to this warehouse and company. A lookup error, or
    ''' AplicaModuloCitas = "NO", hides the action buttons and shows a message. Any other value
    ''' leaves the form as it is.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()
        Dim oConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        oConfiguracionBodegaCompania.IDBodega = txtIDBodega.Text
        oConfiguracionBodegaCompania.IDCompania = txtIDCompania.Text
        oConfiguracionBodegaCompania.SeleccionaProceso()
        If oConfiguracionBodegaCompania.Err Then
            OcultaBotones()
            Common_Class.DisplayError(Me, oConfiguracionBodegaCompania.ErrorStr, False)
        Else
            If oConfiguracionBodegaCompania.AplicaModuloCitas = "NO" Then
                OcultaBotones()
                Common_Class.DisplayError(Me, "Para esta bodega/compania no aplica modulo de citas", False)
            End If
        End If
        oConfiguracionBodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' Clears every data field for a new appointment and sets the date to today. Warehouse,
    ''' company, reception type, document type and key are left as they are, so an insert can be
    ''' followed by another insert under the same setup.
    ''' </summary>
    Private Sub Inicializa()
        txtFechaCita.Text = ConvierteFecha(Date.Now)
        txtIDTipoTransporte.Text = Nothing
        txtNombreTipoTransporte.Text = Nothing
        txtIDUnidadTransporte.Text = Nothing
        txtNombreUnidadTransporte.Text = Nothing
        txtIDAnden.Text = Nothing
        txtNombreAnden.Text = Nothing
        txtIDOrigen.Text = Nothing
        txtNombreOrigen.Text = Nothing
        txtIDDestino.Text = Nothing
        txtNombreDestino.Text = Nothing
        txtIDPeriodoCita.Text = Nothing
        txtFechaHoraInicio.Text = Nothing
        txtFechaHoraFin.Text = Nothing
        txtPlacaTractor.Text = Nothing
        txtNoEcoTractor.Text = Nothing
        txtPlacaRemolque1.Text = Nothing
        txtNoEcoRemolque1.Text = Nothing
        txtPlacaRemolque2.Text = Nothing
        txtNoEcoRemolque2.Text = Nothing
        txtNombreOperador.Text = Nothing
        txtObs.Text = Nothing
        txtNota1.Text = Nothing
        txtNota2.Text = Nothing
        txtDocumento.Text = Nothing
    End Sub

    ''' <summary>
    ''' Restores the fields saved by EscribeValores when returning from a sub-page, and looks up
    ''' display names for the restored ids. The names of the optional ids are looked up only when
    ''' the id is not empty. It finishes with ConfiguracionCita because warehouse, company and
    ''' reception type have just changed.
    ''' </summary>
    Private Sub ObtieneValoresVariablesPC()
        Dim VariablesPC As New VariablesPC_Class

        txtIDBodega.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtIDCompania.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        txtIDTipoRecepcion.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDTipoRecepcion")
        txtNombreTipoRecepcion.Text = EntidadC_Class.readIndex(txtIDTipoRecepcion.Text, EntidadC_Class.Entidad.TipoRecepcion)
        txtFechaCita.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaCita")
        txtIDTipoTransporte.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDTipoTransporte")
        If txtIDTipoTransporte.Text <> Nothing Then
            txtNombreTipoTransporte.Text = TipoTransporte_Class.readIndex(txtIDTipoTransporte.Text)
        End If
        txtIDUnidadTransporte.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUnidadTransporte")
        If txtIDUnidadTransporte.Text <> Nothing Then
            txtNombreUnidadTransporte.Text = UnidadTransporte_Class.readIndex(txtIDUnidadTransporte.Text)
        End If
        txtIDOrigen.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDOrigen")
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        End If
        txtIDDestino.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
        If txtIDDestino.Text <> Nothing Then
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
        End If
        txtIDPeriodoCita.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDPeriodoCita")
        ' The start and end times are read from keys that EscribeValores on this page does not
        ' write; IDAnden is written there but not read back here.
        txtFechaHoraInicio.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaHoraInicio")
        txtFechaHoraFin.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaHoraFin")
        txtPlacaTractor.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaTractor")
        txtNoEcoTractor.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoTractor")
        txtPlacaRemolque1.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaRemolque1")
        txtNoEcoRemolque1.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoRemolque1")
        txtPlacaRemolque2.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaRemolque2")
        txtNoEcoRemolque2.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoRemolque2")
        txtNombreOperador.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NombreOperador")
        txtObs.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Obs")
        txtNota1.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Nota1")
        txtNota2.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Nota2")
        txtDocumento.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Documento")
        txtTipoDocumento.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".TipoDocumento")
        ConfiguracionCita(False)
        VariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' Removes the saved variables so that values from an earlier visit do not come back into a
    ''' fresh start. FechaCita and IDCitaTransporte are not removed, so RevisaValores can still fall
    ''' back to a stored key.
    ''' </summary>
    Private Sub EliminaVariablesPC()
        Dim VariablesPC As New VariablesPC_Class

        'elimino variables capturadas
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDTipoRecepcion")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDSubtipoRecepcion")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDTipoTransporte")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUnidadTransporte")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDAnden")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDOrigen")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaHoraInicio")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".FechaHoraFin")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaTractor")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoTractor")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaRemolque1")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoRemolque1")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".PlacaRemolque2")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NoEcoRemolque2")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".NombreOperador")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Obs")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Nota1")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Nota2")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDPeriodoCita")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Documento")
        VariablesPC.Elimina(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".TipoDocumento")
    End Sub

    ''' <summary>
    ''' Starting values when the form is opened from the reception-type page. Warehouse and
    ''' reception type come from the query string and are locked, and their lookup buttons are
    ''' hidden. The company comes from the session. The document type is derived from the reception
    ''' type as in AsignaControles. It then clears the saved variables and applies the appointment
    ''' configuration.
    ''' </summary>
    Private Sub ObtieneValoresInicio()
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("NombreCia")
        txtIDTipoRecepcion.Text = Page.Request.QueryString.Get("IDTipoRecepcion")
        txtNombreTipoRecepcion.Text = Page.Request.QueryString.Get("NombreTipoRecepcion")
        Common_Class.NoEditable(txtIDTipoRecepcion)
        cmdTipoRecepcion.Visible = False
        ' CInt throws if the IDTipoRecepcion query value is missing or not numeric.
        If CInt(txtIDTipoRecepcion.Text) = TipoRecepcion.Carga Then
            txtTipoDocumento.Text = TipoDocumento.Embarque
        Else
            txtTipoDocumento.Text = TipoDocumento.DocumentoEntrada
        End If
        EliminaVariablesPC()
        ConfiguracionCita(True)
    End Sub

    ''' <summary>
    ''' Hides every button that would save or link something: document buttons, dock, Aceptar, and
    ''' the document and dock fields. Borrar, the mail button and the return buttons are left alone.
    ''' </summary>
    Private Sub OcultaBotones()
        cmdDoctoEntrada.Visible = False
        cmdDoctoSalida.Visible = False
        cmdEmbarque.Visible = False
        cmdAnden.Visible = False
        cmdAceptar.Visible = False
        lblDocumentos.Visible = False
        MuestraOcultaDocumento(False)
        lblAndenHorario.Visible = False
        MuestraOcultaAnden(False)
    End Sub

    ''' <summary>
    ''' Decides where the form's values come from by checking which page sent the user here. The
    ''' reception-type page means fresh values. The dock/period page and the two entry-document
    ''' pages mean values restored from the saved variables. Any other or empty URLOrigen leaves the
    ''' form as Page_Load built it. In edit mode this runs after refreshCampos, so restored values
    ''' overwrite the loaded record.
    ''' </summary>
    Private Sub InicializaForma()
        txtURLOrigen.Text = Page.Request.QueryString.Get("URLOrigen")
        Select Case txtURLOrigen.Text
            Case "/LORSANIX/Cita/cit_TipoRecepcion.aspx"
                ObtieneValoresInicio()
                ConfiguracionBodegaCompania()
                Exit Sub
            Case "/LORSANIX/Cita/cit_PeriodoCitaAnden.aspx"
                ObtieneValoresVariablesPC()
                ConfiguracionBodegaCompania()
            Case "/LORSANIX/Cita/cit_DocumentoIngreso.aspx"
                ObtieneValoresVariablesPC()
                ConfiguracionBodegaCompania()
            Case "/LORSANIX/Cita/cit_DocumentoIngresoCita.aspx"
                ObtieneValoresVariablesPC()
                ConfiguracionBodegaCompania()
        End Select
    End Sub

    ''' <summary>
    ''' Edit mode: warehouse, reception type and date are locked, and the folio label is shown.
    ''' </summary>
    Private Sub InhabilitaModifica()
        lblCitaTransporte.Visible = True
        Common_Class.NoEditable(txtIDBodega)
        Common_Class.NoEditable(txtIDTipoRecepcion)
        Common_Class.NoEditable(txtFechaCita)
        cmdBorrar.Disabled = False
    End Sub

    ''' <summary>
    ''' Applies a configured default to the field named by Campo. The field first receives
    ''' ValorDefault. If the result is not the literal "NULL", it stays. If it is "NULL", the second
    ''' IIf clears the field. For example, a default of "ABC" leaves "ABC", while a default of
    ''' "NULL" leaves the box empty. Campo names without a Case here are ignored.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoCita As ConfiguracionDocumentoCita_Class)

        Select Case _ConfiguracionDocumentoCita.Campo
            Case "IDTipoTransporte"
                txtIDTipoTransporte.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtIDTipoTransporte.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtIDTipoTransporte.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "IDUnidadTransporte"
                txtIDUnidadTransporte.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtIDUnidadTransporte.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtIDUnidadTransporte.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "IDOrigen"
                txtIDOrigen.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtIDOrigen.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtIDOrigen.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "IDDestino"
                txtIDDestino.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtIDDestino.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtIDDestino.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "PlacaTractor"
                txtPlacaTractor.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtPlacaTractor.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtPlacaTractor.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "PlacaRemolque1"
                txtPlacaRemolque1.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtPlacaRemolque1.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtPlacaRemolque1.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "PlacaRemolque2"
                txtPlacaRemolque2.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtPlacaRemolque2.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtPlacaRemolque2.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "NoEcoTractor"
                txtNoEcoTractor.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtNoEcoTractor.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtNoEcoTractor.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "NoEcoRemolque1"
                txtNoEcoRemolque1.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtNoEcoRemolque1.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtNoEcoRemolque1.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "NoEcoRemolque2"
                txtNoEcoRemolque2.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtNoEcoRemolque2.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtNoEcoRemolque2.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "NombreOperador"
                txtNombreOperador.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtNombreOperador.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtNombreOperador.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtObs.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtObs.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtNota1.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtNota1.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                If txtNota2.Text <> "NULL" Then
                    Exit Sub
                Else
                    txtNota2.Text = IIf(_ConfiguracionDocumentoCita.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoCita.ValorDefault)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Locks or unlocks the field named by Campo, and disables or enables its lookup button where
    ''' it has one. The origin and destination name boxes are locked in both cases, while the
    ''' transport-type and unit name boxes follow bEditable.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoCita As ConfiguracionDocumentoCita_Class, ByVal bEditable As Boolean)

        Select Case _ConfiguracionDocumentoCita.Campo
            Case "IDTipoTransporte"
                If bEditable Then
                    Common_Class.Editable(txtIDTipoTransporte)
                    Common_Class.Editable(txtNombreTipoTransporte)
                    cmdTipoTransporte.Disabled = False
                Else
                    Common_Class.NoEditable(txtIDTipoTransporte)
                    Common_Class.NoEditable(txtNombreTipoTransporte)
                    cmdTipoTransporte.Disabled = True
                End If
            Case "IDUnidadTransporte"
                If bEditable Then
                    Common_Class.Editable(txtIDUnidadTransporte)
                    Common_Class.Editable(txtNombreUnidadTransporte)
                    cmdUnidadTransporte.Disabled = False
                Else
                    Common_Class.NoEditable(txtIDUnidadTransporte)
                    Common_Class.NoEditable(txtNombreUnidadTransporte)
                    cmdUnidadTransporte.Disabled = True
                End If
            Case "IDOrigen"
                If bEditable Then
                    Common_Class.Editable(txtIDOrigen)
                    Common_Class.NoEditable(txtNombreOrigen)
                    cmdOrigen.Disabled = False
                Else
                    Common_Class.NoEditable(txtIDOrigen)
                    Common_Class.NoEditable(txtNombreOrigen)
                    cmdOrigen.Disabled = True
                End If
            Case "IDDestino"
                If bEditable Then
                    Common_Class.Editable(txtIDDestino)
                    Common_Class.NoEditable(txtNombreDestino)
                    cmdDestino.Disabled = False
                Else
                    Common_Class.NoEditable(txtIDDestino)
                    Common_Class.NoEditable(txtNombreDestino)
                    cmdDestino.Disabled = True
                End If
            Case "PlacaTractor"
                If bEditable Then
                    Common_Class.Editable(txtPlacaTractor)
                Else
                    Common_Class.NoEditable(txtPlacaTractor)
                End If
            Case "PlacaRemolque1"
                If bEditable Then
                    Common_Class.Editable(txtPlacaRemolque1)
                Else
                    Common_Class.NoEditable(txtPlacaRemolque1)
                End If
            Case "PlacaRemolque2"
                If bEditable Then
                    Common_Class.Editable(txtPlacaRemolque2)
                Else
                    Common_Class.NoEditable(txtPlacaRemolque2)
                End If
            Case "NoEcoTractor"
                If bEditable Then
                    Common_Class.Editable(txtNoEcoTractor)
                Else
                    Common_Class.NoEditable(txtNoEcoTractor)
                End If
            Case "NoEcoRemolque1"
                If bEditable Then
                    Common_Class.Editable(txtNoEcoRemolque1)
                Else
                    Common_Class.NoEditable(txtNoEcoRemolque1)
                End If
            Case "NoEcoRemolque2"
                If bEditable Then
                    Common_Class.Editable(txtNoEcoRemolque2)
                Else
                    Common_Class.NoEditable(txtNoEcoRemolque2)
                End If
            Case "NombreOperador"
                If bEditable Then
                    Common_Class.Editable(txtNombreOperador)
                Else
                    Common_Class.NoEditable(txtNombreOperador)
                End If
            Case "Observacion"
                If bEditable Then
                    Common_Class.Editable(txtObs)
                Else
                    Common_Class.NoEditable(txtObs)
                End If
            Case "Nota1"
                If bEditable Then
                    Common_Class.Editable(txtNota1)
                Else
                    Common_Class.NoEditable(txtNota1)
                End If
            Case "Nota2"
                If bEditable Then
                    Common_Class.Editable(txtNota2)
                Else
                    Common_Class.NoEditable(txtNota2)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides the label and inputs of the field named by Campo. The transport-type and unit
    ''' id boxes are resized (22×50 or 1×1) instead of being hidden, and IniciaCamposGrid later
    ''' detects them with TamanoVisible rather than Visible.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoCita As ConfiguracionDocumentoCita_Class, ByVal bVisible As Boolean)

        Select Case _ConfiguracionDocumentoCita.Campo
            Case "IDTipoTransporte"
                lblTipoTransporte.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtIDTipoTransporte, 22, 50)
                Else
                    Common_Class.CambioTamano(txtIDTipoTransporte, 1, 1)
                End If
                txtNombreTipoTransporte.Visible = bVisible
                cmdTipoTransporte.Visible = bVisible
            Case "IDUnidadTransporte"
                lblUnidadTransporte.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtIDUnidadTransporte, 22, 50)
                Else
                    Common_Class.CambioTamano(txtIDUnidadTransporte, 1, 1)
                End If
                txtNombreUnidadTransporte.Visible = bVisible
                cmdUnidadTransporte.Visible = bVisible
            Case "IDOrigen"
                lblOrigen.Visible = bVisible
                txtIDOrigen.Visible = bVisible
                txtNombreOrigen.Visible = bVisible
                cmdOrigen.Visible = bVisible
            Case "IDDestino"
                lblDestino.Visible = bVisible
                txtIDDestino.Visible = bVisible
                txtNombreDestino.Visible = bVisible
                cmdDestino.Visible = bVisible
            Case "PlacaTractor"
                lblPlacaTractor.Visible = bVisible
                txtPlacaTractor.Visible = bVisible
            Case "PlacaRemolque1"
                lblPlacaRemolque1.Visible = bVisible
                txtPlacaRemolque1.Visible = bVisible
            Case "PlacaRemolque2"
                lblPlacaRemolque2.Visible = bVisible
                txtPlacaRemolque2.Visible = bVisible
            Case "NoEcoTractor"
                lblNoEcoTractor.Visible = bVisible
                txtNoEcoTractor.Visible = bVisible
            Case "NoEcoRemolque1"
                lblNoEcoRemolque1.Visible = bVisible
                txtNoEcoRemolque1.Visible = bVisible
            Case "NoEcoRemolque2"
                lblNoEcoRemolque2.Visible = bVisible
                txtNoEcoRemolque2.Visible = bVisible
            Case "NombreOperador"
                lblNombreOperador.Visible = bVisible
                txtNombreOperador.Visible = bVisible
            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible
            Case "Nota1"
                lblNota1.Visible = bVisible
                txtNota1.Visible = bVisible
            Case "Nota2"
                lblNota2.Visible = bVisible
                txtNota2.Visible = bVisible
        End Select
    End Sub

    ''' <summary>
    ''' Reads the field configuration rows for entity "Cita" and applies them one by one. A row with
    ''' Visible = "SI" shows the field; any other value hides it. In Agrega mode editability comes
    ''' from Editable and a non-empty default is applied. In Modifica mode editability comes from
    ''' Modificable and the loaded values are kept. Section headings are hidden afterwards when all
    ''' their fields are hidden.
    ''' </summary>
    Private Sub IniciaCamposGrid(ByVal iTipoInicia As Integer)
        Dim ConfiguracionDocumentoCita As New ConfiguracionDocumentoCita_Class, dtsConfiguracionDocumentoCita As DataSet
        Dim dtConfiguracionDocumentoCita As DataTable, iContRows As Integer = 0

        ' The configuration is looked up with the warehouse, company and reception type from the
        ' query string, not from the text boxes or the session company. Page_Load runs this before
        ' InicializaForma has filled those boxes.
        ConfiguracionDocumentoCita.IDBodega = Page.Request.QueryString.Get("IDBodega")
        ConfiguracionDocumentoCita.IDCompania = Page.Request.QueryString.Get("IDCompania")
        ConfiguracionDocumentoCita.IDTipoRecepcion = Page.Request.QueryString.Get("IDTipoRecepcion")
        ConfiguracionDocumentoCita.Entidad = "Cita"
        dtsConfiguracionDocumentoCita = ConfiguracionDocumentoCita.SeleccionaBuscaGeneral
        If ConfiguracionDocumentoCita.Err Then
            Common_Class.DisplayError(Me, ConfiguracionDocumentoCita.ErrorStr, False)
        Else
            dtConfiguracionDocumentoCita = dtsConfiguracionDocumentoCita.Tables(0)
            If dtConfiguracionDocumentoCita.Rows.Count > 0 Then
                For Each drdConfiguracionDocumentoCita As DataRow In dtConfiguracionDocumentoCita.Rows
                    ConfiguracionDocumentoCita.Campo = dtConfiguracionDocumentoCita.Rows(iContRows).Item("Campo")
                    ConfiguracionDocumentoCita.Visible = dtConfiguracionDocumentoCita.Rows(iContRows).Item("Visible")
                    ConfiguracionDocumentoCita.Editable = dtConfiguracionDocumentoCita.Rows(iContRows).Item("Editable")
                    ConfiguracionDocumentoCita.Modificable = dtConfiguracionDocumentoCita.Rows(iContRows).Item("Modificable")
                    ' A database null default becomes Nothing, so the "<> Nothing" test below
                    ' skips ValorCamposGrid for it and for an empty string.
                    ConfiguracionDocumentoCita.ValorDefault = IIf(dtConfiguracionDocumentoCita.Rows(iContRows).IsNull("ValorDefault"), Nothing, dtConfiguracionDocumentoCita.Rows(iContRows).Item("ValorDefault"))
                    If ConfiguracionDocumentoCita.Visible = "SI" Then
                        VisibleCamposGrid(ConfiguracionDocumentoCita, True)
                        If iTipoInicia = TipoInicia.Agrega Then
                            If ConfiguracionDocumentoCita.Editable = "NO" Then
                                EditableCamposGrid(ConfiguracionDocumentoCita, False)
                            Else
                                EditableCamposGrid(ConfiguracionDocumentoCita, True)
                            End If
                            If ConfiguracionDocumentoCita.ValorDefault <> Nothing Then
                                ValorCamposGrid(ConfiguracionDocumentoCita)
                            End If
                        Else
                            If ConfiguracionDocumentoCita.Modificable = "NO" Then
                                EditableCamposGrid(ConfiguracionDocumentoCita, False)
                            Else
                                EditableCamposGrid(ConfiguracionDocumentoCita, True)
                            End If
                        End If
                    Else
                        VisibleCamposGrid(ConfiguracionDocumentoCita, False)
                    End If
                    iContRows = iContRows + 1
                Next
            End If
            ' The transport heading is tested with TamanoVisible because VisibleCamposGrid only
            ' shrinks these two id boxes and never sets Visible to False on them.
            If Common_Class.TamanoVisible(txtIDTipoTransporte) = False And Common_Class.TamanoVisible(txtIDUnidadTransporte) = False Then
                lblTransporte.Visible = False
            End If
            If txtIDOrigen.Visible = False And txtIDDestino.Visible = False Then
                lblDatosCita.Visible = False
            End If
            If txtPlacaTractor.Visible = False And txtPlacaRemolque1.Visible = False And txtPlacaRemolque2.Visible = False And _
               txtNombreOperador.Visible = False And txtNoEcoTractor.Visible = False And txtNoEcoRemolque1.Visible = False And _
               txtNoEcoRemolque2.Visible = False Then
                lblDatosTransporte.Visible = False
            End If
            If txtObs.Visible = False And txtNota1.Visible = False And txtNota2.Visible = False Then
                lblObsNotas.Visible = False
            End If
        End If
        ConfiguracionDocumentoCita = Nothing
    End Sub

    ''' <summary>
    ''' Reads the appointment key that EscribeValores saved for this user and page. It is used when
    ''' the query string carries no key, for example when coming back from a sub-page.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim VariablesPC As New VariablesPC_Class

        txtIDCitaTransporte.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCitaTransporte")
        If VariablesPC.Err Then
            Common_Class.DisplayError(Me, VariablesPC.ErrorStr, False)
        End If
        VariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' A key in the query string wins over the saved one. The code checks only whether the query
    ''' value is Nothing.
    ''' </summary>
    Private Sub RevisaValores()
        If Page.Request.QueryString.Get("IDCitaTransporte") <> Nothing Then
            txtIDCitaTransporte.Text = Page.Request.QueryString.Get("IDCitaTransporte")
        Else
            ObtieneValores()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request. A failed access check sends the user to the invalid-access page.
    ''' Otherwise the same check with an extra trailing argument 2 decides whether the Aceptar
    ''' button is shown. On a postback the security cookie is removed first.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13, 2)
        End If

        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Builds the form only on the first request. The key chooses the branch: any value other than
    ''' "0", including an empty one, takes the edit branch, with configuration, locking, loading and
    ''' then restore from the caller. A new appointment is cleared, configured for entry, and then
    ''' filled from the caller.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles MyBase.Load, Me.Load
        'Put user code to initialize the page here
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            RevisaValores()
            If txtIDCitaTransporte.Text <> "0" Then
                ' The configuration is applied before refreshCampos and InicializaForma, so the
                ' edit-mode lock states are in place before the data is loaded.
                IniciaCamposGrid(1)
                InhabilitaModifica()
                cmdAceptar.Value = "Modificar"
                refreshCampos()
                InicializaForma()
            Else
                Inicializa()
                IniciaCamposGrid(0)
                InicializaForma()
            End If
        End If
        'elimino botones sin funcionalidad
        cmdDoctoSalida.Visible = False
        ' Runs on every request, so the period description follows whatever period id is now in
        ' the box, for example one restored after the dock page.
        If txtIDPeriodoCita.Text <> Nothing Then
            txtPeriodo.Text = PeriodoCita_Class.readIndex(txtIDPeriodoCita.Text)
        End If
    End Sub

    ''' <summary>
    ''' Opens dock/period selection only for a date that is not in the past. It saves the form first
    ''' so that InicializaForma can restore it on return, then passes warehouse, company, reception
    ''' type, date and transport type in the query string.
    ''' </summary>
    Private Sub cmdAnden_ServerClick(sender As Object, e As EventArgs) Handles cmdAnden.ServerClick
        If ValidaFechaHoy() = True Then
            If EscribeValores() Then
                Response.Redirect("/LORSANIX/Cita/cit_PeriodoCitaAnden.aspx?IDBodega=" & txtIDBodega.Text & "&IDCompania=" & txtIDCompania.Text & "&IDTipoRecepcion=" & txtIDTipoRecepcion.Text & "&FechaCita=" & txtFechaCita.Text & "&IDTipoTransporte=" & txtIDTipoTransporte.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The document type is set before EscribeValores so that the saved TipoDocumento is
    ''' DocumentoEntrada (1). An existing appointment opens the page that edits its linked documents
    ''' by key; a new one opens the document picker with only warehouse and origin.
    ''' </summary>
    Private Sub cmdDoctoEntrada_ServerClick(sender As Object, e As EventArgs) Handles cmdDoctoEntrada.ServerClick
        txtTipoDocumento.Text = TipoDocumento.DocumentoEntrada
        If EscribeValores() Then
            If txtIDCitaTransporte.Text <> "0" Then
                Response.Redirect("/LORSANIX/Cita/cit_DocumentoIngresoCita.aspx?IDBodega=" & txtIDBodega.Text & "&IDCitaTransporte=" & txtIDCitaTransporte.Text & "&IDOrigen=" & txtIDOrigen.Text)
            Else
                Response.Redirect("/LORSANIX/Cita/cit_DocumentoIngreso.aspx?IDBodega=" & txtIDBodega.Text & "&IDOrigen=" & txtIDOrigen.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the entry-document button, with document type DocumentoSalida (2). Page_Load
    ''' hides this button on every request.
    ''' </summary>
    Private Sub cmdDoctoSalida_ServerClick(sender As Object, e As EventArgs) Handles cmdDoctoSalida.ServerClick
        txtTipoDocumento.Text = TipoDocumento.DocumentoSalida
        If EscribeValores() Then
            Response.Redirect("/LORSANIX/Cita/cita_DocumentoSalida.aspx?IDBodega=" & txtIDBodega.Text)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, with document type Embarque (3) and only the warehouse passed on.
    ''' </summary>
    Private Sub cmdEmbarque_ServerClick(sender As Object, e As EventArgs) Handles cmdEmbarque.ServerClick
        txtTipoDocumento.Text = TipoDocumento.Embarque
        If EscribeValores() Then
            Response.Redirect("/LORSANIX/Cita/cit_Embarque.aspx?IDBodega=" & txtIDBodega.Text)
        End If
    End Sub

    ''' <summary>
    ''' Validates the form and saves it. A period must be chosen, and a non-empty date must pass
    ''' ValidaFecha. Without dock assignment the appointment covers the whole day. The date must not
    ''' be in the past and must be a working day. With AndAlso, the working-day lookup runs only if
    ''' the date check passes.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(sender As Object, e As EventArgs) Handles cmdAceptar.ServerClick
        Dim bValidaFechaCita As Boolean = True

        If txtIDPeriodoCita.Text = Nothing Then
            Common_Class.DisplayError(Me, "Introduzca el horario de la cita.", False)
        Else
            If txtFechaCita.Text <> Nothing Then
                bValidaFechaCita = ValidaFecha(txtFechaCita.Text.Trim)
            End If
            If bValidaFechaCita Then
                ' With AsignaAnden = "NO", start is day D at 00:00:00 and end is D plus one day at
                ' 00:00:00. With any other value, the start and end already in the boxes are used
                ' as they are.
                If txtAsignaAnden.Text = "NO" Then
                    txtFechaHoraInicio.Text = AgregaHoraAFecha(ConvierteFecha(txtFechaCita.Text.Trim), 0, 0, 0)
                    txtFechaHoraFin.Text = DateAdd(DateInterval.Day, 1, AgregaHoraAFecha(ConvierteFecha(txtFechaHoraInicio.Text), 0, 0, 0))
                End If
                If (ValidaFechaHoy() = True) AndAlso (ValidaFechaLaborable() = True) Then
                    Actualiza()
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de la cita es incorrecta", False)
            End If
        End If
    End Sub

    Private Sub cmdBorrar_ServerClick(sender As Object, e As EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    Private Sub cmdUnidadTransporte_ServerClick(sender As Object, e As EventArgs) Handles cmdUnidadTransporte.ServerClick

    End Sub

    ''' <summary>
    ''' Re-sends the appointment PDF to the origin's email address with the subject and body "Copia
    ''' Folio Cita: &lt;key&gt;". It works only for a saved appointment; a key of "0" stops with a
    ''' message. Errors are shown as a message instead of being raised.
    ''' </summary>
    Private Sub cmdMandaMail_ServerClick(sender As Object, e As EventArgs) Handles cmdMandaMail.ServerClick
        Dim Origen As Origen_Class
        Dim Cita As Cita_Class
        Dim sRemitente As String
        Dim sAsunto As String
        Dim sMensaje As String
        Dim sFilePDF As String

        ' With Or both tests are evaluated. The key box is compared with "0" as text, as
        ' everywhere else on the page.
        If IsNothing(txtIDCitaTransporte.Text) = True Or txtIDCitaTransporte.Text = "0" Then
            Common_Class.DisplayError(Me, "Es necesario generar la cita.", False)
            Exit Sub
        End If
        Origen = New Origen_Class
        Cita = New Cita_Class
        sAsunto = "Copia Folio Cita: " & txtIDCitaTransporte.Text
        sMensaje = "Copia Folio Cita: " & txtIDCitaTransporte.Text
        Try
            Cita.IDBodega = txtIDBodega.Text
            Cita.IDCitaTransporte = txtIDCitaTransporte.Text
            sFilePDF = Cita.GenerarPDFCita()
            Origen.IDOrigen = txtIDOrigen.Text
            Origen.SeleccionaProceso()
            sRemitente = Origen.CorreoElectronico
            Common_Class.MandaMail(sRemitente, sAsunto, sMensaje, txtIDCitaTransporte.Text & ".pdf")
            Origen = Nothing
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            Common_Class.DisplayMsg(Me, "Citas", _ErrorStr, False)
        Finally
            Origen = Nothing
        End Try
    End Sub
End Class
