' Imports receiving documents from three staging entities (header, lines and distribution rows)
' into the working receiving tables, then stamps each staging document with an interface state.
' The public entry first quarantines stale staging rows. A control routine then runs a
' project-specific reset, returns previously rejected rows to Migrado and walks the pending
' headers one at a time. Each header is validated and written in its own database transaction with
' its lines and distributions, then committed or rolled back. Every step reports through the
' shared _Err and _ErrorStr fields instead of exceptions, so callers test _Err after each call and
' call order matters.
Imports System.Configuration
Imports Microsoft.VisualBasic.DateAndTime
Imports LORSANIX.General_Module
Public Class InterfazDocumentoIngresoImportacion_Class
    Inherits InterfazComun_Class

    ''' <summary>
    ''' Receiving state kept in IDEstadoIngreso of the working header and line. The header and line
    ''' checks below compare against these values. A null state read from a staging header defaults
    ''' to PorRecibir, and a null line state defaults to 1, the same value.
    ''' </summary>
    Private Enum EstadoIngreso As Integer
        ' Constantes que identifican los posibles estados que puede tener un documento ingreso
        PorRecibir = 1                                  ' El documento no ha sido recibido
        RecibidoParcial = 2                             ' El documento esta recibido parcial
        Recibido = 3                                    ' El documento tiene completa la recepcion
    End Enum

    ''' <summary>
    ''' Receiving condition kept in IDCondicionIngreso of the working header. Only the
    ''' RecibidoParcial branch of the line check reads it, and a null condition in a staging header
    ''' defaults to IngresoParcialMultiple.
    ''' </summary>
    Private Enum CondicionIngreso As Integer
        ' Constantes que identifican las posibles formas de recibir al documento
        IngresoTotal = 1                                ' La recepcion es todos los detalles contenidos en el documento
        IngresoParcialUnico = 2                         ' La recepcion se realiza en una sola parcialidad
        IngresoParcialMultiple = 3                      ' La recepcion se realiza en varias parcialidades
    End Enum

    ''' <summary>
    ''' Stamps the staging distribution rows of one document with the new state in _IDEstadoInterfaz
    ''' and the run time _FechaHora. The update kind CondicionDoctoEdoIntFecha receives the document
    ''' id, Migrado as the state condition and the given timestamp as FechaHoraInicial. A failure is
    ''' logged and left in _Err, but the header was already stamped by the caller, so the document
    ''' keeps its new state.
    ''' </summary>
    Private Sub _MarcaDistribucionIngresoImportacion(ByVal _IDDocumentoIngreso As String, ByVal _FechaHoraCondicion As DateTime)
        ' Modifica el estado de la tabla distribucion_ingreso_Importacion
        Dim DistribucionIngresoImportacion As New DistribucionIngresoImportacion_Class
        DistribucionIngresoImportacion.IDDocumentoIngreso = _IDDocumentoIngreso
        ' IDEstadoInterfazCondicion carries Migrado while IDEstadoInterfaz carries the state being
        ' written; the same pairing is used for headers and lines.
        DistribucionIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.Migrado
        DistribucionIngresoImportacion.FechaHoraInicial = _FechaHoraCondicion
        DistribucionIngresoImportacion.IDEstadoInterfaz = _IDEstadoInterfaz
        DistribucionIngresoImportacion.FechaHora = _FechaHora
        DistribucionIngresoImportacion.Modifica(DistribucionIngresoImportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha)
        If DistribucionIngresoImportacion.Err = True Then
            _Err = DistribucionIngresoImportacion.Err
            _ErrorStr = DistribucionIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Same stamping for the staging lines of one document, with the same condition, timestamp and
    ''' new state. It runs only after the header stamp succeeded.
    ''' </summary>
    Private Sub _MarcaDetalleIngresoImportacion(ByVal _IDDocumentoIngreso As String, ByVal _FechaHoraCondicion As DateTime)
        ' Modifica el estado de la tabla detalle_ingreso_Importacion
        Dim DetalleIngresoImportacion As New DetalleIngresoImportacion_Class
        DetalleIngresoImportacion.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.Migrado
        DetalleIngresoImportacion.FechaHoraInicial = _FechaHoraCondicion
        DetalleIngresoImportacion.IDEstadoInterfaz = _IDEstadoInterfaz
        DetalleIngresoImportacion.FechaHora = _FechaHora
        DetalleIngresoImportacion.Modifica(DetalleIngresoImportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha)
        If DetalleIngresoImportacion.Err = True Then
            _Err = DetalleIngresoImportacion.Err
            _ErrorStr = DetalleIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Stamps the staging header first and cascades to its lines only when that succeeds.
    ''' Distributions are stamped only when _HayDistribucionIngreso is exactly "SI", so any other
    ''' value leaves them untouched. That includes Nothing after a failed configuration read. The
    ''' log line reflects IDEstadoInterfaz as set on the header object, and no line is written for
    ''' states outside the three listed.
    ''' </summary>
    Private Sub _MarcaDocumentoIngresoImportacion(ByVal _IDDocumentoIngreso As String, ByVal _FechaHoraCondicion As DateTime, ByVal _HayDistribucionIngreso As String)
        ' Modifica el estado del documento
        Dim DocumentoIngresoImportacion As New DocumentoIngresoImportacion_Class
        DocumentoIngresoImportacion.IDDocumentoIngreso = _IDDocumentoIngreso
        DocumentoIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.Migrado
        DocumentoIngresoImportacion.FechaHoraInicial = _FechaHoraCondicion
        DocumentoIngresoImportacion.IDEstadoInterfaz = _IDEstadoInterfaz
        DocumentoIngresoImportacion.FechaHora = _FechaHora
        DocumentoIngresoImportacion.Modifica(DocumentoIngresoImportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha)
        ' This runs after the document's transaction has been committed or rolled back and
        ' released. None of the staging objects here receive _TransactionDB.cmd, so the stamp is
        ' written whatever happened to the working tables.
        If DocumentoIngresoImportacion.Err = False Then
            _MarcaDetalleIngresoImportacion(_IDDocumentoIngreso, _FechaHoraCondicion)
            If _HayDistribucionIngreso = "SI" Then
                _MarcaDistribucionIngresoImportacion(_IDDocumentoIngreso, _FechaHoraCondicion)
            End If
            Select Case DocumentoIngresoImportacion.IDEstadoInterfaz
                Case InterfazComun_Class.EstadoInterfaz.ImportadoExportado
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "---> Importado")
                Case InterfazComun_Class.EstadoInterfaz.ErrorImportacionExportacion
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "---> Error Importacion")
                Case InterfazComun_Class.EstadoInterfaz.Cuarentena
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "---> Cuarentena")
            End Select
        Else
            _Err = DocumentoIngresoImportacion.Err
            _ErrorStr = DocumentoIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DocumentoIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Deletes one working distribution row identified by its full key: document, line, destination
    ''' and warehouse. It is called when a staging distribution for an existing key arrives with
    ''' CantidadPedida of zero or less. A failure sets Cuarentena, which survives the final state
    ''' choice in _ValidaDocumentoIngresoImportacion because that choice only fills an empty state.
    ''' </summary>
    Private Sub _EliminaDistribucionIngreso(ByVal DistribucionIngresoImportacion As DistribucionIngresoImportacion_Class)
        ' Elimina la distribucion de un documento
        Dim DistribucionIngreso As New DistribucionIngreso_Class
        ' Borra los registros que corresponden al documento y detalle indicado
        DistribucionIngreso.Comando = _TransaccionDB.cmd
        ' The document id is trimmed here and in every other working-table key built in this
        ' class, so staging ids with trailing blanks still match rows written by the inserts,
        ' which trim too.
        DistribucionIngreso.IDDocumentoIngreso = DistribucionIngresoImportacion.IDDocumentoIngreso.Trim
        DistribucionIngreso.IDDetalleIngreso = DistribucionIngresoImportacion.IDDetalleIngreso
        DistribucionIngreso.IDDestino = DistribucionIngresoImportacion.IDDestino
        DistribucionIngreso.IDBodega = DistribucionIngresoImportacion.IDBodega
        DistribucionIngreso.Elimina()
        If DistribucionIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
            _Err = DistribucionIngreso.Err
            _ErrorStr = DistribucionIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Updates an existing working distribution. SeleccionaProceso loads the stored row by key
    ''' first, then only the two lots and CantidadPedida are overwritten, so the received and
    ''' customs quantities already stored are kept. A failed load or update sets _Err but not
    ''' Cuarentena, so the document ends as ErrorImportacionExportacion.
    ''' </summary>
    Private Sub _ModificaDistribucionIngreso(ByVal DistribucionIngresoImportacion As DistribucionIngresoImportacion_Class)
        ' Modifica los datos de la distribucion de un documento
        Dim DistribucionIngreso As New DistribucionIngreso_Class
        DistribucionIngreso.Comando = _TransaccionDB.cmd
        DistribucionIngreso.IDDocumentoIngreso = DistribucionIngresoImportacion.IDDocumentoIngreso.Trim
        DistribucionIngreso.IDDetalleIngreso = DistribucionIngresoImportacion.IDDetalleIngreso
        DistribucionIngreso.IDDestino = DistribucionIngresoImportacion.IDDestino
        DistribucionIngreso.IDBodega = DistribucionIngresoImportacion.IDBodega
        ' Verifica si el registro a modificar ya existe en la tabla
        DistribucionIngreso.SeleccionaProceso()
        If DistribucionIngreso.Err = False Then
            ' Actualiza los datos de la distribucion
            DistribucionIngreso.LoteFabricante = DistribucionIngresoImportacion.LoteFabricante
            DistribucionIngreso.LoteProveedor = DistribucionIngresoImportacion.LoteProveedor
            DistribucionIngreso.CantidadPedida = DistribucionIngresoImportacion.CantidadPedida
            DistribucionIngreso.Modifica()
            If DistribucionIngreso.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DistribucionIngreso.Err
                _ErrorStr = DistribucionIngreso.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DistribucionIngreso.Err
            _ErrorStr = DistribucionIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Inserts a new working distribution with every quantity copied from staging, including
    ''' received and customs quantities, which are Nothing when their staging columns were null. A
    ''' failed insert marks the document Cuarentena and sets _Err, which stops the distribution loop
    ''' and rolls back the document.
    ''' </summary>
    Private Sub _RegistraDistribucionIngresoImportacion(ByVal DistribucionIngresoImportacion As DistribucionIngresoImportacion_Class)
        ' Inserta una distribucion de ingreso
        Dim DistribucionIngreso As New DistribucionIngreso_Class
        DistribucionIngreso.Comando = _TransaccionDB.cmd
        DistribucionIngreso.IDDocumentoIngreso = DistribucionIngresoImportacion.IDDocumentoIngreso.Trim
        DistribucionIngreso.IDDetalleIngreso = DistribucionIngresoImportacion.IDDetalleIngreso
        DistribucionIngreso.IDDestino = DistribucionIngresoImportacion.IDDestino
        DistribucionIngreso.IDBodega = DistribucionIngresoImportacion.IDBodega
        DistribucionIngreso.LoteFabricante = DistribucionIngresoImportacion.LoteFabricante
        DistribucionIngreso.LoteProveedor = DistribucionIngresoImportacion.LoteProveedor
        DistribucionIngreso.CantidadPedida = DistribucionIngresoImportacion.CantidadPedida
        DistribucionIngreso.CantidadRecibida = DistribucionIngresoImportacion.CantidadRecibida
        DistribucionIngreso.CantidadAduana = DistribucionIngresoImportacion.CantidadAduana
        DistribucionIngreso.Agrega()
        If DistribucionIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
            _Err = DistribucionIngreso.Err
            _ErrorStr = DistribucionIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Counts working distributions by full key, and any count above zero means the row exists. On
    ''' a count error _Err is set, logged and False is returned, so a caller must check _Err to tell
    ''' a missing row from a failed query.
    ''' </summary>
    Private Function _ExisteDistribucionIngreso(ByVal DistribucionIngresoImportacion As DistribucionIngresoImportacion_Class) As Boolean
        ' Valida que el registro exista
        Dim DistribucionIngreso As New DistribucionIngreso_Class
        Dim _Cuenta As Double
        Dim _Existe As Boolean = False
        DistribucionIngreso.Comando = _TransaccionDB.cmd
        DistribucionIngreso.IDDocumentoIngreso = DistribucionIngresoImportacion.IDDocumentoIngreso.Trim
        DistribucionIngreso.IDDetalleIngreso = DistribucionIngresoImportacion.IDDetalleIngreso
        DistribucionIngreso.IDDestino = DistribucionIngresoImportacion.IDDestino
        DistribucionIngreso.IDBodega = DistribucionIngresoImportacion.IDBodega
        _Cuenta = DistribucionIngreso.CuentaPorCondicion(DistribucionIngreso_Class.OpcionCuenta.CuentaPorLlave)
        If DistribucionIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If _Cuenta > 0 Then
                _Existe = True
            Else
                _Existe = False
            End If
        Else
            _Err = DistribucionIngreso.Err
            _ErrorStr = DistribucionIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngreso = Nothing
        Return _Existe
    End Function

    ''' <summary>
    ''' Chooses the action for one staging distribution against the working table. An existing row
    ''' with CantidadPedida above zero is updated, and an existing row with zero or less is deleted.
    ''' A missing row is inserted whatever its quantity. Example: pedida 12 on an existing key
    ''' updates; pedida 0 on that key deletes; pedida 0 on a new key still inserts.
    ''' </summary>
    Private Sub _ValidaDistribucionIngresoImportacion(ByVal DistribucionIngresoImportacion As DistribucionIngresoImportacion_Class)
        ' Valida el destino y si existe la distribucion para determinar si se inserta, modifica o elimina
        ' segun el caso en distribucion_ingreso
        _ValidaDestino(DistribucionIngresoImportacion.IDDestino, DistribucionIngresoImportacion.IDDestinoAux, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
        ' _ValidaDestino reports problems through _Err. When _ExisteDestino returns False, nothing
        ' is written and this method itself leaves _Err as it was.
        If _Err = False Then
            ' Trimming comes after _ValidaDestino and before _ExisteDestino, so the existence
            ' lookup and the working key both use the trimmed destination.
            If DistribucionIngresoImportacion.IDDestino <> Nothing Then
                DistribucionIngresoImportacion.IDDestino = DistribucionIngresoImportacion.IDDestino.Trim
            End If
            If _ExisteDestino(DistribucionIngresoImportacion.IDDestino, DistribucionIngresoImportacion.IDDestinoAux, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion) = True Then
                If _ExisteDistribucionIngreso(DistribucionIngresoImportacion) = True Then
                    If DistribucionIngresoImportacion.CantidadPedida > 0 Then
                        ' Modifica la distribucion
                        _ModificaDistribucionIngreso(DistribucionIngresoImportacion)
                    Else
                        ' Elimina la distribucion
                        _EliminaDistribucionIngreso(DistribucionIngresoImportacion)
                    End If
                Else
                    ' Inserta la distribucion
                    _RegistraDistribucionIngresoImportacion(DistribucionIngresoImportacion)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the staging distributions of one document line, filtered by Migrado and the cut-off
    ''' date. Each row is copied into one reused staging object and applied through
    ''' _ValidaDistribucionIngresoImportacion. The first row that leaves _Err set stops the loop,
    ''' and the caller's transaction then rolls back. A line with no staging distributions counts as
    ''' a failure here.
    ''' </summary>
    Private Sub _DatosDistribucionIngresoImportacion(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDProducto As String)
        ' Obtiene los datos de la distribucion de ingreso
        Dim DistribucionIngresoImportacion As New DistribucionIngresoImportacion_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _i As Integer = 0
        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Lista de distribucion del producto " & _IDProducto)
        ' Carga los datos de la distribucion para proceso
        DistribucionIngresoImportacion.IDDocumentoIngreso = _IDDocumentoIngreso
        DistribucionIngresoImportacion.IDDetalleIngreso = _IDDetalleIngreso
        DistribucionIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.Migrado
        DistribucionIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        _DataSet = DistribucionIngresoImportacion.Selecciona()
        If DistribucionIngresoImportacion.Err = False Then
            _DataTable = _DataSet.Tables(_i)
            If _DataTable.Rows.Count > 0 Then
                For Each _Row As DataRow In _DataTable.Rows
                    ' Rows are read through the counter _i rather than _Row. _i advances once per
                    ' iteration, so both refer to the same row. Every field is reassigned on each
                    ' pass, so a null column sets Nothing instead of keeping the previous row's
                    ' value.
                    DistribucionIngresoImportacion.IDDocumentoIngreso = _DataTable.Rows(_i).Item("IDDocumentoIngreso")
                    DistribucionIngresoImportacion.IDDetalleIngreso = _DataTable.Rows(_i).Item("IDDetalleIngreso")
                    DistribucionIngresoImportacion.IDDestino = _DataTable.Rows(_i).Item("IDDestino")
                    DistribucionIngresoImportacion.IDBodega = _DataTable.Rows(_i).Item("IDBodega")
                    DistribucionIngresoImportacion.LoteFabricante = IIf(_DataTable.Rows(_i).IsNull("LoteFabricante"), Nothing, _DataTable.Rows(_i).Item("LoteFabricante"))
                    DistribucionIngresoImportacion.LoteProveedor = IIf(_DataTable.Rows(_i).IsNull("LoteProveedor"), Nothing, _DataTable.Rows(_i).Item("LoteProveedor"))
                    ' CantidadPedida is read without a null check, so a null value raises a cast
                    ' exception instead of defaulting. This quantity later decides between update
                    ' and delete.
                    DistribucionIngresoImportacion.CantidadPedida = _DataTable.Rows(_i).Item("CantidadPedida")
                    DistribucionIngresoImportacion.CantidadRecibida = IIf(_DataTable.Rows(_i).IsNull("CantidadRecibida"), Nothing, _DataTable.Rows(_i).Item("CantidadRecibida"))
                    DistribucionIngresoImportacion.CantidadAduana = IIf(_DataTable.Rows(_i).IsNull("CantidadAduana"), Nothing, _DataTable.Rows(_i).Item("CantidadAduana"))
                    ' The row's own DateTime replaces the cut-off date that was set on the object
                    ' for the query.
                    DistribucionIngresoImportacion.FechaHora = _DataTable.Rows(_i).Item("DateTime")
                    ' Verifica si la distribucion existe
                    _ValidaDistribucionIngresoImportacion(DistribucionIngresoImportacion)
                    If _Err = True Then
                        ' Hubo un error al validar la distribucion
                        Exit For
                    End If
                    _i = _i + 1
                Next
            Else
                ' An empty result is treated as a failure so that a line configured for
                ' distribution never commits without any. The message goes to both _ErrorStr and
                ' the log.
                _Err = True
                _ErrorStr = "No hay distribucion de ingreso para importar en la entidad DistribucionIngresoImportacion"
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DistribucionIngresoImportacion.Err
            _ErrorStr = DistribucionIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngresoImportacion = Nothing
        ' The DataSet and DataTable are disposed on every path, whether the query succeeded or
        ' not.
        If _DataSet IsNot Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
        If _DataTable IsNot Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Overload that deletes every working distribution of one line, keyed only by document and
    ''' line through TipoElimina.DocumentoDetalle. It is called before the line itself is deleted. A
    ''' failure marks the document Cuarentena and sets _Err, so the line delete is skipped.
    ''' </summary>
    Private Sub _EliminaDistribucionIngreso(ByVal DetalleIngreso As DetalleIngreso_Class)
        ' Elimina la distribucion de un documento
        Dim DistribucionIngreso As New DistribucionIngreso_Class
        ' Inicializa la llave de DistribucionIngreso
        DistribucionIngreso.Comando = _TransaccionDB.cmd
        DistribucionIngreso.IDDocumentoIngreso = DetalleIngreso.IDDocumentoIngreso.Trim
        DistribucionIngreso.IDDetalleIngreso = DetalleIngreso.IDDetalleIngreso
        DistribucionIngreso.Elimina(DistribucionIngreso_Class.TipoElimina.DocumentoDetalle)
        If DistribucionIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
            _Err = DistribucionIngreso.Err
            _ErrorStr = DistribucionIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngreso = Nothing
    End Sub

    Private Sub _RevisaDocumentoIngreso(ByVal DetalleIngreso As DetalleIngreso_Class, ByVal _IDProducto As String)
        ' Elimina el documento cuando ya no tiene detalle
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim _Cuenta As Double
        _Cuenta = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)
        If DetalleIngreso.Err = False Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                ' Elimina el docto de ingreso cuando ya no tiene detalles
                DocumentoIngreso.Comando = _TransaccionDB.cmd
                DocumentoIngreso.IDDocumentoIngreso = DetalleIngreso.IDDocumentoIngreso.Trim
                DocumentoIngreso.Elimina()
                If DocumentoIngreso.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Productos del documento " & DocumentoIngreso.IDDocumentoIngreso & " eliminados")
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Documento " & DocumentoIngreso.IDDocumentoIngreso & " eliminado")
                Else
                    _Err = DocumentoIngreso.Err
                    _ErrorStr = DocumentoIngreso.ErrorStr
                End If
            End If
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Deletes a working line. When the flag is exactly "NO" the line is deleted directly. For any
    ''' other value its distributions are removed first, and the line only when that succeeded. On
    ''' both paths the header is then checked and removed if it has no lines left. A failed line
    ''' delete marks the document Cuarentena.
    ''' </summary>
    Private Sub _EliminaDetalleIngreso(ByVal DetalleIngresoImportacion As DetalleIngresoImportacion_Class, ByVal _HayDistribucionIngreso As String)
        ' Elimina el detalle de ingreso cuando la cantidad importada = 0, es decir ya no va
        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim DistribucionIngreso As New DistribucionIngreso_Class
        DetalleIngreso.Comando = _TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = DetalleIngresoImportacion.IDDocumentoIngreso.Trim
        DetalleIngreso.IDDetalleIngreso = DetalleIngresoImportacion.IDDetalleIngreso
        If _HayDistribucionIngreso = "NO" Then
            ' Elimina el detalle de ingreso
            DetalleIngreso.Elimina()
            If DetalleIngreso.Err = False Then
                _RevisaDocumentoIngreso(DetalleIngreso, DetalleIngresoImportacion.IDProducto)
            Else
                _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
                _Err = DetalleIngreso.Err
                _ErrorStr = DetalleIngreso.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, _ErrorStr)
            End If
        Else
            ' Elimina la distribucion del ingreso
            _EliminaDistribucionIngreso(DetalleIngreso)
            If _Err = False Then
                ' Elimina el detalle de ingreso
                DetalleIngreso.Elimina()
                If DetalleIngreso.Err = False Then
                    _RevisaDocumentoIngreso(DetalleIngreso, DetalleIngresoImportacion.IDProducto)
                Else
                    _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
                    _Err = DetalleIngreso.Err
                    _ErrorStr = DetalleIngreso.ErrorStr
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
                End If
            End If
        End If
        DetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Updates an existing working line. The stored row is loaded by key first. Then the imported
    ''' and ordered quantities, price, cost, amount, taxes, notes, manufacture date, quality state
    ''' and packing factors are overwritten. Product, lots, invoice data, expiry, received and
    ''' customs quantities and the receiving state keep their stored values.
    ''' </summary>
    Private Sub _ModificaDetalleIngreso(ByVal DetalleIngresoImportacion As DetalleIngresoImportacion_Class)
        ' Modifica los datos del detalle (producto pedido)
        Dim DetalleIngreso As New DetalleIngreso_Class
        DetalleIngreso.Comando = _TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = DetalleIngresoImportacion.IDDocumentoIngreso.Trim
        DetalleIngreso.IDDetalleIngreso = DetalleIngresoImportacion.IDDetalleIngreso
        ' Verifica si el detalle a modificar ya existe en la tabla detalle
        DetalleIngreso.SeleccionaProceso()
        If DetalleIngreso.Err = False Then
            ' Actualiza los datos del detalle
            DetalleIngreso.CantidadImportada = DetalleIngresoImportacion.CantidadImportada
            DetalleIngreso.CantidadPedida = DetalleIngresoImportacion.CantidadPedida
            DetalleIngreso.Precio = DetalleIngresoImportacion.Precio
            DetalleIngreso.Costo = DetalleIngresoImportacion.Costo
            DetalleIngreso.Importe = DetalleIngresoImportacion.Importe
            DetalleIngreso.IVA = DetalleIngresoImportacion.IVA
            DetalleIngreso.IEPS = DetalleIngresoImportacion.IEPS
            DetalleIngreso.Observacion = DetalleIngresoImportacion.Observacion
            DetalleIngreso.Nota1 = DetalleIngresoImportacion.Nota1
            DetalleIngreso.Nota2 = DetalleIngresoImportacion.Nota2
            DetalleIngreso.FechaFabricacion = DetalleIngresoImportacion.FechaFabricacion
            DetalleIngreso.IDEstadoCalidad = DetalleIngresoImportacion.IDEstadoCalidad
            DetalleIngreso.UnidadXCaja = DetalleIngresoImportacion.UnidadXCaja
            DetalleIngreso.CajaXConjunto = DetalleIngresoImportacion.CajaXConjunto
            DetalleIngreso.Modifica()
            If DetalleIngreso.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DetalleIngreso.Err
                _ErrorStr = DetalleIngreso.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Inserts a new working line with every field from staging, trimming the document and product
    ''' ids. Its receiving state is the staging value, already defaulted to 1 when null at read
    ''' time. A failed insert marks the document Cuarentena and sets _Err, which stops the line
    ''' loop.
    ''' </summary>
    Private Sub _RegistraDetalleIngresoImportacion(ByVal DetalleIngresoImportacion As DetalleIngresoImportacion_Class)
        ' Inserta un detalle de ingreso (producto pedido)
        Dim DetalleIngreso As New DetalleIngreso_Class
        DetalleIngreso.Comando = _TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = DetalleIngresoImportacion.IDDocumentoIngreso.Trim
        DetalleIngreso.IDDetalleIngreso = DetalleIngresoImportacion.IDDetalleIngreso
        DetalleIngreso.IDCompania = DetalleIngresoImportacion.IDCompania
        DetalleIngreso.IDProducto = DetalleIngresoImportacion.IDProducto.Trim
        DetalleIngreso.IDEstadoIngreso = DetalleIngresoImportacion.IDEstadoIngreso
        DetalleIngreso.LoteFabricante = DetalleIngresoImportacion.LoteFabricante
        DetalleIngreso.LoteProveedor = DetalleIngresoImportacion.LoteProveedor
        DetalleIngreso.FacturaOriginal = DetalleIngresoImportacion.FacturaOriginal
        DetalleIngreso.NumeroPartidaOriginal = DetalleIngresoImportacion.NumeroPartidaOriginal
        DetalleIngreso.FechaFactura = DetalleIngresoImportacion.FechaFactura
        DetalleIngreso.FechaCaducidad = DetalleIngresoImportacion.FechaCaducidad
        DetalleIngreso.CantidadImportada = DetalleIngresoImportacion.CantidadImportada
        DetalleIngreso.CantidadPedida = DetalleIngresoImportacion.CantidadPedida
        DetalleIngreso.CantidadRecibida = DetalleIngresoImportacion.CantidadRecibida
        DetalleIngreso.CantidadAduana = DetalleIngresoImportacion.CantidadAduana
        DetalleIngreso.Precio = DetalleIngresoImportacion.Precio
        DetalleIngreso.Costo = DetalleIngresoImportacion.Costo
        DetalleIngreso.Importe = DetalleIngresoImportacion.Importe
        DetalleIngreso.IVA = DetalleIngresoImportacion.IVA
        DetalleIngreso.IEPS = DetalleIngresoImportacion.IEPS
        DetalleIngreso.Observacion = DetalleIngresoImportacion.Observacion
        DetalleIngreso.Nota1 = DetalleIngresoImportacion.Nota1
        DetalleIngreso.Nota2 = DetalleIngresoImportacion.Nota2
        DetalleIngreso.FechaFabricacion = DetalleIngresoImportacion.FechaFabricacion
        DetalleIngreso.IDEstadoCalidad = DetalleIngresoImportacion.IDEstadoCalidad
        DetalleIngreso.UnidadXCaja = DetalleIngresoImportacion.UnidadXCaja
        DetalleIngreso.CajaXConjunto = DetalleIngresoImportacion.CajaXConjunto
        DetalleIngreso.Agrega()
        If DetalleIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Decides whether an existing working line may still change. It reads the header's receiving
    ''' condition and the line's receiving state from the working tables through the transaction
    ''' command. A refusal is logged but does not set _Err, so the line is skipped and the rest of
    ''' the document can still commit.
    ''' </summary>
    Private Function _ValidaEstadoCantidadDetalleIngreso(ByVal DetalleIngresoImportacion As DetalleIngresoImportacion_Class) As Boolean
        ' Valida que el estado y la cantidad pedida sean correctos con base en la condicion de ingreso
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim _CantidadRecibida As Double
        Dim _Valida As Boolean = False
        DocumentoIngreso.Comando = _TransaccionDB.cmd
        DocumentoIngreso.IDDocumentoIngreso = DetalleIngresoImportacion.IDDocumentoIngreso
        ' Verifica la condicion de ingreso
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If DocumentoIngreso.Err = False Then
            ' El documento existe. Verifica el estado y cantidad pedida
            DetalleIngreso.Comando = _TransaccionDB.cmd
            DetalleIngreso.IDDocumentoIngreso = DetalleIngresoImportacion.IDDocumentoIngreso
            DetalleIngreso.IDDetalleIngreso = DetalleIngresoImportacion.IDDetalleIngreso
            DetalleIngreso.SeleccionaProceso()
            If DetalleIngreso.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                ' A state outside the three listed values, or RecibidoParcial combined with a
                ' condition outside the three listed values, falls through the Select and leaves
                ' _Valida False with no log line.
                Select Case DetalleIngreso.IDEstadoIngreso
                    Case EstadoIngreso.PorRecibir    ' 1. El documento NO esta recibido
                        ' Cualquier condicion de ingreso permite que se actualice la cantidad pedida
                        _Valida = True
                    Case EstadoIngreso.RecibidoParcial           ' 2. El documento esta recibido parcial
                        Select Case DocumentoIngreso.IDCondicionIngreso
                            Case CondicionIngreso.IngresoTotal   ' 1. El documento se ingreso de todos los detalles en una sola parcialidad
                                ' Ya se recibio todo y no se ingresan mas, ya no se puede actualizar
                                _Valida = False
                                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Producto " & DetalleIngresoImportacion.IDProducto & " la condicion ingreso es de ingreso total y ya se recibio todo")
                            Case CondicionIngreso.IngresoParcialUnico  ' 2. El documento se ingreso parcial y esto es solo una sola parcialidad
                                ' Ya se recibio algo y no se ingresa mas, ya no se puede actualizar
                                _Valida = False
                                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Producto " & DetalleIngresoImportacion.IDProducto & " la condicion ingreso del documento es de ingreso parcial unico y ya se recibio algo y no se puede recibir otra parcialidad")
                            Case CondicionIngreso.IngresoParcialMultiple         ' 3. El documento se ingresara varias partes y esta no es la primera
                                ' Cualquier parcialidad permite que se actualice la cantidad
                                _CantidadRecibida = IIf(DetalleIngreso.CantidadAduana = Nothing, 0, DetalleIngreso.CantidadAduana)
                                If DetalleIngresoImportacion.CantidadPedida > _CantidadRecibida Then
                                    ' La nueva cantidad es mayor a la suma de recibidas, si lo actualiza
                                    _Valida = True
                                Else
                                    ' La nueva cantidad es menor o igual a la suma de recibidas
                                    ' ya no se puede actualizar
                                    _Valida = False
                                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Producto " & DetalleIngresoImportacion.IDProducto & " la cantidad pedida es menor o igual a la ya recibida")
                                End If
                        End Select
                    Case EstadoIngreso.Recibido                  ' 3. El documento ya esta recibido
                        ' Ya no se actualiza
                        _Valida = False
                        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Producto " & DetalleIngresoImportacion.IDProducto & " existente ya esta recibido")
                End Select
            Else
                _Err = DetalleIngreso.Err
                _ErrorStr = DetalleIngreso.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngreso = Nothing
        DocumentoIngreso = Nothing
        Return _Valida
    End Function

    ''' <summary>
    ''' Counts the staging distributions of one line in Migrado within the cut-off date. Unlike the
    ''' plain existence checks, zero rows is an error: _Err is set and logged. That stops the line
    ''' and rolls back the whole document when the ingreso requires distribution.
    ''' </summary>
    Private Function _ExisteDistribucionIngresoImportacion(ByVal _IDDocumentoIngreso As String, _
                                                           ByVal _IDDetalleIngreso As Integer) As Boolean
        ' Revisa que la distribucion del ingreso no este cancelada
        Dim DistribucionIngresoImportacion As New DistribucionIngresoImportacion_Class
        Dim _Cuenta As Double
        Dim _Existe As Boolean = False
        ' Valida si existe una distribucion que se pueda ingresar
        DistribucionIngresoImportacion.IDDocumentoIngreso = _IDDocumentoIngreso.Trim
        DistribucionIngresoImportacion.IDDetalleIngreso = _IDDetalleIngreso
        DistribucionIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Migrado
        DistribucionIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        _Cuenta = DistribucionIngresoImportacion.CuentaPorCondicion(DistribucionIngresoImportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)
        If DistribucionIngresoImportacion.Err = False Then
            If _Cuenta > 0 Then
                _Existe = True
                ' Existen distribuciones activas
                _Err = False
                _ErrorStr = Nothing
            Else
                _Existe = False
                _Err = True
                _ErrorStr = "...... Error, el documento no tiene distribucion de ingreso"
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, _ErrorStr)
            End If
        Else
            _Err = DistribucionIngresoImportacion.Err
            _ErrorStr = DistribucionIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngresoImportacion = Nothing
        Return _Existe
    End Function

    ''' <summary>
    ''' Counts working lines by document and line key, and a positive count means the line exists.
    ''' On a count failure _Err is set, logged and False returned.
    ''' </summary>
    Private Function _ExisteDetalleIngreso(ByVal _IDDocumentoIngreso As String, _
                                           ByVal _IDDetalleIngreso As Integer) As Boolean
        ' Verifica si existe el detalle de ingreso
        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim _Cuenta As Double
        Dim _Existe As Boolean = False
        DetalleIngreso.Comando = _TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso.Trim
        DetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso
        _Cuenta = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorLlave)
        If DetalleIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If _Cuenta > 0 Then
                _Existe = True
            Else
                _Existe = False
            End If
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngreso = Nothing
        Return _Existe
    End Function

    ''' <summary>
    ''' Normalizes one staging line, checks that its product exists and optionally converts its
    ''' quantities. It then routes the line to insert, update or delete in the working table. When
    ''' the ingreso uses distribution, each successful insert or update is followed by applying that
    ''' line's staging distributions in the same transaction.
    ''' </summary>
    Private Sub _ValidaDetalleIngresoImportacion(ByVal DetalleIngresoImportacion As DetalleIngresoImportacion_Class, ByVal _HayDistribucionIngreso As String)
        ' Revisa si existe el detalle para insertarlo, modificarlo o eliminarlo
        Dim ProyectoSGA As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        ' Only the exact text "SI" from this interface setting turns on unit conversion. The
        ' setting read is followed by an _Err check, so an error flag left by the read skips the
        ' line.
        Dim _AplicaFactorConversionII As Object = _ValorConfiguracionInterfaz("AplicaFactorConversionII", InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
        If _Err = False Then
            If DetalleIngresoImportacion.Observacion <> Nothing Then
                ' Apostrophes are removed first, then Mid keeps at most 200 characters, or 100 for
                ' the two notes. Example: a 250-character observation with 5 apostrophes becomes
                ' 245 characters and is cut to 200. Unlike the header fields, line text is not
                ' trimmed.
                DetalleIngresoImportacion.Observacion = Mid(BuscaEliminaCadena("'", DetalleIngresoImportacion.Observacion), 1, 200)
            End If
            If DetalleIngresoImportacion.Nota1 <> Nothing Then
                DetalleIngresoImportacion.Nota1 = Mid(BuscaEliminaCadena("'", DetalleIngresoImportacion.Nota1), 1, 100)
            End If
            If DetalleIngresoImportacion.Nota2 <> Nothing Then
                DetalleIngresoImportacion.Nota2 = Mid(BuscaEliminaCadena("'", DetalleIngresoImportacion.Nota2), 1, 100)
            End If
            If DetalleIngresoImportacion.IDProducto <> Nothing Then
                DetalleIngresoImportacion.IDProducto = DetalleIngresoImportacion.IDProducto.Trim
            End If
            If _ExisteProducto(DetalleIngresoImportacion.IDCompania, DetalleIngresoImportacion.IDProducto, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion) = True Then
                ' Imported and ordered quantities each go through _ConversionUnidadMedida with the
                ' same company and product. When conversion is off, _Err is set to False
                ' explicitly, so the test that follows depends only on the conversion calls.
                If _AplicaFactorConversionII = "SI" Then
                    _ConversionUnidadMedida(DetalleIngresoImportacion.IDCompania, DetalleIngresoImportacion.IDProducto, True, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, DetalleIngresoImportacion.CantidadImportada)
                Else
                    _Err = False
                End If
                If _AplicaFactorConversionII = "SI" Then
                    _ConversionUnidadMedida(DetalleIngresoImportacion.IDCompania, DetalleIngresoImportacion.IDProducto, True, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, DetalleIngresoImportacion.CantidadPedida)
                Else
                    _Err = False
                End If
                If _Err = False Then
                    ' Valida si el detalle se da de alta o baja segun la distribucion del ingreso
                    If _HayDistribucionIngreso = "NO" Then
                        ' Valida si es insercion o modificacion
                        If _ExisteDetalleIngreso(DetalleIngresoImportacion.IDDocumentoIngreso, DetalleIngresoImportacion.IDDetalleIngreso) = True Then
                            ' El detalle existe, Valida cantidades y actualiza los datos
                            If _ValidaEstadoCantidadDetalleIngreso(DetalleIngresoImportacion) = True Then
                                ' On the path without distribution, a line that passes the state
                                ' check is updated when its imported quantity is above zero and
                                ' deleted otherwise. A missing line is inserted without any state
                                ' check.
                                If DetalleIngresoImportacion.CantidadImportada > 0 Then
                                    ' Modifica el detalle de ingreso
                                    _ModificaDetalleIngreso(DetalleIngresoImportacion)
                                Else
                                    ' Elimina el detalle de ingreso
                                    _EliminaDetalleIngreso(DetalleIngresoImportacion, _HayDistribucionIngreso)
                                End If
                            End If
                        Else
                            ' El detalle NO existe, Inserta el detalle
                            _RegistraDetalleIngresoImportacion(DetalleIngresoImportacion)
                        End If
                    Else
                        ' Verifica distribucion
                        If _ExisteDistribucionIngresoImportacion(DetalleIngresoImportacion.IDDocumentoIngreso, DetalleIngresoImportacion.IDDetalleIngreso) = True Then
                            ' El detalle existe, Valida cantidades y actualiza los datos
                            If _ExisteDetalleIngreso(DetalleIngresoImportacion.IDDocumentoIngreso, DetalleIngresoImportacion.IDDetalleIngreso) = True Then
                                ' With distribution, the line must first have staging
                                ' distributions in Migrado. Without them it fails before the
                                ' working table is touched, and the document rolls back.
                                If _ValidaEstadoCantidadDetalleIngreso(DetalleIngresoImportacion) = True Then
                                    If DetalleIngresoImportacion.CantidadImportada > 0 Then
                                        ' Modifica el detalle de ingreso
                                        _ModificaDetalleIngreso(DetalleIngresoImportacion)
                                        ' Distributions are applied only after the line update
                                        ' succeeded, because they are keyed by the same document
                                        ' and line.
                                        If _Err = False Then
                                            _DatosDistribucionIngresoImportacion(DetalleIngresoImportacion.IDDocumentoIngreso, DetalleIngresoImportacion.IDDetalleIngreso, DetalleIngresoImportacion.IDProducto)
                                        End If
                                    Else
                                        ' Elimina el detalle de ingreso
                                        _EliminaDetalleIngreso(DetalleIngresoImportacion, _HayDistribucionIngreso)
                                    End If
                                End If
                            Else
                                ' El detalle NO existe, Inserta el detalle
                                _RegistraDetalleIngresoImportacion(DetalleIngresoImportacion)
                                ' A newly inserted line gets its distributions at once, inside the
                                ' same transaction as the insert.
                                If _Err = False Then
                                    _DatosDistribucionIngresoImportacion(DetalleIngresoImportacion.IDDocumentoIngreso, DetalleIngresoImportacion.IDDetalleIngreso, DetalleIngresoImportacion.IDProducto)
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the staging lines of one document, filtered by Migrado and the cut-off date, and
    ''' copies each into one reused object with null defaults. Lines with CantidadImportada above
    ''' zero go to _ValidaDetalleIngresoImportacion. The loop stops at the first line that leaves
    ''' _Err set, so the document's transaction then rolls back.
    ''' </summary>
    Private Sub _DatosDetalleIngresoImportacion(ByVal _IDDocumentoIngreso As String, ByVal _HayDistribucionIngreso As String)
        ' Obtiene los datos del detalle de ingreso
        Dim DetalleIngresoImportacion As New DetalleIngresoImportacion_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _i As Integer = 0
        ' Carga los datos del detalle para proceso
        DetalleIngresoImportacion.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.Migrado
        DetalleIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        _DataSet = DetalleIngresoImportacion.Selecciona()
        If DetalleIngresoImportacion.Err = False Then
            _DataTable = _DataSet.Tables(_i)
            If _DataTable.Rows.Count > 0 Then
                For Each _Row As DataRow In _DataTable.Rows
                    DetalleIngresoImportacion.IDDocumentoIngreso = _DataTable.Rows(_i).Item("IDDocumentoIngreso")
                    DetalleIngresoImportacion.IDDetalleIngreso = _DataTable.Rows(_i).Item("IDDetalleIngreso")
                    DetalleIngresoImportacion.IDCompania = _DataTable.Rows(_i).Item("IDCompania")
                    DetalleIngresoImportacion.IDProducto = _DataTable.Rows(_i).Item("IDProducto")
                    ' A null receiving state becomes 1, and null received or customs quantities
                    ' become 0. Other nullable columns become Nothing, so no value leaks from the
                    ' previous row.
                    DetalleIngresoImportacion.IDEstadoIngreso = IIf(_DataTable.Rows(_i).IsNull("IDEstadoIngreso"), 1, _DataTable.Rows(_i).Item("IDEstadoIngreso"))
                    DetalleIngresoImportacion.LoteFabricante = IIf(_DataTable.Rows(_i).IsNull("LoteFabricante"), Nothing, _DataTable.Rows(_i).Item("LoteFabricante"))
                    DetalleIngresoImportacion.LoteProveedor = IIf(_DataTable.Rows(_i).IsNull("LoteProveedor"), Nothing, _DataTable.Rows(_i).Item("LoteProveedor"))
                    DetalleIngresoImportacion.FacturaOriginal = IIf(_DataTable.Rows(_i).IsNull("FacturaOriginal"), Nothing, _DataTable.Rows(_i).Item("FacturaOriginal"))
                    DetalleIngresoImportacion.NumeroPartidaOriginal = IIf(_DataTable.Rows(_i).IsNull("NumeroPartidaOriginal"), Nothing, _DataTable.Rows(_i).Item("NumeroPartidaOriginal"))
                    DetalleIngresoImportacion.FechaFactura = IIf(_DataTable.Rows(_i).IsNull("FechaFactura"), Nothing, _DataTable.Rows(_i).Item("FechaFactura"))
                    DetalleIngresoImportacion.FechaCaducidad = IIf(_DataTable.Rows(_i).IsNull("FechaCaducidad"), Nothing, _DataTable.Rows(_i).Item("FechaCaducidad"))
                    DetalleIngresoImportacion.CantidadImportada = IIf(_DataTable.Rows(_i).IsNull("CantidadImportada"), Nothing, _DataTable.Rows(_i).Item("CantidadImportada"))
                    ' CantidadPedida, the key columns and the product are read without a null
                    ' check, so a null in any of them raises a cast exception here.
                    DetalleIngresoImportacion.CantidadPedida = _DataTable.Rows(_i).Item("CantidadPedida")
                    DetalleIngresoImportacion.CantidadRecibida = IIf(_DataTable.Rows(_i).IsNull("CantidadRecibida"), 0, _DataTable.Rows(_i).Item("CantidadRecibida"))
                    DetalleIngresoImportacion.CantidadAduana = IIf(_DataTable.Rows(_i).IsNull("CantidadAduana"), 0, _DataTable.Rows(_i).Item("CantidadAduana"))
                    DetalleIngresoImportacion.Precio = IIf(_DataTable.Rows(_i).IsNull("Precio"), Nothing, _DataTable.Rows(_i).Item("Precio"))
                    DetalleIngresoImportacion.Costo = IIf(_DataTable.Rows(_i).IsNull("Costo"), Nothing, _DataTable.Rows(_i).Item("Costo"))
                    DetalleIngresoImportacion.Importe = IIf(_DataTable.Rows(_i).IsNull("Importe"), Nothing, _DataTable.Rows(_i).Item("Importe"))
                    DetalleIngresoImportacion.IVA = IIf(_DataTable.Rows(_i).IsNull("IVA"), Nothing, _DataTable.Rows(_i).Item("IVA"))
                    DetalleIngresoImportacion.IEPS = IIf(_DataTable.Rows(_i).IsNull("IEPS"), Nothing, _DataTable.Rows(_i).Item("IEPS"))
                    DetalleIngresoImportacion.Observacion = IIf(_DataTable.Rows(_i).IsNull("Observacion"), Nothing, _DataTable.Rows(_i).Item("Observacion"))
                    DetalleIngresoImportacion.Nota1 = IIf(_DataTable.Rows(_i).IsNull("Nota1"), Nothing, _DataTable.Rows(_i).Item("Nota1"))
                    DetalleIngresoImportacion.Nota2 = IIf(_DataTable.Rows(_i).IsNull("Nota2"), Nothing, _DataTable.Rows(_i).Item("Nota2"))
                    DetalleIngresoImportacion.FechaHora = _DataTable.Rows(_i).Item("DateTime")
                    DetalleIngresoImportacion.FechaFabricacion = IIf(_DataTable.Rows(_i).IsNull("FechaFabricacion"), Nothing, _DataTable.Rows(_i).Item("FechaFabricacion"))
                    DetalleIngresoImportacion.IDEstadoCalidad = IIf(_DataTable.Rows(_i).IsNull("IDEstadoCalidad"), Nothing, _DataTable.Rows(_i).Item("IDEstadoCalidad"))
                    DetalleIngresoImportacion.UnidadXCaja = IIf(_DataTable.Rows(_i).IsNull("UnidadXCaja"), Nothing, _DataTable.Rows(_i).Item("UnidadXCaja"))
                    DetalleIngresoImportacion.CajaXConjunto = IIf(_DataTable.Rows(_i).IsNull("CajaXConjunto"), Nothing, _DataTable.Rows(_i).Item("CajaXConjunto"))
                    ' Lines whose imported quantity is not above zero are only logged and are
                    ' neither written nor deleted. Skipping leaves _Err unchanged, so it does not
                    ' stop the loop.
                    If DetalleIngresoImportacion.CantidadImportada > 0 Then
                        ' Verifica si el detalle existe
                        _ValidaDetalleIngresoImportacion(DetalleIngresoImportacion, _HayDistribucionIngreso)
                    Else
                        ' No da de alta el detalle con cantidad importada 0
                        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Producto " & DetalleIngresoImportacion.IDProducto & " con cantidad importada=0")
                    End If
                    If _Err = True Then
                        ' Hubo un error al validar el detalle
                        Exit For
                    End If
                    _i = _i + 1
                Next
            Else
                ' No qualifying staging lines is treated as a failure, so the header insert or
                ' update made just before is rolled back.
                _Err = True
                _ErrorStr = "No hay detalles de ingreso para importar en la entidad DetalleIngresoImportacion"
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DetalleIngresoImportacion.Err
            _ErrorStr = DetalleIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        If _DataSet IsNot Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
        If _DataTable IsNot Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
        DetalleIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Updates an existing working header. It loads the header by key, then overwrites origin,
    ''' destination, the three dates and the notes. Warehouse, company, receiving type, state,
    ''' condition, provenance and reference keep their stored values.
    ''' </summary>
    Private Sub _ModificaDocumentoIngreso(ByVal DocumentoIngresoImportacion As DocumentoIngresoImportacion_Class)
        ' Modifica los datos del documento de ingreso
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        DocumentoIngreso.Comando = _TransaccionDB.cmd
        DocumentoIngreso.IDDocumentoIngreso = DocumentoIngresoImportacion.IDDocumentoIngreso.Trim
        ' Verifica si el documento existe
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If DocumentoIngreso.Err = False Then
            ' El documento existe, actualiza los datos
            If DocumentoIngresoImportacion.IDOrigenAux <> Nothing Then
                DocumentoIngreso.IDOrigen = DocumentoIngresoImportacion.IDOrigenAux
            Else
                DocumentoIngreso.IDOrigen = DocumentoIngresoImportacion.IDOrigen.Trim
            End If
            If DocumentoIngresoImportacion.IDDestinoAux <> Nothing Then
                DocumentoIngreso.IDDestino = DocumentoIngresoImportacion.IDDestinoAux
            Else
                DocumentoIngreso.IDDestino = DocumentoIngresoImportacion.IDDestino
            End If
            DocumentoIngreso.FechaDocumento = DocumentoIngresoImportacion.FechaDocumento
            DocumentoIngreso.FechaInicio = DocumentoIngresoImportacion.FechaInicio
            DocumentoIngreso.FechaFin = DocumentoIngresoImportacion.FechaFin
            DocumentoIngreso.Observacion = DocumentoIngresoImportacion.Observacion
            DocumentoIngreso.Nota1 = DocumentoIngresoImportacion.Nota1
            DocumentoIngreso.Nota2 = DocumentoIngresoImportacion.Nota2
            DocumentoIngreso.Modifica()
            If DocumentoIngreso.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DocumentoIngreso.Err
                _ErrorStr = DocumentoIngreso.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Inserts a new working header with every staging field, choosing the Aux origin and
    ''' destination the same way as the update. A failed insert marks the document Cuarentena, and
    ''' the lines are then not processed.
    ''' </summary>
    Private Sub _RegistraDocumentoIngresoImportacion(ByVal DocumentoIngresoImportacion As DocumentoIngresoImportacion_Class)
        ' Inserta los datos del documento de ingreso
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        DocumentoIngreso.Comando = _TransaccionDB.cmd
        DocumentoIngreso.IDDocumentoIngreso = DocumentoIngresoImportacion.IDDocumentoIngreso.Trim
        DocumentoIngreso.IDBodega = DocumentoIngresoImportacion.IDBodega
        DocumentoIngreso.IDCompania = DocumentoIngresoImportacion.IDCompania
        DocumentoIngreso.IDTipoIngreso = DocumentoIngresoImportacion.IDTipoIngreso
        DocumentoIngreso.IDEstadoIngreso = DocumentoIngresoImportacion.IDEstadoIngreso
        DocumentoIngreso.IDProcedencia = DocumentoIngresoImportacion.IDProcedencia
        If DocumentoIngresoImportacion.IDOrigenAux <> Nothing Then
            DocumentoIngreso.IDOrigen = DocumentoIngresoImportacion.IDOrigenAux
        Else
            DocumentoIngreso.IDOrigen = DocumentoIngresoImportacion.IDOrigen.Trim
        End If
        If DocumentoIngresoImportacion.IDDestinoAux <> Nothing Then
            DocumentoIngreso.IDDestino = DocumentoIngresoImportacion.IDDestinoAux
        Else
            DocumentoIngreso.IDDestino = DocumentoIngresoImportacion.IDDestino
        End If
        DocumentoIngreso.IDCondicionIngreso = DocumentoIngresoImportacion.IDCondicionIngreso
        DocumentoIngreso.DocumentoReferencia = DocumentoIngresoImportacion.DocumentoReferencia
        DocumentoIngreso.FechaDocumento = DocumentoIngresoImportacion.FechaDocumento
        DocumentoIngreso.FechaInicio = DocumentoIngresoImportacion.FechaInicio
        DocumentoIngreso.FechaFin = DocumentoIngresoImportacion.FechaFin
        DocumentoIngreso.Observacion = DocumentoIngresoImportacion.Observacion
        DocumentoIngreso.Nota1 = DocumentoIngresoImportacion.Nota1
        DocumentoIngreso.Nota2 = DocumentoIngresoImportacion.Nota2
        DocumentoIngreso.Agrega()
        If DocumentoIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Allows changes to an existing header in PorRecibir or RecibidoParcial and refuses Recibido.
    ''' A refusal is only logged and _Err stays False, so the caller skips the update and the lines,
    ''' still calls _Procesa, and the staging document is stamped ImportadoExportado. A failed load
    ''' marks the document Cuarentena.
    ''' </summary>
    Private Function _ValidaEstadoDocumentoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean
        ' Obtiene el estado del documento de ingreso, regresa false si ya esta recibido
        ' y no se puede actualizar
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim _Valida As Boolean = False
        DocumentoIngreso.Comando = _TransaccionDB.cmd
        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        ' Verifica si el documento existe
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If DocumentoIngreso.Err = False Then
            ' El documento existe, valida el estado
            _Err = False
            _ErrorStr = Nothing
            Select Case DocumentoIngreso.IDEstadoIngreso
                Case EstadoIngreso.PorRecibir        ' El documento ingreso esta por recibir
                    ' Si se puede modificar
                    _Valida = True
                Case EstadoIngreso.RecibidoParcial           ' El documento ingreso esta recibido parcial
                    ' Si se puede modificar
                    _Valida = True
                Case EstadoIngreso.Recibido          ' El documento ingreso ya esta recibido
                    ' No se puede modificar
                    _Valida = False
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Documento ya esta recibido y por lo tanto no podrá ser modificado")
            End Select
        Else
            _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DocumentoIngreso = Nothing
        Return _Valida
    End Function

    ''' <summary>
    ''' Counts working headers by key to choose between update and insert. A positive count means
    ''' the header exists.
    ''' </summary>
    Private Function _ExisteDocumentoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean
        ' Verifica si existe el documento de ingreso
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim _Cuenta As Double
        Dim _Existe As Boolean = False
        DocumentoIngreso.Comando = _TransaccionDB.cmd
        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso.Trim
        _Cuenta = DocumentoIngreso.CuentaPorCondicion(DocumentoIngreso_Class.TipoCuenta.PorLlave)
        If DocumentoIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If _Cuenta > 0 Then
                _Existe = True
            Else
                _Existe = False
            End If
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DocumentoIngreso = Nothing
        Return _Existe
    End Function

    ''' <summary>
    ''' Checks that the staging document has at least one line in Migrado within the cut-off date
    ''' before any transaction is opened. Zero lines is an error, so a document without lines never
    ''' reaches the working tables and is stamped as an import error.
    ''' </summary>
    Private Function _ExisteDetalleIngresoImportacion(ByVal _IDDocumentoIngreso As String) As Boolean
        ' Revisa que exista el detalle de ingreso que no este cancelado
        Dim DetalleIngresoImportacion As New DetalleIngresoImportacion_Class
        Dim _Cuenta As Double
        Dim _Existe As Boolean = False
        ' Valida si existe un detalle de ingreso por recibir
        DetalleIngresoImportacion.IDDocumentoIngreso = _IDDocumentoIngreso.Trim
        DetalleIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Migrado
        DetalleIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        _Cuenta = DetalleIngresoImportacion.CuentaPorCondicion(DetalleIngresoImportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)
        If DetalleIngresoImportacion.Err = False Then
            If _Cuenta > 0 Then
                _Existe = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _Existe = False
                _Err = True
                _ErrorStr = "...... Error, el documento no tiene detalles de ingreso"
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, _ErrorStr)
            End If
        Else
            _Err = DetalleIngresoImportacion.Err
            _ErrorStr = DetalleIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngresoImportacion = Nothing
        Return _Existe
    End Function

    ''' <summary>
    ''' Fills missing header dates from the SumaDiasFechaFinS setting. An empty FechaInicio becomes
    ''' today. An empty FechaFin becomes FechaInicio plus that many days when the setting is above
    ''' zero. Example: with setting 5 and both dates empty, FechaInicio is today and FechaFin five
    ''' days later. With setting 0 or empty, FechaFin stays empty.
    ''' </summary>
    Private Sub _ConfiguracionInterfaz(ByVal DocumentoIngresoImportacion As DocumentoIngresoImportacion_Class)
        ' Obtiene la configuracion de la interfaz
        Dim _Cantidad As String
        Dim _SumaDiasFechaFinS As Integer
        Try
            ' SumaDiasFechaFinS
            _Cantidad = _ValorConfiguracionInterfaz("SumaDiasFechaFinS", InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
            If _Cantidad <> Nothing Then
                ' The string converts implicitly to Integer. A non-numeric setting throws, is
                ' caught and sets _Err, and the Finally block then skips the date defaults.
                _SumaDiasFechaFinS = _Cantidad
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        Finally
            If _Err = False Then
                If DocumentoIngresoImportacion.FechaInicio = Nothing Then
                    DocumentoIngresoImportacion.FechaInicio = Today
                End If
                If DocumentoIngresoImportacion.FechaFin = Nothing Then
                    If _SumaDiasFechaFinS <> Nothing Then
                        If _SumaDiasFechaFinS > 0 Then
                            DocumentoIngresoImportacion.FechaFin = AgregaDiaAFecha(DocumentoIngresoImportacion.FechaInicio, _SumaDiasFechaFinS)
                        End If
                    End If
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Validates the header's foreign keys in a fixed order: warehouse, company, receiving type,
    ''' origin, destination. Only after all of them pass does it fill dates and clean the text
    ''' fields. A failed check leaves the remaining fields untouched, and whether that failure sets
    ''' _Err depends on the helper that reported it.
    ''' </summary>
    Private Sub _ValidaCamposDocumentoIngresoImportacion(ByVal DocumentoIngresoImportacion As DocumentoIngresoImportacion_Class)
        ' Valida campos del documento que vengan con espacios en blanco
        ' Primeras llaves de la entidad a importar
        If _ExisteBodega(DocumentoIngresoImportacion.IDBodega, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion) = True Then
            If _ExisteCompania(DocumentoIngresoImportacion.IDCompania, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion) = True Then
                If _ExisteTipoIngreso(DocumentoIngresoImportacion.IDTipoIngreso, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion) = True Then
                    ' Valida los datos que no son llaves
                    If DocumentoIngresoImportacion.IDOrigen <> Nothing Then
                        ' Trimming comes before _ValidaOrigen and _ExisteOrigen so both see the
                        ' same origin value.
                        DocumentoIngresoImportacion.IDOrigen = DocumentoIngresoImportacion.IDOrigen.Trim
                    End If
                    _ValidaOrigen(DocumentoIngresoImportacion.IDOrigen, DocumentoIngresoImportacion.IDOrigenAux, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
                    If _Err = False Then
                        If _ExisteOrigen(DocumentoIngresoImportacion.IDOrigen, DocumentoIngresoImportacion.IDOrigenAux, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion) = True Then
                            If DocumentoIngresoImportacion.IDDestino <> Nothing Then
                                DocumentoIngresoImportacion.IDDestino = DocumentoIngresoImportacion.IDDestino.Trim
                            End If
                            _ValidaDestino(DocumentoIngresoImportacion.IDDestino, DocumentoIngresoImportacion.IDDestinoAux, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
                            If _Err = False Then
                                If _ExisteDestino(DocumentoIngresoImportacion.IDDestino, DocumentoIngresoImportacion.IDDestinoAux, InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion) = True Then
                                    _ConfiguracionInterfaz(DocumentoIngresoImportacion)
                                    If _Err = False Then
                                        If DocumentoIngresoImportacion.IDDocumentoIngreso <> Nothing Then
                                            DocumentoIngresoImportacion.IDDocumentoIngreso = DocumentoIngresoImportacion.IDDocumentoIngreso.Trim
                                        End If
                                        If DocumentoIngresoImportacion.DocumentoReferencia <> Nothing Then
                                            DocumentoIngresoImportacion.DocumentoReferencia = DocumentoIngresoImportacion.DocumentoReferencia.Trim
                                        End If
                                        If DocumentoIngresoImportacion.Observacion <> Nothing Then
                                            ' Header text is trimmed before apostrophes are
                                            ' removed, then Mid cuts it to 200 characters, or 100
                                            ' for the notes.
                                            DocumentoIngresoImportacion.Observacion = Mid(BuscaEliminaCadena("'", DocumentoIngresoImportacion.Observacion.Trim), 1, 200)
                                        End If
                                        If DocumentoIngresoImportacion.Nota1 <> Nothing Then
                                            DocumentoIngresoImportacion.Nota1 = Mid(BuscaEliminaCadena("'", DocumentoIngresoImportacion.Nota1.Trim), 1, 100)
                                        End If
                                        If DocumentoIngresoImportacion.Nota2 <> Nothing Then
                                            DocumentoIngresoImportacion.Nota2 = Mid(BuscaEliminaCadena("'", DocumentoIngresoImportacion.Nota2.Trim), 1, 100)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the receiving configuration for the header's warehouse, company and receiving type.
    ''' Its DistribucionIngreso flag is returned through the ByRef argument, and later steps compare
    ''' that flag to "SI" or "NO". On failure the flag is left as passed in and _Err is set.
    ''' </summary>
    Private Sub _ConfiguracionIngreso(ByVal DocumentoIngresoImportacion As DocumentoIngresoImportacion_Class, ByRef _HayDistribucionIngreso As String)
        ' Obtiene la configuracion del ingreso si lleva o no distribucion
        Dim ConfiguracionIngreso As New ConfiguracionIngreso_Class
        ConfiguracionIngreso.IDBodega = DocumentoIngresoImportacion.IDBodega
        ConfiguracionIngreso.IDCompania = DocumentoIngresoImportacion.IDCompania
        ConfiguracionIngreso.IDTipoIngreso = DocumentoIngresoImportacion.IDTipoIngreso
        ConfiguracionIngreso.SeleccionaProceso()
        If ConfiguracionIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            _HayDistribucionIngreso = ConfiguracionIngreso.DistribucionIngreso
        Else
            _Err = ConfiguracionIngreso.Err
            _ErrorStr = ConfiguracionIngreso.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, _ErrorStr)
        End If
        ConfiguracionIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Processes one staging header from start to finish: configuration, field checks, a fresh
    ''' transaction, insert or update of the header and its lines, commit or rollback, and finally
    ''' the interface stamp on the staging rows.
    ''' </summary>
    Private Sub _ValidaDocumentoIngresoImportacion(ByVal DocumentoIngresoImportacion As DocumentoIngresoImportacion_Class)
        ' Valida los datos del documento de ingreso
        _IDEstadoInterfaz = Nothing
        ' _IDEstadoInterfaz was cleared just before, so a Cuarentena set while processing the
        ' previous document cannot carry over into this one's stamp.
        Dim _HayDistribucionIngreso As String
        ' Verifica la configuracion del ingreso
        _ConfiguracionIngreso(DocumentoIngresoImportacion, _HayDistribucionIngreso)
        ' A successful configuration read also clears any _Err left by the previous document,
        ' which is what lets the document loop go on after a failure.
        If _Err = False Then
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "---> Documento Ingreso: " & DocumentoIngresoImportacion.IDDocumentoIngreso & " Tipo Ingreso: " & DocumentoIngresoImportacion.IDTipoIngreso)
            ' Valida que los datos existan o sean correctos (llave foranea)
            _ValidaCamposDocumentoIngresoImportacion(DocumentoIngresoImportacion)
            If _Err = False Then
                ' Valida que existan detalles de ingreso por recibir
                If _ExisteDetalleIngresoImportacion(DocumentoIngresoImportacion.IDDocumentoIngreso) = True Then
                    ' Crea la transaccion de BD
                    _TransaccionDB = TipoTransaccionDB("strConnSQL")
                    ' Valida si es insercion o actualizacion
                    If _ExisteDocumentoIngreso(DocumentoIngresoImportacion.IDDocumentoIngreso) = True Then
                        ' El documento existe, actualiza los datos
                        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "---> Documento existente")
                        ' Valida el estado del documento de ingreso
                        If _ValidaEstadoDocumentoIngreso(DocumentoIngresoImportacion.IDDocumentoIngreso) = True Then
                            ' Actualiza el documento si no esta recibido
                            _ModificaDocumentoIngreso(DocumentoIngresoImportacion)
                            ' Lines are processed only after the header write succeeded, so the
                            ' transaction never holds lines without their header.
                            If _Err = False Then
                                ' Obtiene datos del detalle de ingreso
                                _DatosDetalleIngresoImportacion(DocumentoIngresoImportacion.IDDocumentoIngreso, _HayDistribucionIngreso)
                            End If
                        End If
                    Else
                        ' El documento NO existe, inserta los datos
                        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "---> Documento nuevo")
                        ' A new header is inserted first and its lines follow in the same
                        ' transaction.
                        _RegistraDocumentoIngresoImportacion(DocumentoIngresoImportacion)
                        If _Err = False Then
                            ' Obtiene datos del detalle de ingreso
                            _DatosDetalleIngresoImportacion(DocumentoIngresoImportacion.IDDocumentoIngreso, _HayDistribucionIngreso)
                        End If
                    End If
                    ' Verifica si hay error y da el commit o rollback segun el caso
                    If _Err = False Then
                        ' Whether _Procesa or _Rollback runs depends only on the final _Err, so
                        ' any line or distribution failure also undoes the header write.
                        _Procesa(_TransaccionDB)
                    Else
                        _Rollback(_TransaccionDB)
                    End If
                    _TransaccionDB = Nothing
                End If
            End If
        End If
        ' Actualiza el documento con el estado de la interfaz importado o error
        If _Err = False Then
            ' Chooses the final stamp. Success gives ImportadoExportado. On failure, a Cuarentena
            ' already set by a failed insert, delete or load is kept, and otherwise
            ' ErrorImportacionExportacion is used. The stamp is applied even when the document was
            ' refused before a transaction was opened.
            _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.ImportadoExportado
        Else
            If _IDEstadoInterfaz = Nothing Then
                _IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.ErrorImportacionExportacion
            End If
        End If
        ' The header's own DateTime is passed as the timestamp condition for stamping the header,
        ' its lines and its distributions.
        _MarcaDocumentoIngresoImportacion(DocumentoIngresoImportacion.IDDocumentoIngreso, DocumentoIngresoImportacion.FechaHora, _HayDistribucionIngreso)
    End Sub

    ''' <summary>
    ''' Loads all staging headers in Migrado within the cut-off date and runs each through
    ''' _ValidaDocumentoIngresoImportacion, capped by the ValorMaximoProceso setting. A failed
    ''' document does not end the loop, because the next document resets _Err. After the loop, _Err
    ''' reflects only the last document, the cap or an empty batch.
    ''' </summary>
    Private Sub _DatosDocumentoIngresoImportacion()
        ' Obtiene los datos del documento
        Dim DocumentoIngresoImportacion As New DocumentoIngresoImportacion_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _i As Integer = 0
        ' _Err is tested right after this read, so any error flag the setting read leaves behind
        ' skips the whole batch.
        Dim _ValorMaximoProceso As Long = _ValorConfiguracionInterfaz("ValorMaximoProceso", InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
        ' Carga los datos del documento para proceso
        If _Err = False Then
            DocumentoIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.Migrado
            ' RestaDiaAFecha derives the cut-off date from the run time _FechaHora and
            ' _DiasRegistroAntiguo. Every staging query and bulk update in this class uses this
            ' same pair.
            DocumentoIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
            _DataSet = DocumentoIngresoImportacion.Selecciona()
            If DocumentoIngresoImportacion.Err = False Then
                _DataTable = _DataSet.Tables(_i)
                If _DataTable.Rows.Count > 0 Then
                    For Each _Row As DataRow In _DataTable.Rows
                        DocumentoIngresoImportacion.IDDocumentoIngreso = _DataTable.Rows(_i).Item("IDDocumentoIngreso")
                        DocumentoIngresoImportacion.IDBodega = _DataTable.Rows(_i).Item("IDBodega")
                        DocumentoIngresoImportacion.IDCompania = _DataTable.Rows(_i).Item("IDCompania")
                        DocumentoIngresoImportacion.IDTipoIngreso = _DataTable.Rows(_i).Item("IDTipoIngreso")
                        ' Null defaults here are PorRecibir for the state, 1 for provenance and
                        ' IngresoParcialMultiple for the condition. IDOrigen and the key columns
                        ' are read without a null check.
                        DocumentoIngresoImportacion.IDEstadoIngreso = IIf(_DataTable.Rows(_i).IsNull("IDEstadoIngreso"), EstadoIngreso.PorRecibir, _DataTable.Rows(_i).Item("IDEstadoIngreso"))
                        DocumentoIngresoImportacion.IDProcedencia = IIf(_DataTable.Rows(_i).IsNull("IDProcedencia"), 1, _DataTable.Rows(_i).Item("IDProcedencia"))
                        DocumentoIngresoImportacion.IDOrigen = _DataTable.Rows(_i).Item("IDOrigen")
                        DocumentoIngresoImportacion.IDCondicionIngreso = IIf(_DataTable.Rows(_i).IsNull("IDCondicionIngreso"), CondicionIngreso.IngresoParcialMultiple, _DataTable.Rows(_i).Item("IDCondicionIngreso"))
                        DocumentoIngresoImportacion.IDDestino = IIf(_DataTable.Rows(_i).IsNull("IDDestino"), Nothing, _DataTable.Rows(_i).Item("IDDestino"))
                        DocumentoIngresoImportacion.DocumentoReferencia = IIf(_DataTable.Rows(_i).IsNull("DocumentoReferencia"), Nothing, _DataTable.Rows(_i).Item("DocumentoReferencia"))
                        DocumentoIngresoImportacion.FechaDocumento = IIf(_DataTable.Rows(_i).IsNull("FechaDocumento"), Nothing, _DataTable.Rows(_i).Item("FechaDocumento"))
                        DocumentoIngresoImportacion.FechaInicio = IIf(_DataTable.Rows(_i).IsNull("FechaInicio"), Nothing, _DataTable.Rows(_i).Item("FechaInicio"))
                        DocumentoIngresoImportacion.FechaFin = IIf(_DataTable.Rows(_i).IsNull("FechaFin"), Nothing, _DataTable.Rows(_i).Item("FechaFin"))
                        DocumentoIngresoImportacion.Observacion = IIf(_DataTable.Rows(_i).IsNull("Observacion"), Nothing, _DataTable.Rows(_i).Item("Observacion"))
                        DocumentoIngresoImportacion.Nota1 = IIf(_DataTable.Rows(_i).IsNull("Nota1"), Nothing, _DataTable.Rows(_i).Item("Nota1"))
                        DocumentoIngresoImportacion.Nota2 = IIf(_DataTable.Rows(_i).IsNull("Nota2"), Nothing, _DataTable.Rows(_i).Item("Nota2"))
                        DocumentoIngresoImportacion.FechaHora = _DataTable.Rows(_i).Item("DateTime")
                        ' Verifica si el documento existe
                        _ValidaDocumentoIngresoImportacion(DocumentoIngresoImportacion)
                        _i = _i + 1
                        ' The count is checked after the document is processed. With
                        ' ValorMaximoProceso = 100 the loop handles 100 documents before it stops.
                        ' Stopping leaves _Err True, and the run ends in that state.
                        If _i >= _ValorMaximoProceso Then
                            _Err = True
                            _ErrorStr = "Se llego al maximo numero de registros a procesar que son " & _ValorMaximoProceso.ToString & ". Ejecute de nuevo la interfaz"
                            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
                            Exit For
                        End If
                    Next
                Else
                    ' An empty batch is reported as an error, so a run with nothing to import
                    ' still ends with _Err set.
                    _Err = True
                    _ErrorStr = "No hay documentos de ingreso para importar en la entidad DocumentoIngresoImportacion"
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
                End If
            Else
                _Err = DocumentoIngresoImportacion.Err
                _ErrorStr = DocumentoIngresoImportacion.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        End If
        If _DataSet IsNot Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
        If _DataTable IsNot Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
        DocumentoIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Returns staging distributions in ErrorImportacionExportacion within the cut-off date to
    ''' Migrado so this run picks them up again. This is the last link of the header, line,
    ''' distribution chain.
    ''' </summary>
    Private Sub _ReprocesoDistribucionIngresoImportacion()
        ' Actualiza a carga las distribuciones que fueron rechazadas
        Dim DistribucionIngresoImportacion As New DistribucionIngresoImportacion_Class
        DistribucionIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Migrado
        DistribucionIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.ErrorImportacionExportacion
        DistribucionIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        DistribucionIngresoImportacion.Modifica(DistribucionIngresoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If DistribucionIngresoImportacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DistribucionIngresoImportacion.Err
            _ErrorStr = DistribucionIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Same return to Migrado for staging lines, followed by the distribution reset only when it
    ''' succeeds.
    ''' </summary>
    Private Sub _ReprocesoDetalleIngresoImportacion()
        ' Actualiza a carga los detalles que fueron rechazados
        Dim DetalleIngresoImportacion As New DetalleIngresoImportacion_Class
        DetalleIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Migrado
        DetalleIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.ErrorImportacionExportacion
        DetalleIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        DetalleIngresoImportacion.Modifica(DetalleIngresoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If DetalleIngresoImportacion.Err = False Then
            _ReprocesoDistribucionIngresoImportacion()
        Else
            _Err = DetalleIngresoImportacion.Err
            _ErrorStr = DetalleIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Starts the return-to-Migrado chain with staging headers. A failure stops the chain and is
    ''' logged, leaving lines and distributions in their error state.
    ''' </summary>
    Private Sub _ReprocesoDocumentoIngresoImportacion()
        ' Actualiza a carga los documentos que fueron rechazados
        Dim DocumentoIngresoImportacion As New DocumentoIngresoImportacion_Class
        DocumentoIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Migrado
        DocumentoIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.ErrorImportacionExportacion
        DocumentoIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        DocumentoIngresoImportacion.Modifica(DocumentoIngresoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If DocumentoIngresoImportacion.Err = False Then
            _ReprocesoDetalleIngresoImportacion()
        Else
            _Err = DocumentoIngresoImportacion.Err
            _ErrorStr = DocumentoIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DocumentoIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Runs three bulk updates on staging lines in a fixed order: InicializaDocumentoDetalle,
    ''' InicializaEstadoIngreso, then InicializaCantidadImportada. Each runs only after the previous
    ''' one succeeded, and the first failure is logged and stops the rest.
    ''' </summary>
    Private Sub _InicializaDetalleIngresoImportacion()
        ' Inicializa la cantidad importada con monitoreo
        ' Revierte cantidad por recibir eliminando cantidades de las distribuciones ya recibidas
        Dim DetalleIngresoImportacion As New DetalleIngresoImportacion_Class
        DetalleIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        ' Modifica el estado del detalle si recibio distribucion nueva en el transcurso del proceso
        DetalleIngresoImportacion.Modifica(DetalleIngresoImportacion_Class.TipoModificacion.InicializaDocumentoDetalle)
        If DetalleIngresoImportacion.Err = False Then
            ' Modifica el estado del detalle
            DetalleIngresoImportacion.Modifica(DetalleIngresoImportacion_Class.TipoModificacion.InicializaEstadoIngreso)
            If DetalleIngresoImportacion.Err = False Then
                DetalleIngresoImportacion.Modifica(DetalleIngresoImportacion_Class.TipoModificacion.InicializaCantidadImportada)
                If DetalleIngresoImportacion.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = DetalleIngresoImportacion.Err
                    _ErrorStr = DetalleIngresoImportacion.ErrorStr
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
                End If
            Else
                _Err = DetalleIngresoImportacion.Err
                _ErrorStr = DetalleIngresoImportacion.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DetalleIngresoImportacion.Err
            _ErrorStr = DetalleIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Project-specific reset of staging headers. It runs three header updates, then the line
    ''' reset, only when the strProyecto setting equals one of the two listed values. For any other
    ''' project nothing runs and _Err keeps whatever value the old-row cancellation left, which the
    ''' control routine then tests.
    ''' </summary>
    Private Sub _InicializaDocumentoIngresoImportacion()
        Dim ProyectoSGA As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        ' Inicializa el docto con monitoreo si hubo cambios en la armada durante el proceso
        Dim DocumentoIngresoImportacion As New DocumentoIngresoImportacion_Class
        If ProyectoSGA = "PROYECTO_UNO" Or ProyectoSGA = "PROYECTO_DOS" Then
            DocumentoIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
            ' Modifica el estado de documento si se quito su armada en el transcurso del proceso
            DocumentoIngresoImportacion.Modifica(DocumentoIngresoImportacion_Class.TipoModificacion.InicializaDocumento)
            If DocumentoIngresoImportacion.Err = False Then
                ' Modifica el estado el docto con monitoreo
                DocumentoIngresoImportacion.Modifica(DocumentoIngresoImportacion_Class.TipoModificacion.InicializaEstadoIngreso)
                If DocumentoIngresoImportacion.Err = False Then
                    DocumentoIngresoImportacion.Modifica(DocumentoIngresoImportacion_Class.TipoModificacion.InicializaProcedencia)
                    If DocumentoIngresoImportacion.Err = False Then
                        _InicializaDetalleIngresoImportacion()
                    Else
                        _Err = DocumentoIngresoImportacion.Err
                        _ErrorStr = DocumentoIngresoImportacion.ErrorStr
                        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
                    End If
                Else
                    _Err = DocumentoIngresoImportacion.Err
                    _ErrorStr = DocumentoIngresoImportacion.ErrorStr
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
                End If
            Else
                _Err = DocumentoIngresoImportacion.Err
                _ErrorStr = DocumentoIngresoImportacion.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
            End If
        End If
        DocumentoIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Runs three phases in order: project reset, return of rejected rows to Migrado, then the
    ''' import. Each phase runs only when the previous one left _Err False. A failed return to
    ''' Migrado stops the run with only its own log line.
    ''' </summary>
    Private Sub _ControlaDocumentoIngresoImportacion()
        ' Rutina de control de flujo
        ' Rutina que inicializa el registro documento para distribucion monitoreo por default
        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "//Inicializa documento//")
        _InicializaDocumentoIngresoImportacion()
        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "//Termina inicializa documento//")
        If _Err = False Then
            ' Rutina que regresa los registros rechazados a cargado
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "//Reproceso anterior//")
            _ReprocesoDocumentoIngresoImportacion()
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "//Termina reproceso anterior//")
            If _Err = False Then
                ' Rutina para actualizar los datos del docto
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "//Inicia la Interfaz//")
                _DatosDocumentoIngresoImportacion()
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "//Termina la Interfaz//")
            End If
        Else
            ' When the project reset does nothing, the flag tested here may come from the
            ' cancellation step, so this message can also follow a cancellation failure.
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Error, no se realizo la inicializacion de documentos de " & _DiasRegistroAntiguo & " dias atras hasta el dia de hoy")
        End If
    End Sub

    ''' <summary>
    ''' Moves staging distributions left unused beyond the cut-off date to Cuarentena through
    ''' CancelaDoctoAntiguo. This is the last link of the header, line, distribution cancellation
    ''' chain.
    ''' </summary>
    Private Sub _CancelaDistribucionIngresoImportacionAntiguo()
        ' Marca las distribuciones que no se usaron y cuya fecha es anterior a los dias de registro antiguo
        Dim DistribucionIngresoImportacion As New DistribucionIngresoImportacion_Class
        DistribucionIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
        DistribucionIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        DistribucionIngresoImportacion.Modifica(DistribucionIngresoImportacion_Class.TipoModificacion.CancelaDoctoAntiguo)
        If DistribucionIngresoImportacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DistribucionIngresoImportacion.Err
            _ErrorStr = DistribucionIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DistribucionIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Same cancellation for staging lines, followed by distributions only when it succeeds.
    ''' </summary>
    Private Sub _CancelaDetalleIngresoImportacionAntiguo()
        ' Marca los detalles que no se usaron y cuya fecha es anterior a los dias de registro antiguo
        Dim DetalleIngresoImportacion As New DetalleIngresoImportacion_Class
        DetalleIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
        DetalleIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        DetalleIngresoImportacion.Modifica(DetalleIngresoImportacion_Class.TipoModificacion.CancelaDoctoAntiguo)
        If DetalleIngresoImportacion.Err = False Then
            _CancelaDistribucionIngresoImportacionAntiguo()
        Else
            _Err = DetalleIngresoImportacion.Err
            _ErrorStr = DetalleIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DetalleIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Starts the cancellation chain with staging headers. Each lower level runs only when the
    ''' level above succeeded.
    ''' </summary>
    Private Sub _CancelaDocumentoIngresoImportacionAntiguo()
        ' Marca los documentos que no se usaron y cuya fecha es anterior a los dias de registro antiguo
        Dim DocumentoIngresoImportacion As New DocumentoIngresoImportacion_Class
        DocumentoIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
        DocumentoIngresoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        DocumentoIngresoImportacion.Modifica(DocumentoIngresoImportacion_Class.TipoModificacion.CancelaDoctoAntiguo)
        If DocumentoIngresoImportacion.Err = False Then
            _CancelaDetalleIngresoImportacionAntiguo()
        Else
            _Err = DocumentoIngresoImportacion.Err
            _ErrorStr = DocumentoIngresoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... " & _ErrorStr)
        End If
        DocumentoIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Separate public routine that moves staging rows in ErrorImportacionExportacion to
    ''' Cuarentena. It handles headers, lines and distributions in that order, each only after the
    ''' previous one succeeded. Errors stay in _Err and _ErrorStr without a log line. No cut-off
    ''' date is set on these objects, unlike the reprocess and cancellation routines.
    ''' </summary>
    Public Sub IniciaInterfazIngresoImportacion()
        ' Rutina que pasa a cuarentena los registros rechazados de documento, detalle y distribucion
        ' Objeto de las tablas que se modificaran antes de iniciar la interfaz
        Dim DocumentoIngresoImportacion As New DocumentoIngresoImportacion_Class
        Dim DetalleIngresoImportacion As New DetalleIngresoImportacion_Class
        Dim DistribucionIngresoImportacion As New DistribucionIngresoImportacion_Class
        ' Bitacora
        _InicializaBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
        ' Pasa a cuarentena los registros (documento) que fueron rechazados
        DocumentoIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
        DocumentoIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.ErrorImportacionExportacion
        DocumentoIngresoImportacion.Modifica(DocumentoIngresoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If DocumentoIngresoImportacion.Err = False Then
            ' Pasa a cuarentena los registros (detalle documento) que fueron rechazados
            DetalleIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
            DetalleIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.ErrorImportacionExportacion
            DetalleIngresoImportacion.Modifica(DetalleIngresoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
            If DetalleIngresoImportacion.Err = False Then
                ' Pasa a cuarentena los registros (distribucion documento) que fueron rechazados
                DistribucionIngresoImportacion.IDEstadoInterfaz = InterfazComun_Class.EstadoInterfaz.Cuarentena
                DistribucionIngresoImportacion.IDEstadoInterfazCondicion = InterfazComun_Class.EstadoInterfaz.ErrorImportacionExportacion
                DistribucionIngresoImportacion.Modifica(DistribucionIngresoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
                If DistribucionIngresoImportacion.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = DistribucionIngresoImportacion.Err
                    _ErrorStr = DistribucionIngresoImportacion.ErrorStr
                End If
            Else
                _Err = DetalleIngresoImportacion.Err
                _ErrorStr = DetalleIngresoImportacion.ErrorStr
            End If
        Else
            _Err = DocumentoIngresoImportacion.Err
            _ErrorStr = DocumentoIngresoImportacion.ErrorStr
        End If
        DistribucionIngresoImportacion = Nothing
        DetalleIngresoImportacion = Nothing
        DocumentoIngresoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Main entry. It starts the log, loads the age window that every cut-off date in this class
    ''' depends on, quarantines old staging rows and then runs the control routine.
    ''' </summary>
    Public Sub DocumentoIngresoImportacion()
        ' Rutina principal
        Dim _InterfazConfig As String = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        ' Bitacora
        _InicializaBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
        ' This must be loaded before any other step, because every RestaDiaAFecha call takes
        ' _DiasRegistroAntiguo.
        _DiasRegistroAntiguo = _ValorConfiguracionInterfaz("RestaDiasRegistroAntiguo", InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion)
        ' Rutina que cancela los registros de documentos antiguos
        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "//Cancela documento antiguo//")
        _CancelaDocumentoIngresoImportacionAntiguo()
        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "//Termina cancela documento antiguo//")
        ' A cancellation failure is only logged and the control routine still runs. It may still
        ' stop early on the flag left here when the project reset does not run.
        If _Err = True Then
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.DocumentoIngresoImportacion, "...... Error, no se realizo la cancelacion de documentos antiguos de " & _DiasRegistroAntiguo & " dias del dia de hoy hacia atras")
        End If
        ' Rutina que realiza la interface de documento
        _ControlaDocumentoIngresoImportacion()
    End Sub

End Class
