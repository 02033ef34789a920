' Exports a received inbound document into the interface export tables: a header per breakdown
' row, a line per detail and, when configured, a row per distribution. The entry points load the
' document, accept only states 2 and 3, and run type-list checks that can reject it, retype it, or
' divert it to an internal-movement export. The regular path opens a transaction on the interface
' connection, deletes this document's rows still pending from an earlier run, writes the new rows,
' then calls _Procesa or _Rollback. Each step reports through the inherited _Err and _ErrorStr,
' and callers check _Err before going on.
Option Strict Off
Option Explicit On

Imports LORSANIX.General_Module
Imports System.Data.SqlClient

''' <summary>
''' Inherits _Err, _ErrorStr, _FechaHora, _TransaccionDB and the logging and configuration helpers
''' from InterfazComun_Class. The fields declared below are instance fields, so their values carry
''' over from one call to the next unless a method resets them.
''' </summary>
Public Class InterfazDocumentoIngresoExportacion_Class
    Inherits InterfazComun_Class

#Region " Declaraciones "

    ''' <summary>
    ''' External command object set through Comando. Only _RegistraDistribucionIngresoExportacion
    ''' reads it, and there it takes the place of _TransaccionDB.cmd.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True the first time Comando is assigned and is never set back to False in this
    ''' class, so from then on every distribution row is written through _Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Contiene la información de la estructura
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Structure SDetalleIngreso

        ''' <summary>
        ''' _DatosDetalleIngreso fills the warehouse, quality and reception values for each detail
        ''' row, and _RegistraDocumentoIngresoExportacion fills the reference for each breakdown
        ''' row. _RegistraDetalleIngresoExportacion then copies all four into the detail export row.
        ''' </summary>
        Public IDBodega As Long
        Public IDEstadoCalidad As String
        Public IDRecepcionTransporte As String
        Public DocumentoReferencia As String

        ''' <summary>
        ''' _RegistraDocumentoIngresoExportacion calls this for each breakdown row, which also
        ''' clears the warehouse, quality and reception values. _DatosDetalleIngreso sets them again
        ''' for every detail row before anything reads them.
        ''' </summary>
        Public Sub Reinicia()
            IDBodega = 0
            IDEstadoCalidad = Nothing
            IDRecepcionTransporte = Nothing
            DocumentoReferencia = Nothing
        End Sub

    End Structure

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Contiene la información de la estructura
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Structure SDocumentoIngresoTransaccionConjunto

        ''' <summary>
        ''' Holds one source row of the internal-movement query.
        ''' _DatosDocumentoIngresoTransaccionConjunto fills it and
        ''' _RegistraMovimientoInternoExportacion reads it, so the fill for a row must finish before
        ''' that row's write call.
        ''' </summary>
        Public IDProducto As String
        Public IDEstadoCalidad As String
        Public IDTipoTransaccion As Integer
        Public IDMotivoAjuste As Integer
        Public IDMotivoControlCalidad As Integer
        Public Cantidad As Double
        Public FechaHora As Date
        Public LoteProveedor As String
        Public LoteFabricante As String

        Public Sub Reinicia()
            IDProducto = Nothing
            IDEstadoCalidad = Nothing
            IDTipoTransaccion = 0
            IDMotivoAjuste = 0
            IDMotivoControlCalidad = 0
            Cantidad = 0
            FechaHora = Nothing
        End Sub

    End Structure

    ''' <summary>
    ''' Shared between the header and detail writers. The reference set by the last breakdown row in
    ''' _RegistraDocumentoIngresoExportacion is still in place when the detail loop runs, because
    ''' _DatosDetalleIngreso never writes DocumentoReferencia.
    ''' </summary>
    Private DetalleIngresoAux As SDetalleIngreso
    ''' <summary>
    ''' Holds the current source row while the internal-movement loop writes the line for it, and
    ''' the header for the first row.
    ''' </summary>
    Private DocumentoIngresoTransaccionConjunto As SDocumentoIngresoTransaccionConjunto
    ''' <summary>
    ''' Set to True when the ingreso type appears in the ComoMovInvI list and the movement export
    ''' has been attempted. _ValidaDocumentoIngreso then skips the regular export.
    ''' _DatosDocumentoIngreso resets it to False for every document.
    ''' </summary>
    Private InterfazMovimientoInterno As Boolean
    ''' <summary>
    ''' Chooses the cycle-count query over the regular one in
    ''' _DatosDocumentoIngresoTransaccionConjunto.
    ''' </summary>
    Private _BanderaInventarioCiclico As Boolean

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Lets a caller hand in its own command for distribution writes, for example before calling
    ''' DatosDistribucionIngreso, which opens no transaction of its own. The property is typed
    ''' Object, so nothing checks what is passed in.
    ''' </summary>
    Public Property Comando() As Object

        Get

            Return Me._Comando

        End Get

        Set(ByVal Value As Object)

            Me._Comando = Value
            ' Any assignment flips the flag, Nothing included. Clearing the property afterwards
            ' therefore still sends distribution writes through _Comando, which is then Nothing.
            Me._EsTransaccion = True

        End Set

    End Property

    ''' <summary>
    ''' Names the source document states. _DatosDocumentoIngreso accepts only RecibidoParcial (2)
    ''' and Recibido (3), which it writes there as literals.
    ''' </summary>
    Private Enum EstadoIngreso As Integer
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum

    ''' <summary>
    ''' Typed Object but stored in a Boolean field. With Option Strict Off the setter converts at
    ''' run time, so a value that cannot become Boolean throws InvalidCastException. The getter
    ''' returns a boxed Boolean.
    ''' </summary>
    Public Property BanderaInventarioCiclico() As Object

        Get

            Return Me._BanderaInventarioCiclico

        End Get

        Set(ByVal Value As Object)

            Me._BanderaInventarioCiclico = Value

        End Set

    End Property


#End Region

#Region " Metodos "

#Region " Documento Egreso Movimiento Interno "

    ''' <summary>
    ''' Writes one internal-movement line. lIDDetalleMovimientoInterno is the caller's 1-based row
    ''' position, and the ingreso document ID also serves as the movement document ID. Every other
    ''' field comes from DocumentoIngresoTransaccionConjunto, so that structure must already hold
    ''' the current row.
    ''' </summary>
    Private Sub _RegistraMovimientoInternoExportacion( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class, _
        ByVal lIDDetalleMovimientoInterno As Long)

        Dim MovimientoInternoExportacion As New MovimientoInternoExportacion_Class

        ' Uses the command of the open transaction, so the caller must set _TransaccionDB before
        ' this runs.
        MovimientoInternoExportacion.Comando = _TransaccionDB.cmd

        MovimientoInternoExportacion.IDDocumentoMovimientoInterno = DocumentoIngreso.IDDocumentoIngreso
        MovimientoInternoExportacion.IDDetalleMovimientoInterno = lIDDetalleMovimientoInterno
        MovimientoInternoExportacion.IDBodega = DocumentoIngreso.IDBodega
        MovimientoInternoExportacion.IDCompania = DocumentoIngreso.IDCompania
        MovimientoInternoExportacion.IDProducto = DocumentoIngresoTransaccionConjunto.IDProducto
        MovimientoInternoExportacion.IDMotivoAjuste = DocumentoIngresoTransaccionConjunto.IDMotivoAjuste
        MovimientoInternoExportacion.IDMotivoControlCalidad = DocumentoIngresoTransaccionConjunto.IDMotivoControlCalidad
        MovimientoInternoExportacion.IDEstadoCalidad = DocumentoIngresoTransaccionConjunto.IDEstadoCalidad
        MovimientoInternoExportacion.IDTipoTransaccion = DocumentoIngresoTransaccionConjunto.IDTipoTransaccion
        MovimientoInternoExportacion.Cantidad = DocumentoIngresoTransaccionConjunto.Cantidad
        MovimientoInternoExportacion.FechaHoraT = DocumentoIngresoTransaccionConjunto.FechaHora
        ' New rows are written with interface state 1, the state that the count and delete methods
        ' in this class filter on.
        MovimientoInternoExportacion.IDEstadoInterfaz = 1
        MovimientoInternoExportacion.FechaHora = _FechaHora
        MovimientoInternoExportacion.LoteProveedor = DocumentoIngresoTransaccionConjunto.LoteProveedor
        MovimientoInternoExportacion.LoteFabricante = DocumentoIngresoTransaccionConjunto.LoteFabricante

        MovimientoInternoExportacion.Agrega()
        ' A success clears _Err, and the caller's loop checks _Err right after this call to decide
        ' whether to go on.
        If Not MovimientoInternoExportacion.Err Then

            _Err = False
            _ErrorStr = Nothing

        Else

            _Err = MovimientoInternoExportacion.Err
            _ErrorStr = MovimientoInternoExportacion.ErrorStr

            ' Logged under the movement exchange type, the same type the movement entry logs use.
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)

        End If

        MovimientoInternoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Writes the single header of an internal movement. Reference, date, observation and note
    ''' fields come from DocumentoIngreso, which the caller has just loaded from the first source
    ''' row.
    ''' </summary>
    Private Sub _RegistraDoctoMovtoInternoExportacion( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class)

        Dim DoctoMovtoInternoExportacion As New DoctoMovtoInternoExportacion_Class

        DoctoMovtoInternoExportacion.Comando = _TransaccionDB.cmd

        DoctoMovtoInternoExportacion.IDDocumentoMovimientoInterno = DocumentoIngreso.IDDocumentoIngreso
        DoctoMovtoInternoExportacion.IDBodega = DocumentoIngreso.IDBodega
        DoctoMovtoInternoExportacion.IDCompania = DocumentoIngreso.IDCompania
        DoctoMovtoInternoExportacion.DocumentoReferencia = DocumentoIngreso.DocumentoReferencia
        DoctoMovtoInternoExportacion.FechaDocumento = DocumentoIngreso.FechaDocumento
        DoctoMovtoInternoExportacion.Observacion = DocumentoIngreso.Observacion
        DoctoMovtoInternoExportacion.Nota1 = DocumentoIngreso.Nota1
        DoctoMovtoInternoExportacion.Nota2 = DocumentoIngreso.Nota2
        DoctoMovtoInternoExportacion.IDEstadoInterfaz = 1
        DoctoMovtoInternoExportacion.FechaHora = _FechaHora

        DoctoMovtoInternoExportacion.Agrega()
        If Not DoctoMovtoInternoExportacion.Err Then

            _Err = False
            _ErrorStr = Nothing

        Else

            _Err = DoctoMovtoInternoExportacion.Err
            _ErrorStr = DoctoMovtoInternoExportacion.ErrorStr

            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)

        End If

        DoctoMovtoInternoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Exports each source row as an internal movement. It writes one
    ''' DoctoMovtoInternoExportacion header, from the first row, and a MovimientoInternoExportacion
    ''' line for every row. BanderaInventarioCiclico selects the cycle-count query instead of the
    ''' regular one.
    ''' </summary>
    Private Sub _DatosDocumentoIngresoTransaccionConjunto( _
        ByVal _IDDocumentoIngreso As String)

        ' i first selects table 0 and then serves as the row index inside the loop. Rows are read
        ' by position, and the For Each variable itself is never read.
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim dsDocumentoIngreso As DataSet
        Dim dtDocumentoIngreso As DataTable
        Dim i As Integer = 0

        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso

        ' The flag is read when this method is called. The cycle-count path has its own copy of
        ' this method, which always uses the cycle-count query.
        If _BanderaInventarioCiclico Then
            dsDocumentoIngreso = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlaveInventarioCiclico)
        Else
            dsDocumentoIngreso = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaDoctoIngresoProducto)
        End If


        If Not DocumentoIngreso.Err Then

            dtDocumentoIngreso = dsDocumentoIngreso.Tables(i)
            If dtDocumentoIngreso.Rows.Count > 0 Then

                Dim drwDocumentoIngreso As DataRow
                For Each drwDocumentoIngreso In dtDocumentoIngreso.Rows

                    ' The same DocumentoIngreso object is overwritten for every row, so the header
                    ' written at i = 0 holds the document fields of row 0.
                    DocumentoIngreso.IDDocumentoIngreso = dtDocumentoIngreso.Rows(i).Item("IDDocumentoIngreso")
                    DocumentoIngreso.IDBodega = dtDocumentoIngreso.Rows(i).Item("IDBodega")
                    DocumentoIngreso.IDCompania = dtDocumentoIngreso.Rows(i).Item("IDCompania")
                    DocumentoIngreso.DocumentoReferencia = IIf(dtDocumentoIngreso.Rows(i).IsNull("DocumentoReferencia"), Nothing, dtDocumentoIngreso.Rows(i).Item("DocumentoReferencia"))
                    ' A null motive becomes Nothing, which the Integer field stores as 0.
                    DocumentoIngresoTransaccionConjunto.IDMotivoAjuste = IIf(dtDocumentoIngreso.Rows(i).IsNull("IDMotivoAjuste"), Nothing, dtDocumentoIngreso.Rows(i).Item("IDMotivoAjuste"))
                    DocumentoIngresoTransaccionConjunto.IDMotivoControlCalidad = IIf(dtDocumentoIngreso.Rows(i).IsNull("IDMotivoControlCalidad"), Nothing, dtDocumentoIngreso.Rows(i).Item("IDMotivoControlCalidad"))
                    DocumentoIngreso.FechaDocumento = IIf(dtDocumentoIngreso.Rows(i).IsNull("FechaDocumento"), Nothing, dtDocumentoIngreso.Rows(i).Item("FechaDocumento"))
                    DocumentoIngreso.Observacion = IIf(dtDocumentoIngreso.Rows(i).IsNull("Observacion"), Nothing, dtDocumentoIngreso.Rows(i).Item("Observacion"))
                    DocumentoIngreso.Nota1 = IIf(dtDocumentoIngreso.Rows(i).IsNull("Nota1"), Nothing, dtDocumentoIngreso.Rows(i).Item("Nota1"))
                    DocumentoIngreso.Nota2 = IIf(dtDocumentoIngreso.Rows(i).IsNull("Nota2"), Nothing, dtDocumentoIngreso.Rows(i).Item("Nota2"))

                    DocumentoIngresoTransaccionConjunto.IDProducto = dtDocumentoIngreso.Rows(i).Item("IDProducto")
                    DocumentoIngresoTransaccionConjunto.IDEstadoCalidad = dtDocumentoIngreso.Rows(i).Item("IDEstadoCalidad")
                    DocumentoIngresoTransaccionConjunto.IDTipoTransaccion = dtDocumentoIngreso.Rows(i).Item("IDTipoTransaccion")
                    DocumentoIngresoTransaccionConjunto.Cantidad = dtDocumentoIngreso.Rows(i).Item("Cantidad")
                    DocumentoIngresoTransaccionConjunto.FechaHora = dtDocumentoIngreso.Rows(i).Item("FechaHora")
                    DocumentoIngresoTransaccionConjunto.LoteProveedor = IIf(dtDocumentoIngreso.Rows(i).IsNull("LoteProveedor"), Nothing, dtDocumentoIngreso.Rows(i).Item("LoteProveedor"))
                    DocumentoIngresoTransaccionConjunto.LoteFabricante = IIf(dtDocumentoIngreso.Rows(i).IsNull("LoteFabricante"), Nothing, dtDocumentoIngreso.Rows(i).Item("LoteFabricante"))

                    If i = 0 Then
                        _RegistraDoctoMovtoInternoExportacion(DocumentoIngreso)
                    End If

                    ' Checked after the header so that a failed header stops the loop before any
                    ' line is written.
                    If _Err Then

                        Exit For

                    End If

                    _RegistraMovimientoInternoExportacion(DocumentoIngreso, i + 1)

                    If _Err Then

                        Exit For

                    End If

                    i += 1

                Next

            Else

                ' An empty result is an error, so the caller rolls back instead of committing a
                ' movement with no lines.
                _Err = True
                _ErrorStr = "No hay documentos de ingreso para exportar en la entidad DoctoMovtoInternoExportacion"

                _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)

            End If

        Else

            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr

            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)

        End If

        DocumentoIngreso = Nothing

        ' The DataSet and the table are disposed on every path. dtDocumentoIngreso is still
        ' Nothing when the query failed, hence its separate check.
        If Not dsDocumentoIngreso Is Nothing Then

            dsDocumentoIngreso.Dispose()
            dsDocumentoIngreso = Nothing

        End If

        If Not dtDocumentoIngreso Is Nothing Then

            dtDocumentoIngreso.Dispose()
            dtDocumentoIngreso = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Runs the same steps as _DatosDocumentoIngresoTransaccionConjunto but always reads with
    ''' SeleccionaLlaveInventarioCiclico, whatever BanderaInventarioCiclico holds. It is reached
    ''' from the cycle-count entry point.
    ''' </summary>
    Private Sub _DatosDocumentoIngresoTransaccionConjuntoInventarioCiclico( _
        ByVal _IDDocumentoIngreso As String)

        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim dsDocumentoIngreso As DataSet
        Dim dtDocumentoIngreso As DataTable
        Dim i As Integer = 0

        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso

        dsDocumentoIngreso = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlaveInventarioCiclico)


        If Not DocumentoIngreso.Err Then

            dtDocumentoIngreso = dsDocumentoIngreso.Tables(i)
            If dtDocumentoIngreso.Rows.Count > 0 Then

                Dim drwDocumentoIngreso As DataRow
                For Each drwDocumentoIngreso In dtDocumentoIngreso.Rows

                    DocumentoIngreso.IDDocumentoIngreso = dtDocumentoIngreso.Rows(i).Item("IDDocumentoIngreso")
                    DocumentoIngreso.IDBodega = dtDocumentoIngreso.Rows(i).Item("IDBodega")
                    DocumentoIngreso.IDCompania = dtDocumentoIngreso.Rows(i).Item("IDCompania")
                    DocumentoIngreso.DocumentoReferencia = IIf(dtDocumentoIngreso.Rows(i).IsNull("DocumentoReferencia"), Nothing, dtDocumentoIngreso.Rows(i).Item("DocumentoReferencia"))
                    DocumentoIngresoTransaccionConjunto.IDMotivoAjuste = IIf(dtDocumentoIngreso.Rows(i).IsNull("IDMotivoAjuste"), Nothing, dtDocumentoIngreso.Rows(i).Item("IDMotivoAjuste"))
                    DocumentoIngresoTransaccionConjunto.IDMotivoControlCalidad = IIf(dtDocumentoIngreso.Rows(i).IsNull("IDMotivoControlCalidad"), Nothing, dtDocumentoIngreso.Rows(i).Item("IDMotivoControlCalidad"))
                    DocumentoIngreso.FechaDocumento = IIf(dtDocumentoIngreso.Rows(i).IsNull("FechaDocumento"), Nothing, dtDocumentoIngreso.Rows(i).Item("FechaDocumento"))
                    DocumentoIngreso.Observacion = IIf(dtDocumentoIngreso.Rows(i).IsNull("Observacion"), Nothing, dtDocumentoIngreso.Rows(i).Item("Observacion"))
                    DocumentoIngreso.Nota1 = IIf(dtDocumentoIngreso.Rows(i).IsNull("Nota1"), Nothing, dtDocumentoIngreso.Rows(i).Item("Nota1"))
                    DocumentoIngreso.Nota2 = IIf(dtDocumentoIngreso.Rows(i).IsNull("Nota2"), Nothing, dtDocumentoIngreso.Rows(i).Item("Nota2"))

                    DocumentoIngresoTransaccionConjunto.IDProducto = dtDocumentoIngreso.Rows(i).Item("IDProducto")
                    DocumentoIngresoTransaccionConjunto.IDEstadoCalidad = dtDocumentoIngreso.Rows(i).Item("IDEstadoCalidad")
                    DocumentoIngresoTransaccionConjunto.IDTipoTransaccion = dtDocumentoIngreso.Rows(i).Item("IDTipoTransaccion")
                    DocumentoIngresoTransaccionConjunto.Cantidad = dtDocumentoIngreso.Rows(i).Item("Cantidad")
                    DocumentoIngresoTransaccionConjunto.FechaHora = dtDocumentoIngreso.Rows(i).Item("FechaHora")
                    DocumentoIngresoTransaccionConjunto.LoteProveedor = IIf(dtDocumentoIngreso.Rows(i).IsNull("LoteProveedor"), Nothing, dtDocumentoIngreso.Rows(i).Item("LoteProveedor"))
                    DocumentoIngresoTransaccionConjunto.LoteFabricante = IIf(dtDocumentoIngreso.Rows(i).IsNull("LoteFabricante"), Nothing, dtDocumentoIngreso.Rows(i).Item("LoteFabricante"))

                    ' As in the regular copy, row 0 writes the header, then each row writes line i
                    ' + 1.
                    If i = 0 Then
                        _RegistraDoctoMovtoInternoExportacion(DocumentoIngreso)
                    End If

                    If _Err Then

                        Exit For

                    End If

                    _RegistraMovimientoInternoExportacion(DocumentoIngreso, i + 1)

                    If _Err Then

                        Exit For

                    End If

                    i += 1

                Next

            Else

                _Err = True
                _ErrorStr = "No hay documentos de ingreso para exportar en la entidad DoctoMovtoInternoExportacion"

                _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)

            End If

        Else

            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr

            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)

        End If

        DocumentoIngreso = Nothing

        If Not dsDocumentoIngreso Is Nothing Then

            dsDocumentoIngreso.Dispose()
            dsDocumentoIngreso = Nothing

        End If

        If Not dtDocumentoIngreso Is Nothing Then

            dtDocumentoIngreso.Dispose()
            dtDocumentoIngreso = Nothing

        End If

    End Sub

#End Region

#Region " Eliminacion de los documentos de ingreso "

    ''' <summary>
    ''' Copies one distribution into DistribucionIngresoExportacion with interface state 1 and the
    ''' run's _FechaHora.
    ''' </summary>
    Private Sub _RegistraDistribucionIngresoExportacion( _
        ByVal DistribucionIngreso As DistribucionIngreso_Class)

        Dim DistribucionIngresoExportacion As New DistribucionIngresoExportacion_Class

        ' _Comando takes precedence once Comando has been set. Otherwise the write goes through
        ' the transaction opened by _ControlaDocumentoIngreso, which must exist at this point.
        If _EsTransaccion Then
            DistribucionIngresoExportacion.Comando = _Comando
        Else
            DistribucionIngresoExportacion.Comando = _TransaccionDB.cmd
        End If

        DistribucionIngresoExportacion.IDDocumentoIngreso = DistribucionIngreso.IDDocumentoIngreso
        DistribucionIngresoExportacion.IDDetalleIngreso = DistribucionIngreso.IDDetalleIngreso
        DistribucionIngresoExportacion.IDDestino = DistribucionIngreso.IDDestino
        DistribucionIngresoExportacion.IDBodega = DistribucionIngreso.IDBodega
        DistribucionIngresoExportacion.LoteFabricante = DistribucionIngreso.LoteFabricante
        DistribucionIngresoExportacion.LoteProveedor = DistribucionIngreso.LoteProveedor
        DistribucionIngresoExportacion.CantidadPedida = DistribucionIngreso.CantidadPedida
        DistribucionIngresoExportacion.CantidadRecibida = DistribucionIngreso.CantidadRecibida
        DistribucionIngresoExportacion.CantidadAduana = DistribucionIngreso.CantidadAduana
        DistribucionIngresoExportacion.IDEstadoInterfaz = 1
        DistribucionIngresoExportacion.FechaHora = _FechaHora

        DistribucionIngresoExportacion.Agrega()
        If Not DistribucionIngresoExportacion.Err Then

            _Err = False
            _ErrorStr = Nothing

        Else

            _Err = DistribucionIngresoExportacion.Err
            _ErrorStr = DistribucionIngresoExportacion.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        End If

        DistribucionIngresoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Deletes this document's distribution export rows that are in state 1 and carry the given
    ''' timestamp. The caller passes the timestamp read from the pending detail rows, so only that
    ''' earlier batch is removed.
    ''' </summary>
    Private Sub _EliminaDistribucionIngresoExportacion( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal dtFechaHora As DateTime)

        Dim DistribucionIngresoExportacion As New DistribucionIngresoExportacion_Class

        DistribucionIngresoExportacion.Comando = _TransaccionDB.cmd

        DistribucionIngresoExportacion.IDDocumentoIngreso = _IDDocumentoIngreso

        DistribucionIngresoExportacion.IDEstadoInterfazCondicion = 1
        DistribucionIngresoExportacion.FechaHora = dtFechaHora

        DistribucionIngresoExportacion.Elimina(DistribucionIngresoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)

        If Not DistribucionIngresoExportacion.Err Then

            _Err = False
            _ErrorStr = Nothing

        Else

            _Err = DistribucionIngresoExportacion.Err
            _ErrorStr = DistribucionIngresoExportacion.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        End If

        DistribucionIngresoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Called after the pending detail rows were deleted. It removes the header only when the count
    ''' shows no detail row left.
    ''' </summary>
    Private Sub _RevisaDocumentoIngresoExportacion( _
        ByVal DetalleIngresoExportacion As DetalleIngresoExportacion_Class, _
        ByVal dtFechaHora As DateTime)

        Dim DocumentoIngresoExportacion As New DocumentoIngresoExportacion_Class
        Dim dCuenta As Double

        dCuenta = DetalleIngresoExportacion.CuentaPorCondicion(DetalleIngresoExportacion_Class.OpcionCuenta.CuentaPorDocumento)

        If Not DetalleIngresoExportacion.Err Then

            ' Any detail row still counted keeps the header, so a header is deleted only together
            ' with its last detail.
            If dCuenta > 0 Then

                _Err = False
                _ErrorStr = Nothing

            Else

                ' The header delete runs on the transaction's command and filters on state 1 and
                ' on the same timestamp the details were deleted with.
                DocumentoIngresoExportacion.Comando = _TransaccionDB.cmd

                DocumentoIngresoExportacion.IDDocumentoIngreso = DetalleIngresoExportacion.IDDocumentoIngreso

                DocumentoIngresoExportacion.IDEstadoInterfazCondicion = 1
                DocumentoIngresoExportacion.FechaHora = dtFechaHora

                DocumentoIngresoExportacion.Elimina(DocumentoIngresoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)

                If Not DocumentoIngresoExportacion.Err Then

                    _Err = False
                    _ErrorStr = Nothing

                    ' Both log lines are written after the header delete. The caller deleted the
                    ' details earlier.
                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... Productos del documento " & DocumentoIngresoExportacion.IDDocumentoIngreso & " eliminados")
                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... Documento " & DocumentoIngresoExportacion.IDDocumentoIngreso & " eliminado")

                Else

                    _Err = DocumentoIngresoExportacion.Err
                    _ErrorStr = DocumentoIngresoExportacion.ErrorStr

                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

                End If

            End If

        Else

            _Err = DetalleIngresoExportacion.Err
            _ErrorStr = DetalleIngresoExportacion.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        End If

        DocumentoIngresoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Removes the pending export rows of one document and reception before they are written again.
    ''' _HayDistribucionIngreso decides whether distribution rows are removed as well.
    ''' </summary>
    Private Sub _EliminaDetalleIngresoExportacion( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDRecepcionTransporte As String, _
        ByVal dtFechaHora As DateTime, _
        ByVal _HayDistribucionIngreso As String)

        Dim DetalleIngresoExportacion As New DetalleIngresoExportacion_Class
        Dim DistribucionIngresoExportacion As New DistribucionIngresoExportacion_Class

        DetalleIngresoExportacion.Comando = _TransaccionDB.cmd

        DetalleIngresoExportacion.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoExportacion.IDRecepcionTransporte = _IDRecepcionTransporte
        DetalleIngresoExportacion.IDEstadoInterfazCondicion = 1
        DetalleIngresoExportacion.FechaHora = dtFechaHora

        ' Only the exact string "NO" skips distributions. Any other value, Nothing included, takes
        ' the distribution branch.
        If _HayDistribucionIngreso = "NO" Then

            DetalleIngresoExportacion.Elimina(DetalleIngresoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
            If Not DetalleIngresoExportacion.Err Then

                'DocumentoIngresoExportacion
                _RevisaDocumentoIngresoExportacion(DetalleIngresoExportacion, dtFechaHora)

            Else

                _Err = DetalleIngresoExportacion.Err
                _ErrorStr = DetalleIngresoExportacion.ErrorStr

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

            End If

        Else

            'Elimina DistribucionIngresoExportacion
            _EliminaDistribucionIngresoExportacion(_IDDocumentoIngreso, dtFechaHora)

            ' Distributions are removed first, and details only if that delete reported no error.
            If Not _Err Then

                DetalleIngresoExportacion.Elimina(DetalleIngresoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
                If Not DetalleIngresoExportacion.Err Then

                    'DocumentoIngresoExportacion
                    _RevisaDocumentoIngresoExportacion(DetalleIngresoExportacion, dtFechaHora)

                Else

                    _Err = DetalleIngresoExportacion.Err
                    _ErrorStr = DetalleIngresoExportacion.ErrorStr

                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

                End If

            End If

        End If

        DetalleIngresoExportacion = Nothing
        DistribucionIngresoExportacion = Nothing

    End Sub

#End Region

#Region " Registra detalles de ingreso exportacion "

    ''' <summary>
    ''' Builds one detail export row from DetalleIngreso plus the warehouse, quality, reception and
    ''' reference values held in DetalleIngresoAux.
    ''' </summary>
    Private Sub _RegistraDetalleIngresoExportacion( _
        ByVal DetalleIngreso As DetalleIngreso_Class)

        Dim strProyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim DetalleIngresoExportacion As New DetalleIngresoExportacion_Class
        Dim strConversionUM As String

        ' The AplicaFactorConversionIE setting is read before anything is written. If the read
        ' fails, the method returns without adding the row.
        strConversionUM = _ValorConfiguracionInterfaz("AplicaFactorConversionIE", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion)
        If _Err Then

            Exit Sub

        End If

        DetalleIngresoExportacion.Comando = _TransaccionDB.cmd

        DetalleIngresoExportacion.IDDocumentoIngreso = DetalleIngreso.IDDocumentoIngreso
        DetalleIngresoExportacion.IDDetalleIngreso = DetalleIngreso.IDDetalleIngreso
        DetalleIngresoExportacion.IDCompania = DetalleIngreso.IDCompania
        DetalleIngresoExportacion.IDProducto = DetalleIngreso.IDProducto
        DetalleIngresoExportacion.IDEstadoIngreso = DetalleIngreso.IDEstadoIngreso

        DetalleIngresoExportacion.IDBodega = DetalleIngresoAux.IDBodega
        DetalleIngresoExportacion.IDEstadoCalidad = DetalleIngresoAux.IDEstadoCalidad
        DetalleIngresoExportacion.IDRecepcionTransporte = DetalleIngresoAux.IDRecepcionTransporte
        DetalleIngresoExportacion.DocumentoReferencia = DetalleIngresoAux.DocumentoReferencia
        DetalleIngresoExportacion.DocumentoAlternativo = DetalleIngreso.DocumentoAlternativo
        DetalleIngresoExportacion.LoteFabricante = DetalleIngreso.LoteFabricante
        DetalleIngresoExportacion.LoteProveedor = DetalleIngreso.LoteProveedor
        DetalleIngresoExportacion.FacturaOriginal = DetalleIngreso.FacturaOriginal
        DetalleIngresoExportacion.NumeroPartidaOriginal = DetalleIngreso.NumeroPartidaOriginal
        DetalleIngresoExportacion.FechaFactura = DetalleIngreso.FechaFactura
        DetalleIngresoExportacion.FechaCaducidad = DetalleIngreso.FechaCaducidad
        DetalleIngresoExportacion.CantidadImportada = DetalleIngreso.CantidadImportada
        DetalleIngresoExportacion.CantidadPedida = DetalleIngreso.CantidadPedida
        DetalleIngresoExportacion.CantidadRecibida = DetalleIngreso.CantidadRecibida
        DetalleIngresoExportacion.CantidadAduana = DetalleIngreso.CantidadAduana
        ' The Ori fields start as copies of the ordered and received quantities, and these are the
        ' values handed to _ConversionUnidadMedida below.
        DetalleIngresoExportacion.CantidadPedidaOri = DetalleIngreso.CantidadPedida
        DetalleIngresoExportacion.CantidadRecibidaOri = DetalleIngreso.CantidadRecibida
        DetalleIngresoExportacion.Precio = DetalleIngreso.Precio
        DetalleIngresoExportacion.Costo = DetalleIngreso.Costo
        DetalleIngresoExportacion.Importe = DetalleIngreso.Importe
        DetalleIngresoExportacion.IVA = DetalleIngreso.IVA
        DetalleIngresoExportacion.IEPS = DetalleIngreso.IEPS
        DetalleIngresoExportacion.Observacion = DetalleIngreso.Observacion
        DetalleIngresoExportacion.Nota1 = DetalleIngreso.Nota1
        DetalleIngresoExportacion.Nota2 = DetalleIngreso.Nota2
        DetalleIngresoExportacion.IDEstadoInterfaz = 1
        DetalleIngresoExportacion.FechaHora = _FechaHora

        ' With "SI", both quantities go through _ConversionUnidadMedida for this company and
        ' product. With any other value, _Err is cleared and the quantities stay as read.
        If strConversionUM = "SI" Then
            _ConversionUnidadMedida(DetalleIngreso.IDCompania, DetalleIngreso.IDProducto, False, 0, DetalleIngresoExportacion.CantidadPedidaOri)
        Else
            _Err = False
        End If

        If strConversionUM = "SI" Then
            _ConversionUnidadMedida(DetalleIngreso.IDCompania, DetalleIngreso.IDProducto, False, 0, DetalleIngresoExportacion.CantidadRecibidaOri)
        Else
            _Err = False
        End If

        ' Whatever _Err the second conversion call leaves decides whether the row is added.
        If Not _Err Then

            DetalleIngresoExportacion.Agrega()
            If Not DetalleIngresoExportacion.Err Then

                _Err = False
                _ErrorStr = Nothing

            Else

                _Err = DetalleIngresoExportacion.Err
                _ErrorStr = DetalleIngresoExportacion.ErrorStr

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

            End If

        End If

        DetalleIngresoExportacion = Nothing

    End Sub

#End Region

#Region " Registra documentos de ingreso exportacion "

    ''' <summary>
    ''' Deletes this document's header export rows that are in state 1 and carry the given
    ''' timestamp. _ExisteDocumentoIngresoExportacion calls it when no pending details remain but a
    ''' header does.
    ''' </summary>
    Private Sub _EliminaDocumentoIngresoExportacion( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal dtFechaHora As DateTime)

        Dim DocumentoIngresoExportacion As New DocumentoIngresoExportacion_Class

        DocumentoIngresoExportacion.Comando = _TransaccionDB.cmd

        DocumentoIngresoExportacion.IDDocumentoIngreso = _IDDocumentoIngreso

        DocumentoIngresoExportacion.IDEstadoInterfazCondicion = 1
        DocumentoIngresoExportacion.FechaHora = dtFechaHora

        DocumentoIngresoExportacion.Elimina(DocumentoIngresoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
        If Not DocumentoIngresoExportacion.Err Then

            _Err = False
            _ErrorStr = Nothing

        Else

            _Err = DocumentoIngresoExportacion.Err
            _ErrorStr = DocumentoIngresoExportacion.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        End If

        DocumentoIngresoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Makes per-project changes to a header row just before it is added. It never sets an error,
    ''' so the caller's _Err check after it sees _Err as it was before.
    ''' </summary>
    Private Sub _ExcepcionesDocumentoIngresoExportacion( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class, _
        ByVal DocumentoIngresoExportacion As DocumentoIngresoExportacion_Class)

        Dim strProyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        ' The first project value leaves the header as built.
        If strProyecto = "4UL" Then

        Else

            If strProyecto = "SERVICIAL" Then

                ' Under the second project value, ingreso type 5 headers take the document's
                ' destination as origin, get no destination, and take the run's _FechaHora as
                ' document date. The type compared here is the one left after any replacement by
                ' _ValidaSeInterfazaConOtroTipoIngreso.
                If DocumentoIngreso.IDTipoIngreso = 5 Then

                    DocumentoIngresoExportacion.IDOrigen = DocumentoIngreso.IDDestino
                    DocumentoIngresoExportacion.IDDestino = Nothing
                    DocumentoIngresoExportacion.FechaDocumento = _FechaHora

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes one header export row per breakdown row that SeleccionaDesgloseIngreso returns for
    ''' the document.
    ''' </summary>
    Private Sub _RegistraDocumentoIngresoExportacion( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class)

        Dim DocumentoIngresoExportacion As New DocumentoIngresoExportacion_Class
        Dim dsDocumentoIngreso As DataSet
        Dim dtDocumentoIngreso As DataTable
        Dim i As Integer = 0

        ' An empty breakdown adds no header and sets no error, so the caller goes on to the
        ' details.
        dsDocumentoIngreso = DocumentoIngreso.SeleccionaDesgloseIngreso

        If Not DocumentoIngreso.Err Then

            dtDocumentoIngreso = dsDocumentoIngreso.Tables(0)
            If dtDocumentoIngreso.Rows.Count > 0 Then

                Dim drwDocumentoIngreso As DataRow
                For Each drwDocumentoIngreso In dtDocumentoIngreso.Rows

                    ' Reset on every row. Only DocumentoReferencia is set again in this loop;
                    ' _DatosDetalleIngreso fills the other fields later, per detail row.
                    DetalleIngresoAux.Reinicia()

                    ' Assigned on every pass, with the same command each time.
                    DocumentoIngresoExportacion.Comando = _TransaccionDB.cmd


                    DocumentoIngresoExportacion.IDDocumentoIngreso = dtDocumentoIngreso.Rows(i).Item("IDDocumentoIngreso")
                    DocumentoIngresoExportacion.IDBodega = dtDocumentoIngreso.Rows(i).Item("IDBodega")
                    DocumentoIngresoExportacion.IDCompania = dtDocumentoIngreso.Rows(i).Item("IDCompania")
                    ' The type exported here is read from DocumentoIngreso, not from the
                    ' breakdown row, so a replacement made by
                    ' _ValidaSeInterfazaConOtroTipoIngreso shows in this column.
                    DocumentoIngresoExportacion.IDTipoIngreso = DocumentoIngreso.IDTipoIngreso
                    DocumentoIngresoExportacion.IDEstadoIngreso = dtDocumentoIngreso.Rows(i).Item("IDEstadoIngreso")
                    DocumentoIngresoExportacion.IDProcedencia = dtDocumentoIngreso.Rows(i).Item("IDProcedencia")
                    DocumentoIngresoExportacion.IDOrigen = dtDocumentoIngreso.Rows(i).Item("IDOrigen")
                    DocumentoIngresoExportacion.IDCondicionIngreso = dtDocumentoIngreso.Rows(i).Item("IDCondicionIngreso")
                    DocumentoIngresoExportacion.IDDestino = IIf(dtDocumentoIngreso.Rows(i).IsNull("IDDestino"), Nothing, dtDocumentoIngreso.Rows(i).Item("IDDestino"))
                    DocumentoIngresoExportacion.DocumentoReferencia = IIf(dtDocumentoIngreso.Rows(i).IsNull("DocumentoReferencia"), Nothing, dtDocumentoIngreso.Rows(i).Item("DocumentoReferencia"))
                    DocumentoIngresoExportacion.DocumentoAlternativo = dtDocumentoIngreso.Rows(i).Item("DocumentoAlternativo")

                    ' Detail rows later copy this reference. With several breakdown rows, the
                    ' detail rows get the value from the last row.
                    DetalleIngresoAux.DocumentoReferencia = IIf(dtDocumentoIngreso.Rows(i).IsNull("DocumentoReferencia"), Nothing, dtDocumentoIngreso.Rows(i).Item("DocumentoReferencia"))

                    DocumentoIngresoExportacion.FechaDocumento = dtDocumentoIngreso.Rows(i).Item("FechaDocumento")
                    DocumentoIngresoExportacion.FechaInicio = dtDocumentoIngreso.Rows(i).Item("FechaInicio")
                    DocumentoIngresoExportacion.FechaFin = dtDocumentoIngreso.Rows(i).Item("FechaFin")
                    DocumentoIngresoExportacion.Observacion = IIf(dtDocumentoIngreso.Rows(i).IsNull("Observacion"), Nothing, dtDocumentoIngreso.Rows(i).Item("Observacion"))
                    DocumentoIngresoExportacion.Nota1 = IIf(dtDocumentoIngreso.Rows(i).IsNull("Nota1"), Nothing, dtDocumentoIngreso.Rows(i).Item("Nota1"))
                    DocumentoIngresoExportacion.Nota2 = IIf(dtDocumentoIngreso.Rows(i).IsNull("Nota2"), Nothing, dtDocumentoIngreso.Rows(i).Item("Nota2"))
                    DocumentoIngresoExportacion.IDEstadoInterfaz = 1
                    DocumentoIngresoExportacion.FechaHora = _FechaHora

                    _ExcepcionesDocumentoIngresoExportacion(DocumentoIngreso, DocumentoIngresoExportacion)
                    ' After one Agrega fails, _Err stays True, so later rows are skipped rather
                    ' than added. The loop itself keeps running to the end.
                    If Not _Err Then

                        DocumentoIngresoExportacion.Agrega()
                        If Not DocumentoIngresoExportacion.Err Then

                            _Err = False
                            _ErrorStr = Nothing

                        Else

                            _Err = DocumentoIngresoExportacion.Err
                            _ErrorStr = DocumentoIngresoExportacion.ErrorStr

                            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

                        End If

                    End If
                    i += 1

                Next

            End If

        End If

        DocumentoIngresoExportacion = Nothing

        If Not dsDocumentoIngreso Is Nothing Then

            dsDocumentoIngreso.Dispose()
            dsDocumentoIngreso = Nothing

        End If

        If Not dtDocumentoIngreso Is Nothing Then

            dtDocumentoIngreso.Dispose()
            dtDocumentoIngreso = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Copies every distribution of one detail into DistribucionIngresoExportacion and stops at the
    ''' first failed write.
    ''' </summary>
    Private Sub _DatosDistribucionIngreso( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer)

        Dim DistribucionIngreso As New DistribucionIngreso_Class
        Dim dsDistribucionIngreso As DataSet
        Dim dtDistribucionIngreso As DataTable
        Dim i As Integer = 0

        DistribucionIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DistribucionIngreso.IDDetalleIngreso = _IDDetalleIngreso

        dsDistribucionIngreso = DistribucionIngreso.SeleccionaBuscaGeneral()
        If Not DistribucionIngreso.Err Then

            dtDistribucionIngreso = dsDistribucionIngreso.Tables(i)
            ' A detail with no distribution rows counts as an error, which on the regular path
            ' rolls back the whole document.
            If dtDistribucionIngreso.Rows.Count > 0 Then

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "---> Selecciona las distribuciones de ingreso del documento ingreso: " & _IDDocumentoIngreso & " detalle de ingreso " & _IDDetalleIngreso)

                Dim drwDistribucionIngreso As DataRow
                For Each drwDistribucionIngreso In dtDistribucionIngreso.Rows

                    DistribucionIngreso.IDDocumentoIngreso = dtDistribucionIngreso.Rows(i).Item("IDDocumentoIngreso")
                    DistribucionIngreso.IDDetalleIngreso = dtDistribucionIngreso.Rows(i).Item("IDDetalleIngreso")
                    DistribucionIngreso.IDDestino = dtDistribucionIngreso.Rows(i).Item("IDDestino")
                    DistribucionIngreso.IDBodega = dtDistribucionIngreso.Rows(i).Item("IDBodega")
                    DistribucionIngreso.LoteFabricante = IIf(dtDistribucionIngreso.Rows(i).IsNull("LoteFabricante"), Nothing, dtDistribucionIngreso.Rows(i).Item("LoteFabricante"))
                    DistribucionIngreso.LoteProveedor = IIf(dtDistribucionIngreso.Rows(i).IsNull("LoteProveedor"), Nothing, dtDistribucionIngreso.Rows(i).Item("LoteProveedor"))
                    DistribucionIngreso.CantidadPedida = dtDistribucionIngreso.Rows(i).Item("CantidadPedida")
                    DistribucionIngreso.CantidadRecibida = IIf(dtDistribucionIngreso.Rows(i).IsNull("CantidadRecibida"), Nothing, dtDistribucionIngreso.Rows(i).Item("CantidadRecibida"))
                    DistribucionIngreso.CantidadAduana = IIf(dtDistribucionIngreso.Rows(i).IsNull("CantidadAduana"), Nothing, dtDistribucionIngreso.Rows(i).Item("CantidadAduana"))

                    ' Every row reuses the same DistribucionIngreso object, overwritten field by
                    ' field before the write.
                    _RegistraDistribucionIngresoExportacion(DistribucionIngreso)
                    If _Err Then

                        Exit For

                    End If

                    i += 1

                Next

            Else

                _Err = True
                _ErrorStr = "No hay distribucion de ingreso para exportar en la entidad DistribucionIngresoExportacion"

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

            End If

        Else

            _Err = DistribucionIngreso.Err
            _ErrorStr = DistribucionIngreso.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        End If

        DistribucionIngreso = Nothing

        If Not dsDistribucionIngreso Is Nothing Then

            dsDistribucionIngreso.Dispose()
            dsDistribucionIngreso = Nothing

        End If

        If Not dtDistribucionIngreso Is Nothing Then

            dtDistribucionIngreso.Dispose()
            dtDistribucionIngreso = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Writes the detail export row and then, unless the flag is "NO", its distributions. The
    ''' distributions are read only if the detail row was added.
    ''' </summary>
    Private Sub _ValidaDetalleIngreso( _
        ByVal DetalleIngreso As DetalleIngreso_Class, _
        ByVal _HayDistribucionIngreso As String)

        If _HayDistribucionIngreso = "NO" Then

            _RegistraDetalleIngresoExportacion(DetalleIngreso)

        Else

            _RegistraDetalleIngresoExportacion(DetalleIngreso)
            If Not _Err Then

                _DatosDistribucionIngreso(DetalleIngreso.IDDocumentoIngreso, DetalleIngreso.IDDetalleIngreso)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the document's details and writes the export rows for each one, stopping at the first
    ''' error.
    ''' </summary>
    Private Sub _DatosDetalleIngreso( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDRecepcionTransporte As String, _
        ByVal _HayDistribucionIngreso As String)

        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim dsDetalleIngreso As DataSet
        Dim dtDetalleIngreso As DataTable
        Dim i As Integer = 0

        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso

        ' Under VB string comparison, Nothing and an empty string both match here, so an empty
        ' reception selects the by-document query. Any other value narrows the query to that
        ' reception.
        If _IDRecepcionTransporte = Nothing Then

            dsDetalleIngreso = DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPorDocumentoRecibido)

        Else

            DetalleIngreso.IDRecepcionTransporte = _IDRecepcionTransporte
            dsDetalleIngreso = DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPorDocumentoDesglose)

        End If

        If Not DetalleIngreso.Err Then

            ' Table 0 is used here, because i is still 0. Inside the loop i then counts rows.
            dtDetalleIngreso = dsDetalleIngreso.Tables(i)
            If dtDetalleIngreso.Rows.Count > 0 Then

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "---> Selecciona los detalles de ingreso del Documento Ingreso: " & _IDDocumentoIngreso)

                Dim drwDetalleIngreso As DataRow
                For Each drwDetalleIngreso In dtDetalleIngreso.Rows

                    DetalleIngreso.IDDocumentoIngreso = dtDetalleIngreso.Rows(i).Item("IDDocumentoIngreso")
                    DetalleIngreso.IDDetalleIngreso = dtDetalleIngreso.Rows(i).Item("IDDetalleIngreso")
                    DetalleIngreso.IDCompania = dtDetalleIngreso.Rows(i).Item("IDCompania")
                    DetalleIngreso.IDProducto = dtDetalleIngreso.Rows(i).Item("IDProducto")
                    ' A null ingreso state is exported as 1, which is PorRecibir in EstadoIngreso.
                    DetalleIngreso.IDEstadoIngreso = IIf(dtDetalleIngreso.Rows(i).IsNull("IDEstadoIngreso"), 1, dtDetalleIngreso.Rows(i).Item("IDEstadoIngreso"))
                    DetalleIngreso.DocumentoAlternativo = IIf(dtDetalleIngreso.Rows(i).IsNull("DocumentoAlternativo"), Nothing, dtDetalleIngreso.Rows(i).Item("DocumentoAlternativo"))

                    ' Warehouse and quality state go into DetalleIngresoAux rather than
                    ' DetalleIngreso, because _RegistraDetalleIngresoExportacion reads them from
                    ' there.
                    DetalleIngresoAux.IDBodega = dtDetalleIngreso.Rows(i).Item("IDBodega")
                    DetalleIngresoAux.IDEstadoCalidad = dtDetalleIngreso.Rows(i).Item("IDEstadoCalidad")
                    ' Every row gets the reception passed in, Nothing included, not a column
                    ' value.
                    DetalleIngresoAux.IDRecepcionTransporte = _IDRecepcionTransporte

                    DetalleIngreso.LoteFabricante = IIf(dtDetalleIngreso.Rows(i).IsNull("LoteFabricante"), Nothing, dtDetalleIngreso.Rows(i).Item("LoteFabricante"))
                    DetalleIngreso.LoteProveedor = IIf(dtDetalleIngreso.Rows(i).IsNull("LoteProveedor"), Nothing, dtDetalleIngreso.Rows(i).Item("LoteProveedor"))
                    DetalleIngreso.FacturaOriginal = IIf(dtDetalleIngreso.Rows(i).IsNull("FacturaOriginal"), Nothing, dtDetalleIngreso.Rows(i).Item("FacturaOriginal"))
                    DetalleIngreso.NumeroPartidaOriginal = IIf(dtDetalleIngreso.Rows(i).IsNull("NumeroPartidaOriginal"), Nothing, dtDetalleIngreso.Rows(i).Item("NumeroPartidaOriginal"))
                    DetalleIngreso.FechaFactura = IIf(dtDetalleIngreso.Rows(i).IsNull("FechaFactura"), Nothing, dtDetalleIngreso.Rows(i).Item("FechaFactura"))
                    DetalleIngreso.FechaCaducidad = IIf(dtDetalleIngreso.Rows(i).IsNull("FechaCaducidad"), Nothing, dtDetalleIngreso.Rows(i).Item("FechaCaducidad"))
                    DetalleIngreso.CantidadImportada = IIf(dtDetalleIngreso.Rows(i).IsNull("CantidadImportada"), Nothing, dtDetalleIngreso.Rows(i).Item("CantidadImportada"))
                    DetalleIngreso.CantidadPedida = dtDetalleIngreso.Rows(i).Item("CantidadPedida")
                    DetalleIngreso.CantidadRecibida = IIf(dtDetalleIngreso.Rows(i).IsNull("CantidadRecibida"), Nothing, dtDetalleIngreso.Rows(i).Item("CantidadRecibida"))
                    DetalleIngreso.CantidadAduana = IIf(dtDetalleIngreso.Rows(i).IsNull("CantidadAduana"), Nothing, dtDetalleIngreso.Rows(i).Item("CantidadAduana"))
                    DetalleIngreso.Precio = IIf(dtDetalleIngreso.Rows(i).IsNull("Precio"), Nothing, dtDetalleIngreso.Rows(i).Item("Precio"))
                    DetalleIngreso.Costo = IIf(dtDetalleIngreso.Rows(i).IsNull("Costo"), Nothing, dtDetalleIngreso.Rows(i).Item("Costo"))
                    DetalleIngreso.Importe = IIf(dtDetalleIngreso.Rows(i).IsNull("Importe"), Nothing, dtDetalleIngreso.Rows(i).Item("Importe"))
                    DetalleIngreso.IVA = IIf(dtDetalleIngreso.Rows(i).IsNull("IVA"), Nothing, dtDetalleIngreso.Rows(i).Item("IVA"))
                    DetalleIngreso.IEPS = IIf(dtDetalleIngreso.Rows(i).IsNull("IEPS"), Nothing, dtDetalleIngreso.Rows(i).Item("IEPS"))
                    DetalleIngreso.Observacion = IIf(dtDetalleIngreso.Rows(i).IsNull("Observacion"), Nothing, dtDetalleIngreso.Rows(i).Item("Observacion"))
                    DetalleIngreso.Nota1 = IIf(dtDetalleIngreso.Rows(i).IsNull("Nota1"), Nothing, dtDetalleIngreso.Rows(i).Item("Nota1"))
                    DetalleIngreso.Nota2 = IIf(dtDetalleIngreso.Rows(i).IsNull("Nota2"), Nothing, dtDetalleIngreso.Rows(i).Item("Nota2"))

                    ' Each detail writes its export row and, when configured, its distributions.
                    ' The loop stops at the first detail that fails.
                    _ValidaDetalleIngreso(DetalleIngreso, _HayDistribucionIngreso)

                    If _Err Then

                        Exit For

                    End If

                    i += 1

                Next

            Else

                ' No matching detail rows is an error, so the caller rolls back the headers
                ' already written in this transaction.
                _Err = True
                _ErrorStr = "No hay detalles de ingreso para exportar en la entidad DetalleIngresoExportacion"

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

            End If

        Else

            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        End If

        DetalleIngreso = Nothing

        If Not dsDetalleIngreso Is Nothing Then

            dsDetalleIngreso.Dispose()
            dsDetalleIngreso = Nothing

        End If

        If Not dtDetalleIngreso Is Nothing Then

            dtDetalleIngreso.Dispose()
            dtDetalleIngreso = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Deletes the pending header when the count finds one for this document in state 1 at the
    ''' given timestamp. A zero count only clears _Err.
    ''' </summary>
    Private Sub _ExisteDocumentoIngresoExportacion( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal dtFechaHora As DateTime)

        Dim DocumentoIngresoExportacion As New DocumentoIngresoExportacion_Class
        Dim dCuenta As Double

        DocumentoIngresoExportacion.IDDocumentoIngreso = _IDDocumentoIngreso
        ' The count filters on IDEstadoInterfaz, while the delete in
        ' _EliminaDocumentoIngresoExportacion filters on IDEstadoInterfazCondicion. Both carry 1.
        DocumentoIngresoExportacion.IDEstadoInterfaz = 1
        DocumentoIngresoExportacion.FechaHora = dtFechaHora

        dCuenta = DocumentoIngresoExportacion.CuentaPorCondicion(DocumentoIngresoExportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)
        If Not DocumentoIngresoExportacion.Err Then

            If dCuenta = 0 Then

                _Err = False
                _ErrorStr = Nothing

            Else

                _EliminaDocumentoIngresoExportacion(_IDDocumentoIngreso, dtFechaHora)

            End If

        Else

            _Err = DocumentoIngresoExportacion.Err
            _ErrorStr = DocumentoIngresoExportacion.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

        End If

        DocumentoIngresoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Looks for pending detail rows of this document and reception and removes that earlier export
    ''' before the new one is written.
    ''' </summary>
    Private Sub _ExisteDetalleIngresoExportacion( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDRecepcionTransporte As String, _
        ByVal _HayDistribucionIngreso As String)

        Dim DetalleIngresoExportacion As New DetalleIngresoExportacion_Class
        Dim dCuenta As Double

        DetalleIngresoExportacion.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoExportacion.IDRecepcionTransporte = _IDRecepcionTransporte
        DetalleIngresoExportacion.IDEstadoInterfaz = 1

        dCuenta = DetalleIngresoExportacion.CuentaPorCondicion(DetalleIngresoExportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)
        If Not DetalleIngresoExportacion.Err Then

            If dCuenta > 0 Then

                ' The FechaHora loaded here is passed to every delete that follows, tying them to
                ' the pending batch.
                DetalleIngresoExportacion.SeleccionaFechaHora()

                If Not DetalleIngresoExportacion.Err Then

                    _EliminaDetalleIngresoExportacion(_IDDocumentoIngreso, _IDRecepcionTransporte, DetalleIngresoExportacion.FechaHora, _HayDistribucionIngreso)

                Else

                    _Err = DetalleIngresoExportacion.Err
                    _ErrorStr = DetalleIngresoExportacion.ErrorStr

                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

                End If

            Else

                ' With no pending details, the run's own _FechaHora is used for the header check.
                DetalleIngresoExportacion.FechaHora = _FechaHora

                _ExisteDocumentoIngresoExportacion(_IDDocumentoIngreso, DetalleIngresoExportacion.FechaHora)

            End If

        Else

            _Err = DetalleIngresoExportacion.Err
            _ErrorStr = DetalleIngresoExportacion.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

        End If

        DetalleIngresoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Returns True only when the source document has at least one detail. With zero details it
    ''' also sets _Err and logs.
    ''' </summary>
    Private Function _ExisteDetalleIngreso( _
        ByVal _IDDocumentoIngreso As String) As Boolean

        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim dCuenta As Double
        Dim _ExisteDetalles As Boolean = False

        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        dCuenta = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)

        If Not DetalleIngreso.Err Then

            If dCuenta > 0 Then

                _ExisteDetalles = True

                _Err = False
                _ErrorStr = Nothing

            Else

                _ExisteDetalles = False
                _Err = True
                _ErrorStr = "...... Error, el documento no tiene detalles de ingreso"

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

            End If

        Else

            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

        End If

        DetalleIngreso = Nothing

        Return _ExisteDetalles

    End Function

    ''' <summary>
    ''' Calls a stored procedure in the database named by _BDHost, with the document ID as its
    ''' single input, and reads the procedure's return value.
    ''' </summary>
    Private Function _SPDocumentoIngresoExportacion( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _BDHost As String) As Boolean


        Dim dsParam As New System.Object
        Dim colEntrada As New Collection()
        ' The value is assigned below. The fourth constructor argument is a source-column name and
        ' plays no part in a stored procedure call.
        Dim prmEntrada1 As SqlParameter = New SqlParameter("@strOrdenCompra", SqlDbType.VarChar, 20, CStr(1))
        Dim prmRetorno As SqlParameter = New SqlParameter("RETURN_VALUE", SqlDbType.Int)
        Dim NomSP As String
        Dim _Exito As Boolean = False
        Dim objConnSQL As Object = TipoDB("strConnSQL")

        prmEntrada1.Value = _IDDocumentoIngreso
        prmRetorno.Direction = ParameterDirection.ReturnValue

        colEntrada.Add(prmEntrada1)
        colEntrada.Add(prmRetorno)

        ' The procedure name is built in three parts, so a BDHost of "Host" produces "Host.dbo."
        ' followed by the procedure name.
        NomSP = _BDHost & ".dbo.t_interfaz_4u_Entradas"
        objConnSQL.EjecutaSP(NomSP, colEntrada)

        ' Only a return value of 1 counts as success. Any other value only logs an error line and
        ' leaves _Err as it was.
        If prmRetorno.Value = 1 Then

            _Exito = True

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... Exito al ejecutar el sp: " & NomSP & " del documento " & _IDDocumentoIngreso)

        Else

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... Error al ejecutar el sp: " & NomSP & " del documento " & _IDDocumentoIngreso)

        End If

        Return _Exito

    End Function

    ''' <summary>
    ''' Follow-up step run after the export is processed. The strProyecto application setting
    ''' decides what it does, and at most one branch runs per call.
    ''' </summary>
    Private Sub _ExcepcionesDocumentoIngresoExportacion( _
        ByVal _IDDocumentoIngreso As String)

        Dim strProyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim strBDHost As String
        Dim strRuta As String
        Dim i As Integer


        ' The first project value needs no follow-up.
        If strProyecto = "4UL" Then

            Exit Sub

        End If

        ' The second project value reads BDHost for this exchange type and calls the stored
        ' procedure.
        If strProyecto = "LANLATIX" Then

            strBDHost = _ValorConfiguracionInterfaz("BDHost", TipoIntercambio.DocumentoIngresoExportacion)
            _SPDocumentoIngresoExportacion(_IDDocumentoIngreso, strBDHost)

            Exit Sub

        End If

        ' The third project value runs an external program for the document.
        If strProyecto = "ABA" Then

            strRuta = "C:\Winapp\InterfazABA\bin\InterfazVeltatecMelrario.exe"
            i = 1
            Try

                ' The argument is a space, then 1, then the ID with no separator, so document A100
                ' appends " 1A100" to the program path.
                strRuta = strRuta & " " & i & _IDDocumentoIngreso
                ' Passing True for Wait makes Shell block until the program exits. A launch
                ' failure is caught and turned into _Err, but only after the export was already
                ' processed.
                Shell(strRuta, AppWinStyle.NormalFocus, True)

            Catch ex As Exception

                _Err = True
                _ErrorStr = ex.Message

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

            End Try

            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Runs the regular export of one document inside a single transaction on the interface
    ''' connection.
    ''' </summary>
    Private Sub _ControlaDocumentoIngreso( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class, _
        ByVal _IDRecepcionTransporte As String, _
        ByVal _HayDistribucionIngreso As String)

        ' _ExisteDetalleIngreso sets _Err whenever it returns False, so no else branch is needed
        ' here.
        If _ExisteDetalleIngreso(DocumentoIngreso.IDDocumentoIngreso) Then

            If Not _Err Then

                ' The transaction is opened only after the source check, so a document with no
                ' details never opens one.
                _TransaccionDB = TipoTransaccionDB("strConnInterfaz")

                ' Pending rows from an earlier export are deleted on the same transaction command
                ' as the new writes, so a rollback below restores them as well.
                _ExisteDetalleIngresoExportacion(DocumentoIngreso.IDDocumentoIngreso, _IDRecepcionTransporte, _HayDistribucionIngreso)
                If Not _Err Then

                    ' Headers are written before details, and details only if every header went
                    ' in.
                    _RegistraDocumentoIngresoExportacion(DocumentoIngreso)
                    If Not _Err Then

                        _DatosDetalleIngreso(DocumentoIngreso.IDDocumentoIngreso, _IDRecepcionTransporte, _HayDistribucionIngreso)

                    End If

                End If

                If Not _Err Then

                    ' Reached only when the delete, header and detail steps left no error. Any
                    ' error among them leads to _Rollback instead.
                    _Procesa(_TransaccionDB)
                    If Not _Err Then

                        _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "---> Exportado")

                        ' Runs after _Procesa, so a failure in this follow-up does not undo the
                        ' exported rows.
                        _ExcepcionesDocumentoIngresoExportacion(DocumentoIngreso.IDDocumentoIngreso)

                    End If

                Else

                    _Rollback(_TransaccionDB)

                End If

                ' Released after either outcome, so the next document opens a fresh transaction.
                _TransaccionDB = Nothing

            End If

        End If

    End Sub

    ''' <summary>
    ''' Replaces the document's ingreso type with TipoIngDestino when the type appears in
    ''' TipoIngOrigen. For example, with TipoIngOrigen "5,6" and TipoIngDestino "2", a type 6
    ''' document is exported as type 2 and a type 7 document keeps its type.
    ''' </summary>
    Private Sub _ValidaSeInterfazaConOtroTipoIngreso( _
   ByVal DocumentoIngreso As DocumentoIngreso_Class)

        Dim strInterfazConfig As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        Dim strValor As String
        Dim strTipoIngOrigen As String
        Dim strTipoIngDestino As String
        Dim iTipoIngDestino As Integer
        Dim iPosicion As Integer

        Try

            ' The setting is wrapped in commas so that each listed type matches only as a whole
            ' item. An empty setting gives ",," which matches no type.
            strValor = "," & _ValorConfiguracionInterfaz("TipoIngOrigen", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion) & ","
            If strValor <> Nothing Then

                strTipoIngOrigen = strValor

            End If

            strTipoIngDestino = _ValorConfiguracionInterfaz("TipoIngDestino", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion)
            If strTipoIngDestino <> Nothing Then

                ' CInt throws on a non-numeric value. The Catch turns that into _Err, and the
                ' Finally block then skips the match.
                iTipoIngDestino = CInt(strTipoIngDestino)

            End If

        Catch ex As Exception

            _Err = True
            _ErrorStr = ex.Message

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        Finally

            ' The Finally block runs after the Catch as well, so this check keeps a failed read
            ' from reaching the match.
            If Not _Err Then

                ' InStr returns 0 when the item is not found, unlike the IndexOf result of -1 used
                ' by the other list checks.
                iPosicion = InStr(strTipoIngOrigen, "," & DocumentoIngreso.IDTipoIngreso & ",")
                If iPosicion = 0 Then

                    DocumentoIngreso.IDTipoIngreso = DocumentoIngreso.IDTipoIngreso

                ElseIf iTipoIngDestino <> 0 Then

                    ' A listed type whose TipoIngDestino is missing, zero or negative is an error
                    ' rather than being exported unchanged.
                    If iTipoIngDestino > 0 Then

                        ' _ConfiguracionIngreso has already run with the original type, so the
                        ' distribution flag still belongs to the source type while the header
                        ' exports this one.
                        DocumentoIngreso.IDTipoIngreso = iTipoIngDestino

                        _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _
                                            "El documento de ingreso " & DocumentoIngreso.IDDocumentoIngreso & " se interfaza con otro tipo de ingreso igual " & iTipoIngDestino)

                    Else

                        _Err = True
                        _ErrorStr = "El documento de ingreso " & DocumentoIngreso.IDDocumentoIngreso & " se interfaza con otro tipo de ingreso que no se definio en la configuracion"

                        _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

                    End If

                Else

                    _Err = True
                    _ErrorStr = "El documento de ingreso " & DocumentoIngreso.IDDocumentoIngreso & " se interfaza con otro tipo de ingreso que no se definio en la configuracion"

                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

                End If

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Types listed in ComoMovInvI are exported as an internal movement in a transaction of their
    ''' own, and InterfazMovimientoInterno is set. Any other type only clears _Err.
    ''' </summary>
    Private Sub _ValidaSeInterfazaTipoIngresoComoMovInt( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class)

        Dim strInterfazConfig As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        Dim strTiposMovimientoInterno As String
        Dim iPosicion As Integer

        Try

            strTiposMovimientoInterno = _ValorConfiguracionInterfaz("ComoMovInvI", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion)
            strTiposMovimientoInterno = "," & strTiposMovimientoInterno & ","

        Catch ex As Exception

            _Err = True
            _ErrorStr = ex.Message

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        Finally

            If Not _Err Then

                ' For example, ComoMovInvI "8,9" becomes ",8,9,", so type 9 matches ",9," and type
                ' 19 does not.
                iPosicion = strTiposMovimientoInterno.IndexOf("," & DocumentoIngreso.IDTipoIngreso & ",")
                If iPosicion = -1 Then

                    _Err = False
                    _ErrorStr = Nothing

                Else

                    ' Set before the export is attempted. If the export fails, the error stops the
                    ' caller chain anyway; if it succeeds, _ValidaDocumentoIngreso exits on this
                    ' flag.
                    InterfazMovimientoInterno = True

                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "El documento de ingreso " & DocumentoIngreso.IDDocumentoIngreso & " se interfaza como movimiento interno")

                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "//Inicia la Interfaz//")
                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "---> Documento Movimiento Interno: " & DocumentoIngreso.IDDocumentoIngreso)

                    ' The transaction is opened here, separately from the one
                    ' _ControlaDocumentoIngreso opens.
                    _TransaccionDB = TipoTransaccionDB("strConnInterfaz")

                    _DatosDocumentoIngresoTransaccionConjunto(DocumentoIngreso.IDDocumentoIngreso)

                    If Not _Err Then

                        _Procesa(_TransaccionDB)
                        If Not _Err Then

                            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "---> Exportado")

                        End If

                    Else

                        ' A failed movement export leaves _Err set, which stops
                        ' _ValidaCamposDocumentoIngreso before the type replacement step.
                        _Rollback(_TransaccionDB)

                    End If
                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "//Termina la Interfaz//")

                End If
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same as _ValidaSeInterfazaTipoIngresoComoMovInt, except that it calls the cycle-count copy
    ''' of the movement export.
    ''' </summary>
    Private Sub _ValidaSeInterfazaTipoIngresoComoMovIntInvCiclico( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class)

        Dim strInterfazConfig As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        Dim strTiposMovimientoInterno As String
        Dim iPosicion As Integer

        Try

            strTiposMovimientoInterno = _ValorConfiguracionInterfaz("ComoMovInvI", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion)
            strTiposMovimientoInterno = "," & strTiposMovimientoInterno & ","

        Catch ex As Exception

            _Err = True
            _ErrorStr = ex.Message

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        Finally

            If Not _Err Then

                iPosicion = strTiposMovimientoInterno.IndexOf("," & DocumentoIngreso.IDTipoIngreso & ",")
                If iPosicion = -1 Then

                    _Err = False
                    _ErrorStr = Nothing

                Else

                    InterfazMovimientoInterno = True

                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "El documento de ingreso " & DocumentoIngreso.IDDocumentoIngreso & " se interfaza como movimiento interno")

                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "//Inicia la Interfaz//")
                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "---> Documento Movimiento Interno: " & DocumentoIngreso.IDDocumentoIngreso)

                    _TransaccionDB = TipoTransaccionDB("strConnInterfaz")

                    _DatosDocumentoIngresoTransaccionConjuntoInventarioCiclico(DocumentoIngreso.IDDocumentoIngreso)
                    If Not _Err Then

                        _Procesa(_TransaccionDB)
                        If Not _Err Then

                            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "---> Exportado")

                        End If

                    Else

                        _Rollback(_TransaccionDB)

                    End If
                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "//Termina la Interfaz//")

                End If
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Types listed in NoInterfazI are rejected with an error. Any other type clears _Err.
    ''' </summary>
    Private Sub _ValidaSeInterfazaTipoIngreso( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class)

        Dim strInterfazConfig As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        Dim strNoInterfazI As String
        Dim iPosicion As Integer

        Try

            strNoInterfazI = _ValorConfiguracionInterfaz("NoInterfazI", InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion)
            strNoInterfazI = "," & strNoInterfazI & ","

        Catch ex As Exception

            _Err = True
            _ErrorStr = ex.Message

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        Finally

            ' This block runs even when reading the setting failed, so the check on _Err keeps
            ' a failed read from going on to the match.
            If Not _Err Then

                ' For example, NoInterfazI "3,7" is searched as ",3,7,". Type 7 finds ",7," and is
                ' rejected, while type 17 finds nothing.
                iPosicion = strNoInterfazI.IndexOf("," & DocumentoIngreso.IDTipoIngreso & ",")
                If iPosicion = -1 Then

                    _Err = False
                    _ErrorStr = Nothing

                Else

                    _Err = True
                    _ErrorStr = "El documento de ingreso " & DocumentoIngreso.IDDocumentoIngreso & " tiene un tipo de ingreso que no se interfaza"

                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

                End If

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order: the rejection list, the movement diversion, the type
    ''' replacement, then the default reference. Each step runs only if the one before left _Err
    ''' False.
    ''' </summary>
    Private Sub _ValidaCamposDocumentoIngreso( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class)

        _ValidaSeInterfazaTipoIngreso(DocumentoIngreso)
        If Not _Err Then

            _ValidaSeInterfazaTipoIngresoComoMovInt(DocumentoIngreso)
            If Not _Err Then

                _ValidaSeInterfazaConOtroTipoIngreso(DocumentoIngreso)
                If Not _Err Then

                    ' Under VB string comparison an empty reference also counts as missing, and it
                    ' is replaced by the trimmed document ID.
                    If DocumentoIngreso.DocumentoReferencia = Nothing Then

                        DocumentoIngreso.DocumentoReferencia = DocumentoIngreso.IDDocumentoIngreso.Trim

                    Else

                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs the same checks as _ValidaCamposDocumentoIngreso, with the cycle-count movement export
    ''' as the second step.
    ''' </summary>
    Private Sub _ValidaCamposDocumentoIngresoInvCiclico( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class)

        _ValidaSeInterfazaTipoIngreso(DocumentoIngreso)
        If Not _Err Then

            _ValidaSeInterfazaTipoIngresoComoMovIntInvCiclico(DocumentoIngreso)
            If Not _Err Then

                _ValidaSeInterfazaConOtroTipoIngreso(DocumentoIngreso)
                If Not _Err Then

                    If DocumentoIngreso.DocumentoReferencia = Nothing Then

                        DocumentoIngreso.DocumentoReferencia = DocumentoIngreso.IDDocumentoIngreso.Trim

                    Else

                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the ingreso configuration for the document's warehouse, company and type, and returns
    ''' its DistribucionIngreso value through the ByRef argument.
    ''' </summary>
    Private Sub _ConfiguracionIngreso( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class, _
        ByRef _HayDistribucionIngreso As String)


        Dim ConfiguracionIngreso As New ConfiguracionIngreso_Class

        ConfiguracionIngreso.IDBodega = DocumentoIngreso.IDBodega
        ConfiguracionIngreso.IDCompania = DocumentoIngreso.IDCompania
        ConfiguracionIngreso.IDTipoIngreso = DocumentoIngreso.IDTipoIngreso

        ConfiguracionIngreso.SeleccionaProceso()
        If Not ConfiguracionIngreso.Err Then

            _Err = False
            _ErrorStr = Nothing

            ' This is the "NO"-or-other flag that _ValidaDetalleIngreso and
            ' _EliminaDetalleIngresoExportacion read later.
            _HayDistribucionIngreso = ConfiguracionIngreso.DistribucionIngreso

        Else

            _Err = ConfiguracionIngreso.Err
            _ErrorStr = ConfiguracionIngreso.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

        End If

        ConfiguracionIngreso = Nothing

    End Sub

    ''' <summary>
    ''' The configuration is read first, while IDTipoIngreso still holds the source type. The field
    ''' checks that follow may replace that type.
    ''' </summary>
    Private Sub _ValidaDocumentoIngreso( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class, _
        ByVal _IDRecepcionTransporte As String)

        Dim _HayDistribucionIngreso As String

        _ConfiguracionIngreso(DocumentoIngreso, _HayDistribucionIngreso)
        If Not _Err Then

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "---> Documento Ingreso: " & DocumentoIngreso.IDDocumentoIngreso & " Tipo Ingreso: " & DocumentoIngreso.IDTipoIngreso)

            _ValidaCamposDocumentoIngreso(DocumentoIngreso)
            If Not _Err Then

                ' A document exported as an internal movement stops here and is not also exported
                ' as an ingreso.
                If InterfazMovimientoInterno Then

                    Exit Sub

                End If

                _ControlaDocumentoIngreso(DocumentoIngreso, _IDRecepcionTransporte, _HayDistribucionIngreso)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Cycle-count twin of _ValidaDocumentoIngreso. The only difference is the field-check method
    ''' it calls.
    ''' </summary>
    Private Sub _ValidaDocumentoIngresoInvCiclico( _
        ByVal DocumentoIngreso As DocumentoIngreso_Class, _
        ByVal _IDRecepcionTransporte As String)

        Dim _HayDistribucionIngreso As String

        _ConfiguracionIngreso(DocumentoIngreso, _HayDistribucionIngreso)
        If Not _Err Then

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "---> Documento Ingreso: " & DocumentoIngreso.IDDocumentoIngreso & " Tipo Ingreso: " & DocumentoIngreso.IDTipoIngreso)

            _ValidaCamposDocumentoIngresoInvCiclico(DocumentoIngreso)
            If Not _Err Then

                If InterfazMovimientoInterno Then

                    Exit Sub

                End If

                _ControlaDocumentoIngreso(DocumentoIngreso, _IDRecepcionTransporte, _HayDistribucionIngreso)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Loads the document by key and passes it on only when it is partly or fully received.
    ''' </summary>
    Private Sub _DatosDocumentoIngreso( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDRecepcionTransporte As String)

        Dim DocumentoIngreso As New DocumentoIngreso_Class

        ' Cleared for every document, because the field lives on the instance and would otherwise
        ' keep a previous document's diversion.
        InterfazMovimientoInterno = False

        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If Not DocumentoIngreso.Err Then

            ' 2 and 3 are RecibidoParcial and Recibido in EstadoIngreso. PorRecibir (1), or any
            ' other value, is rejected.
            If DocumentoIngreso.IDEstadoIngreso = 2 Or DocumentoIngreso.IDEstadoIngreso = 3 Then

                _ValidaDocumentoIngreso(DocumentoIngreso, _IDRecepcionTransporte)

            Else

                _Err = True
                _ErrorStr = "...... Error, el documento no tiene detalles de ingreso recibidos parcial o recibidos total"

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

            End If

        Else

            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        End If

        DocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Cycle-count twin of _DatosDocumentoIngreso, leading into the cycle-count validation chain.
    ''' </summary>
    Private Sub _DatosDocumentoIngresoInventarioCiclico( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDRecepcionTransporte As String)

        Dim DocumentoIngreso As New DocumentoIngreso_Class

        InterfazMovimientoInterno = False

        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If Not DocumentoIngreso.Err Then

            If DocumentoIngreso.IDEstadoIngreso = 2 Or DocumentoIngreso.IDEstadoIngreso = 3 Then

                _ValidaDocumentoIngresoInvCiclico(DocumentoIngreso, _IDRecepcionTransporte)

            Else

                _Err = True
                _ErrorStr = "...... Error, el documento no tiene detalles de ingreso recibidos parcial o recibidos total"

                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)

            End If

        Else

            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr

            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _ErrorStr)

        End If

        DocumentoIngreso = Nothing

    End Sub


    ''' <summary>
    ''' Public access to the distribution export for one detail. It opens no transaction, so the
    ''' caller must either set Comando or have _TransaccionDB open.
    ''' </summary>
    Public Sub DatosDistribucionIngreso( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Long)

        _DatosDistribucionIngreso(_IDDocumentoIngreso, _IDDetalleIngreso)

    End Sub

