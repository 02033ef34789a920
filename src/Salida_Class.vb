' Creates an outbound document record, optionally inside a database transaction that several calls
' can share. The InicioTransaccion and FinTransaccion flags ("SI"/"NO") decide whether a call
' opens the transaction and whether it commits or rolls back. _CreaDocumentoSalida loads
' configuration rows for the document's warehouse, company and exit type, fills still-empty fields
' with their configured defaults, fills any remaining dates, takes or generates the document ID
' and inserts through the shared transaction command. Every step copies a helper's Err/ErrorStr
' into the inherited _Err/_ErrorStr, and later steps check _Err before they run.
Imports System.Web.Mail
Imports System.Data
Imports System.Security.Cryptography
Imports System.Web

Partial Public Class Salida_Class
    Inherits ErrorGenerica_Class

#Region "Variables"
    Private _Conexion As Object
    ''' <summary>
    ''' Input document whose fields are defaulted and copied into the insert; it is dereferenced
    ''' directly, so it must be assigned before _CreaDocumentoSalida runs.
    ''' </summary>
    Private DocumentoSalida As DocumentoSalida_Class
    Private DetalleSalida As DetalleSalida_Class
    Private Embarque As Embarque_Class
    Private DetalleEmbarque As DetalleEmbarque_Class

    Private _IDAnden As Integer
    Private _IDUnidadTransporte As Integer

    Private _IDUsuario As String
    Private _IDRol As Integer
    ''' <summary>
    ''' "SI" makes _CreaDocumentoSalida open its own transaction; any other value means
    ''' TransaccionDB must already hold the transaction of an earlier call.
    ''' </summary>
    Private _InicioTransaccion As String
    Private _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction wrapper; its cmd, commit, rollback, Err and ErrorStr members are
    ''' used, so the object assigned here must expose all of them.
    ''' </summary>
    Private _TransaccionDB As Object

    Private _EtiquetaMaestra As String
#End Region

#Region "Propiedades"
    Private Property InicioTransaccion() As String
        Get
            Return Me._InicioTransaccion
        End Get
        Set(ByVal Value As String)
            Me._InicioTransaccion = Value
        End Set
    End Property
    Private Property FinTransaccion() As String
        Get
            Return Me._FinTransaccion
        End Get
        Set(ByVal Value As String)
            Me._FinTransaccion = Value
        End Set
    End Property
    Private Property TransaccionDB() As Object
        Get
            Return Me._TransaccionDB
        End Get
        Set(ByVal Value As Object)
            Me._TransaccionDB = Value
        End Set
    End Property
    Private Property Conexion() As Object
        Get
            Return (Me._Conexion)
        End Get
        Set(ByVal Value As Object)
            Me._Conexion = Value
            ' Assigning a connection also raises the _ConConexion flag.
            Me._ConConexion = True
        End Set
    End Property
#End Region

