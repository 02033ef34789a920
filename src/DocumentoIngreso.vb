' Handles inbound documents: queries them and cancels them inside a database transaction.
' DocumentoIngreso_Class mostly forwards to inherited underscore-prefixed members; its own code
' builds a record count and a filtered search joined to its lookup tables. When _EsTransaccion is
' set, reads go through Comando so they run inside the caller's open transaction.
' CancelaDocumentoIngreso_class checks its inputs and opens or reuses a transaction. It sets every
' pending detail line and then the document header to Recibido, logging one row per line, and
' commits or rolls back as FinTransaccion directs. Each step reports failure through _Err and
' _ErrorStr, which the next step checks before doing more work.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class DocumentoIngreso_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Builds the base query with CadenaOuter and lets _CreaCuentaCondicion shape it for the chosen
    ''' TipoCuenta, then reads the nRegistros column of the first row. It returns 0 when no row
    ''' comes back, when nRegistros is null or when the query fails, so callers must check Err
    ''' rather than read meaning into a zero. The Integer count is widened to Double on return.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As TipoCuenta) As Double

        Dim _NumRegistros As Integer = 0
        Dim _DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim mdsDatos As DataSet
        Dim mdtDatos As DataTable

        sSQL = CadenaOuter()
        sSQL = _CreaCuentaCondicion(OpcionCuenta, sSQL)

        ' Running through Comando makes the read part of the caller's open transaction, so it sees
        ' rows written earlier in that same transaction.
        If Me._EsTransaccion Then
            mdsDatos = _DB.SeleccionaDB(sSQL, "DocumentoIngreso", Comando)
        Else
            mdsDatos = _DB.SeleccionaDB(sSQL, "DocumentoIngreso")
        End If

        If Not _DB.err Then
            mdtDatos = mdsDatos.Tables(0)

            If mdtDatos.Rows.Count > 0 Then
                ' A null nRegistros gives Nothing, which becomes 0 when stored in the Integer; a
                ' count of 17 is returned as 17.
                _NumRegistros = IIf(mdtDatos.Rows(0).IsNull("nRegistros"), Nothing, mdtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = _DB.Err
            _ErrorStr = _DB.ErrorStr
        End If

        ' Both objects are disposed only after the count has been copied out; when the query fails
        ' mdtDatos was never assigned, so its block is skipped.
        If Not mdsDatos Is Nothing Then
            mdsDatos.Dispose()
            mdsDatos = Nothing
        End If

        If Not mdtDatos Is Nothing Then
            mdtDatos.Dispose()
            mdtDatos = Nothing
        End If

        Return _NumRegistros

    End Function

    ''' <summary>
    ''' Returns documents with the names of their warehouse, company, type, state, provenance,
    ''' origin, condition and destination. Each filter property still equal to Nothing adds no
    ''' condition; the others are ANDed together. The DataSet is returned even when the query fails,
    ''' and _Err tells the caller which case applies.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim _DB As Object = TipoDB("strConnSQL")
        Dim sSQL As String
        Dim mdsDatos As DataSet

        sSQL = CadenaOuter()

        sSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        sSQL += " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        sSQL += " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        sSQL += " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"
        ' The seven inner joins leave out any document that lacks one of those lookups; Destino is
        ' a left outer join, so documents without IDDestino still appear, with NombreDestino null.
        sSQL += " FROM DocumentoIngreso AS DI INNER JOIN"
        sSQL += " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        sSQL += " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        sSQL += " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        sSQL += " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        sSQL += " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        sSQL += " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        sSQL += " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        sSQL += " Destino AS D ON DI.IDDestino = D.IDDestino"
        ' 1 = 1 lets every optional filter below begin with AND, whichever filters are present.
        sSQL += " WHERE 1 = 1"

        If IDBodega <> Nothing Then
            sSQL += " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            sSQL += " AND DI.IDCompania = " & IDCompania.ToString
        End If

        If IDDocumentoIngreso <> Nothing Then
            ' Doubling single quotes keeps the value inside the string literal, so O'Brien is sent
            ' as 'O''Brien'.
            sSQL += " AND DI.IDDocumentoIngreso = '" & IDDocumentoIngreso.Replace("'", "''") & "'"
        End If

        If DocumentoReferencia <> Nothing Then
            sSQL += " AND DI.DocumentoReferencia = '" & DocumentoReferencia.Replace("'", "''") & "'"
        End If

        If IDOrigen <> Nothing Then
            sSQL += " AND DI.IDOrigen = '" & IDOrigen.Replace("'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            ' Matches a document by its own IDDestino or by any DistribucionIngreso row for that
            ' destination, so a document split across several destinations is found under each of
            ' them.
            sSQL += " AND (DI.IDDestino = '" & IDDestino.Replace("'", "''") & "' OR DI.IDDocumentoIngreso IN (SELECT DISTINCT IDDocumentoIngreso FROM DistribucionIngreso WHERE IDDestino =  '" & IDDestino.Replace("'", "''") & "'))"

        End If

        ' Falls back to ordering by IDDocumentoIngreso when either the column or the direction is
        ' missing or rejected. For example, "DI.FechaDocumento" with "desc" is used as given,
        ' while "Fecha Documento" fails because of the space.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) Then
            sSQL += " ORDER BY IDDocumentoIngreso"

        ElseIf Not _EsOrdenValido(CampoOrdena, TipoOrdena) Then
            sSQL += " ORDER BY IDDocumentoIngreso"

        Else
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena

        End If

        If Me._EsTransaccion Then
            mdsDatos = _DB.SeleccionaDB(sSQL, "DocumentoIngreso", Comando)
        Else
            mdsDatos = _DB.SeleccionaDB(sSQL, "DocumentoIngreso")
        End If


        _Err = _DB.Err
        _ErrorStr = _DB.ErrorStr

        Return mdsDatos

    End Function

    ''' <summary>
    ''' After trimming, the column must be letters, digits and underscores, not starting with a
    ''' digit, with an optional single prefix and dot such as DI.FechaDocumento. The direction must
    ''' be ASC or DESC in any letter case.
    ''' </summary>
    Private Function _EsOrdenValido(ByVal sCampo As String, ByVal sTipo As String) As Boolean
        If Not Regex.IsMatch(sCampo.Trim(), "\A[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?\z") Then
            Return False
        End If
        Dim sDireccion As String = sTipo.Trim()
        Return String.Equals(sDireccion, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(sDireccion, "DESC", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The public members below forward directly to the inherited implementations of the same name.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica(ByVal OpcionModifica As TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function


    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

  
    Public Function SeleccionaBusca(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _SeleccionaBusca(OpcionConsulta)
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Function SeleccionaDesgloseIngreso() As DataSet
        Return _SeleccionaDesgloseIngreso()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The field list sets what the search combo offers, in the same order as the TipoBusqueda
        ' values 0 through 7.
        _ComboBusqueda("IDDocumentoIngreso, DocumentoReferencia, IDTipoIngreso, TipoIngreso, IDEstadoIngreso, EstadoIngreso, IDOrigen, Origen", ddlBusqueda)
    End Sub

    Public Sub ComboBusquedaPorCita(ByRef ddlBusqueda As Object)
        ' Same combo filled with IDCita as the only search field.
        _ComboBusqueda("IDCita", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Overloads Function CuentaPorCondicion(ByVal OpcionCuenta As TipoCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    Public Enum ConsultaCantidad As Integer
        Todos = 0
        CantidadRecibida = 1
    End Enum

    ''' <summary>
    ''' Options passed to the inherited _Selecciona, _SeleccionaBusca and _SeleccionaProceso;
    ''' explicit numbers keep each name's value fixed if members are added or reordered.
    ''' </summary>
    Public Enum OpcionConsulta As Integer
        SeleccionaPendientes = 0
        SeleccionaPendientesSinAnden = 1
        SeleccionaPendientesSinAndenConCita = 2
        SeleccionaPendientesSinAndenConModPatio = 3
        SeleccionaPendientesSinAndenConModPatioSimultaneo = 4
        SeleccionaPendientesSinAndenConModCita = 5
        SeleccionaPendientesConAnden = 6
        SeleccionaPendientesConAndenConModCitaConModPatio = 7
        SeleccionaPendientesConCita = 8
        SeleccionaEstadoIngreso = 9
        SeleccionaEstadoIngresoConAnden = 10
        SeleccionaConAnden = 11
        SeleccionaLlave = 12
        SeleccionaTipoTarea = 13
        SeleccionaAcuseReciboVigente = 14
        SeleccionaAcuseReciboHistorico = 15
        SeleccionaAcuseReciboTotal = 16
        SeleccionaAcuseReciboTrans = 17
        SeleccionaTotalDoctosAgrupadoDocto = 18
        SeleccionaTotalDoctosDetalleAgrupadoDetalle = 19
        SeleccionaTotalDoctosAgrupadoOrigen = 20
        SeleccionaTotalDoctosAgrupadoOrigenProducto = 21
        SeleccionaTotalDoctosAgrupadoDestino = 22
        SeleccionaTotalDoctosAgrupadoDestinoProducto = 23
        SeleccionaTotalDoctosAgrupadoProducto = 24
        SeleccionaTotalDoctosSFAgrupadoDocto = 25
        SeleccionaTotalDoctosSFDetalleAgrupadoDetalle = 26
        SeleccionaTotalDoctosSFAgrupadoOrigen = 27
        SeleccionaTotalDoctosSFAgrupadoOrigenProducto = 28
        SeleccionaTotalDoctosSFAgrupadoDestino = 29
        SeleccionaTotalDoctosSFAgrupadoDestinoProducto = 30
        SeleccionaTotalDoctosSFAgrupadoProducto = 31
        SeleccionaCuentaDoctosAgrupadoDocto = 32
        SeleccionaCuentaDoctosAgrupadoOrigen = 33
        SeleccionaCuentaDoctosAgrupadoDestino = 34
        SeleccionaCuentaDoctosAgrupadoDistribucionIngreso = 35
        SeleccionaDeUnaListaConPatio = 36
        SeleccionaDeUnaListaConCita = 37
        SeleccionaCargoRutaVigente = 38
        SeleccionaCargoRutaHistorico = 39
        SeleccionaDoctoIngresoProducto = 40
        SeleccionaDesgloseIngreso = 41
        SeleccionaLlaveInventarioCiclico = 42
    End Enum

    ''' <summary>
    ''' Positions mirror the field list given to _ComboBusqueda in ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDDocumentoIngreso = 0
        DocumentoReferencia = 1
        IDTipoIngreso = 2
        TipoIngreso = 3
        IDEstadoIngreso = 4
        EstadoIngreso = 5
        IDOrigen = 6
        Origen = 7
    End Enum

    ''' <summary>
    ''' Selects which count query _CreaCuentaCondicion builds for _CuentaPorCondicion.
    ''' </summary>
    Public Enum TipoCuenta As Integer
        PorLlave = 0
        TotalDoctos = 1
        EstadoDocumento = 2
    End Enum

    Public Enum TipoModificacion As Integer
        EstadoIngreso = 0
    End Enum

End Class

''' <summary>
''' Its private properties are set once per call by CancelaDocumentoIngreso and read by the helpers
''' below; every entity it creates is given TransaccionDB.cmd so all writes share one transaction.
''' </summary>
Public Class CancelaDocumentoIngreso_class
    Inherits EntidadGenerica_Class

    Private _IDDocumentoIngreso As String
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer
    Private _InicioTransaccion As String
    Private _FinTransaccion As String
    ''' <summary>
    ''' Either created here or received from the caller, and handed back through the ByRef argument
    ''' so several operations can share one transaction.
    ''' </summary>
    Private _TransaccionDB As Object

    Private Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal Valor As String)
            _IDDocumentoIngreso = Valor
        End Set
    End Property

    Private Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Valor As String)
            _IDUsuario = Valor
        End Set
    End Property

    Private Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoTransaccion = Valor
        End Set
    End Property

    Private Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Valor As String)
            _InicioTransaccion = Valor
        End Set
    End Property

    Private Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Valor As String)
            _FinTransaccion = Valor
        End Set
    End Property

    Private Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Valor As Object)
            _TransaccionDB = Valor
        End Set
    End Property

    ''' <summary>
    ''' The error is replaced only when the rollback itself fails; otherwise the error that caused
    ''' the rollback is kept.
    ''' </summary>
    Private Sub _Rollback()

        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' With no earlier error it commits; if the commit fails, its error is recorded and a rollback
    ''' is tried, and a failing rollback overwrites that error. With an earlier error it rolls back
    ''' instead, and _Err stays True either way.
    ''' </summary>
    Private Sub _Procesa()

        If Not _Err Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If

        Else
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets the header state to Recibido (3) through the EstadoIngreso modification, on the shared
    ''' command, so it commits or rolls back together with the detail changes.
    ''' </summary>
    Private Sub _ModificaEstadoDocumentoIngreso()
        Dim _DocumentoIngreso As New DocumentoIngreso_Class

        _DocumentoIngreso.Comando = TransaccionDB.cmd
        _DocumentoIngreso.IDDocumentoIngreso = IDDocumentoIngreso
        _DocumentoIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
        _DocumentoIngreso.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)

        If Not _DocumentoIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DocumentoIngreso.Err
            _ErrorStr = _DocumentoIngreso.ErrorStr
        End If

        _DocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Writes one log row copied from the detail, stamped with the current time, the user,
    ''' transaction type 22 and state Recibido.
    ''' </summary>
    Private Sub _AgregaTransDetalleIngreso(ByVal DetalleIngreso As DetalleIngreso_Class)

        Dim _TransDetalleIngreso As New TransDetalleIngreso_Class

        _TransDetalleIngreso.Comando = TransaccionDB.cmd
        _TransDetalleIngreso.CopiaDetalle(DetalleIngreso)
        _TransDetalleIngreso.FechaHora = Now
        _TransDetalleIngreso.IDUsuario = IDUsuario
        _TransDetalleIngreso.IDTipoTransaccion = IDTipoTransaccion
        _TransDetalleIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
        _TransDetalleIngreso.Agrega()

        If Not _TransDetalleIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _TransDetalleIngreso.Err
            _ErrorStr = _TransDetalleIngreso.ErrorStr
        End If

        _TransDetalleIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Reloads the detail first so Modifica writes back its current fields with only the state
    ''' changed; the log row is added only after the update succeeds.
    ''' </summary>
    Private Sub _ModificaDetalleIngreso(ByVal iIDDetalleIngreso As Integer)

        Dim _DetalleIngreso As New DetalleIngreso_Class

        _DetalleIngreso.Comando = TransaccionDB.cmd
        _DetalleIngreso.IDDocumentoIngreso = IDDocumentoIngreso
        _DetalleIngreso.IDDetalleIngreso = iIDDetalleIngreso
        _DetalleIngreso.SeleccionaProceso()
        If Not _DetalleIngreso.Err Then
            _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
            _DetalleIngreso.Modifica()
            If Not _DetalleIngreso.Err Then
                _AgregaTransDetalleIngreso(_DetalleIngreso)
            Else
                _Err = _DetalleIngreso.Err
                _ErrorStr = _DetalleIngreso.ErrorStr
            End If

        Else
            _Err = _DetalleIngreso.Err
            _ErrorStr = _DetalleIngreso.ErrorStr
        End If

        _DetalleIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Processes each pending detail in order and stops at the first error, leaving commit or
    ''' rollback to _CancelaDocumentoIngreso. Finding no pending details counts as an error, so such
    ''' a document cannot be cancelled.
    ''' </summary>
    Private Sub _DetallesIngreso()

        Dim _DetalleIngreso As New DetalleIngreso_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _Renglon As DataRow
        Dim _Row As Integer = 0

        _DetalleIngreso.Comando = TransaccionDB.cmd
        _DetalleIngreso.IDDocumentoIngreso = IDDocumentoIngreso
        _DataSet = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPendientes)
        If Not _DetalleIngreso.Err Then
            _DataTable = _DataSet.Tables(0)

            If _DataTable.Rows.Count > 0 Then
                For Each _Renglon In _DataTable.Rows

                    ' The row is read through _Row, which advances once per pass of the For Each,
                    ' so it points at the same row as _Renglon.
                    _DetalleIngreso.IDDetalleIngreso = _DataTable.Rows(_Row).Item("IDDetalleIngreso")
                    _ModificaDetalleIngreso(_DetalleIngreso.IDDetalleIngreso)

                    If _Err = True Then Exit For
                    _Row += 1

                Next

            Else
                _Err = True
                ' The detail ID in this message is the value the new object was created with,
                ' since no row was read.
                _ErrorStr = "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & IDDocumentoIngreso & " IDDetalleIngreso " & _DetalleIngreso.IDDetalleIngreso.ToString

            End If
        Else
            _Err = _DetalleIngreso.Err
            _ErrorStr = _DetalleIngreso.ErrorStr

        End If

        _DetalleIngreso = Nothing


    End Sub



    ''' <summary>
    ''' InicioTransaccion "SI" opens a new transaction; any other value keeps the one passed in. The
    ''' updates run only when FinTransaccion is "NO". "SI" only commits or rolls back the work of
    ''' earlier calls on the same transaction. With any other value the transaction stays open for
    ''' the caller unless an error forced a rollback.
    ''' </summary>
    Private Sub _CancelaDocumentoIngreso()

        IDTipoTransaccion = TipoTransaccion.CancelacionDocumentoIngreso

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        If FinTransaccion = "NO" Then

            _DetallesIngreso()

            If Not _Err Then
                _ModificaEstadoDocumentoIngreso()
            End If

        End If

        If FinTransaccion = "SI" Then

            _Procesa()

        Else

            If _Err Then

                _Rollback()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Each failed check overwrites _ErrorStr, so when several values are missing only the last
    ''' message remains; missing both IDs leaves "Falta el IDUsuario". With InicioTransaccion "NO" a
    ''' transaction object must be supplied. Any validation failure stops all work and leaves
    ''' oTransaccionDB unchanged.
    ''' </summary>
    Public Sub CancelaDocumentoIngreso(ByVal sIDDocumentoIngreso As String, ByVal sIDUsuario As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"

        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"

        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"

        End If

        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"

        End If

        If sInicioTransaccion = "NO" Then

            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"

            End If

        End If

        If Not _Err Then

            IDDocumentoIngreso = sIDDocumentoIngreso
            IDUsuario = sIDUsuario
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _CancelaDocumentoIngreso()
            ' Returning the transaction lets the caller pass it to the next call with
            ' InicioTransaccion "NO" and finish with FinTransaccion "SI".
            oTransaccionDB = TransaccionDB

        End If


    End Sub

    ''' <summary>
    ''' Only Recibido (3) is used in this class.
    ''' </summary>
    Private Enum EstadoIngreso As Integer
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum

    Private Enum TipoTransaccion As Integer
        ''' <summary>
        ''' This value stamps every log row written by this class.
        ''' </summary>
        CancelacionDocumentoIngreso = 22
    End Enum

End Class