#End Region

    ''' <summary>
    ''' Resets the three export tables in order (header, then detail, then distribution), asking
    ''' each for state 1 under condition value 4. It stops at the first failure and logs nothing.
    ''' </summary>
    Public Sub IniciaInterfazIngresoExportacion()

        Dim DocumentoIngresoExportacion As New DocumentoIngresoExportacion_Class
        Dim DetalleIngresoExportacion As New DetalleIngresoExportacion_Class
        Dim DistribucionIngresoExportacion As New DistribucionIngresoExportacion_Class

        DocumentoIngresoExportacion.IDEstadoInterfaz = 1
        DocumentoIngresoExportacion.IDEstadoInterfazCondicion = 4
        ' Each later table is updated only if the previous one succeeded, so a failure leaves the
        ' later tables untouched.
        DocumentoIngresoExportacion.Modifica(DocumentoIngresoExportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not DocumentoIngresoExportacion.Err Then

            DetalleIngresoExportacion.IDEstadoInterfaz = 1
            DetalleIngresoExportacion.IDEstadoInterfazCondicion = 4
            DetalleIngresoExportacion.Modifica(DetalleIngresoExportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
            If Not DetalleIngresoExportacion.Err Then

                DistribucionIngresoExportacion.IDEstadoInterfaz = 1
                DistribucionIngresoExportacion.IDEstadoInterfazCondicion = 4
                DistribucionIngresoExportacion.Modifica(DistribucionIngresoExportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
                If Not DistribucionIngresoExportacion.Err Then

                    _Err = False
                    _ErrorStr = Nothing

                Else

                    _Err = DistribucionIngresoExportacion.Err
                    _ErrorStr = DistribucionIngresoExportacion.ErrorStr

                End If

            Else

                _Err = DetalleIngresoExportacion.Err
                _ErrorStr = DetalleIngresoExportacion.ErrorStr

            End If

        Else

            _Err = DocumentoIngresoExportacion.Err
            _ErrorStr = DocumentoIngresoExportacion.ErrorStr

        End If

        DistribucionIngresoExportacion = Nothing
        DetalleIngresoExportacion = Nothing
        DocumentoIngresoExportacion = Nothing

    End Sub

    ''' <summary>
    ''' Regular entry point. It logs the start and end of the run, and leaves the outcome in _Err
    ''' and _ErrorStr for the caller.
    ''' </summary>
    Public Sub DocumentoIngresoExportacion( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDRecepcionTransporte As String)

        _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "//Inicia la Interfaz//")

        _DatosDocumentoIngreso(_IDDocumentoIngreso, _IDRecepcionTransporte)

        _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "//Termina la Interfaz//")

    End Sub

    ''' <summary>
    ''' Cycle-count entry point. It logs under DocumentoIngresoInventarioCiclico, while the steps it
    ''' calls log under DocumentoIngresoExportacion and MovimientoInternoExportacion.
    ''' </summary>
    Public Sub DocumentoIngresoExportacionInventarioCiclico( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDRecepcionTransporte As String)

        _RegistraBitacora(TipoIntercambio.DocumentoIngresoInventarioCiclico, "//Inicia la Interfaz//")

        _DatosDocumentoIngresoInventarioCiclico(_IDDocumentoIngreso, _IDRecepcionTransporte)

        _RegistraBitacora(TipoIntercambio.DocumentoIngresoInventarioCiclico, "//Termina la Interfaz//")

    End Sub

#End Region

End Class
