''' <summary>
''' Each instance holds one DetalleConjuntoTraspaso row in its properties. The row is keyed by
''' IDBodega, IDCompania and IDConjunto, which every update, delete, key lookup and key count
''' uses as its WHERE clause. After each database call, nRegistros, _Err and _ErrorStr are
''' copied from the connection object, so callers check them rather than catching exceptions.
''' </summary>
Public Class DetalleConjuntoTraspaso_Class
    Inherits EntidadGenerica_Class

#Region "Variables para la clase"

    ''' <summary>
    ''' This is passed through untyped to EjecutaDB and SeleccionaDB. It is only sent when
    ''' _EsTransaccion is True, so several entities can share one command inside a single
    ''' transaction.
    ''' </summary>
    Private _Comando As Object
    '-> Objeto - Objeto SqlClient que se utiliza para generar transacciones

    Private _EsTransaccion As Boolean = False
    '-> Boolean - Notifica si utiliza transacciones o no

    Private _nRegistros As Integer
    '-> Integer - Cuantos registros afecta

    Private _IDBodega As Long
    '-> Long - Identificador de bodega que se traspasa

    Private _IDCompania As Long
    '-> Long - Identificador de compania

    Private _IDProducto As String
    '-> String - Identificador de producto

    Private _IDUbicacion As Long
    '-> Long - Identificador de ubicacion

    Private _IDEstadoCalidad As String
    '-> String - Identificador de estado del producto

    Private _IDConjunto As String
    '-> String - Identificador de conjunto

    Private _Cantidad As Double
    '-> Double - Cantidad de producto

    Private _IDDocumentoSalida As String
    '-> String - Identificador del documento de salida

    Private _IDDetalleSalida As Long
    '-> Long - Identificador del detalle de salida

    Private _IDSubDetalleSalida As Long
    '-> Long - Identificador del subdetalle de la salida

    Private _IDUsuario As String
    '-> String - Identificador del usuario

    Private _IDEquipo As Integer
    '-> Integer - Identificacion del equipo

    Private _IDEstadoTarea As Long
    '-> Long - Identificador de estado de la tarea

    Private _FechaHoraTraspaso As Date
    '-> Date - Fecha y hora del traspaso

#End Region

#Region "Propiedades para la clase"

    Public Property Comando() As Object
        '*** Descripcion: Permite asignar o devolver el objeto Odbc Command
        Get
            Comando = _Comando
            '-> Devuelve la propiedad
        End Get

        Set(value As Object)
            ' Any assignment switches every later call to the overloads that take Comando,
            ' including an assignment of Nothing. Nothing in this class sets _EsTransaccion
            ' back to False, not even Reinicia, so one instance stays in transaction mode for
            ' its whole life.
            _Comando = value
            '-> Asigna la propiedad

            _EsTransaccion = True
            '-> Notifica que es transaccion
        End Set
    End Property

    Public ReadOnly Property nRegistros() As Integer
        '*** Descripcion: Devuelve el número de registros afectados por la operación
        Get
            nRegistros = _nRegistros
            '-> Devuelve la propiedad 
        End Get
    End Property

    Public Property IDBodega() As Long
        '*** Descripcion: Permite asignar o devolver el identificador de bodega
        Get
            IDBodega = _IDBodega
            '-> Devuelve la propiedad
        End Get

        Set(value As Long)
            _IDBodega = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property IDCompania() As Long
        '*** Descripcion: Permite asignar o devolver el identificador de la Compania
        Get
            IDCompania = _IDCompania
            '-> Devuelve la propiedad
        End Get
        Set(value As Long)
            _IDCompania = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property IDProducto() As String
        '*** Descripcion: Permite asignar o devolver el identificador del producto
        Get
            IDProducto = _IDProducto
            '-> Devuelve la propiedad
        End Get
        Set(value As String)
            _IDProducto = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property IDUbicacion() As Long
        '*** Descripcion: Permite asignar o devolver el identificador de ubicacion
        Get
            IDUbicacion = _IDUbicacion
            '-> Devuelve la propiedad
        End Get
        Set(value As Long)
            _IDUbicacion = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        '*** Descripcion: Permite asignar o devolver el identificador de estado de calidad del producto
        Get
            IDEstadoCalidad = _IDEstadoCalidad
            '-> Devuelve la propiedad
        End Get
        Set(value As String)
            _IDEstadoCalidad = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property IDConjunto() As String
        '*** Descripcion: Permite asignar o devolver el identificador del conjunto
        Get
            IDConjunto = _IDConjunto
            '-> Devuelve la propiedad
        End Get
        Set(value As String)
            _IDConjunto = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property Cantidad() As Double
        '*** Descripcion: Permite asignar o devolver la cantidad de producto
        Get
            ' The value is rounded on both get and set, so the stored value and the value
            ' written to SQL always have at most nDECIMALES places. For example, with two
            ' places, 3.14159 becomes 3.14.
            Cantidad = Math.Round(_Cantidad, nDECIMALES)
            '-> Devuelve la propiedad
        End Get
        Set(value As Double)
            _Cantidad = Math.Round(value, nDECIMALES)
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property IDDocumentoSalida() As String
        '*** Descripcion: Permite asignar o devolver el identificador del documento de salida
        Get
            IDDocumentoSalida = _IDDocumentoSalida
            '-> Devuelve la propiedad
        End Get
        Set(value As String)
            _IDDocumentoSalida = value
        End Set
    End Property

    Public Property IDDetalleSalida() As Long
        '*** Descripcion: Permite asignar o devolver el identificador del detalle de salida
        Get
            IDDetalleSalida = _IDDetalleSalida
            '-> Devuelve la propiedad
        End Get
        Set(value As Long)
            _IDDetalleSalida = value
        End Set
    End Property

    Public Property IDSubDetalleSalida() As Long
        '*** Descripcion: Permite asignar o devolver el identificador del subdetalle de la salida
        Get
            IDSubDetalleSalida = _IDSubDetalleSalida
            '-> Devuelve la propiedad
        End Get
        Set(value As Long)
            _IDSubDetalleSalida = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property IDUsuario() As String
        '*** Descripcion: Permite asignar o devolver el identificador del usuario
        Get
            IDUsuario = _IDUsuario
            '-> Devuelve la propiedad
        End Get
        Set(value As String)
            _IDUsuario = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property IDEquipo() As Integer
        '*** Descripcion: Permite asignar o devolver el identificador del equipo
        Get
            IDEquipo = _IDEquipo
            '-> Devuelve la propiedad
        End Get
        Set(value As Integer)
            _IDEquipo = value
            '-> Asigna la propiedad
        End Set
    End Property

    ''' <summary>
    ''' The backing field is Long but the property is Integer. Values come in widened from
    ''' Integer, and the getter narrows them with CType, which throws OverflowException beyond
    ''' the Integer range.
    ''' </summary>
    Public Property IDEstadoTarea() As Integer
        '*** Descripcion: Permite asignar o devolver el identificador del estado de la tarea
        Get
            ' Zero doubles as "no task state". Agrega and Modifica write NULL for it, and
            ' SeleccionaBuscaGeneral leaves it out of the filter.
            IDEstadoTarea = CType(_IDEstadoTarea, Integer)
            '-> Devuelve la propiedad
        End Get
        Set(value As Integer)
            _IDEstadoTarea = value
            '-> Asigna la propiedad
        End Set
    End Property

    Public Property FechaHoraTraspaso() As Date
        '*** Descripcion: Permite asignar o devolver la fecha y hora del traspaso
        Get
            FechaHoraTraspaso = _FechaHoraTraspaso
            '-> Devuelve la propiedad
        End Get
        Set(value As Date)
            _FechaHoraTraspaso = value
            '-> Asigna la propiedad
        End Set
    End Property

