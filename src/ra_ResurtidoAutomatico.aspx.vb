' Drives an RF-terminal replenishment workflow as a chain of mobile forms: station and container
' entry, fetching a task, confirming the origin location, entering the quantity, confirming the
' destination and confirming the drop. Page fields last for one request only, so progress lives in
' the user's VariablesRF values (FormaActual, IDTarea, TipoUbicacion, TipoProceso and others),
' which each step reads again and rewrites. On the first request, Page_Load checks permissions and
' then either resumes the step named by FormaActual through _ActivaForma or starts the run chosen
' by TipoProceso. Each command handler checks _ValidaForma, validates input, calls Resurtido_Class
' and records the next form; failures land on frmError.
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.MobileControls
Imports System.Data
''' <summary>
''' Steps are switched by assigning ActiveForm. Each Panel*.Content.FindControl call below reaches a
''' control placed inside one of those forms, and the result is assigned to the declared control
''' type.
''' </summary>
Public Class ra_ResurtidoAutomatico
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Working copy of the current task's values for one request only. Most methods first refill
    ''' the members they need from VariablesRF, because the structure starts empty on every
    ''' postback.
    ''' </summary>
    Private Structure EstructuraDatosResurtido
        Dim IDBodega As Long
        Dim YaResurtio As String
        Dim TipoResurtido As String 'SIMPLE o PROCESO
        Dim IDUbicacion As Long
        Dim nRegistros As Integer
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim IDTarea As String
        Dim TipoUbicacion As String
        Dim IDUbicacionOrigen As Long
        Dim IDUbicacionDestino As Long
        Dim IDConjunto As String
        ''' <summary>
        ''' After _ValidaDatosResurtido, both quantities are in converted units, already multiplied
        ''' by the stored FactorConversionCantidad.
        ''' </summary>
        Dim CantidadATomar As Double
        Dim CantidadTomada As Double
        Dim IDTipoReposicion As Integer
        Dim IDRol As Integer
        Dim IDEstadoTarea As Integer
        Dim IDEstacion As Integer
        Dim IDEstacionOrigen As Integer
        ''' <summary>
        ''' Holds the container policy read from configuration. The code treats "SI" and "OB" as
        ''' asking for a container, and only "OB" makes a blank container entry an error.
        ''' </summary>
        Dim UtilizarContenedor As String
        Dim IDContenedor As String
    End Structure
    ''' <summary>
    ''' Shared by the methods called within one request. For example, _ValidaContenedor and
    ''' _ValidaEstacion fill UtilizarContenedor, and the click handler that called them reads it
    ''' right after.
    ''' </summary>
    Private _DatosResurtido As EstructuraDatosResurtido
    ''' <summary>
    ''' Product and quantity data for the task, filled by AsignaProductoResurtido or
    ''' ObtieneDatosTarea. It is Nothing at the start of each request, which is what makes
    ''' _ActivafrmSolicitaResurtido load it when a step is resumed.
    ''' </summary>
    Private _DatosResurtir As DatosResurtir_Class

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Walks the request parameter keys from index 0 and concatenates every key that begins with
    ''' "_ctl" (InStr returns 1 only for a match at the start). It stops after the last key, or
    ''' right after the ASP.NET_SessionId key has been examined. For keys "_ctl0:a", "x", "_ctl1:b",
    ''' "ASP.NET_SessionId", "_ctl2" the result is "_ctl0:a_ctl1:b"; with no match it returns
    ''' Nothing.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim _Num As Double = 0
        Dim _NombreForma As String = Nothing
        Dim _Cadena As String = Nothing
        Do
            _NombreForma = Page.Request.Params.Keys(_Num)
            If InStr(_NombreForma, "_ctl") = 1 Then _Cadena &= _NombreForma
            _Num += 1
        Loop Until _Num >= Page.Request.Params.Count Or _NombreForma = "ASP.NET_SessionId"
        Return _Cadena
    End Function

    ''' <summary>
    ''' Finds the conjunto that holds the container and saves its location as readable text in the
    ''' UbicacionContenedor variable. cmdCancelaUbicacionDestino_Click later shows that text so the
    ''' operator can put the container back. Only the first row is used; with no row or a lookup
    ''' error, nothing is written.
    ''' </summary>
    Private Sub _ObtieneUbicacionContenedor(ByVal IDContenedor As String)
        Dim _Conjunto As New Conjunto_Class
        Dim _VariableRF As New VariablesRF_Class
        Dim _Ubic As String
        Dim _ds As DataSet
        Dim _dt As DataTable
        Dim _dr As DataRow
        Dim _Ubicacion As New Ubicacion_Class

        _Conjunto.IDContenedor = IDContenedor
        _ds = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)
        If Not _Conjunto.Err Then
            _dt = _ds.Tables(0)
            If _dt.Rows.Count > 0 Then
                _dr = _dt.Rows(0)
                _Ubicacion.IDSector = _dr("IDSector")
                _Ubicacion.IDPasillo = _dr("IDPasillo")
                _Ubicacion.IDLado = _dr("IDLado")
                _Ubicacion.PosX = _dr("PosX")
                _Ubicacion.PosY = _dr("PosY")
                ' IIf evaluates both arguments, but the DBNull check makes it pick Nothing, so a
                ' missing name never reaches NombreUbicacion as DBNull.
                _Ubicacion.NombreUbicacion = IIf(_dr.IsNull("NombreUbicacion"), Nothing, _dr("NombreUbicacion"))
                ' Builds text such as "Sec:2 Pas:B Lado:1 X,Y:4,3" from the location fields of
                ' that row.
                _Ubic = "Sec:" & _Ubicacion.IDSector.ToString & " Pas:" & _Ubicacion.IDPasillo
                _Ubic &= " Lado:" & _Ubicacion.IDLado.ToString & " X,Y:" & _Ubicacion.PosX.ToString & "," & _Ubicacion.PosY.ToString
                _VariableRF.Escribe(User.Identity.Name, "UbicacionContenedor", _Ubic)
            End If
        End If
        ' The DataSet and the table are disposed on every path, including when the lookup failed
        ' or returned no rows.
        If Not _ds Is Nothing Then
            _ds.Dispose()
            _ds = Nothing
        End If
        If Not _dt Is Nothing Then
            _dt.Dispose()
            _dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Container check for the placement ("Ubicar") flow. Comparing a string with Nothing in Visual
    ''' Basic treats Nothing as an empty string, so the test means the trimmed entry is not blank.
    ''' On success the container is stored as IDContenedor and its current location text is saved;
    ''' on failure lblErrorMsg holds the reason and the caller shows frmError.
    ''' </summary>
    Private Function _ValidaContenedorUbicar() As Boolean
        Dim _txtIDContenedor As TextBox
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resurtido As New Resurtido_Class
        Dim _Resultado As Boolean

        _Resultado = False
        _txtIDContenedor = PanelSolicitaContenedor.Content.FindControl("txtIDContenedor")
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If Trim(_txtIDContenedor.Text) <> Nothing Then
            ' The warehouse comes from the IDBodega value written by _usuarioBodega when the run
            ' began.
            If _Resurtido.ValidaContenedorAUbicar(User.Identity.Name, _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"), Trim(_txtIDContenedor.Text)) Then
                _Resultado = True
                ' IDContenedor must be stored before _DistribuyeProducto runs, because that method
                ' reads it back from VariablesRF rather than from the text box.
                _VariablesRF.Escribe(User.Identity.Name, "IDContenedor", Trim(_txtIDContenedor.Text))
                _ObtieneUbicacionContenedor(Trim(_txtIDContenedor.Text))
            Else
                _lblError.Text = _Resurtido.ErrorStr
            End If
        Else
            _lblError.Text = "Debe indicar el contenedor a procesar"
        End If
        Return _Resultado
    End Function

    ''' <summary>
    ''' Reads the warehouse configuration and its replenishment priority for the reabasto flows. The
    ''' ByRef argument returns ReabastecerPorEstacion to Page_Load, which uses it to decide whether
    ''' a station must be chosen. That value, the priority string and the container policy are also
    ''' stored for later requests. Returns False with a message when either lookup reports an error.
    ''' </summary>
    Private Function _LeeConfiguracionBodega(ByRef ReabastecePorEstacion As String) As Boolean
        Dim _lblError As Label
        Dim _ConfiguracionBodega As New ConfiguracionBodega_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _PrioridadReabasto As New PrioridadReabasto_Class
        Dim _Resultado As Boolean

        _Resultado = False
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _ConfiguracionBodega.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _ConfiguracionBodega.SeleccionaProceso()
        If _ConfiguracionBodega.Err Then
            _lblError.Text = "Falta Configuración del proceso. " & _ConfiguracionBodega.ErrorStr
            ' Stops before the priority lookup, because IDPrioridadReabasto would come from a
            ' configuration that failed to load.
            Return _Resultado
        End If
        _PrioridadReabasto.IDPrioridadReabasto = _ConfiguracionBodega.IDPrioridadReabasto
        _PrioridadReabasto.SeleccionaProceso()
        If Not _PrioridadReabasto.Err Then
            ReabastecePorEstacion = _ConfiguracionBodega.ReabastecerPorEstacion
            _VariablesRF.Escribe(User.Identity.Name, "ReabastecePorEstacion", ReabastecePorEstacion)
            _VariablesRF.Escribe(User.Identity.Name, "CadenaPrioridad", _PrioridadReabasto.CadenaPrioridad)
            _VariablesRF.Escribe(User.Identity.Name, "UtilizarContenedor", _ConfiguracionBodega.UtilizarContenedorReabasto)
            ' Also set on the field because Page_Load tests _DatosResurtido.UtilizarContenedor in
            ' the same request, right after this call.
            _DatosResurtido.UtilizarContenedor = _ConfiguracionBodega.UtilizarContenedorReabasto
            _Resultado = True
        Else
            _lblError.Text = "Falta Configuración del proceso. " & _PrioridadReabasto.ErrorStr
        End If
        Return _Resultado
    End Function

    ''' <summary>
    ''' Validates the location typed for the container at the end of the placement flow. It must be
    ''' non-blank, numeric and known to Ubicacion_Class for the user's warehouse. On success,
    ''' IDBodega and IDUbicacion are copied into _DatosResurtido for the transfer made by
    ''' cmdAceptaUbicacionCont_Click in the same request.
    ''' </summary>
    Private Function _ValidaUbicacionContenedor() As Boolean
        Dim _lblError As Label
        Dim _txtIDUbicacionCont As TextBox
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _Resultado As Boolean

        _Resultado = False
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _txtIDUbicacionCont = PanelSolicitaUbicacionContenedor.Content.FindControl("txtIDUbicacionCont")
        If Trim(_txtIDUbicacionCont.Text) <> Nothing Then
            If IsNumeric(Trim(_txtIDUbicacionCont.Text)) Then
                _Ubicacion.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
                _Ubicacion.IDUbicacion = Trim(_txtIDUbicacionCont.Text)
                _Ubicacion.SeleccionaProceso()
                If Not _Ubicacion.Err Then
                    _DatosResurtido.IDBodega = _Ubicacion.IDBodega
                    _DatosResurtido.IDUbicacion = _Ubicacion.IDUbicacion
                    _Resultado = True
                Else
                    _lblError.Text = _Ubicacion.ErrorStr
                End If
            Else
                _lblError.Text = "El valor de la ubicación debe ser un valor numérico"
            End If
        Else
            _lblError.Text = "No ha indicado la ubicación para el contenedor"
        End If
        Return _Resultado

    End Function

    ''' <summary>
    ''' Checks the user's role against the option that matches the process type. When the check
    ''' fails, lblMsgAcceso on PanelNoAcceso is filled and Page_Load shows frmNoAcceso.
    ''' </summary>
    Private Function ValidaPermisos() As Boolean
        Dim _Seguridad As New Seguridad_Class
        Dim _lblMsgAcceso As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resultado As Boolean
        Dim _TipoProceso As String

        '******************************************
        ' TRAE EL TIPO DE PROCESO
        If Page.Request.QueryString.Get("TipoProceso") <> Nothing Then
            ' The query string wins, so a fresh start checks the option that was asked for; a
            ' resumed run without the parameter falls back to the TipoProceso stored when the run
            ' began.
            _TipoProceso = Page.Request.QueryString.Get("TipoProceso")
        Else
            _TipoProceso = _VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
        End If

        ' "Reabastecer" and "ReabastecerSimple" each map to their own option. Any other value,
        ' including a blank one, is checked against the automatic resurtido option.
        If _TipoProceso = "Reabastecer" Then
            ' VALIDA EL REABASTO AUTOMÁTICO
            _Resultado = _Seguridad.Valida(User.Identity.Name, Session("Rol"), AplicacionRF_Module.GrupoSistema.RFRadioFrecuencia, _
                                    AplicacionRF_Module.SubGrupoSistema.SistemaOperacion, _
                                    AplicacionRF_Module.OpcionModuloSistema.ReabastecimientoAutomatico, _
                                    AplicacionRF_Module.ModuloSistema.Traspasos)

        ElseIf _TipoProceso = "ReabastecerSimple" Then
            ' VALIDA EL REABASTO SIMPLE
            _Resultado = _Seguridad.Valida(User.Identity.Name, Session("Rol"), AplicacionRF_Module.GrupoSistema.RFRadioFrecuencia, _
                                    AplicacionRF_Module.SubGrupoSistema.SistemaOperacion, _
                                    AplicacionRF_Module.OpcionModuloSistema.ReabastecimientoSimple, _
                                    AplicacionRF_Module.ModuloSistema.Traspasos)
        Else
            ' VALIDA EL RESURTIDO AUTOMÁTICO
            _Resultado = _Seguridad.Valida(User.Identity.Name, Session("Rol"), AplicacionRF_Module.GrupoSistema.RFRadioFrecuencia, _
                                    AplicacionRF_Module.SubGrupoSistema.SistemaOperacion, _
                                    AplicacionRF_Module.OpcionModuloSistema.ResurtidoAutomatico, _
                                    AplicacionRF_Module.ModuloSistema.Traspasos)
        End If

        ' When access is denied and the user still has a URL variable recorded, the message asks
        ' for the role's permissions to be restored so that the open process can be finished.
        If Not _Resultado Then
            _lblMsgAcceso = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
            _lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            _VariablesRF.SeleccionaProceso(User.Identity.Name, "URL")
            If Not _VariablesRF.Err And _VariablesRF.Valor <> Nothing Then
                _lblMsgAcceso.Text &= "Solicite con el administrador del sistema que restablezcan los permisos para el rol "
                _lblMsgAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name + " para el módulo de reabasto automático, "
                _lblMsgAcceso.Text &= " para que se termine el proceso y se restablezca la funcionalidad de la terminal"
            End If
            _VariablesRF = Nothing
            GoTo Salir
        End If

Salir:
        _VariablesRF = Nothing
        _Seguridad = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Moves from picking to placing: it gets the task whose product must now be dropped, then
    ''' shows the destination location form. In the reabasto flows no container is set first;
    ''' otherwise the container stored by _ValidaContenedorUbicar is set on Resurtido_Class. With no
    ''' task left, FormaActual becomes "Menu", so accepting the error returns to the index menu
    ''' through _errorResume and _goBack.
    ''' </summary>
    Private Sub _DistribuyeProducto()
        Dim _lblError As Label
        Dim _Resurtido As New Resurtido_Class
        Dim _VaribalesRF As New VariablesRF_Class
        Dim _TipoProceso As String
        Dim _ExisteTarea As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _TipoProceso = _VaribalesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
        If _TipoProceso = "Reabastecer" Or _TipoProceso = "ReabastecerSimple" Then
            _ExisteTarea = _Resurtido.ObtieneTareaConfirmar(User.Identity.Name, _DatosResurtido.IDTarea)
        Else
            _DatosResurtido.IDContenedor = _VaribalesRF.ObtieneValor(User.Identity.Name, "IDContenedor")
            _Resurtido.IDContenedor = _DatosResurtido.IDContenedor
            _ExisteTarea = _Resurtido.ObtieneTareaConfirmar(User.Identity.Name, _DatosResurtido.IDTarea)
        End If
        If _ExisteTarea Then
            ' IDTarea, FormaActual and TipoUbicacion are saved before the form is shown, so a
            ' later postback or a resume lands on the same destination step.
            _VaribalesRF.Escribe(User.Identity.Name, "IDTarea", _DatosResurtido.IDTarea)
            _VaribalesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
            _VaribalesRF.Escribe(User.Identity.Name, "TipoUbicacion", "Destino")
            ' Set on the field as well, because _ActivafrmSolicitaUbicacion only reads
            ' TipoUbicacion from VariablesRF when the field is empty.
            _DatosResurtido.TipoUbicacion = "Destino"
            _ActivafrmSolicitaUbicacion()

        Else
            _VaribalesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
            _lblError.Text = "Ya no hay producto por distribuir"
            Me.ActiveForm = frmError

        End If
        _VaribalesRF = Nothing
    End Sub

    ''' <summary>
    ''' Ends the picking loop. If nothing was replenished in this run (YaResurtio other than "SI"),
    ''' the user variables are cleared and the menu is shown. Otherwise, with a container recorded
    ''' the container's new location is requested, and without one the picked product is
    ''' distributed.
    ''' </summary>
    Private Sub _TerminaResurtido()
        Dim _VariablesRF As New VariablesRF_Class

        _DatosResurtido.YaResurtio = _VariablesRF.ObtieneValor(User.Identity.Name, "YaResurtio")
        _DatosResurtido.IDContenedor = _VariablesRF.ObtieneValor(User.Identity.Name, "IDContenedor")
        If _DatosResurtido.YaResurtio = "SI" Then
            ' se solicita la ubicación del contenedor
            If _DatosResurtido.IDContenedor <> Nothing Then
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacionContenedor")
                _ActivafrmSolicitaUbicacionContenedor()
            Else
                _DistribuyeProducto()
            End If
        Else
            _goBack()
        End If

    End Sub

    ''' <summary>
    ''' Fetches the next task for the stored warehouse, station, company and origin station, using
    ''' the stored priority string, and starts it through _ResurteProducto. All inputs are reloaded
    ''' from VariablesRF because this runs in a new request.
    ''' </summary>
    Private Sub _ResurteSiguienteTarea()
        Dim _lblError As Label
        Dim _Resurtido As New Resurtido_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _ExisteTarea As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _DatosResurtido.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _DatosResurtido.IDEstacion = _VariablesRF.ObtieneValor(User.Identity.Name, "IDEstacion")
        _DatosResurtido.IDCompania = _VariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")
        _DatosResurtido.IDEstacionOrigen = _VariablesRF.ObtieneValor(User.Identity.Name, "IDEstacionOrigen")

        _Resurtido.CadenaPrioridad = _VariablesRF.ObtieneValor(User.Identity.Name, "CadenaPrioridad")
        ' A company of 0 is passed as False instead of a company id. On this page the stored
        ' IDCompania is written only by _ValidaContenedor.
        If _DatosResurtido.IDCompania = 0 Then
            _ExisteTarea = _Resurtido.ObtenTareaResurtir(User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtido.IDBodega, _DatosResurtido.IDEstacion, False, _DatosResurtido.IDEstacionOrigen)
        Else
            _ExisteTarea = _Resurtido.ObtenTareaResurtir(User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtido.IDBodega, _DatosResurtido.IDEstacion, _DatosResurtido.IDCompania, _DatosResurtido.IDEstacionOrigen)
        End If
        If _ExisteTarea Then
            _VariablesRF.Escribe(User.Identity.Name, "IDTarea", _DatosResurtido.IDTarea)
            _ResurteProducto()
        Else
            ' FormaActual "NoHayTareas" makes a resume go to _TerminaResurtido, so an operator who
            ' already picked something is sent on to distribution.
            _lblError.Text = "No existen tareas de resurtido por el momento"
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "NoHayTareas")
            Me.ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the station linked to the task's origin location equals the second
    ''' argument; _Resurte passes the stored IDEstacionOrigen there. Any exception, such as a
    ''' missing row or a value CInt cannot convert, yields False, so the task is then treated as not
    ''' matching.
    ''' </summary>
    Private Function obtieneEstacionOrigen(ByVal IDTarea As String, ByVal IDUbicacionOrigen As Integer) As Boolean

        Dim DBSQL As New DBNew_Class
        Dim strSQL As String = Nothing
        Try

            strSQL += "SELECT EU.IDEstacion from DetalleTareaResurtido  DT"
            strSQL += " INNER JOIN EstacionUbicacion EU on DT.IDUbicacionOrigen = EU.IDUbicacion"
            ' Single quotes in the task id are doubled so the value stays one SQL string literal.
            strSQL += " Where DT.IDTarea = '" & Replace(IDTarea, "'", "''") & "'"
            If CInt(DBSQL.ObtienePrimerDato(strSQL)) = IDUbicacionOrigen Then
                obtieneEstacionOrigen = True
            Else
                obtieneEstacionOrigen = False

            End If
        Catch ex As Exception
            obtieneEstacionOrigen = False
        End Try

    End Function

    ''' <summary>
    ''' Fetches tasks until one matches the chosen origin station. With a blank container box it
    ''' hands over to _ResurteSiguienteTarea, which takes the next task without a station check.
    ''' Otherwise it counts the open tasks and makes up to that count plus one attempts. Each task
    ''' found is started, then kept if its origin station matches, or released and requeued if not.
    ''' An unmatched end leads to frmError with FormaActual "NoHayTareas".
    ''' </summary>
    Private Sub _Resurte()
        Dim _lblError As Label
        Dim _txtIDContenedor As TextBox
        Dim _txtNaviera As TextBox
        Dim _Resurtido As New Resurtido_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _ExisteTarea As Boolean
        Dim nCantidadTareas As Integer = 0
        Dim nContador As Integer = 0
        Dim DBS As New DBNew_Class
        Dim DBSQL As New DBSql_Class
        Dim iEstaOri As Integer = 0
        Dim _FueProcesada As Boolean
        Dim _IDUsuario As String


        ' The origin station is read once into iEstaOri for the match test, so resetting
        ' _DatosResurtido.IDEstacionOrigen inside the loop does not change what a task is compared
        ' with.
        iEstaOri = _VariablesRF.ObtieneValor(User.Identity.Name, "IDEstacionOrigen")
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _txtIDContenedor = PanelSolicitaContenedor.Content.FindControl("txtIDContenedor")
        _txtNaviera = PanelSeleccionEstacionOrigen.Content.FindControl("txtEstacionOrigen")

        _DatosResurtido.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
        _DatosResurtido.IDEstacion = _VariablesRF.ObtieneValor(User.Identity.Name, "IDEstacion")
        _DatosResurtido.IDEstacionOrigen = _VariablesRF.ObtieneValor(User.Identity.Name, "IDEstacionOrigen")

        _DatosResurtido.IDCompania = _VariablesRF.ObtieneValor(User.Identity.Name, "IDCompania")
        _Resurtido.CadenaPrioridad = _VariablesRF.ObtieneValor(User.Identity.Name, "CadenaPrioridad")

        ' A blank container entry skips the station loop entirely and starts a single task.
        If _txtIDContenedor.Text = Nothing Then
            _ResurteSiguienteTarea()
            Exit Sub
        End If


        ' The number of tasks in states up to 4 for the warehouse bounds the loop, so it cannot
        ' cycle without end through tasks that keep being requeued.
        nCantidadTareas = DBS.ObtienePrimerDato("select count(*) 'count' from DetalleTareaResurtido where IDEstadoTarea <= 4 and IDBodega = '" & _DatosResurtido.IDBodega & "'")

        ' nContador runs from 0 to nCantidadTareas inclusive: with 2 open tasks there are three
        ' attempts, at 0, 1 and 2.
        Do While nContador <= nCantidadTareas


            If _DatosResurtido.IDCompania = 0 Then
                _ExisteTarea = _Resurtido.ObtenTareaResurtir(User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtido.IDBodega, _DatosResurtido.IDEstacion, False, _DatosResurtido.IDEstacionOrigen)
            Else
                _ExisteTarea = _Resurtido.ObtenTareaResurtir(User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtido.IDBodega, _DatosResurtido.IDEstacion, _DatosResurtido.IDCompania, _DatosResurtido.IDEstacionOrigen)
            End If


            If _ExisteTarea Then
                _VariablesRF.Escribe(User.Identity.Name, "IDTarea", _DatosResurtido.IDTarea)
                ' _ResurteProducto runs before the station test, so the task is already processed
                ' and the origin form already chosen. A mismatch is then released with
                ' LiberaYEncola, and a later branch sets the form again.
                _ResurteProducto()

                If obtieneEstacionOrigen(_DatosResurtido.IDTarea, iEstaOri) Then
                    Exit Do

                Else
                    _Resurtido.LiberaYEncola(_DatosResurtido.IDTarea)
                    _ExisteTarea = False
                    ' _FueProcesada is set only when the last attempt found a task with the wrong
                    ' station. For example, with a count of 2, a mismatch at nContador 2 selects
                    ' the station-combination message below.
                    If nContador = nCantidadTareas Then
                        _FueProcesada = True
                    End If
                End If
            Else
                ' When no task is returned, later attempts ask with origin station 0.
                _DatosResurtido.IDEstacionOrigen = 0
            End If

            nContador += 1
        Loop

        ' _ExisteTarea is True here only after an Exit Do on a matching task, since a mismatch
        ' clears it and a failed fetch leaves it False.
        If Not _ExisteTarea Then
            _IDUsuario = _VariablesRF.IDUsuario

            If _FueProcesada Then ' No hay tareas para la combinacion de estaciones
                _lblError.Text = "No existen mas tareas de resurtido para la combinación de Estación Destino/Origen indicada"
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "NoHayTareas")
                Me.ActiveForm = frmError

            Else
                ' Without a station mismatch on the last attempt, an error reported by
                ' Resurtido_Class is shown in preference to the plain no-tasks message.
                If _Resurtido.Err Then
                    _lblError.Text = _Resurtido.ErrorStr
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "NoHayTareas")
                    Me.ActiveForm = frmError
                Else
                    _lblError.Text = "No existen tareas de resurtido por el momento"
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "NoHayTareas")
                    Me.ActiveForm = frmError

                End If


            End If


        End If

    End Sub

    ''' <summary>
    ''' Fills the confirmation form from _DatosResurtir, which _ObtieneDatosTarea must have loaded.
    ''' Each group of labels is hidden when its value equals Nothing; for numeric members that is
    ''' the value 0, so a CantidadATomar of 0 hides the quantity line too.
    ''' </summary>
    Private Sub _MuestraDatosConfirmacion()
        Dim _lblProducto As Label
        Dim _lblProductoID As Label
        Dim _lblProductoDesc As Label
        Dim _lblLote As Label
        Dim _lblLoteDesc As Label
        Dim _lblCalidad As Label
        Dim _lblCalidadDesc As Label
        Dim _lblCajaXConjunto As Label
        Dim _lblCajaXConjuntoDesc As Label
        Dim _lblUnidadXCaja As Label
        Dim _lblUnidadXCajaDesc As Label
        Dim _lblCantidad As Label
        Dim _lblCantidadDesc As Label
        Dim _lblCantidadCajas As Label
        Dim _lblCantidadCajasDesc As Label
        Dim _lblUnidades As Label
        Dim _lblUnidadesDesc As Label
        Dim _VariablesRF As New VariablesRF_Class

        _lblProducto = PanelConfirmaResurtido.Content.FindControl("lblProductoPS")
        _lblProductoID = PanelConfirmaResurtido.Content.FindControl("lblProductoIDPS")
        _lblProductoDesc = PanelConfirmaResurtido.Content.FindControl("lblProductoDescPS")
        _lblLote = PanelConfirmaResurtido.Content.FindControl("lblLotePS")
        _lblLoteDesc = PanelConfirmaResurtido.Content.FindControl("lblLoteDescPS")
        _lblCalidad = PanelConfirmaResurtido.Content.FindControl("lblCalidadPS")
        _lblCalidadDesc = PanelConfirmaResurtido.Content.FindControl("lblCalidadDescPS")
        _lblCajaXConjunto = PanelConfirmaResurtido.Content.FindControl("lblCajaXConjuntoPS")
        _lblCajaXConjuntoDesc = PanelConfirmaResurtido.Content.FindControl("lblCajaXConjuntoDescPS")
        _lblUnidadXCaja = PanelConfirmaResurtido.Content.FindControl("lblUnidadXCajaPS")
        _lblUnidadXCajaDesc = PanelConfirmaResurtido.Content.FindControl("lblUnidadXCajaDescPS")
        _lblCantidad = PanelConfirmaResurtido.Content.FindControl("lblCantidadPS")
        _lblCantidadDesc = PanelConfirmaResurtido.Content.FindControl("lblCantidadDescPS")
        _lblCantidadCajas = PanelConfirmaResurtido.Content.FindControl("lblCantidadCajasPS")
        _lblCantidadCajasDesc = PanelConfirmaResurtido.Content.FindControl("lblCantidadCajasDescPS")
        _lblUnidades = PanelConfirmaResurtido.Content.FindControl("lblUnidadesPS")
        _lblUnidadesDesc = PanelConfirmaResurtido.Content.FindControl("lblUnidadesDescPS")

        If _DatosResurtir.IDProducto = Nothing Then
            _lblProducto.Visible = False
            _lblProductoID.Visible = False
            _lblProductoDesc.Visible = False
            _lblProductoID.Text = Nothing
            _lblProductoDesc.Text = Nothing
        Else
            _lblProducto.Visible = True
            _lblProductoID.Visible = True
            _lblProductoDesc.Visible = True
            _lblProductoID.Text = _DatosResurtir.IDProducto
            _lblProductoDesc.Text = _DatosResurtir.NombreProducto
        End If

        If _DatosResurtir.Lote = Nothing Then
            _lblLote.Visible = False
            _lblLoteDesc.Visible = False
            _lblLoteDesc.Text = Nothing
        Else
            _lblLote.Visible = True
            _lblLoteDesc.Visible = True
            ' The caption label itself is replaced with IDTipoLote, so the lot line reads as the
            ' lot type followed by the lot.
            _lblLote.Text = _DatosResurtir.IDTipoLote
            _lblLoteDesc.Text = _DatosResurtir.Lote
        End If


        If _DatosResurtir.IDEstadoCalidad = Nothing Then
            _lblCalidad.Visible = False
            _lblCalidadDesc.Visible = False
            _lblCalidadDesc.Text = Nothing
        Else
            _lblCalidad.Visible = True
            _lblCalidadDesc.Visible = True
            _lblCalidadDesc.Text = _DatosResurtir.NombreEstadoCalidad
        End If


        If _DatosResurtir.CajaXConjunto = Nothing Then
            _lblCajaXConjunto.Visible = False
            _lblCajaXConjuntoDesc.Visible = False
            _lblCajaXConjuntoDesc.Text = Nothing
        Else
            _lblCajaXConjunto.Visible = True
            _lblCajaXConjuntoDesc.Visible = True
            _lblCajaXConjuntoDesc.Text = _DatosResurtir.CajaXConjunto
        End If

        If _DatosResurtir.UnidadXCaja = Nothing Then
            _lblUnidadXCaja.Visible = False
            _lblUnidadXCajaDesc.Visible = False
            _lblUnidadXCajaDesc.Text = Nothing
        Else
            _lblUnidadXCaja.Visible = True
            _lblUnidadXCajaDesc.Visible = True
            _lblUnidadXCajaDesc.Text = _DatosResurtir.UnidadXCaja
        End If

        If _DatosResurtir.CantidadATomar = Nothing Then
            _lblCantidad.Visible = False
            _lblCantidadDesc.Visible = False
            _lblCantidadDesc.Text = Nothing
        Else
            _lblCantidad.Visible = True
            _lblCantidadDesc.Visible = True
            _lblCantidadDesc.Text = _DatosResurtir.CantidadATomar
        End If

        If _DatosResurtir.CantidadCajas = Nothing Then
            _lblCantidadCajas.Visible = False
            _lblCantidadCajasDesc.Visible = False
            _lblUnidades.Visible = False
            _lblUnidadesDesc.Visible = False
        Else
            _lblCantidadCajas.Visible = True
            _lblCantidadCajasDesc.Visible = True
            _lblUnidades.Visible = True
            _lblUnidadesDesc.Visible = True
            ' Str puts a leading space before non-negative numbers: CantidadCajas 3 with
            ' UnidadesXCaja 12 displays as " 3 ( 12 unidades por caja)".
            _lblCantidadCajasDesc.Text = Str(_DatosResurtir.CantidadCajas)
            _lblCantidadCajasDesc.Text &= " (" & Str(_DatosResurtir.UnidadesXCaja)
            _lblCantidadCajasDesc.Text &= " unidades por caja)"
            _lblUnidadesDesc.Text = Str(_DatosResurtir.CantidadPiezas)
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Loads the task's product data into a new DatosResurtir_Class for the confirmation form. It
    ''' needs _DatosResurtido.IDTarea set first, and it returns False with the error text when
    ''' Resurtido_Class reports an error.
    ''' </summary>
    Private Function _ObtieneDatosTarea() As Boolean
        Dim _lblError As Label
        Dim _Resultado As Boolean
        Dim _Resurtido As New Resurtido_Class

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _Resultado = False
        _DatosResurtir = New DatosResurtir_Class
        _Resurtido.ObtieneDatosTarea(_DatosResurtido.IDTarea, _DatosResurtir)
        If Not _Resurtido.Err Then
            _Resultado = True
        Else
            _lblError.Text = _Resurtido.ErrorStr
        End If
        Return _Resultado
    End Function


    ''' <summary>
    ''' Each _Activafrm method clears the form's entry box before showing it, so a value typed for
    ''' an earlier step is not posted again.
    ''' </summary>
    Private Sub _ActivafrmSolicitaUbicacionContenedor()
        Dim _txtIDUbicacionCont As TextBox

        _txtIDUbicacionCont = PanelSolicitaUbicacionContenedor.Content.FindControl("txtIDUbicacionCont")
        _txtIDUbicacionCont.Text = Nothing
        ActiveForm = frmSolicitaUbicacionContenedor
    End Sub

    ''' <summary>
    ''' Used after a destination station is accepted, when the company configuration asks for an
    ''' origin station.
    ''' </summary>
    Private Sub _ActivafrmSeleccionEstacionOrigen()
        Dim _txtLocalidad As TextBox
        _txtLocalidad = PanelSeleccionEstacionOrigen.Content.FindControl("txtEstacionOrigen")
        _txtLocalidad.Text = Nothing
        ActiveForm = frmSeleccionEstacionOrigen
    End Sub

    Private Sub _ActivafrmSeleccionEstacion()
        Dim _txtLocalidad As TextBox
        _txtLocalidad = PanelSeleccionEstacion.Content.FindControl("txtEstacion")
        _txtLocalidad.Text = Nothing
        ActiveForm = frmSeleccionEstacion
    End Sub

    ''' <summary>
    ''' One form serves both flows. In the reabasto flows cmdAceptaContenedor is shown, which leads
    ''' to _Resurte to pick tasks. Otherwise cmdAceptaContenedorUbicar is shown, which leads to
    ''' _DistribuyeProducto to place the container's product. The title text follows the same
    ''' choice.
    ''' </summary>
    Private Sub _ActivafrmSolicitaContenedor()
        Dim _txtIDContenedor As TextBox
        Dim _cmdAceptaContenedor As Command
        Dim _cmdAceptaContenedorUbicar As Command
        Dim _lblTituloSolicitaContenedor As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _TipoProceso As String

        _txtIDContenedor = PanelSolicitaContenedor.Content.FindControl("txtIDContenedor")
        _cmdAceptaContenedor = PanelSolicitaContenedor.Content.FindControl("cmdAceptaContenedor")
        _cmdAceptaContenedorUbicar = PanelSolicitaContenedor.Content.FindControl("cmdAceptaContenedorUbicar")
        _lblTituloSolicitaContenedor = PanelSolicitaContenedor.Content.FindControl("lblTituloSolicitaContenedor")

        _TipoProceso = _VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
        If _TipoProceso = "Reabastecer" Or _TipoProceso = "ReabastecerSimple" Then
            _cmdAceptaContenedor.Visible = True
            _cmdAceptaContenedorUbicar.Visible = False
            _lblTituloSolicitaContenedor.Text = "Surtir"
        Else
            _cmdAceptaContenedor.Visible = False
            _cmdAceptaContenedorUbicar.Visible = True
            _lblTituloSolicitaContenedor.Text = "Ubicar"
        End If
        _txtIDContenedor.Text = Nothing
        ActiveForm = frmSolicitaContenedor
    End Sub

    ''' <summary>
    ''' Reloads IDTarea from VariablesRF when the field is empty, as it is on a resumed request,
    ''' then loads the task data. A load error goes to frmError with the message set by
    ''' _ObtieneDatosTarea.
    ''' </summary>
    Private Sub _ActivafrmConfirmaResurtido()
        Dim _VariablesRF As New VariablesRF_Class
        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
        End If
        If _ObtieneDatosTarea() Then
            _MuestraDatosConfirmacion()
            ActiveForm = frmConfirmaResurtido
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Confirms the drop of the stored task under the stored role. Returns False with the
    ''' Resurtido_Class error text when the confirmation reports an error.
    ''' </summary>
    Private Function _ConfirmaProductoEnUbicacion() As Boolean
        Dim _lblError As Label
        Dim _Resurtido As New Resurtido_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resultado As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _Resultado = False
        _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
        _DatosResurtido.IDRol = _VariablesRF.ObtieneValor(User.Identity.Name, "IDRol")
        _Resurtido.ConfirmaResurtido(User.Identity.Name, _DatosResurtido.IDRol, _DatosResurtido.IDTarea)
        If Not _Resurtido.Err Then
            _Resultado = True
        Else
            _lblError.Text = _Resurtido.ErrorStr
        End If
        _VariablesRF = Nothing
        _Resurtido = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Records the quantity picked for the task. It relies on IDConjunto and CantidadTomada having
    ''' been set by _ValidaDatosResurtido earlier in the same request, which is why
    ''' cmdAceptaResurtido_Click calls the validations first. The stored container, when present, is
    ''' set on Resurtido_Class before registering.
    ''' </summary>
    Private Function _RegistraResurtido() As Boolean
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resurtido As New Resurtido_Class
        Dim _Resultado As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _Resultado = False
        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
        End If
        _DatosResurtido.IDRol = _VariablesRF.ObtieneValor(User.Identity.Name, "IDRol")
        If _DatosResurtido.IDContenedor = Nothing Then
            _DatosResurtido.IDContenedor = _VariablesRF.ObtieneValor(User.Identity.Name, "IDContenedor")
        End If
        If _DatosResurtido.IDContenedor <> Nothing Then
            _Resurtido.IDContenedor = _DatosResurtido.IDContenedor
        End If
        _Resurtido.RegistraResurtido(User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtido.IDConjunto, _DatosResurtido.CantidadTomada, _DatosResurtido.IDRol)
        If Not _Resurtido.Err Then
            _Resultado = True
            ' Marking YaResurtio "SI" is what later makes _TerminaResurtido and _CancelaResurtido
            ' go on to distribution instead of back to the menu. The origin location that went
            ' through Aparta when it was confirmed is then handed to LiberaUbicacion.
            _VariablesRF.Escribe(User.Identity.Name, "YaResurtio", "SI")
            LiberaUbicacion(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"), _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionOrigen"))
        Else
            _lblError.Text = _Resurtido.ErrorStr
        End If
        _Resurtido = Nothing
        _VariablesRF = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Loads the conjunto named by _DatosResurtido.IDConjunto into the caller's object so
    ''' _ValidaCantidades can read its Cantidad. Returns False and sets the message when the lookup
    ''' fails.
    ''' </summary>
    Private Function _ObtieneCantidadConjunto(ByRef _Conjunto As Conjunto_Class) As Boolean
        Dim _lblError As Label

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _Conjunto.IDConjunto = _DatosResurtido.IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If _Conjunto.Err Then
            _lblError.Text = _Conjunto.ErrorStr
        End If
        Return Not _Conjunto.Err
    End Function

    ''' <summary>
    ''' Rejects taking more than was requested and, when a pallet was entered, more than that
    ''' conjunto holds. For example, with 60 requested, 36 taken and a conjunto holding 30, the
    ''' check fails; with no conjunto, only 36 against 60 is tested. The requested and taken amounts
    ''' are the converted values from _ValidaDatosResurtido.
    ''' </summary>
    Private Function _ValidaCantidades() As Boolean
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _Resultado As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _Resultado = False
        If _DatosResurtido.IDConjunto <> Nothing Then
            ' If the conjunto lookup fails, the result stays False and carries the lookup's
            ' message.
            If _ObtieneCantidadConjunto(_Conjunto) Then
                If _DatosResurtido.CantidadTomada <= _DatosResurtido.CantidadATomar And _DatosResurtido.CantidadTomada <= _Conjunto.Cantidad Then
                    _Resultado = True
                Else
                    _lblError.Text = "Se intenta resurtir mas producto del que tiene el conjunto o mas de lo que se solicito"
                End If
            End If
        Else
            If _DatosResurtido.CantidadTomada <= _DatosResurtido.CantidadATomar Then
                _Resultado = True
            Else
                _lblError.Text = "Se intenta resurtir mas producto del que se solicito"
            End If
        End If
        Return _Resultado
    End Function

    ''' <summary>
    ''' Reads the pallet and quantity entries of the quantity form. Each is validated only when
    ''' visible, and _MuestraDatosResurtido makes them visible only when the task has a conjunto or
    ''' a quantity. The pallet is checked against the task before the quantity is examined, and the
    ''' first failure leaves its message in lblErrorMsg.
    ''' </summary>
    Private Function _ValidaDatosResurtido() As Boolean
        Dim _txtCantidadConf As TextBox
        Dim _lblPalletConf As Label
        Dim _txtPalletConf As TextBox
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resurtido As New Resurtido_Class
        Dim _Resultado As Boolean

        _Resultado = True
        _txtCantidadConf = PanelSolicitaResurtido.Content.FindControl("txtCantidadConf")
        _lblPalletConf = PanelSolicitaResurtido.Content.FindControl("lblPalletConf")
        _txtPalletConf = PanelSolicitaResurtido.Content.FindControl("txtPalletConf")
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If _txtPalletConf.Visible Then
            If Trim(_txtPalletConf.Text) <> Nothing Then
                _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
                If _Resurtido.ValidaConjuntoResurtido(_DatosResurtido.IDTarea, Trim(_txtPalletConf.Text)) Then
                    _DatosResurtido.IDConjunto = Trim(_txtPalletConf.Text)
                Else
                    _Resultado = False
                    _lblError.Text = _Resurtido.ErrorStr
                End If
            Else
                _Resultado = False
                _lblError.Text = "No ha indicado la tarima a surtir"
            End If
        End If
        If _Resultado Then
            If _txtCantidadConf.Visible Then
                If Trim(_txtCantidadConf.Text) <> Nothing Then
                    If IsNumeric(Trim(_txtCantidadConf.Text)) Then
                        Dim _CantidadTomada As Double
                        ' Assigning the trimmed text to a Double converts it; IsNumeric above has
                        ' already rejected text that cannot convert.
                        _CantidadTomada = Trim(_txtCantidadConf.Text)
                        If _CantidadTomada > 0 Then
                            _DatosResurtido.CantidadATomar = _VariablesRF.ObtieneValor(User.Identity.Name, "CantidadATomar")
                            ' Example: a stored CantidadATomar of 5 with FactorConversionCantidad
                            ' 12 and 3 typed gives CantidadATomar 60 and CantidadTomada 36. The
                            ' entry is rounded to two decimals first, then multiplied.
                            _DatosResurtido.CantidadTomada = Math.Round(_CantidadTomada, 2)
                            ' The block always runs, so both amounts are always multiplied by the
                            ' stored factor; a factor of 1 leaves them unchanged.
                            If True Then
                                Dim _FactorConversion As Double
                                _FactorConversion = _VariablesRF.ObtieneValor(User.Identity.Name, "FactorConversionCantidad")
                                _DatosResurtido.CantidadATomar = _DatosResurtido.CantidadATomar * _FactorConversion
                                _DatosResurtido.CantidadTomada = _DatosResurtido.CantidadTomada * _FactorConversion
                            End If
                        Else
                            _Resultado = False
                            _lblError.Text = "La cantidad a resurtir debe ser mayor a cero"
                        End If
                    Else
                        _Resultado = False
                        _lblError.Text = "La cantidad a resurtir debe ser un valor numérico"
                    End If
                Else
                    _Resultado = False
                    _lblError.Text = "No ha indicado la cantidad a resurtir"
                End If
            End If
        End If
        _VariablesRF = Nothing
        _Resurtido = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Fills the quantity form from _DatosResurtir and decides which entries the operator must
    ''' fill. It also stores CantidadATomar and FactorConversionCantidad, which
    ''' _ValidaDatosResurtido reads on the next postback because _DatosResurtir does not survive the
    ''' request. As on the confirmation form, a group is hidden when its value equals Nothing.
    ''' </summary>
    Private Sub _MuestraDatosResurtido()
        Dim _lblProducto As Label
        Dim _lblProductoID As Label
        Dim _lblProductoDesc As Label
        Dim _lblLote As Label
        Dim _lblLoteDesc As Label
        Dim _lblCalidad As Label
        Dim _lblCalidadDesc As Label
        Dim _lblCajaXConjunto As Label
        Dim _lblCajaXConjuntoDesc As Label
        Dim _lblUnidadXCaja As Label
        Dim _lblUnidadXCajaDesc As Label
        Dim _lblContenedor As Label
        Dim _lblContenedorDesc As Label
        Dim _lblCantidadRequerida As Label
        Dim _lblCantidadRequeridaDesc As Label
        Dim _lblCantidadSurtida As Label
        Dim _lblCantidadSurtidaDesc As Label
        Dim _lblCantidad As Label
        Dim _lblCantidadDesc As Label
        Dim _lblCantidadCajas As Label
        Dim _lblCantidadCajasDesc As Label
        Dim _lblUnidades As Label
        Dim _lblUnidadesDesc As Label
        Dim _lblConjunto As Label
        Dim _lblConjuntoDesc As Label
        Dim _lblCantidadConf As Label
        Dim _txtCantidadConf As TextBox
        Dim _lblPalletConf As Label
        Dim _txtPalletConf As TextBox
        Dim _cmdAceptaSurtido As Command
        Dim _cmdCancelaSurtido As Command
        Dim _VariableRF As New VariablesRF_Class


        _lblProducto = PanelSolicitaResurtido.Content.FindControl("lblProducto")
        _lblProductoID = PanelSolicitaResurtido.Content.FindControl("lblProductoID")
        _lblProductoDesc = PanelSolicitaResurtido.Content.FindControl("lblProductoDesc")
        _lblLote = PanelSolicitaResurtido.Content.FindControl("lblLote")
        _lblLoteDesc = PanelSolicitaResurtido.Content.FindControl("lblLoteDesc")
        _lblCalidad = PanelSolicitaResurtido.Content.FindControl("lblCalidad")
        _lblCalidadDesc = PanelSolicitaResurtido.Content.FindControl("lblCalidadDesc")
        _lblCajaXConjunto = PanelSolicitaResurtido.Content.FindControl("lblCajaXConjunto")
        _lblCajaXConjuntoDesc = PanelSolicitaResurtido.Content.FindControl("lblCajaXConjuntoDesc")
        _lblUnidadXCaja = PanelSolicitaResurtido.Content.FindControl("lblUnidadXCaja")
        _lblUnidadXCajaDesc = PanelSolicitaResurtido.Content.FindControl("lblUnidadXCajaDesc")
        _lblContenedor = PanelSolicitaResurtido.Content.FindControl("lblContenedor")
        _lblContenedorDesc = PanelSolicitaResurtido.Content.FindControl("lblContenedorDesc")
        _lblCantidadRequerida = PanelSolicitaResurtido.Content.FindControl("lblCantidadRequerida")
        _lblCantidadRequeridaDesc = PanelSolicitaResurtido.Content.FindControl("lblCantidadRequeridaDesc")
        _lblCantidadSurtida = PanelSolicitaResurtido.Content.FindControl("lblCantidadSurtida")
        _lblCantidadSurtidaDesc = PanelSolicitaResurtido.Content.FindControl("lblCantidadSurtidaDesc")
        _lblCantidad = PanelSolicitaResurtido.Content.FindControl("lblCantidad")
        _lblCantidadDesc = PanelSolicitaResurtido.Content.FindControl("lblCantidadDesc")
        _lblCantidadCajas = PanelSolicitaResurtido.Content.FindControl("lblCantidadCajas")
        _lblCantidadCajasDesc = PanelSolicitaResurtido.Content.FindControl("lblCantidadCajasDesc")
        _lblUnidades = PanelSolicitaResurtido.Content.FindControl("lblUnidades")
        _lblUnidadesDesc = PanelSolicitaResurtido.Content.FindControl("lblUnidadesDesc")
        _lblConjunto = PanelSolicitaResurtido.Content.FindControl("lblConjunto")
        _lblConjuntoDesc = PanelSolicitaResurtido.Content.FindControl("lblConjuntoDesc")
        _lblCantidadConf = PanelSolicitaResurtido.Content.FindControl("lblCantidadConf")
        _txtCantidadConf = PanelSolicitaResurtido.Content.FindControl("txtCantidadConf")
        _lblPalletConf = PanelSolicitaResurtido.Content.FindControl("lblPalletConf")
        _txtPalletConf = PanelSolicitaResurtido.Content.FindControl("txtPalletConf")
        _cmdAceptaSurtido = PanelSolicitaResurtido.Content.FindControl("cmdAceptaSurtido")
        _cmdCancelaSurtido = PanelSolicitaResurtido.Content.FindControl("cmdCancelaSurtido")

        If _DatosResurtir.IDProducto = Nothing Then
            _lblProducto.Visible = False
            _lblProductoID.Visible = False
            _lblProductoDesc.Visible = False
            _lblProductoID.Text = Nothing
            _lblProductoDesc.Text = Nothing
        Else
            _lblProducto.Visible = True
            _lblProductoID.Visible = True
            _lblProductoDesc.Visible = True
            _lblProductoID.Text = _DatosResurtir.IDProducto
            _lblProductoDesc.Text = _DatosResurtir.NombreProducto
        End If

        If _DatosResurtir.Lote = Nothing Then
            _lblLote.Visible = False
            _lblLoteDesc.Visible = False
            _lblLoteDesc.Text = Nothing
        Else
            _lblLote.Visible = True
            _lblLoteDesc.Visible = True
            _lblLote.Text = _DatosResurtir.IDTipoLote
            _lblLoteDesc.Text = _DatosResurtir.Lote
        End If

        If _DatosResurtir.IDEstadoCalidad = Nothing Then
            _lblCalidad.Visible = False
            _lblCalidadDesc.Visible = False
            _lblCalidadDesc.Text = Nothing
        Else
            _lblCalidad.Visible = True
            _lblCalidadDesc.Visible = True
            _lblCalidadDesc.Text = _DatosResurtir.NombreEstadoCalidad
        End If

        If _DatosResurtir.CajaXConjunto = Nothing Then
            _lblCajaXConjunto.Visible = False
            _lblCajaXConjuntoDesc.Visible = False
            _lblCajaXConjuntoDesc.Text = Nothing
        Else
            _lblCajaXConjunto.Visible = True
            _lblCajaXConjuntoDesc.Visible = True
            _lblCajaXConjuntoDesc.Text = _DatosResurtir.CajaXConjunto
        End If

        If _DatosResurtir.UnidadXCaja = Nothing Then
            _lblUnidadXCaja.Visible = False
            _lblUnidadXCajaDesc.Visible = False
            _lblUnidadXCajaDesc.Text = Nothing
        Else
            _lblUnidadXCaja.Visible = True
            _lblUnidadXCajaDesc.Visible = True
            _lblUnidadXCajaDesc.Text = _DatosResurtir.UnidadXCaja
        End If

        If _DatosResurtir.IDTipoContenedor = Nothing Then
            _lblContenedor.Visible = False
            _lblContenedorDesc.Visible = False
            _lblContenedorDesc.Text = Nothing
        Else
            _lblContenedor.Visible = True
            _lblContenedorDesc.Visible = True
            _lblContenedorDesc.Text = _DatosResurtir.NombreTipoContenedor
        End If

        If _DatosResurtir.CantidadATomar = Nothing Then
            _lblCantidad.Visible = False
            _lblCantidadDesc.Visible = False
            _lblCantidadConf.Visible = False
            _txtCantidadConf.Visible = False
            _lblCantidadDesc.Text = Nothing
            _txtCantidadConf.Text = Nothing
        Else
            _lblCantidad.Visible = True
            _lblCantidadDesc.Visible = True
            _lblCantidadConf.Visible = True
            _txtCantidadConf.Visible = True
            _lblCantidadDesc.Text = _DatosResurtir.CantidadATomar.ToString
            ' With a factor other than 1 the unit is explained: CantidadATomar 5, UnidadCantidad
            ' "CJ" and factor 12 display "5 CJ de 12 unidades".
            If _DatosResurtir.FactorConversionCantidad <> 1 Then
                _lblCantidadDesc.Text &= " " & _DatosResurtir.UnidadCantidad & " de " & _DatosResurtir.FactorConversionCantidad.ToString & " unidades"
            Else
                _lblCantidadDesc.Text &= " " & _DatosResurtir.UnidadCantidad
            End If
            _txtCantidadConf.Text = Nothing
            ' Written only when a quantity is shown; when the quantity entry is hidden,
            ' _ValidaDatosResurtido skips the conversion that reads these values.
            _VariableRF.Escribe(User.Identity.Name, "CantidadATomar", _DatosResurtir.CantidadATomar.ToString)
            _VariableRF.Escribe(User.Identity.Name, "FactorConversionCantidad", _DatosResurtir.FactorConversionCantidad.ToString)
        End If

        ' The box breakdown is shown only for replenishment by boxes, and then only when
        ' CantidadCajas is not 0.
        If _DatosResurtir.IDTipoReposicion = AplicacionRF_Module.TipoReposicion.Cajas Then
            If _DatosResurtir.CantidadCajas = Nothing Then
                _lblCantidadCajas.Visible = False
                _lblCantidadCajasDesc.Visible = False
                _lblUnidades.Visible = False
                _lblUnidadesDesc.Visible = False
            Else
                _lblCantidadCajas.Visible = True
                _lblCantidadCajasDesc.Visible = True
                _lblUnidades.Visible = True
                _lblUnidadesDesc.Visible = True
                _lblCantidadCajasDesc.Text = Str(_DatosResurtir.CantidadCajas)
                _lblCantidadCajasDesc.Text &= " (" & Str(_DatosResurtir.UnidadesXCaja)
                _lblCantidadCajasDesc.Text &= " unidades por caja)"
                _lblUnidadesDesc.Text = Str(_DatosResurtir.CantidadPiezas)
            End If
        Else
            _lblCantidadCajas.Visible = False
            _lblCantidadCajasDesc.Visible = False
            _lblUnidades.Visible = False
            _lblUnidadesDesc.Visible = False
        End If

        ' Showing the pallet entry only for tasks with a conjunto is what makes
        ' _ValidaDatosResurtido demand a pallet for those tasks and skip it otherwise.
        If _DatosResurtir.IDConjunto = Nothing Then
            _lblConjunto.Visible = False
            _lblConjuntoDesc.Visible = False
            _lblPalletConf.Visible = False
            _txtPalletConf.Visible = False
            _lblConjuntoDesc.Text = Nothing
            _txtPalletConf.Text = Nothing
        Else
            _lblConjunto.Visible = True
            _lblConjuntoDesc.Visible = True
            _lblPalletConf.Visible = True
            _txtPalletConf.Visible = True
            _lblConjuntoDesc.Text = _DatosResurtir.IDConjunto
            _txtPalletConf.Text = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Shows the quantity form. When this request already loaded _DatosResurtir, as
    ''' cmdAceptaUbicacionOrigen_Click does through _ExisteProductoResurtir, the product is not
    ''' assigned again; on a resume it is assigned here.
    ''' </summary>
    Private Sub _ActivafrmSolicitaResurtido()
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resurtido As New Resurtido_Class
        Dim _lblError As Label

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
        End If
        If _DatosResurtir Is Nothing Then
            _DatosResurtir = New DatosResurtir_Class
            _Resurtido.AsignaProductoResurtido(User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtir)
        End If
        ' On an error the task is released and requeued, and the origin location is handed to
        ' LiberaUbicacion, since the product cannot be picked. FormaActual "NoHayProducto" makes a
        ' resume show frmError1.
        If Not _Resurtido.Err Then
            _MuestraDatosResurtido()
            ActiveForm = frmSolicitaResurtido
        Else
            _lblError.Text = _Resurtido.ErrorStr
            _Resurtido.LiberaYEncola(_DatosResurtido.IDTarea)
            LiberaUbicacion(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"), _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionOrigen"))
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "NoHayProducto")
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Assigns the product for the task into a fresh DatosResurtir_Class and reports whether that
    ''' worked. The loaded object stays in _DatosResurtir for _ActivafrmSolicitaResurtido in the
    ''' same request.
    ''' </summary>
    Private Function _ExisteProductoResurtir() As Boolean
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resurtido As New Resurtido_Class
        Dim _Resultado As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _Resultado = False
        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
        End If
        _DatosResurtir = New DatosResurtir_Class
        _Resurtido.AsignaProductoResurtido(User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtir)
        If Not _Resurtido.Err Then
            _Resultado = True
        Else
            _lblError.Text = _Resurtido.ErrorStr & " Por el momento no se puede resurtir, intentelo nuevamente"
        End If
        _VariablesRF = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Checks the scanned location against the one recorded by _ActivafrmSolicitaUbicacion:
    ''' IDUbicacionOrigen when TipoUbicacion is "Origen", IDUbicacionDestino for any other value.
    ''' Example: a stored origin of 1205 and a typed " 1205 " match after trimming. Only an origin
    ''' match also calls Ubicacion_Class.Aparta, and if that call fails the result turns back to
    ''' False with its message.
    ''' </summary>
    Private Function _ValidaUbicacionConfirmada() As Boolean
        Dim _txtLocalidadConfirma As TextBox
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _Resultado As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _txtLocalidadConfirma = PanelSolicitaUbicacion.Content.FindControl("txtLocalidadConfirma")
        _Resultado = False
        If Trim(_txtLocalidadConfirma.Text) <> Nothing Then
            If IsNumeric(Trim(_txtLocalidadConfirma.Text)) Then
                _DatosResurtido.TipoUbicacion = _VariablesRF.ObtieneValor(User.Identity.Name, "TipoUbicacion")
                If _DatosResurtido.TipoUbicacion = "Origen" Then
                    _DatosResurtido.IDUbicacionOrigen = _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionOrigen")
                    If CLng(Trim(_txtLocalidadConfirma.Text)) = _DatosResurtido.IDUbicacionOrigen Then
                        _Resultado = True
                    End If
                Else
                    _DatosResurtido.IDUbicacionDestino = _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionDestino")
                    If CLng(Trim(_txtLocalidadConfirma.Text)) = _DatosResurtido.IDUbicacionDestino Then
                        _Resultado = True
                    End If
                End If
                If _Resultado Then
                    If _DatosResurtido.TipoUbicacion = "Origen" Then
                        _Ubicacion.IDBodega = CLng(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
                        _Ubicacion.IDUbicacion = Trim(_txtLocalidadConfirma.Text)
                        If _Ubicacion.Aparta Then
                            _Resultado = True
                        Else
                            _Resultado = False
                            _lblError.Text = _Ubicacion.ErrorStr
                        End If
                    End If
                Else
                    _lblError.Text = "La ubicación confirmada no es la indicada"
                End If
            Else
                _lblError.Text = "La ubicación tiene que ser un valor numérico"
            End If
        Else
            _lblError.Text = "No ha confirmado la clave de la ubicación"
        End If
        _VariablesRF = Nothing
        _Ubicacion = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Abandons the current pick. The argument is "SI" from the quantity form, where the origin
    ''' location has already gone through Aparta, so it is handed to LiberaUbicacion; it is "NO"
    ''' from the origin form, before that call. Afterwards it routes like _TerminaResurtido, except
    ''' that ReabastecerSimple without a container returns to the menu instead of distributing.
    ''' </summary>
    Private Sub _CancelaResurtido(ByVal _LiberaUbicacion As String)
        Dim _lblError As Label
        Dim _Resurtido As New Resurtido_Class
        Dim _VariablesRF As New VariablesRF_Class

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
        End If
        ' Without a task id there is nothing to release, and the Err test below then reads a
        ' Resurtido_Class on which no call was made.
        If _DatosResurtido.IDTarea <> Nothing Then _
                    _Resurtido.LiberaTarea(_DatosResurtido.IDTarea)
        If Not _Resurtido.Err Then
            If _LiberaUbicacion = "SI" Then
                LiberaUbicacion(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"), _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionOrigen"))
            End If
            _DatosResurtido.YaResurtio = _VariablesRF.ObtieneValor(User.Identity.Name, "YaResurtio")
            _DatosResurtido.IDContenedor = _VariablesRF.ObtieneValor(User.Identity.Name, "IDContenedor")
            If _DatosResurtido.YaResurtio = "SI" Then
                ' se solicita la ubicación del contenedor

                If _DatosResurtido.IDContenedor <> Nothing Then
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacionContenedor")
                    _ActivafrmSolicitaUbicacionContenedor()

                Else
                    If _VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso") <> "ReabastecerSimple" Then
                        _DistribuyeProducto()
                    Else
                        _goBack()
                    End If
                End If
            Else
                _goBack()
            End If
        Else
            _lblError.Text = _Resurtido.ErrorStr
            ActiveForm = frmError
        End If
        _Resurtido = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Releases the task in _DatosResurtido.IDTarea, so the field must already hold it in the
    ''' current request.
    ''' </summary>
    Private Sub _LiberaTarea()
        Dim _Tarea As New Resurtido_Class
        _Tarea.LiberaTarea(_DatosResurtido.IDTarea)
    End Sub

    ''' <summary>
    ''' Shows the origin or the destination step for the task, chosen by TipoUbicacion. It loads the
    ''' task detail and records the location to confirm as IDUbicacionOrigen or IDUbicacionDestino
    ''' for _ValidaUbicacionConfirmada. It also swaps which accept and cancel commands are visible
    ''' and displays the location's sector, aisle, side and coordinates. A lookup error goes to
    ''' frmError.
    ''' </summary>
    Private Sub _ActivafrmSolicitaUbicacion()
        Dim _lblError As Label
        Dim _lblTituloSolicitaUbicacion As Label
        Dim _cmdAceptaUbicacionOrigen As Command
        Dim _cmdCancelaUbicacionOrigen As Command
        Dim _cmdAceptaUbicacionDestino As Command
        Dim _cmdCancelaUbicacionDestino As Command
        Dim _lblSector As Label
        Dim _lblPasillo As Label
        Dim _lblLado As Label
        Dim _lblXY As Label
        Dim _lblNombreUbicacion As Label
        Dim _txtLocalidadConfirma As TextBox
        Dim _VariablesRF As New VariablesRF_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _Ubicacion As New Ubicacion_Class

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _lblTituloSolicitaUbicacion = PanelSolicitaUbicacion.Content.FindControl("lblTituloSolicitaUbicacion")
        _cmdAceptaUbicacionOrigen = PanelSolicitaUbicacion.Content.FindControl("cmdAceptaUbicacionOrigen")
        _cmdCancelaUbicacionOrigen = PanelSolicitaUbicacion.Content.FindControl("cmdCancelaUbicacionOrigen")
        _cmdAceptaUbicacionDestino = PanelSolicitaUbicacion.Content.FindControl("cmdAceptaUbicacionDestino")
        _cmdCancelaUbicacionDestino = PanelSolicitaUbicacion.Content.FindControl("cmdCancelaUbicacionDestino")
        _lblSector = PanelSolicitaUbicacion.Content.FindControl("lblSector")
        _lblPasillo = PanelSolicitaUbicacion.Content.FindControl("lblPasillo")
        _lblLado = PanelSolicitaUbicacion.Content.FindControl("lblLado")
        _lblXY = PanelSolicitaUbicacion.Content.FindControl("lblXY")
        _lblNombreUbicacion = PanelSolicitaUbicacion.Content.FindControl("lblNombreUbicacion")
        _txtLocalidadConfirma = PanelSolicitaUbicacion.Content.FindControl("txtLocalidadConfirma")
        ' Both values fall back to VariablesRF, so the method works on a resumed request where the
        ' fields are empty.
        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
        End If
        If _DatosResurtido.TipoUbicacion = Nothing Then
            _DatosResurtido.TipoUbicacion = _VariablesRF.ObtieneValor(User.Identity.Name, "TipoUbicacion")
        End If

        ' Se obtiene el objeto del detalle de la tarea que se esta resurtiendo y los datos de la ubicacion
        _DetalleTareaResurtido.IDTarea = _DatosResurtido.IDTarea
        _DetalleTareaResurtido.SeleccionaProceso()
        If Not _DetalleTareaResurtido.Err Then
            _Ubicacion.IDBodega = _DetalleTareaResurtido.IDBodega
            If _DatosResurtido.TipoUbicacion = "Origen" Then
                _Ubicacion.IDUbicacion = _DetalleTareaResurtido.IDUbicacionOrigen
                _cmdAceptaUbicacionOrigen.Visible = True
                _cmdCancelaUbicacionOrigen.Visible = True
                _cmdAceptaUbicacionDestino.Visible = False
                _cmdCancelaUbicacionDestino.Visible = False
                _VariablesRF.Escribe(User.Identity.Name, "IDUbicacionOrigen", _DetalleTareaResurtido.IDUbicacionOrigen.ToString)
                _lblTituloSolicitaUbicacion.Text = "Surtir"
            Else
                _Ubicacion.IDUbicacion = _DetalleTareaResurtido.IDUbicacionDestino
                _cmdAceptaUbicacionOrigen.Visible = False
                _cmdCancelaUbicacionOrigen.Visible = False
                _cmdAceptaUbicacionDestino.Visible = True
                ' In the reabasto flows the destination cannot be cancelled. Only the placement
                ' flow offers it, and that cancel asks the operator to return the container.
                Select Case _VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
                    Case "Reabastecer", "ReabastecerSimple"
                        _cmdCancelaUbicacionDestino.Visible = False
                    Case Else
                        _cmdCancelaUbicacionDestino.Visible = True
                End Select
                _VariablesRF.Escribe(User.Identity.Name, "IDUbicacionDestino", _DetalleTareaResurtido.IDUbicacionDestino.ToString)
                _lblTituloSolicitaUbicacion.Text = "Ubicar"
            End If
            _Ubicacion.SeleccionaProceso()
            If Not _Ubicacion.Err Then
                _lblSector.Text = _Ubicacion.IDSector.ToString
                _lblPasillo.Text = _Ubicacion.IDPasillo
                _lblLado.Text = _Ubicacion.IDLado.ToString
                _lblXY.Text = _Ubicacion.PosX.ToString & "," & _Ubicacion.PosY.ToString
                _lblNombreUbicacion.Text = _Ubicacion.NombreUbicacion
                _txtLocalidadConfirma.Text = Nothing
                ActiveForm = frmSolicitaUbicacion
            Else
                _lblError.Text = _Ubicacion.ErrorStr
                Me.ActiveForm = frmError
            End If
        Else
            _lblError.Text = _DetalleTareaResurtido.ErrorStr
            Me.ActiveForm = frmError
        End If
        _VariablesRF = Nothing
        _DetalleTareaResurtido = Nothing
        _Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Starts a fetched task: ComplementaResurtido, then ProcesaTarea, then the origin location
    ''' form. If ProcesaTarea fails, the task is requeued and also deleted; if ComplementaResurtido
    ''' fails, it is only requeued. Follow-up errors are appended to the first message, and
    ''' FormaActual "NoHayProducto" makes a resume show frmError1.
    ''' </summary>
    Private Sub _ResurteProducto()
        Dim _lblError As Label
        Dim _Resurtido As New Resurtido_Class
        Dim _VariablesRF As New VariablesRF_Class

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _Resurtido.ComplementaResurtido(_DatosResurtido.IDTarea)
        If Not _Resurtido.Err Then
            _Resurtido.ProcesaTarea(_DatosResurtido.IDTarea, User.Identity.Name)
            If Not _Resurtido.Err Then
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                _VariablesRF.Escribe(User.Identity.Name, "TipoUbicacion", "Origen")
                _DatosResurtido.TipoUbicacion = "Origen"
                _ActivafrmSolicitaUbicacion()
            Else
                _lblError.Text = _Resurtido.ErrorStr
                _Resurtido.LiberaYEncola(_DatosResurtido.IDTarea)
                _Resurtido.EliiminaTarea(_DatosResurtido.IDTarea)
                If _Resurtido.Err Then
                    _lblError.Text &= " " & _Resurtido.ErrorStr
                End If
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "NoHayProducto")
                Me.ActiveForm = frmError
            End If
        Else
            _lblError.Text = _Resurtido.ErrorStr
            _Resurtido.LiberaYEncola(_DatosResurtido.IDTarea)
            If _Resurtido.Err Then
                _lblError.Text &= " " & _Resurtido.ErrorStr
            End If
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "NoHayProducto")
            Me.ActiveForm = frmError
        End If
        _Resurtido = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Asks Resurtido_Class for a new task for the warehouse, location, company and product already
    ''' in _DatosResurtido, passing "A". On success the new IDTarea is stored.
    ''' </summary>
    Private Function _RequiereResurtido() As Boolean
        Dim _lblError As Label
        Dim _Resurtido As New Resurtido_Class
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resultado As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _Resultado = False
        If _Resurtido.SolicitaResurtido(User.Identity.Name, _DatosResurtido.IDBodega, _DatosResurtido.IDUbicacion, _DatosResurtido.IDCompania, _DatosResurtido.IDProducto, _DatosResurtido.IDTarea, "A") Then
            _Resultado = True
            _VariablesRF.Escribe(User.Identity.Name, "IDTarea", _DatosResurtido.IDTarea)
        Else
            _lblError.Text = _Resurtido.ErrorStr
        End If
        _Resurtido = Nothing
        _VariablesRF = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Only frmSeleccionUbicacion has a control to clear; other names do nothing.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim _txtUbicacionID As TextBox
        _txtUbicacionID = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                _txtUbicacionID.Text = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Guards every postback against browser navigation: the stored URL must be this page's own
    ''' path, and FormaActual must equal the form the pressed command belongs to. For example, a
    ''' command on frmSolicitaResurtido pressed after FormaActual became "frmConfirmaResurtido"
    ''' returns False. The caller then shows frmError, whose accept button reopens the recorded form
    ''' through _errorResume.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _VariablesRF As New VariablesRF_Class
        Dim _lblError As Label
        Dim _Resultado As Boolean

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If _VariablesRF.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx" Then
            _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> _VariablesRF.Valor Then
                _lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _Resultado = False
            Else
                _Resultado = True
            End If
        Else
            _lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _Resultado = False
        End If
        _VariablesRF = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Starts a run only for a user assigned to exactly one warehouse, storing it as IDBodega. Zero
    ''' warehouses and several warehouses both give the several-warehouses message. The role is
    ''' synchronised in both directions: an empty Session("Rol") is filled from the stored IDRol,
    ''' otherwise the session role is written to IDRol.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim _lblError As Label
        Dim _IDUsuario As String = User.Identity.Name
        Dim _Resultado As Boolean = True
        Dim _dsBodega As DataSet
        Dim _UsuarioBodegaCia As New UsuarioBodegaCompania_Class
        Dim _VariablesRF As New VariablesRF_Class

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _lblError.Text = Nothing
        _UsuarioBodegaCia.IDUsuario = _IDUsuario
        _dsBodega = _UsuarioBodegaCia.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not _UsuarioBodegaCia.Err Then
            If _dsBodega.Tables(0).Rows.Count = 1 Then
                _DatosResurtido.IDBodega = _dsBodega.Tables(0).Rows(0)("IDBodega")
                _VariablesRF.Escribe(User.Identity.Name, "IDBodega", _DatosResurtido.IDBodega.ToString)
                If Session("Rol") = Nothing Then
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not _VariablesRF.Err Then
                        Session("Rol") = CLng(_VariablesRF.Valor)
                    Else
                        _Resultado = False
                    End If
                Else
                    _VariablesRF.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                If Not _Resultado Then
                    _lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                _Resultado = False
                _lblError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _Resultado = False
            _lblError.Text = _UsuarioBodegaCia.ErrorStr
        End If
        _UsuarioBodegaCia = Nothing
        _VariablesRF = Nothing
        If Not _dsBodega Is Nothing Then
            _dsBodega.Dispose()
            _dsBodega = Nothing
        End If
        Return _Resultado
    End Function

    ''' <summary>
    ''' Deletes every variable stored for the user, so the next Page_Load finds no FormaActual and
    ''' starts a new run, then returns to the resurtido submenu.
    ''' </summary>
    Private Sub _goBack()
        Dim _Variables As New VariablesRF_Class
        _Variables.IDUsuario = User.Identity.Name
        _Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Resurtido")
    End Sub

    ''' <summary>
    ''' Logic behind the frmError accept button. If the recorded URL is this page, the form named by
    ''' FormaActual is reopened, and "Menu" ends the run; otherwise the user is sent to the recorded
    ''' page.
    ''' </summary>
    Private Sub _errorResume()
        Dim _VariablesRF As New VariablesRF_Class
        Dim _url As String
        _url = _VariablesRF.ObtieneValor(User.Identity.Name, "URL")
        If _url = "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx" Then
            _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _VariablesRF.Valor = "Menu" Then
                _goBack()
            Else
                _ActivaForma(_VariablesRF.Valor)
            End If
        Else
            RedirectToMobilePage(_url)
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Maps a FormaActual value to the method that rebuilds that step. "NoHayTareas" and
    ''' "TerminaResurtido" both end the picking loop. "NoHayProducto" is recorded as "frmError1", so
    ''' a second resume shows the same form without repeating the step. A name not listed here
    ''' changes no form.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Dim _VariablesRF As New VariablesRF_Class

        Select Case NombreForma
            Case "frmSolicitaUbicacion"
                _ActivafrmSolicitaUbicacion()
            Case "frmSolicitaResurtido"
                _ActivafrmSolicitaResurtido()
            Case "frmConfirmaResurtido"
                _ActivafrmConfirmaResurtido()
            Case "NoHayTareas"
                _TerminaResurtido()
            Case "NoHayProducto"
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmError1")
                Me.ActiveForm = frmError1
            Case "frmError1"
                Me.ActiveForm = frmError1
            Case "TerminaResurtido"
                _TerminaResurtido()
            Case "frmSeleccionEstacion"
                _ActivafrmSeleccionEstacion()
            Case "frmSeleccionEstacionOrigen"
                _ActivafrmSeleccionEstacionOrigen()
            Case "frmSolicitaContenedor"
                _ActivafrmSolicitaContenedor()
            Case "frmSolicitaUbicacionContenedor"
                _ActivafrmSolicitaUbicacionContenedor()
            Case "Menu"
                _goBack()
        End Select
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Validates the container for the reabasto flows. A blank entry is accepted unless the policy
    ''' is "OB", and then the stored IDContenedor and IDCompania are removed so values from an
    ''' earlier run are not reused. A non-blank entry is checked by Resurtido_Class, and the
    ''' IDCompania left in _DatosResurtido after that call is stored along with the container for
    ''' _Resurte and _RegistraResurtido.
    ''' </summary>
    Private Function _ValidaContenedor() As Boolean
        Dim _txtIDContenedor As TextBox
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resurtido As New Resurtido_Class
        Dim _Resultado As Boolean

        _Resultado = False
        _txtIDContenedor = PanelSolicitaContenedor.Content.FindControl("txtIDContenedor")
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        ' The policy may already be on the field from a validation earlier in this request;
        ' otherwise the stored value is used.
        If _DatosResurtido.UtilizarContenedor = Nothing Then
            _DatosResurtido.UtilizarContenedor = _VariablesRF.ObtieneValor(User.Identity.Name, "UtilizarContenedor")
        End If
        If Trim(_txtIDContenedor.Text) = Nothing Then
            If _DatosResurtido.UtilizarContenedor = "OB" Then
                _lblError.Text = "Debe indicar el contenedor para el reabasto"
            Else
                _Resultado = True
                _VariablesRF.Elimina(User.Identity.Name, "IDContenedor")
                _VariablesRF.Elimina(User.Identity.Name, "IDCompania")
            End If
        Else
            If _Resurtido.ValidaContenedor(User.Identity.Name, _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"), Trim(_txtIDContenedor.Text), _DatosResurtido.IDCompania) Then
                _Resultado = True
                _VariablesRF.Escribe(User.Identity.Name, "IDContenedor", Trim(_txtIDContenedor.Text))
                _VariablesRF.Escribe(User.Identity.Name, "IDCompania", _DatosResurtido.IDCompania.ToString)
            Else
                _lblError.Text = _Resurtido.ErrorStr
            End If
        End If
        Return _Resultado
    End Function

    ''' <summary>
    ''' Validates the destination station. A blank entry is accepted unless ReabastecePorEstacion is
    ''' "OB"; the warehouse-level container policy then stays and IDEstacion is removed. A number
    ''' must name an existing station with an "Automatico" reabasto configuration and a loadable
    ''' priority. That station's container policy and priority string then replace the
    ''' warehouse-level ones.
    ''' </summary>
    Private Function _ValidaEstacion() As Boolean
        Dim _txtLocalidad As TextBox
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _ConfiguracionReabasto As New ConfiguracionReabasto_Class
        Dim _Estacion As New Estacion_Class
        Dim _ReabastecePorEstacion As String
        Dim _PrioridadReabasto As New PrioridadReabasto_Class
        Dim _Resultado As Boolean

        _Resultado = False
        _ReabastecePorEstacion = _VariablesRF.ObtieneValor(User.Identity.Name, "ReabastecePorEstacion")
        _txtLocalidad = PanelSeleccionEstacion.Content.FindControl("txtEstacion")
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If Trim(_txtLocalidad.Text) <> Nothing Then
            If IsNumeric(Trim(_txtLocalidad.Text)) Then
                _Estacion.IDBodega = CLng(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
                _Estacion.IDEstacion = Trim(_txtLocalidad.Text)
                _Estacion.SeleccionaProceso()
                If Not _Estacion.Err Then
                    _ConfiguracionReabasto.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
                    _ConfiguracionReabasto.IDEstacion = Trim(_txtLocalidad.Text)
                    _ConfiguracionReabasto.IDTipoReabasto = "Automatico"
                    _ConfiguracionReabasto.SeleccionaProceso()
                    If Not _ConfiguracionReabasto.Err Then
                        _PrioridadReabasto.IDPrioridadReabasto = _ConfiguracionReabasto.IDPrioridadReabasto
                        _PrioridadReabasto.SeleccionaProceso()
                        If Not _PrioridadReabasto.Err Then
                            _Resultado = True
                            _DatosResurtido.UtilizarContenedor = _ConfiguracionReabasto.UtilizarContenedor
                            _VariablesRF.Escribe(User.Identity.Name, "IDEstacion", _Estacion.IDEstacion.ToString)
                            _VariablesRF.Escribe(User.Identity.Name, "UtilizarContenedor", _ConfiguracionReabasto.UtilizarContenedor)
                            _VariablesRF.Escribe(User.Identity.Name, "CadenaPrioridad", _PrioridadReabasto.CadenaPrioridad)
                        Else
                            _lblError.Text = "Faltan configuración del proceso. " & _PrioridadReabasto.ErrorStr
                        End If
                    Else
                        _lblError.Text = "Faltan configuración del proceso. " & _ConfiguracionReabasto.ErrorStr
                    End If
                Else
                    _lblError.Text = _Estacion.ErrorStr
                End If
            Else
                _lblError.Text = "La estación debe ser un valor numérico"
            End If
        Else
            If _ReabastecePorEstacion = "OB" Then
                _lblError.Text = "Es necesario que indique la estación a reabastecer"
            Else
                _DatosResurtido.UtilizarContenedor = _VariablesRF.ObtieneValor(User.Identity.Name, "UtilizarContenedor")
                _Resultado = True
                _VariablesRF.Elimina(User.Identity.Name, "IDEstacion")
            End If
        End If
        _Estacion = Nothing
        _VariablesRF = Nothing
        _ConfiguracionReabasto = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Validates the origin station with the same chain as _ValidaEstacion. On success it stores
    ''' the station as IDEstacionOrigen, along with that station's container policy and priority
    ''' string, replacing those stored for the destination station. A blank entry returns False
    ''' without setting a message.
    ''' </summary>
    Private Function _ValidaEstacionOrigen() As Boolean
        Dim _txtNaviera As TextBox
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Estacion As New Estacion_Class
        Dim _ConfiguracionReabasto As New ConfiguracionReabasto_Class
        Dim _PrioridadReabasto As New PrioridadReabasto_Class
        Dim _Resultado As Boolean

        _Resultado = False
        _txtNaviera = PanelSeleccionEstacionOrigen.Content.FindControl("txtEstacionOrigen")
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If Trim(_txtNaviera.Text) <> Nothing Then
            If IsNumeric(Trim(_txtNaviera.Text)) Then
                _Estacion.IDBodega = CLng(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
                _Estacion.IDEstacion = Trim(_txtNaviera.Text)
                _Estacion.SeleccionaProceso()
                If Not _Estacion.Err Then
                    _ConfiguracionReabasto.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")
                    _ConfiguracionReabasto.IDEstacion = Trim(_txtNaviera.Text)
                    _ConfiguracionReabasto.IDTipoReabasto = "Automatico"
                    _ConfiguracionReabasto.SeleccionaProceso()
                    If Not _ConfiguracionReabasto.Err Then
                        _PrioridadReabasto.IDPrioridadReabasto = _ConfiguracionReabasto.IDPrioridadReabasto
                        _PrioridadReabasto.SeleccionaProceso()
                        If Not _PrioridadReabasto.Err Then
                            _VariablesRF.Escribe(User.Identity.Name, "IDEstacionOrigen", _txtNaviera.Text)
                            _Resultado = True
                            _DatosResurtido.UtilizarContenedor = _ConfiguracionReabasto.UtilizarContenedor
                            _VariablesRF.Escribe(User.Identity.Name, "UtilizarContenedor", _ConfiguracionReabasto.UtilizarContenedor)
                            _VariablesRF.Escribe(User.Identity.Name, "CadenaPrioridad", _PrioridadReabasto.CadenaPrioridad)
                        Else
                            _lblError.Text = "Faltan configuración del proceso. " & _PrioridadReabasto.ErrorStr
                        End If
                    Else
                        _lblError.Text = "Faltan configuración del proceso. " & _ConfiguracionReabasto.ErrorStr
                    End If
                Else
                    _lblError.Text = _Estacion.ErrorStr
                End If
            Else
                _lblError.Text = "La estación debe ser un valor numérico"
            End If
        End If
        _Estacion = Nothing
        _VariablesRF = Nothing
        _ConfiguracionReabasto = Nothing
        Return _Resultado
    End Function

    ''' <summary>
    ''' Leaves for the menu without clearing the user's variables, so a recorded FormaActual is
    ''' still there the next time Page_Load runs.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Resurtido")
    End Sub

    ''' <summary>
    ''' Last step of the placement flow. After the location is validated, the stored container is
    ''' transferred to it with TraspasoInternoReabasto under the stored role. The user is then
    ''' detached with DesAsociaDeUsuario and the run is closed by _goBack.
    ''' </summary>
    Public Sub cmdAceptaUbicacionCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _txtIDContenedor As TextBox, _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Traspaso As New Traspaso_Class
        Dim _Resurtido As New Resurtido_Class
        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _txtIDContenedor = PanelSeleccionEstacion.Content.FindControl("txtEstacion")

        If _ValidaForma("frmSolicitaUbicacionContenedor") Then
            If _ValidaUbicacionContenedor() Then
                _DatosResurtido.IDContenedor = _VariablesRF.ObtieneValor(User.Identity.Name, "IDContenedor")
                _DatosResurtido.IDRol = _VariablesRF.ObtieneValor(User.Identity.Name, "IDRol")
                _Traspaso.TraspasoInternoReabasto(_DatosResurtido.IDContenedor, User.Identity.Name, _DatosResurtido.IDBodega, _DatosResurtido.IDUbicacion, _DatosResurtido.IDRol)

                If Not _Traspaso.Err Then
                    _Resurtido.DesAsociaDeUsuario(User.Identity.Name)


                    If Not _Resurtido.Err Then
                        _goBack()
                    Else
                        _lblError.Text = _Resurtido.ErrorStr
                        ActiveForm = frmError
                        ' FormaActual "Menu" makes the error's accept button end the run instead
                        ' of returning to this step.
                        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
                    End If
                Else
                    _lblError.Text = _Traspaso.ErrorStr
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Records frmError1, so a resume shows that form rather than the container location step.
    ''' </summary>
    Public Sub cmdCancelaUbicacionCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSolicitaUbicacionContenedor") Then
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmError1")
            ActiveForm = frmError1
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the stored task and fetches the next one with _ResurteSiguienteTarea. A reported
    ''' error or an exception leaves frmError showing the reason.
    ''' </summary>
    Public Sub cmdOtraTarea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        Dim _lblError As Label
        Dim _idTarea As String = Nothing

        Dim _rTarea As New Resurtido_Class

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        Try
            _idTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
            _rTarea.EliiminaTarea(_idTarea)

            If _rTarea.Err Then
                _lblError.Text = "Imposible borrar la tarea: " & _rTarea.ErrorStr
                ActiveForm = frmError
            Else
                _ResurteSiguienteTarea()
            End If
        Catch ex As Exception
            _lblError.Text = "Imposible borrar la tarea."

            ActiveForm = frmError
        Finally
            _VariablesRF = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Ends picking on request, routing through _TerminaResurtido to distribution, container
    ''' placement or the menu.
    ''' </summary>
    Public Sub cmdTerminaResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _TerminaResurtido()
    End Sub

    ''' <summary>
    ''' After the drop is confirmed, ReabastecerSimple fetches the next task with _Resurte, while
    ''' the other flows go back to _DistribuyeProducto for the next product to place.
    ''' </summary>
    Public Sub cmdConfirmaResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmConfirmaResurtido") Then
            If _ConfirmaProductoEnUbicacion() Then
                If _VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso") = "ReabastecerSimple" Then
                    _Resurte()
                Else
                    _DistribuyeProducto()
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Order matters: _ValidaDatosResurtido sets the pallet and the converted quantities,
    ''' _ValidaCantidades checks them and _RegistraResurtido records them. ReabastecerSimple then
    ''' goes straight to placing the product, while the other flows fetch another task, so several
    ''' picks are made before distribution starts from _TerminaResurtido.
    ''' </summary>
    Public Sub cmdAceptaResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSolicitaResurtido") Then
            If _ValidaDatosResurtido() Then
                If _ValidaCantidades() Then
                    If _RegistraResurtido() Then
                        _VariablesRF.Escribe(User.Identity.Name, "YaResurtio", "SI")
                        If _VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso") = "ReabastecerSimple" Then
                            _DistribuyeProducto()
                        Else
                            _Resurte()
                        End If
                    Else
                        ActiveForm = frmError
                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    Public Sub cmdCancelaResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSolicitaResurtido") Then
            _CancelaResurtido("SI")
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Confirms the origin location, then assigns the product. With a product the quantity form
    ''' follows. Without one, the task is released and requeued, the origin location is handed to
    ''' LiberaUbicacion and FormaActual becomes "NoHayProducto".
    ''' </summary>
    Public Sub cmdAceptaUbicacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Resurtido As New Resurtido_Class
        If _ValidaForma("frmSolicitaUbicacion") Then
            If _ValidaUbicacionConfirmada() Then
                If _ExisteProductoResurtir() Then
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaResurtido")
                    _ActivafrmSolicitaResurtido()
                Else
                    _DatosResurtido.IDTarea = _VariablesRF.ObtieneValor(User.Identity.Name, "IDTarea")
                    _Resurtido.LiberaYEncola(_DatosResurtido.IDTarea)
                    LiberaUbicacion(_VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"), _VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacionOrigen"))
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "NoHayProducto")
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
        _Resurtido = Nothing
    End Sub

    ''' <summary>
    ''' Abandons placing at the destination. The message tells the operator to put the container
    ''' back at the location text saved by _ObtieneUbicacionContenedor, and FormaActual "Menu" ends
    ''' the run when the error is accepted.
    ''' </summary>
    Public Sub cmdCancelaUbicacionDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _UbicacionContenedor As String

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmSolicitaUbicacion") Then
            _UbicacionContenedor = _VariablesRF.ObtieneValor(User.Identity.Name, "UbicacionContenedor")
            _lblError.Text = "Colocar el contenedor en su ubicación original. "
            _lblError.Text &= _UbicacionContenedor
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
            ActiveForm = frmError
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' "NO" is passed because the origin location has not gone through Aparta yet at this step, so
    ''' there is nothing to hand to LiberaUbicacion.
    ''' </summary>
    Public Sub cmdCancelaUbicacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSolicitaUbicacion") Then
            _CancelaResurtido("NO")
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' A destination match needs no Aparta call; FormaActual moves to the confirmation form, which
    ''' loads the task data.
    ''' </summary>
    Public Sub cmdAceptaUbicacionDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSolicitaUbicacion") Then
            If _ValidaUbicacionConfirmada() Then
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaResurtido")
                _ActivafrmConfirmaResurtido()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Public wrapper that reopens a step by its FormaActual name through _ActivaForma.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    ''' <summary>
    ''' Reads the stored ReabastecePorEstacion directly through DBSql_Class. When it is "SI" and the
    ''' query string asks for ReabastecerSimple, a combination Page_Load refuses, the run is closed
    ''' with _goBack. Any other case resumes the recorded form through _errorResume.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Asignación de Accesos directos al reabasteciemiento simple
        Dim _Rota As New DBSql_Class
        ' Single quotes in the user name are doubled so it stays one SQL string literal.
        Dim strSQL = "SELECT Valor FROM VariablesRF WHERE IDUsuario = '" & Replace(User.Identity.Name, "'", "''") & "' AND NombreVariable = 'ReabastecePorEstacion'"
        Dim _Resurtido = _Rota.CampoDB(strSQL)
        Dim _TipoProceso = Page.Request.QueryString.Get("TipoProceso")

        If _Resurtido = "SI" And _TipoProceso = "ReabastecerSimple" Then
            _goBack()
        Else
            _errorResume()
        End If

    End Sub


    Public Sub cmdCancelaContenedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSolicitaContenedor") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Placement flow: the container must pass _ValidaContenedorUbicar before its product is
    ''' distributed.
    ''' </summary>
    Public Sub cmdAceptaContenedorUbicar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSolicitaContenedor") Then
            If _ValidaContenedorUbicar() Then
                _DistribuyeProducto()
            Else
                ActiveForm = frmError
            End If
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Reabasto container entry. Unlike _ValidaContenedor, a blank entry is refused here. A
    ''' container that already appears in any conjunto row is rejected as occupied before
    ''' Resurtido_Class validates it, and only then does _Resurte fetch tasks.
    ''' </summary>
    Public Sub cmdAceptaContenedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _txtContenedor As TextBox
        Dim DBS As New DBNew_Class
        Dim strSQL As String

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        _txtContenedor = PanelSolicitaContenedor.Content.FindControl("txtIDContenedor")

        If _ValidaForma("frmSolicitaContenedor") Then
            If _txtContenedor.Text <> Nothing Then

                ' The entry is trimmed, its quotes are doubled, and it is counted in the conjunto
                ' table; any count above 0 means the container is taken.
                strSQL = "select count(*) from conjunto where idcontenedor = '" & Replace(_txtContenedor.Text.Trim, "'", "''") & "'"

                If CInt(DBS.ObtienePrimerDato(strSQL)) = 0 Then
                    If _ValidaContenedor() Then
                        _Resurte()
                    Else
                        ActiveForm = frmError
                    End If
                Else
                    _lblError.Text = "El Contendor ya ha sido ocupado."
                    ActiveForm = frmError
                End If
            Else
                _lblError.Text = "Indique el IDContenedor"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    Public Sub cmdCancelaEstacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionEstacion") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' The company configuration for Session("Cia") decides whether an origin station is asked for.
    ''' When SolicitaEstacionOrigen is "NO", the container policy just set by _ValidaEstacion in
    ''' this request chooses between the container form and _Resurte. Otherwise the origin station
    ''' form comes next.
    ''' </summary>
    Public Sub cmdAceptaEstacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _lblError As Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _ConfiguracionCompania As New ConfiguracionCompania_Class

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmSeleccionEstacion") Then
            _ConfiguracionCompania.IDCompania = Session("Cia")
            _ConfiguracionCompania.SeleccionaProceso()
            If Not _ConfiguracionCompania.Err Then
                If _ValidaEstacion() Then
                    If _ConfiguracionCompania.SolicitaEstacionOrigen = "NO" Then
                        If _DatosResurtido.UtilizarContenedor = "SI" Or _DatosResurtido.UtilizarContenedor = "OB" Then
                            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaContenedor")
                            _ActivafrmSolicitaContenedor()
                        Else
                            _Resurte()
                        End If
                    Else
                        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionEstacionOrigen")
                        _ActivafrmSeleccionEstacionOrigen()
                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                _lblError.Text = _ConfiguracionCompania.ErrorStr
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
        _ConfiguracionCompania = Nothing
    End Sub

    Public Sub cmdCancelaEstacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionEstacionOrigen") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Same continuation as for the destination station when no origin is asked for: policy "SI" or
    ''' "OB" asks for a container, and anything else goes straight to _Resurte.
    ''' </summary>
    Public Sub cmdAceptaEstacionOrigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionEstacionOrigen") Then
            If _ValidaEstacionOrigen() Then
                If _DatosResurtido.UtilizarContenedor = "SI" Or _DatosResurtido.UtilizarContenedor = "OB" Then
                    _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaContenedor")
                    _ActivafrmSolicitaContenedor()
                Else
                    _Resurte()
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Runs its setup only on the first request; postbacks are handled by the command handlers.
    ''' After the permission check, a URL recorded for another page sends the user back to that
    ''' unfinished process, and a recorded FormaActual resumes that step. Without FormaActual a new
    ''' run starts. The warehouse is fixed and TipoProceso is stored; for reabasto, the
    ''' configuration chooses station selection, container entry or _Resurte, while the placement
    ''' flow starts at the container form.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _VariablesRF As New VariablesRF_Class
        Dim _lblError As Label
        Dim _ReabastePorEstacion As String

        _lblError = PanelError.Content.FindControl("lblErrorMsg")
        If Not Me.Page.IsPostBack Then
            If ValidaPermisos() Then
                _VariablesRF.SeleccionaProceso(User.Identity.Name, "URL")
                If Not _VariablesRF.Err And _VariablesRF.Valor <> Nothing Then
                    If _VariablesRF.Valor <> "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx" Then
                        RedirectToMobilePage(_VariablesRF.Valor)
                    End If
                End If
                ' URL is recorded before FormaActual is read, so that _ValidaForma and
                ' _errorResume accept this page on later postbacks.
                _VariablesRF.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx")
                _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
                ' A failed read of FormaActual is treated as no open run for the user, which leads
                ' to a new start.
                If Not _VariablesRF.Err Then
                    _ActivaForma(_VariablesRF.Valor)
                Else
                    If Not _usuarioBodega() Then
                        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    Else
                        '******************************************
                        ' GUARDA EL TIPO DE PROCESO QUE SE ESTA SELECCIONADO
                        _VariablesRF.Escribe(User.Identity.Name, "TipoProceso", Page.Request.QueryString.Get("TipoProceso"))

                        '***************************************
                        ' SELECCIÓN DE REABASTECIMIENTO (SIMPLE O AUTOMÁTICO)
                        If Page.Request.QueryString.Get("TipoProceso") = "Reabastecer" Or Page.Request.QueryString.Get("TipoProceso") = "ReabastecerSimple" Then

                            If _LeeConfiguracionBodega(_ReabastePorEstacion) Then
                                ' YaResurtio starts as "NO", so ending without any pick returns to
                                ' the menu.
                                _VariablesRF.Escribe(User.Identity.Name, "YaResurtio", "NO")
                                ' ReabastecerSimple is refused whenever the warehouse replenishes
                                ' by station ("SI" or "OB"); only the automatic flow asks for a
                                ' station.
                                If _ReabastePorEstacion = "SI" Or _ReabastePorEstacion = "OB" Then
                                    'Se activa el proceso por estacion
                                    If Page.Request.QueryString.Get("TipoProceso") = "ReabastecerSimple" Then

                                        _lblError.Text = "No es posible utilizar esta opción debido a la ConfiguracionBodega actual"
                                        ActiveForm = frmError

                                    Else
                                        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionEstacion")
                                        _ActivafrmSeleccionEstacion()
                                    End If
                                Else
                                    ' Without station replenishment, any stored station is removed
                                    ' so _Resurte does not filter by a station from an earlier
                                    ' run.
                                    _VariablesRF.Elimina(User.Identity.Name, "IDEstacion")
                                    If _DatosResurtido.UtilizarContenedor = "SI" Or _DatosResurtido.UtilizarContenedor = "OB" Then
                                        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaContenedor")
                                        _ActivafrmSolicitaContenedor()
                                    Else
                                        _Resurte()
                                    End If
                                End If
                            Else
                                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
                                ActiveForm = frmError
                            End If
                        Else
                            ' SE SOLICITA EL CONTENEDOR A UBICAR
                            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaContenedor")
                            _ActivafrmSolicitaContenedor()
                        End If


                    End If

                End If
            Else
                ' Users without permission see frmNoAcceso with the message ValidaPermisos
                ' prepared.
                ActiveForm = frmNoAcceso
            End If
        End If
        ' Styling is applied on every request, postbacks included, to whatever form the handlers
        ' left active.
        AsignaEstiloRF(ActiveForm)
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' An expired view state sends the user to the timeout page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