#Region "Procedimientos Privados"

    ''' <summary>
    ''' _ErrorStr is overwritten only when the rollback itself fails, so the error of the step that
    ''' caused the rollback otherwise stays visible to the caller.
    ''' </summary>
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Commits only when no earlier step set _Err. A failed commit is recorded and then rolled
    ''' back, and a failing rollback replaces the commit error. When _Err was already set, it rolls
    ''' back and keeps the original error unless the rollback fails.
    ''' </summary>
    Private Sub _Procesa()
        If _Err = False Then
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
    ''' Reads ValorDefault as three comma-separated pieces in order: variable, number and unit. If
    ''' the pieces are "Hoy", "-1" and "Mes", the result is today minus one month. If any piece is
    ''' missing, the Date default (Nothing) is returned.
    ''' </summary>
    Private Function ValorDefaultFecha(ByVal ValorDefault As String) As Date
        Dim dFecha As Date = Nothing
        Dim dVariable As String
        Dim dNumero As String
        Dim dUnidad As String

        dVariable = ObtieneSubCadena(ValorDefault, ",")

        If dVariable <> Nothing Then
            dNumero = ObtieneSubCadena(ValorDefault, ",")
            If dNumero <> Nothing Then
                dUnidad = ObtieneSubCadena(ValorDefault, ",")
                If dUnidad <> Nothing Then
                    ' Only "Hoy" sets a base date; any other variable adds the offset to the Date
                    ' default value instead of to today.
                    If dVariable = "Hoy" Then dFecha = Date.Today()
                    ' Units other than "Dia", "Mes" and "Anio" leave the base date unchanged. A
                    ' number piece that is not numeric makes CDbl throw.
                    Select Case dUnidad
                        Case "Dia"
                            dFecha = DateAdd(DateInterval.Day, CDbl(dNumero), dFecha)
                        Case "Mes"
                            dFecha = DateAdd(DateInterval.Month, CDbl(dNumero), dFecha)
                        Case "Anio"
                            dFecha = DateAdd(DateInterval.Year, CDbl(dNumero), dFecha)
                    End Select
                End If
            End If
        End If

        Return dFecha
    End Function

    ''' <summary>
    ''' Uses the caller's IDDocumentoSalida when present; otherwise it generates one from the
    ''' sequence keyed by warehouse and company. Returns the ID on success. On any failure it
    ''' returns Nothing and sets _Err/_ErrorStr.
    ''' </summary>
    Private Function _AgregaDocumentoSalida() As String
        Dim SecuenciaDocumentoSalida_ As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoSalida)
        Dim DocumentoSalida_ As New DocumentoSalida_Class

        If DocumentoSalida.IDDocumentoSalida <> Nothing Then
            DocumentoSalida_.IDDocumentoSalida = DocumentoSalida.IDDocumentoSalida
        Else
            SecuenciaDocumentoSalida_.IDBodega = DocumentoSalida.IDBodega
            SecuenciaDocumentoSalida_.IDCompania = DocumentoSalida.IDCompania
            DocumentoSalida_.IDDocumentoSalida = SecuenciaDocumentoSalida_.GeneraSecuencia
        End If
        If SecuenciaDocumentoSalida_.Err = False Then
            ' Running the insert on the transaction's command makes it commit or roll back
            ' together with the rest of the transaction.
            DocumentoSalida_.Comando = TransaccionDB.cmd
            DocumentoSalida_.IDBodega = DocumentoSalida.IDBodega
            DocumentoSalida_.IDCompania = DocumentoSalida.IDCompania
            DocumentoSalida_.IDTipoSalida = DocumentoSalida.IDTipoSalida
            DocumentoSalida_.IDDestino = DocumentoSalida.IDDestino
            DocumentoSalida_.IDClienteDestino = DocumentoSalida.IDClienteDestino
            DocumentoSalida_.IDOrigen = DocumentoSalida.IDOrigen
            DocumentoSalida_.IDProducto = DocumentoSalida.IDProducto
            DocumentoSalida_.IDPrioridad = DocumentoSalida.IDPrioridad
            DocumentoSalida_.IDTipoBackOrder = DocumentoSalida.IDTipoBackOrder
            DocumentoSalida_.DocumentoReferencia = DocumentoSalida.DocumentoReferencia
            DocumentoSalida_.DocumentoAlternativo = DocumentoSalida.DocumentoAlternativo
            DocumentoSalida_.FechaDocumento = DocumentoSalida.FechaDocumento
            DocumentoSalida_.FechaInicio = DocumentoSalida.FechaInicio
            DocumentoSalida_.FechaFin = DocumentoSalida.FechaFin
            DocumentoSalida_.Cantidad = DocumentoSalida.Cantidad
            DocumentoSalida_.FechaCaducidad = DocumentoSalida.FechaCaducidad
            DocumentoSalida_.Observacion = DocumentoSalida.Observacion
            DocumentoSalida_.Nota1 = DocumentoSalida.Nota1
            DocumentoSalida_.Nota2 = DocumentoSalida.Nota2
            DocumentoSalida_.Agrega()
            If DocumentoSalida_.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                _AgregaDocumentoSalida = DocumentoSalida_.IDDocumentoSalida
            Else
                _Err = DocumentoSalida_.Err
                _ErrorStr = DocumentoSalida_.ErrorStr
            End If
        Else
            _Err = SecuenciaDocumentoSalida_.Err
            _ErrorStr = SecuenciaDocumentoSalida_.ErrorStr
        End If
        DocumentoSalida_ = Nothing
        SecuenciaDocumentoSalida_ = Nothing
        ' The caller writes this value back into DocumentoSalida.IDDocumentoSalida, so a failure
        ' leaves that field as Nothing.
        Return _AgregaDocumentoSalida
    End Function

    ''' <summary>
    ''' Applies one configuration row to the field named by Campo, but only when that field is still
    ''' empty (Nothing for text and dates, 0 for numbers), so caller-supplied values always win. The
    ''' literal "NULL" keeps the field empty. Date fields go through ValorDefaultFecha, and field
    ''' names not listed here are ignored.
    ''' </summary>
    Private Sub ValorDefaultDocSal(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)
        Dim valor As String
        Dim FechaNull As Date = Nothing
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "IDOrigen"
                If DocumentoSalida.IDOrigen = Nothing Then
                    ' Both branches of the IIf yield ValorDefault, so valor is simply the
                    ' configured text.
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.IDOrigen = Nothing
                    Else
                        DocumentoSalida.IDOrigen = valor
                    End If
                End If
            Case "IDProducto"
                If DocumentoSalida.IDProducto = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.IDProducto = Nothing
                    Else
                        DocumentoSalida.IDProducto = valor
                    End If
                End If
            Case "IDPrioridad"
                If DocumentoSalida.IDPrioridad = 0 Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.IDPrioridad = 0
                    Else
                        ' CInt throws if the configured default is not numeric.
                        DocumentoSalida.IDPrioridad = CInt(valor)
                    End If
                End If
            Case "Cantidad"
                If DocumentoSalida.Cantidad = 0 Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.Cantidad = 0
                    Else
                        ' CDbl throws if the configured default is not numeric.
                        DocumentoSalida.Cantidad = CDbl(valor)
                    End If
                End If
            Case "DocumentoReferencia"
                If DocumentoSalida.DocumentoReferencia = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.DocumentoReferencia = Nothing
                    Else
                        DocumentoSalida.DocumentoReferencia = valor
                    End If
                End If
            Case "DocumentoAlternativo"
                If DocumentoSalida.DocumentoAlternativo = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.DocumentoAlternativo = Nothing
                    Else
                        DocumentoSalida.DocumentoAlternativo = valor
                    End If
                End If
            Case "FechaDocumento"
                If DocumentoSalida.FechaDocumento = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    ' For this field "NULL" only clears the local value; the document date stays
                    ' empty, and RevisaValoresDocSal later sets it to now.
                    If valor = "NULL" Then
                        valor = Nothing
                    Else
                        If valor <> Nothing Then
                            DocumentoSalida.FechaDocumento = ValorDefaultFecha(valor)
                        End If
                    End If
                End If
            Case "FechaCaducidad"
                ' FechaNull holds the Date default, so this test is the same emptiness check the
                ' other date cases make with Nothing.
                If DocumentoSalida.FechaCaducidad = FechaNull Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.FechaCaducidad = FechaNull
                    Else
                        If valor <> Nothing Then
                            DocumentoSalida.FechaCaducidad = ValorDefaultFecha(valor)
                        End If
                    End If
                End If
            Case "FechaInicio"
                If DocumentoSalida.FechaInicio = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.FechaInicio = FechaNull
                    Else
                        If valor <> Nothing Then
                            DocumentoSalida.FechaInicio = ValorDefaultFecha(valor)
                        End If
                    End If
                End If
            Case "FechaFin"
                If DocumentoSalida.FechaFin = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.FechaFin = FechaNull
                    Else
                        If valor <> Nothing Then
                            DocumentoSalida.FechaFin = ValorDefaultFecha(valor)
                        End If
                    End If
                End If
            Case "Observacion"
                If DocumentoSalida.Observacion = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.Observacion = Nothing
                    Else
                        DocumentoSalida.Observacion = valor
                    End If
                End If
            Case "Nota1"
                If DocumentoSalida.Nota1 = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.Nota1 = Nothing
                    Else
                        DocumentoSalida.Nota1 = valor
                    End If
                End If
            Case "Nota2"
                If DocumentoSalida.Nota2 = Nothing Then
                    valor = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                    If valor = "NULL" Then
                        DocumentoSalida.Nota2 = Nothing
                    Else
                        DocumentoSalida.Nota2 = valor
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fetches the configuration rows for entity "DocumentoSalida" filtered by warehouse, company
    ''' and exit type. One configuration object is reused, and its fields are overwritten for each
    ''' row before ValorDefaultDocSal reads them. A query error is copied to _Err, which stops
    ''' _CreaDocumentoSalida before the insert.
    ''' </summary>
    Private Sub ConfiguracionDocumentoSalidaDocSal()
        Dim ConfiguracionDocumentoSalida_ As New ConfiguracionDocumentoSalida_Class
        Dim ds As System.Data.DataSet
        Dim dt As System.Data.DataTable
        Dim indice As Integer = 0
        Dim row As System.Data.DataRow

        ConfiguracionDocumentoSalida_.IDBodega = DocumentoSalida.IDBodega
        ConfiguracionDocumentoSalida_.IDCompania = DocumentoSalida.IDCompania
        ConfiguracionDocumentoSalida_.IDTipoSalida = DocumentoSalida.IDTipoSalida

        ConfiguracionDocumentoSalida_.Entidad = "DocumentoSalida"
        ds = ConfiguracionDocumentoSalida_.SeleccionaBuscaGeneral
        If ConfiguracionDocumentoSalida_.Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' indice advances in step with the For Each, so dt.Rows(indice) is always the
                ' current row.
                For Each row In dt.Rows
                    ConfiguracionDocumentoSalida_.Campo = dt.Rows(indice).Item("Campo")
                    ConfiguracionDocumentoSalida_.Visible = dt.Rows(indice).Item("Visible")
                    ConfiguracionDocumentoSalida_.Editable = dt.Rows(indice).Item("Editable")
                    ConfiguracionDocumentoSalida_.Modificable = dt.Rows(indice).Item("Modificable")
                    ' Database nulls arrive as DBNull and are mapped to Nothing, so rows without a
                    ' default are skipped below.
                    ConfiguracionDocumentoSalida_.ValorDefault = IIf(dt.Rows(indice).IsNull("ValorDefault"), Nothing, dt.Rows(indice).Item("ValorDefault"))

                    If ConfiguracionDocumentoSalida_.ValorDefault <> Nothing Then
                        ValorDefaultDocSal(ConfiguracionDocumentoSalida_)
                    End If
                    indice += 1
                Next
            End If
        Else
            _Err = ConfiguracionDocumentoSalida_.Err
            _ErrorStr = ConfiguracionDocumentoSalida_.ErrorStr
        End If
        ConfiguracionDocumentoSalida_ = Nothing
        ' ds and dt are disposed only when they were assigned; on a query error dt is never set.
        If ds Is Nothing = False Then ds.Dispose() : ds = Nothing
        If dt Is Nothing = False Then dt.Dispose() : dt = Nothing
    End Sub

    ''' <summary>
    ''' Runs after the configuration defaults, so it only fills dates that neither the caller nor
    ''' the configuration supplied. Example: with no configured FechaFin, a document created now
    ''' gets FechaInicio = now and FechaFin = now plus 7 days.
    ''' </summary>
    Private Sub RevisaValoresDocSal()
        If Me.DocumentoSalida.IDDocumentoSalida <> Nothing Then
            ' When an ID is supplied, it also becomes DocumentoReferencia and overrides any caller
            ' or configured reference.
            Me.DocumentoSalida.DocumentoReferencia = Me.DocumentoSalida.IDDocumentoSalida
        End If
        If Me.DocumentoSalida.FechaDocumento = Nothing Then
            Me.DocumentoSalida.FechaDocumento = ConvierteFecha(ConvierteFecha(System.DateTime.Now))
        End If
        If Me.DocumentoSalida.FechaInicio = Nothing Then
            Me.DocumentoSalida.FechaInicio = ConvierteFecha(ConvierteFecha(System.DateTime.Now))
        End If
        If Me.DocumentoSalida.FechaFin = Nothing Then
            Me.DocumentoSalida.FechaFin = ConvierteFecha(ConvierteFecha(AgregaDiaAFecha(System.DateTime.Now, 7)))
        End If
    End Sub

    ''' <summary>
    ''' Step order matters: configuration defaults, then fallback dates, then the insert. A
    ''' configuration error skips both later steps.
    ''' </summary>
    Private Sub _CreaDocumentoSalida()
        If Me.InicioTransaccion = "SI" Then Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        ConfiguracionDocumentoSalidaDocSal()
        If _Err = False Then
            RevisaValoresDocSal()
            DocumentoSalida.IDDocumentoSalida = _AgregaDocumentoSalida()
        End If
        ' With FinTransaccion "SI", this call commits or rolls back. Otherwise it only rolls back
        ' on error, and a successful insert stays uncommitted for a later call to finish.
        If Me.FinTransaccion = "SI" Then
            _Procesa()

        Else
            If _Err = True Then
                _Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits the work across calls that share one transaction. With FinTransaccion "NO" it loads
    ''' defaults and inserts; with "SI" it skips the insert and only commits or rolls back the
    ''' earlier work. With any other value nothing is inserted, and there is only a rollback if _Err
    ''' is already set.
    ''' </summary>
    Private Sub _CreaDocumentoSalida(ByVal bTransaccionIntermedia As Boolean)

        If Me.InicioTransaccion = "SI" Then Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        If Me.FinTransaccion = "NO" Then
            ConfiguracionDocumentoSalidaDocSal()
            If _Err = False Then
                RevisaValoresDocSal()
                DocumentoSalida.IDDocumentoSalida = _AgregaDocumentoSalida()
            End If
        End If
        If Me.FinTransaccion = "SI" Then
            _Procesa()

        Else
            If _Err = True Then
                _Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the next sub-detail number for the current detail line. It copies the document and
    ''' detail keys from the DetalleSalida field into the given object, counts the existing rows
    ''' with that key and adds one. For example, 3 existing rows give 4 and none give 1. On a count
    ''' error it returns 0 and copies the error into _Err/_ErrorStr.
    ''' </summary>
    Private Function _ValorSubdetalleSalida(ByVal _DetalleSalida As DetalleSalida_Class) As Integer
        Dim identificadorSubDetalle As Double
        _DetalleSalida.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida
        _DetalleSalida.IDDetalleSalida = DetalleSalida.IDDetalleSalida
        identificadorSubDetalle = _DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorLlave)
        If _DetalleSalida.Err = False Then
            If identificadorSubDetalle = 0 Then
                _ValorSubdetalleSalida = 1
            Else
                _ValorSubdetalleSalida = CInt(identificadorSubDetalle + 1)
            End If
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DetalleSalida.Err
            _ErrorStr = _DetalleSalida.ErrorStr
        End If
    End Function

#End Region
End Class