#End Region

#Region "Declaracion de procedimientos FUNCION/SUB"

    ''' <summary>
    ''' Every string value spliced into a quoted SQL literal in this class goes through here, so
    ''' a quote inside the value cannot close the literal early. For example, O'Brien becomes
    ''' O''Brien and is written as 'O''Brien'.
    ''' </summary>
    Private Function _CadenaSQL(ByVal Valor As String) As String
        '*** Descripcion: Duplica las comillas simples para usar el valor dentro de una literal SQL

        If Valor Is Nothing Then
            ' The & operator treats Nothing as an empty string, so an unset string property
            ' ends up as the literal '' rather than NULL.
            Return Nothing
        End If

        Return Valor.Replace("'", "''")

    End Function

    ''' <summary>
    ''' CampoOrdena is spliced into ORDER BY unquoted, so it is accepted only when every
    ''' comma-separated item is a known column of this table. Each item may be followed by ASC
    ''' or DESC. Any other shape returns OrdenDefecto unchanged.
    ''' </summary>
    Private Function _Ordena(ByVal OrdenDefecto As String) As String
        '*** Descripcion: Devuelve el ordenamiento solicitado si usa columnas de la tabla, si no el ordenamiento por defecto

        Dim Columnas() As String = {"IDBodega", "IDCompania", "IDProducto", "IDUbicacion", "IDEstadoCalidad", _
                                    "IDConjunto", "Cantidad", "IDDocumentoSalida", "IDDetalleSalida", "IDSubDetalleSalida", _
                                    "IDUsuario", "IDEquipo", "IDEstadoTarea", "FechaHoraTraspaso"}
        Dim Direcciones() As String = {"ASC", "DESC"}

        ' TipoOrdena must be exactly ASC or DESC (any letter case) after trimming. If it is
        ' not, the caller's ordering is ignored entirely.
        Dim Tipo As String = CStr(TipoOrdena).Trim()
        If Not Array.Exists(Direcciones, Function(d) String.Equals(d, Tipo, StringComparison.OrdinalIgnoreCase)) Then
            Return OrdenDefecto
        End If

        ' For example, "IDConjunto DESC, Cantidad" with TipoOrdena "asc" passes and yields
        ' "IDConjunto DESC, Cantidad asc". The trailing direction applies only to the last
        ' column.
        For Each Campo As String In CStr(CampoOrdena).Split(","c)
            Dim Partes() As String = Campo.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' An empty item, such as one left by a trailing comma or ",,", has zero parts.
            ' Something like "Cantidad DESC x" has three. Both cause a fallback to the default
            ' ordering.
            If Partes.Length = 0 OrElse Partes.Length > 2 Then
                Return OrdenDefecto
            End If
            Dim Columna As String = Partes(0)
            ' Column names are compared ignoring case, so "idconjunto" is accepted. The
            ' accepted list must stay in step with the table's columns.
            If Not Array.Exists(Columnas, Function(c) String.Equals(c, Columna, StringComparison.OrdinalIgnoreCase)) Then
                Return OrdenDefecto
            End If
            If Partes.Length = 2 Then
                Dim Direccion As String = Partes(1)
                If Not Array.Exists(Direcciones, Function(d) String.Equals(d, Direccion, StringComparison.OrdinalIgnoreCase)) Then
                    Return OrdenDefecto
                End If
            End If
        Next

        ' The validated text is returned as given, in its original case and spacing, with the
        ' trimmed TipoOrdena appended.
        Return CStr(CampoOrdena) & " " & Tipo

    End Function

    ''' <summary>
    ''' This inserts one row built from the current properties. FechaHoraTraspaso is not read
    ''' here, because the row always takes the server time from GetDate().
    ''' </summary>
    Private Sub _Agrega()
        '*** Descripcion: Permite agregar un registro en la base de datos usando una transaccion  

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim SRegistros As String
        '-> String - Cadena que almacena los registros que se envian al procedimiento almacendo

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        SRegistros = "INSERT INTO DetalleConjuntoTraspaso (IDBodega, IDCompania, IDProducto, IDUbicacion, IDEstadoCalidad, " & _
                     " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso)" & _
                     " VALUES (" & IDBodega.ToString.Trim & ", "

        SRegistros = SRegistros & IDCompania.ToString.Trim & ", "
        ' String identifiers are always quoted and escaped. Numeric ones are written bare, so
        ' their ToString output must be a valid SQL number.
        SRegistros = SRegistros & "'" & _CadenaSQL(IDProducto) & "', "
        SRegistros = SRegistros & IDUbicacion.ToString.Trim & ", "
        SRegistros = SRegistros & "'" & _CadenaSQL(IDEstadoCalidad) & "', "
        ' IDConjunto.ToString is called on the property itself, so IDConjunto must be set
        ' before Agrega. Calling ToString on Nothing throws NullReferenceException before any
        ' SQL runs.
        SRegistros = SRegistros & "'" & _CadenaSQL(IDConjunto.ToString) & "', "
        ' Cantidad is formatted with the invariant culture, so the decimal separator is always
        ' a point. The value has already been rounded to nDECIMALES places by the property.
        SRegistros = SRegistros & Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        SRegistros = SRegistros & "'" & _CadenaSQL(IDDocumentoSalida) & "', "
        SRegistros = SRegistros & IDDetalleSalida.ToString & ", "
        SRegistros = SRegistros & IDSubDetalleSalida.ToString & ", "
        SRegistros = SRegistros & "'" & _CadenaSQL(IDUsuario) & "', "
        ' A zero IDEquipo is stored as NULL, not 0. IIf evaluates both branches, which is
        ' harmless here because both are plain strings.
        SRegistros = SRegistros & IIf(IDEquipo = 0, "Null", Me.IDEquipo.ToString) & ", "
        ' A zero IDEstadoTarea is stored as NULL as well. When read back, SeleccionaProceso
        ' turns a NULL task state into 0 again.
        SRegistros = SRegistros & IIf(IDEstadoTarea = 0, "Null", Me.IDEstadoTarea.ToString) & ", "
        ' The transfer time comes from the database server clock, not from the client or the
        ' FechaHoraTraspaso property.
        SRegistros = SRegistros & "GetDate())"

        ' The same SQL runs either on the shared Comando or on a connection of its own. Only
        ' the first path joins the caller's transaction.
        If _EsTransaccion Then
            '-> Transaccion

            Call ObjDB.EjecutaDB(SRegistros, Me.Comando)
            '-> Ejecuta el query de inserción

        Else
            '-> No es transacción

            Call ObjDB.EjecutaDB(SRegistros)
            '-> Ejecuta el query de inserción

        End If

        '-> Termina la edición
        _nRegistros = ObjDB.nRegistros
        '-> Devuelve el número de registros afectados

        _Err = ObjDB.Err
        '-> Devuelve si hubo error

        _ErrorStr = ObjDB.ErrorStr
        '-> Devuelve el string de error

    End Sub

    ''' <summary>
    ''' This deletes by the three key columns only. If several rows share the key, all of them
    ''' go, and nRegistros reports how many were removed.
    ''' </summary>
    Private Sub _Elimina()
        '*** Descripcion: Permite eliminar un registro en la base de datos usando una transaccion

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim SRegistros As String
        '-> String - Cadena que almacena los registros que se envian al procedimiento almacendo

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        SRegistros = "DELETE FROM DetalleConjuntoTraspaso"
        ' IDBodega and IDCompania default to 0. If they are left unset, the delete targets
        ' rows whose key values are 0.
        SRegistros = SRegistros & " WHERE IDBodega = " & IDBodega.ToString() & " And "
        SRegistros = SRegistros & "    IDCompania = " & IDCompania.ToString() & " And "
        SRegistros = SRegistros & "    IDConjunto = " & "'" & _CadenaSQL(IDConjunto) & "'"

        If _EsTransaccion Then
            '-> Transaccion

            Call ObjDB.EjecutaDB(SRegistros, Me.Comando)
            '-> Ejecuta el query de eliminación

        Else
            '-> No es transacción

            Call ObjDB.EjecutaDB(SRegistros)
            '-> Ejecuta el query de eliminación

        End If

        _nRegistros = ObjDB.nRegistros
        '-> Devuelve el número de registros afectados

        _Err = ObjDB.Err
        '-> Devuelve si hubo error

        _ErrorStr = ObjDB.ErrorStr
        '-> Devuelve el string de error

    End Sub

    ''' <summary>
    ''' This updates the row matching IDConjunto, IDBodega and IDCompania. IDProducto and
    ''' Cantidad are not in the SET list, so they keep their stored values whatever the
    ''' properties hold.
    ''' </summary>
    Private Sub _Modifica()
        '*** Descripcion: Permite modificar un registro en la base de datos usando una transaccion

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim SRegistros As String
        '-> String - Cadena que almacena los registros que se envian al procedimiento almacendo

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        SRegistros = "UPDATE DetalleConjuntoTraspaso SET "
        ' These values overwrite the stored ones. An unset string property is written as ''
        ' rather than left alone, so load the row with SeleccionaProceso first when only some
        ' fields should change.
        SRegistros = SRegistros & " IDUbicacion = " & IDUbicacion.ToString() & ","
        SRegistros = SRegistros & " IDEstadoCalidad = " & "'" & _CadenaSQL(IDEstadoCalidad) & "',"
        SRegistros = SRegistros & " IDDocumentoSalida = " & "'" & _CadenaSQL(IDDocumentoSalida) & "',"
        SRegistros = SRegistros & " IDDetalleSalida = " & IDDetalleSalida.ToString() & ","
        SRegistros = SRegistros & " IDSubDetalleSalida = " & IDSubDetalleSalida.ToString() & ","
        SRegistros = SRegistros & " IDUsuario = " & "'" & _CadenaSQL(IDUsuario) & "', "
        ' As in Agrega, a zero IDEquipo is written as NULL, not as 0.
        SRegistros = SRegistros & " IDEquipo = " & IIf(IDEquipo = 0, "NULL", Me.IDEquipo.ToString()) & ","
        ' A zero IDEstadoTarea becomes NULL. FechaHoraTraspaso left at Date.MinValue, which is
        ' what Reinicia sets, is replaced by the server's GetDate(). Any other date is
        ' formatted by ConvierteFechaHora.
        SRegistros = SRegistros & " IDEstadoTarea = " & IIf(IDEstadoTarea = 0, "NULL", IDEstadoTarea.ToString()) & "," & " FechaHoraTraspaso = " & IIf(FechaHoraTraspaso = System.DateTime.MinValue, "GetDate()", ConvierteFechaHora(FechaHoraTraspaso))
        ' The WHERE clause uses the same three key columns as Elimina and SeleccionaLlave. It
        ' must match them so that update and delete hit the same rows.
        SRegistros = SRegistros & " WHERE IDConjunto = " & "'" & _CadenaSQL(IDConjunto) & "' And "
        SRegistros = SRegistros & "    IDBodega = " & IDBodega.ToString() & " And "
        SRegistros = SRegistros & "    IDCompania = " & IDCompania.ToString()

        If _EsTransaccion Then
            '-> Transaccion

            Call ObjDB.EjecutaDB(SRegistros, Me.Comando)
            '-> Ejecuta el query de modificación

        Else
            '-> No es transacción

            Call ObjDB.EjecutaDB(SRegistros)
            '-> Ejecuta el query de modificación

        End If

        '-> Termina la edición

        _nRegistros = ObjDB.nRegistros
        '-> Devuelve el número de registros afectados

        _Err = ObjDB.Err
        '-> Devuelve si hubo error

        _ErrorStr = ObjDB.ErrorStr
        '-> Devuelve el string de error

    End Sub

    ''' <summary>
    ''' This returns every row in the table, with no filter. The DataSet table is named
    ''' DetalleConjuntoTraspaso.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        '*** Descripcion: Permite seleccionar todos los registro de la base

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim SRegistros As String
        '-> String - Cadena que almacena los registros que se envian al procedimiento almacenado

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        'Define la cadena SQL
        SRegistros = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, "
        SRegistros = SRegistros & " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, "
        SRegistros = SRegistros & " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso"
        SRegistros = SRegistros & " FROM DetalleConjuntoTraspaso"

        ' The custom ordering is used only when both CampoOrdena and TipoOrdena are set.
        ' Otherwise, or when _Ordena rejects them, rows come back in key order.
        If CampoOrdena = Nothing Or _
           TipoOrdena = Nothing Then

            'Termina la cadena SQL
            SRegistros = SRegistros & " ORDER BY IDBodega, IDCompania, IDConjunto"

        Else
            '-> Se solicita un ordenamiento por el usuario

            'Termina la cadena SQL
            SRegistros = SRegistros & " ORDER BY " & _Ordena("IDBodega, IDCompania, IDConjunto")

        End If


        ' _Err and _ErrorStr are copied afterwards, but nRegistros is not updated by reads.
        If _EsTransaccion Then
            '-> Transaccion

            _Selecciona = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso", Me.Comando)
            '-> Ejecuta el query de selección

        Else
            '-> No es transacción

            _Selecciona = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso")
            '-> Ejecuta el query de selección

        End If

        _Err = ObjDB.Err
        '-> Devuelve si hubo error

        _ErrorStr = ObjDB.ErrorStr
        '-> Devuelve el string de error

    End Function

    ''' <summary>
    ''' This filters by bodega and ubicacion only. Rows from every IDCompania are included, and
    ''' no ORDER BY is added.
    ''' </summary>
    Private Function _CreaCadenaPorUbicacion() As String
        '*** Descripcion: Permite obtener la cadena SQL que utilizará el procedimiento de selección

        _CreaCadenaPorUbicacion = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, " & _
                                  " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                                  " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso" & _
                                  " FROM DetalleConjuntoTraspaso" & _
                                  " WHERE IDBodega = " & IDBodega.ToString & _
                                  " AND IDUbicacion = " & IDUbicacion.ToString

        '-> Devuelve la cadena

    End Function

    ''' <summary>
    ''' This is the same filter as by ubicacion, narrowed to one IDProducto.
    ''' </summary>
    Private Function _CreaCadenaPorUbicacionProducto() As String
        '*** Descripcion: Permite obtener la cadena SQL que utilizará el procedimiento de selección

        _CreaCadenaPorUbicacionProducto = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, " & _
                                          " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                                          " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso" & _
                                          " FROM DetalleConjuntoTraspaso" & _
                                          " WHERE IDBodega = " & IDBodega.ToString & _
                                          " AND IDUbicacion = " & IDUbicacion.ToString & _
                                          " AND IDProducto = " & "'" & _CadenaSQL(IDProducto) & "'"

        '-> Devuelve la cadena

    End Function

    ''' <summary>
    ''' This filters by bodega and exit document. IDCompania is not part of the filter.
    ''' </summary>
    Private Function _CreaCadenaPorDocumento() As String
        '*** Descripcion: Permite obtener la cadena SQL que utilizará el procedimiento de selección

        _CreaCadenaPorDocumento = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, " & _
                                  " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                                  " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso" & _
                                  " FROM DetalleConjuntoTraspaso" & _
                                  " WHERE IDBodega = " & IDBodega.ToString & _
                                  " AND IDDocumentoSalida = " & "'" & _CadenaSQL(IDDocumentoSalida) & "'"

        '-> Devuelve la cadena

    End Function

    Private Function _CreaCadenaPorDocumentoProducto() As String
        '*** Descripcion: Permite obtener la cadena SQL que utilizará el procedimiento de selección

        _CreaCadenaPorDocumentoProducto = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, " & _
                                          " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                                          " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso" & _
                                          " FROM DetalleConjuntoTraspaso" & _
                                          " WHERE IDBodega = " & IDBodega.ToString & _
                                          " AND IDDocumentoSalida = " & "'" & _CadenaSQL(IDDocumentoSalida) & "'" & _
                                          " AND IDProducto = " & "'" & _CadenaSQL(IDProducto) & "'"

        '-> Devuelve la cadena

    End Function

    Private Function _CreaCadenaPorProducto() As String
        '*** Descripcion: Permite obtener la cadena SQL que utilizará el procedimiento de selección

        _CreaCadenaPorProducto = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, " & _
                                  " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                                  " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso" & _
                                  " FROM DetalleConjuntoTraspaso" & _
                                  " WHERE IDBodega = " & IDBodega.ToString & _
                                  " AND IDProducto = " & "'" & _CadenaSQL(IDProducto) & "'"

        '-> Devuelve la cadena

    End Function

    ''' <summary>
    ''' This matches one exit document line down to its subdetalle. All three exit identifiers
    ''' plus IDBodega must be set.
    ''' </summary>
    Private Function _CreaCadenaPorDocumentoDetalleSubDetalle() As String
        '*** Descripcion: Permite obtener la cadena SQL que utilizará el procedimiento de selección

        _CreaCadenaPorDocumentoDetalleSubDetalle = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, " & _
                                                   " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                                                   " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso" & _
                                                   " FROM DetalleConjuntoTraspaso" & _
                                                   " WHERE IDBodega = " & IDBodega.ToString & _
                                                   " AND IDDocumentoSalida = " & "'" & _CadenaSQL(IDDocumentoSalida) & "'" & _
                                                   " AND IDDetalleSalida = " & IDDetalleSalida.ToString() & _
                                                   " AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

        '-> Devuelve la cadena

    End Function

    ''' <summary>
    ''' Each enum value maps to exactly one builder, and each builder reads its filter values
    ''' from the current properties. A value outside the six cases matches no branch, so the
    ''' function returns Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        '*** Descripcion: Permite obtener la cadena SQL que utilizará el procedimiento de selección

        Select Case OpcionConsulta
            Case OpcionConsulta.PorUbicacion
                _CreaCondicion = _CreaCadenaPorUbicacion()

            Case OpcionConsulta.PorUbicacionProducto
                _CreaCondicion = _CreaCadenaPorUbicacionProducto()

            Case OpcionConsulta.PorDocumento
                _CreaCondicion = _CreaCadenaPorDocumento()

            Case OpcionConsulta.PorDocumentoProducto
                _CreaCondicion = _CreaCadenaPorDocumentoProducto()

            Case OpcionConsulta.PorDocumentoDetalleSubDetalle
                _CreaCondicion = _CreaCadenaPorDocumentoDetalleSubDetalle()

            Case OpcionConsulta.PorProducto
                _CreaCondicion = _CreaCadenaPorProducto()

        End Select
        '-> Devuelve la cadena

    End Function

    ''' <summary>
    ''' The parameter is Integer, so the public overload's enum widens into it. The option value
    ''' must match a case in _CreaCondicion.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        '*** Descripcion: Permite seleccionar todos los registro de la base

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim SRegistros As String
        '-> String - Cadena que almacena los registros que se envian al procedimiento almacenado

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        'Define la cadena SQL
        SRegistros = _CreaCondicion(OpcionConsulta)
        '***NOTA: Cuando agregue mas  OpcionConsulta a la funcion _CrearCadena_X

        If _EsTransaccion Then
            '-> Transaccion

            _Selecciona = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso", Me.Comando)
            '-> Ejecuta el query de selección

        Else
            '-> No es transacción

            _Selecciona = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso")
            '-> Ejecuta el query de selección

        End If

        _Err = ObjDB.Err
        '-> Devuelve si hubo error

        _ErrorStr = ObjDB.ErrorStr
        '-> Devuelve el string de error

    End Function

    ''' <summary>
    ''' This reads the rows matching the full key. It feeds SeleccionaProceso, which uses only
    ''' the first row returned.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        '*** Descripcion: Permite seleccionar un registro

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim SRegistros As String
        '-> String - Cadena que almacena los registros que se envian al procedimiento almacenado

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        'Define la cadena SQL
        SRegistros = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, "
        SRegistros = SRegistros & " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, "
        SRegistros = SRegistros & " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso"
        SRegistros = SRegistros & " FROM DetalleConjuntoTraspaso"
        ' IDConjunto is quoted and escaped while the numeric key parts are written bare. The
        ' same three columns appear in Elimina, Modifica and the key count.
        SRegistros = SRegistros & " WHERE IDBodega = " & IDBodega.ToString()
        SRegistros = SRegistros & " AND IDCompania = " & IDCompania.ToString()
        SRegistros = SRegistros & " AND IDConjunto = " & "'" & _CadenaSQL(IDConjunto) & "'"

        If _EsTransaccion Then
            '-> Transaccion

            _SeleccionaLlave = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso", Me.Comando)
            '-> Ejecuta el query de selección

        Else
            '-> No es transacción

            _SeleccionaLlave = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso")
            '-> Ejecuta el query de selección

        End If

        _Err = ObjDB.Err
        '-> Devuelve si hubo error

        _ErrorStr = ObjDB.ErrorStr
        '-> Devuelve el string de error

    End Function

    ''' <summary>
    ''' No keyword filter is applied here. This returns all rows, ordered by IDConjunto unless a
    ''' valid custom ordering is given.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        '*** Descripcion: Permite obtener una lista de registros con uns palabra clave

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim SRegistros As String
        '-> String - Cadena que almacena los registros que se envian a los procedimientos

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        'Define la cadena SQL
        SRegistros = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, "
        SRegistros = SRegistros & " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, "
        SRegistros = SRegistros & " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso"
        SRegistros = SRegistros & " FROM DetalleConjuntoTraspaso"

        If CampoOrdena = Nothing Or _
           TipoOrdena = Nothing Then

            'Termina la cadena SQL
            SRegistros = SRegistros & " ORDER BY IDConjunto"

        Else
            '-> Se solicita un ordenamiento por el usuario

            'Termina la cadena SQL
            SRegistros = SRegistros & " ORDER BY " & _Ordena("IDConjunto")

        End If


        If _EsTransaccion Then
            '-> Transaccion

            _SeleccionaBusca = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso", Me.Comando)
            '-> Ejecuta el query de selección

        Else
            '-> No es transacción

            _SeleccionaBusca = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso")
            '-> Ejecuta el query de selección

        End If

        _Err = ObjDB.Err
        '-> Devuelve si hubo error

        _ErrorStr = ObjDB.ErrorStr
        '-> Devuelve el string de error

    End Function

    ''' <summary>
    ''' This loads the row identified by IDBodega, IDCompania and IDConjunto into the
    ''' properties, overwriting them. If no row matches, _Err is True and the properties keep
    ''' their previous values.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        '*** Descripcion: Permite inicializar las variables de la clase

        Dim objDRegistros As DataSet
        '-> ODBC Data Adapter - Objeto que almacena el conjunto de registros

        Dim objRRegistros As DataTable = Nothing
        '-> Data Table - Objeto que almacena los registros

        objDRegistros = _SeleccionaLlave()
        '-> Busca el registro en la DB

        If Not _Err Then
            '-> No hubo error

            objRRegistros = objDRegistros.Tables(0)
            '-> Inicializa la tabla

            If objRRegistros.Rows.Count > 0 Then
                '-> Encontro el registro

                IDBodega = objRRegistros.Rows(0)("IDBodega")
                ' Each column is assigned through its property, so Cantidad is rounded again
                ' on the way in.
                IDCompania = objRRegistros.Rows(0)("IDCompania")
                IDProducto = objRRegistros.Rows(0)("IDProducto")
                IDUbicacion = objRRegistros.Rows(0)("IDUbicacion")
                IDEstadoCalidad = objRRegistros.Rows(0)("IDEstadoCalidad")
                IDConjunto = objRRegistros.Rows(0)("IDConjunto")
                Cantidad = objRRegistros.Rows(0)("Cantidad")
                IDDocumentoSalida = objRRegistros.Rows(0)("IDDocumentoSalida")
                IDDetalleSalida = objRRegistros.Rows(0)("IDDetalleSalida")
                IDSubDetalleSalida = objRRegistros.Rows(0)("IDSubDetalleSalida")
                IDUsuario = objRRegistros.Rows(0)("IDUsuario")
                IDEquipo = objRRegistros.Rows(0)("IDEquipo")
                ' A NULL task state, which is what Agrega stores for 0, is mapped to Nothing
                ' and so becomes 0 in the Integer property.
                IDEstadoTarea = IIf(objRRegistros.Rows(0).IsNull("IDEstadoTarea"), _
                                    Nothing, _
                                    objRRegistros.Rows(0)("IDestadoTarea"))
                FechaHoraTraspaso = objRRegistros.Rows(0)("FechaHoraTraspaso")
            Else
                '-> No encontro el registro

                _Err = True
                '-> Devuelve Error
                _ErrorStr = "Falta información en la entidad DetalleConjuntoTraspaso para el IDConjunto " & _
                            IDConjunto.ToString()
            End If

        End If

        ' The DataSet and its table are disposed whether or not the lookup succeeded. Values
        ' already copied into the properties are not affected.
        If Not IsNothing(objDRegistros) Then
            '-> Si el objeto no es un objeto vacio

            objDRegistros.Dispose()
            '-> Libera el objeto

            objDRegistros = Nothing
            '-> Libera la memoria del objeto

        End If

        If Not IsNothing(objRRegistros) Then
            '-> Si el objeto no es un objeto vacio

            objRRegistros.Dispose()
            '-> Libera el objeto

            objRRegistros = Nothing
            '-> Libera la memoria del objeto

        End If

    End Sub

    ''' <summary>
    ''' This builds a filter from every property that differs from its default. Unset numbers
    ''' (0) and unset or empty strings are skipped, so a search cannot ask for a column equal to
    ''' 0 or to ''.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        '*** Descripcion: Permite obtener una lista de registros con uns palabra clave

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim SRegistros As String
        '-> String - Cadena que almacena los registros que se envian a los procedimientos

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        'Define la cadena SQL
        SRegistros = "Select IDBodega, IDCompania, IDProducto ,IDUbicacion, IDEstadoCalidad, "
        SRegistros = SRegistros & " IDConjunto, Cantidad, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, "
        SRegistros = SRegistros & " IDUsuario, IDEquipo, IDEstadoTarea, FechaHoraTraspaso"
        SRegistros = SRegistros & " FROM " & "DetalleConjuntoTraspaso"
        ' WHERE 1 = 1 lets every optional condition start with AND, whichever ones are
        ' present. If none are set, all rows are returned.
        SRegistros = SRegistros & " WHERE 1 = 1"

        ' Comparing to Nothing tests against the type's default, so IDBodega = 0 means "no
        ' filter on bodega".
        If IDBodega <> Nothing Then
            SRegistros = SRegistros & " AND IDBodega = " & IDBodega.ToString()
        End If

        If IDCompania <> Nothing Then
            SRegistros = SRegistros & " AND IDCompania = " & IDCompania.ToString()
        End If

        ' For strings, VB treats Nothing and "" as equal, so an empty IDProducto is skipped
        ' just like an unset one.
        If IDProducto <> Nothing Then
            SRegistros = SRegistros & " AND IDProducto = " & "'" & _CadenaSQL(Me.IDProducto) & "'"
        End If

        If IDUbicacion <> Nothing Then
            SRegistros = SRegistros & " AND IDUbicacion = " & Me.IDUbicacion.ToString()
        End If

        If IDEstadoCalidad <> Nothing Then
            SRegistros = SRegistros & " AND IDEstadoCalidad = " & "'" & _CadenaSQL(IDEstadoCalidad) & "'"
        End If

        If IDConjunto <> Nothing Then
            SRegistros = SRegistros & " AND IDConjunto = " & "'" & _CadenaSQL(IDConjunto) & "'"
        End If

        If IDDocumentoSalida <> Nothing Then
            SRegistros = SRegistros & " AND IDDocumentoSalida = " & "'" & _CadenaSQL(IDDocumentoSalida) & "'"
        End If

        If IDDetalleSalida <> Nothing Then
            SRegistros = SRegistros & " AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString()
        End If

        If IDSubDetalleSalida <> Nothing Then
            SRegistros = SRegistros & " AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString()
        End If

        If IDUsuario <> Nothing Then
            SRegistros = SRegistros & " AND IDUsuario = " & "'" & _CadenaSQL(IDUsuario) & "'"
        End If

        ' Cantidad and FechaHoraTraspaso never take part in this filter.
        If IDEquipo <> Nothing Then
            SRegistros = SRegistros & " AND IDEquipo = " & Me.IDEquipo.ToString()
        End If

        If IDEstadoTarea <> Nothing Then
            SRegistros = SRegistros & " AND IDEstadoTarea = " & Me.IDEstadoTarea.ToString()
        End If

        If CampoOrdena = Nothing Or _
           TipoOrdena = Nothing Then

            'Termina la cadena SQL
            SRegistros = SRegistros & " ORDER BY IDConjunto"

        Else
            '-> Se solicita un ordenamiento por el usuario

            'Termina la cadena SQL
            SRegistros = SRegistros & " ORDER BY " & _Ordena("IDConjunto")

        End If


        If _EsTransaccion Then
            '-> Transaccion

            _SeleccionaBuscaGeneral = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso", Me.Comando)
            '-> Ejecuta el query de selección

        Else
            '-> No es transacción

            _SeleccionaBuscaGeneral = ObjDB.SeleccionaDB(SRegistros, "DetalleConjuntoTraspaso")
            '-> Ejecuta el query de selección

        End If

        _Err = ObjDB.Err
        '-> Devuelve si hubo error

        _ErrorStr = ObjDB.ErrorStr
        '-> Devuelve el string de error

    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
    End Function

    ''' <summary>
    ''' This resets every data property to its default, so a following SeleccionaBuscaGeneral
    ''' applies no filters. FechaHoraTraspaso becomes Date.MinValue, which Modifica replaces
    ''' with GetDate(). Comando and transaction mode are kept.
    ''' </summary>
    Private Sub _Reinicia()
        '*** Descripcion: Permite inicializar las variables de la clase

        IDBodega = Nothing
        '-> Identificador de bodega

        IDCompania = Nothing
        '-> Identificador de compañia

        IDProducto = Nothing
        '-> Identificador de producto

        IDUbicacion = Nothing
        '-> Identificador de la ubicacion

        IDEstadoCalidad = Nothing
        '-> Identificador de estado de calidad

        IDConjunto = Nothing
        '-> Identificador del conjunto

        Cantidad = Nothing
        '-> Cantidad de producto

        IDDocumentoSalida = Nothing
        '-> Identificador del documento de salida

        IDDetalleSalida = Nothing
        '-> Identificador del detalle de salida

        IDSubDetalleSalida = Nothing
        '-> Identificador del subdetalle de salida

        IDUsuario = Nothing
        '-> Identificador del usuario

        IDEquipo = Nothing
        '-> Identificador de equipo

        IDEstadoTarea = Nothing
        '-> Identificador de estado de tarea

        FechaHoraTraspaso = Nothing
        '-> Fecha y hora de traspaso

        _Err = False
        '-> Valor de error por defecto 

        _ErrorStr = Nothing
        '-> Valor de error por defecto

        _nRegistros = Nothing
        '-> Registros afectador


    End Sub

    ''' <summary>
    ''' This counts rows with the full key. 0 means the key is free for Agrega, and 1 or more
    ''' means Modifica or Elimina will find a row.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        '*** Descripcion: Permite terminar con la cadena para el query que cuenta los registros afectados

        _CreaCadenaCuentaPorLlave = "SELECT Count(*) AS nRegistros" & _
                    " FROM DetalleConjuntoTraspaso" & _
                    " WHERE IDConjunto = '" & _CadenaSQL(IDConjunto) & "'" & _
                    " AND IDBodega = " & IDBodega.ToString() & _
                    " AND IDCompania = " & IDCompania.ToString()

    End Function

    ''' <summary>
    ''' This counts the conjuntos recorded against one exit document within a bodega and
    ''' company.
    ''' </summary>
    Private Function _CreaCadenaCuentaConjuntosEnDocumento() As String
        '*** Descripcion: Permite terminar con la cadena para el query que cuenta los registros afectados

        _CreaCadenaCuentaConjuntosEnDocumento = " SELECT Count(*) AS nRegistros" & _
                                                " FROM DetalleConjuntoTraspaso" & _
                                                " WHERE IDDocumentoSalida = '" & _CadenaSQL(IDDocumentoSalida) & "'" & _
                                                " AND IDBodega = " & IDBodega.ToString() & _
                                                " AND IDCompania = " & IDCompania.ToString()

    End Function

    Private Function _CreaCadenaCuentaConjuntosEnDocumentoDetalleSubDetalle() As String
        '*** Descripcion: Permite terminar con la cadena para el query que cuenta los registros afectados

        _CreaCadenaCuentaConjuntosEnDocumentoDetalleSubDetalle = " SELECT Count(*) AS nRegistros" & _
                                                                 " FROM DetalleConjuntoTraspaso" & _
                                                                 " WHERE IDDocumentoSalida = '" & _CadenaSQL(IDDocumentoSalida) & "'" & _
                                                                 " AND IDDetalleSalida = " & IDDetalleSalida.ToString & _
                                                                 " AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString & _
                                                                 " AND IDBodega = " & IDBodega.ToString() & _
                                                                 " AND IDCompania = " & IDCompania.ToString()


    End Function

    Private Function _CreaCadenaCuentaConjuntoPorProducto() As String
        '*** Descripcion: Permite terminar con la cadena para el query que cuenta los registros afectados

        _CreaCadenaCuentaConjuntoPorProducto = " SELECT Count(*) AS nRegistros" & _
                                               " FROM DetalleConjuntoTraspaso" & _
                                               " WHERE IDProducto = '" & _CadenaSQL(IDProducto) & "'" & _
                                               " AND IDBodega = " & IDBodega.ToString() & _
                                               " AND IDCompania = " & IDCompania.ToString()


    End Function

    Private Function _CreaCadenaCuentaConjuntoPorEquipo() As String
        '*** Descripcion: Permite terminar con la cadena para el query que cuenta los registros afectados

        _CreaCadenaCuentaConjuntoPorEquipo = " SELECT Count(*) AS nRegistros" & _
                                             " FROM DetalleConjuntoTraspaso" & _
                                             " WHERE IDEquipo = " & IDEquipo.ToString() & _
                                             " AND IDBodega = " & IDBodega.ToString() & _
                                             " AND IDCompania = " & IDCompania.ToString()


    End Function

    ''' <summary>
    ''' cadOuter is accepted so all count options share one signature, but none of the builders
    ''' uses it. As in _CreaCondicion, an unmatched option returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As DetalleConjuntoTraspaso_Class.OpcionCuenta, _
                                          ByVal cadOuter As String) As String
        '*** Descripcion: Permite retornar el query para cada cadena seleccionada 

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = _CreaCadenaCuentaPorLlave()

            Case OpcionCuenta.CuentaConjuntosEnDocumento
                _CreaCuentaCondicion = _CreaCadenaCuentaConjuntosEnDocumento()

            Case OpcionCuenta.CuentaConjuntosEnDocumentoDetalleSubDetalle
                _CreaCuentaCondicion = _CreaCadenaCuentaConjuntosEnDocumentoDetalleSubDetalle()

            Case OpcionCuenta.CuentaConjuntoPorProducto
                _CreaCuentaCondicion = _CreaCadenaCuentaConjuntoPorProducto()

            Case OpcionCuenta.CuentaConjuntoPorEquipo
                _CreaCuentaCondicion = _CreaCadenaCuentaConjuntoPorEquipo()


        End Select

    End Function

    ''' <summary>
    ''' This runs the selected count and returns 0 when the query fails or returns no row. The
    ''' result is an Integer count widened to Double.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As DetalleConjuntoTraspaso_Class.OpcionCuenta) As Double
        '*** Descripcion: Permite contar la cantidad de registros 

        Dim ObjDB As Object
        '-> Objeto - Objeto que utiliza la funcion de conexion a la DB

        Dim objDRegistros As DataSet
        '-> Data Set - Objeto que almacena un grupo de registros

        Dim objRRegistros As DataTable = Nothing
        '->Data Table - Objeto que almacena los registros

        Dim cadSQL As String = Nothing
        '-> String - Cadena que almacena los registros que se envian al procedimiento almacenado

        Dim cadOuter As String
        '-> String - Cadena que almacena el OUTTER JOIN

        Dim nTotal As Integer = 0
        '-> Integer - Almacena el número de registros

        ObjDB = TipoDB("strConnSQL")
        '-> Crea el puntero al objeto

        cadOuter = CadenaOuter()
        '-> Encuentra la cadena OUTTER JOIN

        'Define la cadena SQL
        cadSQL = cadSQL & _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            '-> Transaccion

            objDRegistros = ObjDB.SeleccionaDB(cadSQL, "DetalleConjuntoTraspaso", Me.Comando)

        Else
            '-> No es transacción

            objDRegistros = ObjDB.SeleccionaDB(cadSQL, "DetalleConjuntoTraspaso")

        End If

        ' _Err and _ErrorStr are written only on failure. A True left over from an earlier
        ' call is not cleared by a successful count.
        If Not ObjDB.Err Then
            '-> Si no hubo error

            objRRegistros = objDRegistros.Tables(0)
            '-> Inicializa la tabla

            If objRRegistros.Rows.Count > 0 Then
                '-> Hay registros

                nTotal = IIf(objRRegistros.Rows(0).IsNull("nRegistros"), _
                             Nothing, _
                             objRRegistros.Rows(0)("nRegistros"))
            End If
        Else
            '-> Si el procedimiento resulto en error

            _Err = ObjDB.Err
            '-> Devuelve si hubo error

            _ErrorStr = ObjDB.ErrorStr
            '-> Devuelve el string de error

        End If

        If Not IsNothing(objDRegistros) Then
            '-> Si el objeto no es un objeto vacio

            objDRegistros.Dispose()
            '-> Libera el objeto

            objDRegistros = Nothing
            '-> Libera la memoria del objeto

        End If

        If Not IsNothing(objRRegistros) Then
            '-> Si el objeto no es un objeto vacio

            objRRegistros.Dispose()
            '-> Libera el objeto

            objRRegistros = Nothing
            '-> Libera la memoria del objeto

        End If

        ' nRegistros is not changed by counting. The count is only available as this return
        ' value.
        _CuentaPorCondicion = nTotal
        '-> Devuelve el total de registros

    End Function

#End Region

#Region "Procedimientos"

    '*** Procedimientos 

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    ''' <summary>
    ''' This public overload takes the enum, so callers cannot pass an undefined number without
    ''' an explicit cast.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        Call _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Call _ComboBusqueda("Nombre", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

#End Region

#Region "Métodos Metodos de cuenta"

    '*** Metodos

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region

#Region "Enumerados Públicos"

    ''' <summary>
    ''' The numeric values are what reach _Selecciona(Integer). Each one must keep matching its
    ''' Case in _CreaCondicion.
    ''' </summary>
    Public Enum OpcionConsulta As Integer
        '*** Descripcion: ENUMERADO - Indica el orden que se utilizara en las consultas

        PorUbicacion = 0
        '-> Integer - Indica el orden que se utilizara en las consultas
        PorUbicacionProducto = 1
        '-> Integer - Indica el orden que se utilizara en las consultas
        PorDocumento = 2
        '-> Integer - Indica el orden que se utilizara en las consultas
        PorDocumentoProducto = 3
        '-> Integer - Indica el orden que se utilizara en las consultas
        PorDocumentoDetalleSubDetalle = 4
        '-> Integer - Indica el orden que se utilizara en las consultas

        PorProducto = 5
        '-> Integer - Indica el orden que se utilizara en las consultas

    End Enum

    ''' <summary>
    ''' Each value selects one count query in _CreaCuentaCondicion. Adding a value requires a
    ''' new Case there, or the count SQL is Nothing.
    ''' </summary>
    Public Enum OpcionCuenta
        '*** Descripcion: ENUMERADO - Determina la cadena que se concatena a la cadena de la opcion cuenta
        CuentaPorLlave = 0 '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        CuentaConjuntosEnDocumento = 1 '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        CuentaConjuntosEnDocumentoDetalleSubDetalle = 2 '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        CuentaConjuntoPorProducto = 3 '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        CuentaConjuntoPorEquipo = 4 '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
    End Enum

#End Region

#Region "Enumerados Privados"

    Private Enum TipoBusqueda
        '*** Descripcion: ENUMERADO - Determina que tipo de dato se utilizara en la busqueda por IDConjunto
        IDConjunto = 0 '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        IDBodega = 1  '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        IDUbicacion = 2  '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        IDEquipo = 3  '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        IDUsuario = 4  '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        IDDocumentoSalida = 5  '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
        IDDetalleSalida = 6  '-> Integer - Indica la cadena que se concatena a la cadena de la opcion cuenta
    End Enum

#End Region


End Class
