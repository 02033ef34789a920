' Maps one ConjuntoTarea table row onto this class's properties, and reads, inserts, updates,
' deletes and counts those rows with SQL text built from the current property values. Each private
' underscore method builds a command and sends it through the object returned by TipoDB, then
' copies that object's Err and ErrorStr back into the inherited error state; the public methods in
' the last region only delegate to them. Shared state picks the channel: assigning Comando makes
' every later read and write run on that command, assigning Conexion routes reads but not writes
' through that connection, and otherwise the data object's own path is used. Neither choice is
' ever cleared here. Callers set the key or filter properties first, call one method, then check
' the error state, nRegistros or the returned DataSet; SeleccionaProceso and
' SeleccionaTraspasoAutomatico instead copy the first row found into the properties.
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Xml.Linq

Public Class ConjuntoTarea_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command handed in by the caller. Its setter also raises _EsTransaccion, so every later
    ''' insert, update, delete, select and count of this instance runs through it, and for reads it
    ''' takes priority over Conexion. Nothing in the class lowers that flag again, and Reinicia
    ''' leaves it set.
    ''' </summary>
    Private _Comando As Object
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Row count copied from the data object after Agrega, Elimina and the full Modifica. The
    ''' option-based Modifica and the selects do not write it, so it keeps the value of the last of
    ''' those writes; Reinicia sets it to zero.
    ''' </summary>
    Private _nRegistros As Integer
    Public ReadOnly Property nRegistros() As Integer
        Get
            Return _nRegistros
        End Get
    End Property

    ''' <summary>
    ''' True once Comando has been assigned. Each data method tests it first and, when it is set,
    ''' passes Comando to EjecutaDB or SeleccionaDB.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Connection used only by the select and count methods, and only when no Comando has been
    ''' assigned; writes ignore it. Its setter raises _ConConexion, which, like _EsTransaccion, is
    ''' never cleared here.
    ''' </summary>
    Private _Conexion As Object
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal value As Object)
            _Conexion = value
            _ConConexion = True
        End Set
    End Property
    Private _ConConexion As Boolean = False

    Private _IDConjunto As String
    Public Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
        Set(ByVal value As String)
            _IDConjunto = value
        End Set
    End Property

    Private _IDTipoTarea As Int32
    Public Property IDTipoTarea() As Int32
        Get
            Return _IDTipoTarea
        End Get
        Set(ByVal value As Int32)
            _IDTipoTarea = value
        End Set
    End Property

    Private _IDBodega As Int64
    Public Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Int64)
            _IDBodega = value
        End Set
    End Property

    Private _IDUbicacionActual As Int64
    Public Property IDUbicacionActual() As Int64
        Get
            Return _IDUbicacionActual
        End Get
        Set(ByVal value As Int64)
            _IDUbicacionActual = value
        End Set
    End Property

    Private _IDUbicacionFinal As Int64
    Public Property IDUbicacionFinal() As Int64
        Get
            Return _IDUbicacionFinal
        End Get
        Set(ByVal value As Int64)
            _IDUbicacionFinal = value
        End Set
    End Property

    Private _IDEquipo As Int32
    Public Property IDEquipo() As Int32
        Get
            Return _IDEquipo
        End Get
        Set(ByVal value As Int32)
            _IDEquipo = value
        End Set
    End Property

    Private _IDEstadoTarea As Int32
    Public Property IDEstadoTarea() As Int32
        Get
            Return _IDEstadoTarea
        End Get
        Set(ByVal value As Int32)
            _IDEstadoTarea = value
        End Set
    End Property

    ''' <summary>
    ''' Rounded to nDECIMALES both when stored and when read. A value small enough to round to zero
    ''' therefore counts as zero, which _Agrega and _Modifica write as SQL NULL.
    ''' </summary>
    Private _CantidadTransito As Double
    Public Property CantidadTransito() As Double
        Get
            Return Math.Round(_CantidadTransito, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadTransito = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Private _IDUsuario As String
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    Private _IDTarea As String
    Public Property IDTarea() As String
        Get
            Return _IDTarea
        End Get
        Set(ByVal value As String)
            _IDTarea = value
        End Set
    End Property

    ''' <summary>
    ''' Filled only by SeleccionaTraspasoAutomatico, from the joined Conjunto row. It is not a
    ''' ConjuntoTarea column, so Agrega, Modifica, Copia and Reinicia leave it untouched.
    ''' </summary>
    Private _Posicion As Int32
    Public Property Posicion() As Int32
        Get
            Return _Posicion
        End Get
        Set(ByVal value As Int32)
            _Posicion = value
        End Set
    End Property

    'Propiedades utilizadas en Consultas
    Private _ListaTipoTarea As String
    ''' <summary>
    ''' Comma-separated list of task type numbers, read by _ListaTipoTareaSQL. This property and the
    ''' next four only feed WHERE clauses of the query and count builders; they are never saved,
    ''' copied or reset by Reinicia.
    ''' </summary>
    Public Property ListaTipoTarea() As String
        Get
            Return _ListaTipoTarea
        End Get
        Set(ByVal value As String)
            _ListaTipoTarea = value
        End Set
    End Property

    Private _IDCompania As Int64
    Public Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Int64)
            _IDCompania = value
        End Set
    End Property

    Private _IDProducto As String
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property

    Private _IDAnden As Int32
    Public Property IDAnden() As Int32
        Get
            Return _IDAnden
        End Get
        Set(ByVal value As Int32)
            _IDAnden = value
        End Set
    End Property

    Private _IDUbicacion As Int64
    Public Property IDUbicacion() As Int64
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal value As Int64)
            _IDUbicacion = value
        End Set
    End Property

#Region "Metodos de Acceso a Datos"

    ''' <summary>
    ''' Inserts one row from all ten column properties. A zero IDUbicacionFinal or IDEquipo becomes
    ''' NULL, while IDTipoTarea, IDBodega, IDUbicacionActual and IDEstadoTarea are always written as
    ''' numbers, zero included. Text values have each single quote doubled before being embedded, so
    ''' an IDConjunto of A'1 is written as 'A''1'.
    ''' </summary>
    Private Sub _Agrega()
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String

        strComando = "INSERT INTO ConjuntoTarea (IDConjunto,IDTipoTarea,IDBodega,IDUbicacionActual,"
        strComando &= " IDUbicacionFinal,IDEquipo,IDEstadoTarea,CantidadTransito,IDUsuario,IDTarea)"
        strComando &= " VALUES ("
        strComando &= "'" & Replace(IDConjunto, "'", "''") & "',"
        strComando &= IDTipoTarea.ToString & ","
        strComando &= IDBodega.ToString & ","
        strComando &= IDUbicacionActual.ToString & ","
        strComando &= IIf(IDUbicacionFinal = 0, "NULL", IDUbicacionFinal.ToString) & ","
        strComando &= IIf(IDEquipo = 0, "NULL", IDEquipo.ToString) & ","
        strComando &= IDEstadoTarea.ToString & ","
        ' A zero quantity is written as NULL, as the full _Modifica does and the picking search expects.
        strComando &= IIf(CantidadTransito = 0, "NULL", CantidadTransito.ToString) & ","
        ' In Visual Basic an empty string compares equal to Nothing, so both "" and Nothing are
        ' stored as NULL here and in the IDTarea line below.
        strComando &= IIf(IDUsuario = Nothing, "NULL", "'" & Replace(IDUsuario, "'", "''") & "'") & ","
        strComando &= IIf(IDTarea = Nothing, "NULL", "'" & Replace(IDTarea, "'", "''") & "'") & ")"

        ' Runs inside the caller's command when one was assigned; otherwise the data object runs
        ' the statement by itself. Conexion is not consulted for writes.
        If _EsTransaccion Then
            Obj.EjecutaDB(strComando, Comando)
        Else
            Obj.EjecutaDB(strComando)
        End If

        ' Copying the data object's results back lets callers read the count and error state from
        ' this instance.
        _nRegistros = Obj.nRegistros
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by IDConjunto alone: every row whose IDConjunto matches is removed, and nRegistros
    ''' afterwards holds the count the data object reports.
    ''' </summary>
    Private Sub _Elimina()
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String

        strComando = "DELETE FROM ConjuntoTarea"
        strComando &= " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"

        If _EsTransaccion Then
            Obj.EjecutaDB(strComando, Comando)
        Else
            Obj.EjecutaDB(strComando)
        End If

        _nRegistros = Obj.nRegistros
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds an UPDATE for a named bulk change rather than for the current key. For
    ''' DesAsociaReabastoUsuario it clears IDUsuario on every row of that user with task type 6 and
    ''' state 8, whatever their IDConjunto. Only IDUsuario needs to be set beforehand.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModifica As TipoModificacion)
        Dim strComando As String

        strComando = "UPDATE ConjuntoTarea SET "
        Select Case OpcionModifica
            Case TipoModificacion.DesAsociaReabastoUsuario
                strComando &= " IDUsuario = NULL"

                strComando &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                strComando &= " AND IDTipoTarea = 6 " ' Registros por traspaso normal
                strComando &= " AND IDEstadoTarea = 8" '	       Estado Asociado
        End Select

        Return strComando
    End Function

    ''' <summary>
    ''' Runs the statement from _CreaCadenaModificacion under the same channel rules as the other
    ''' writes. Unlike the full Modifica it copies only the error state, so this call does not
    ''' update nRegistros.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String

        strComando = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            Obj.EjecutaDB(strComando, Comando)
        Else
            Obj.EjecutaDB(strComando)
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites all nine non-key columns of the row with the current IDConjunto, using the same
    ''' zero-or-empty-to-NULL rules as _Agrega. Properties a caller has not filled, for example
    ''' after Reinicia, clear those columns instead of keeping the stored values. Load the row with
    ''' SeleccionaProceso first when only some fields should change.
    ''' </summary>
    Private Sub _Modifica()
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String

        strComando = "UPDATE ConjuntoTarea SET "
        strComando &= " IDTipoTarea = " & IDTipoTarea.ToString & ","
        strComando &= " IDBodega = " & IDBodega.ToString & ","
        strComando &= " IDUbicacionActual = " & IDUbicacionActual.ToString & ","
        strComando &= " IDUbicacionFinal = " & IIf(IDUbicacionFinal = 0, "NULL", IDUbicacionFinal.ToString) & ","
        strComando &= " IDEquipo = " & IIf(IDEquipo = 0, "NULL", IDEquipo.ToString) & ","
        strComando &= " IDEstadoTarea = " & IDEstadoTarea.ToString & ","
        strComando &= " CantidadTransito = " & IIf(CantidadTransito = 0, "NULL", CantidadTransito.ToString) & ","
        strComando &= " IDUsuario = " & IIf(IDUsuario = Nothing, "NULL", "'" & Replace(IDUsuario, "'", "''") & "'") & ","
        strComando &= " IDTarea = " & IIf(IDTarea = Nothing, "NULL", "'" & Replace(IDTarea, "'", "''") & "'")

        strComando &= " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"

        If _EsTransaccion Then
            Obj.EjecutaDB(strComando, Comando)
        Else
            Obj.EjecutaDB(strComando)
        End If

        _nRegistros = Obj.nRegistros
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds the ORDER BY suffix for _Selecciona, _SeleccionaBusca and _SeleccionaBuscaGeneral.
    ''' CampoOrdena is accepted only when it matches one of the TipoBusqueda names, ignoring case,
    ''' and the SQL gets the enum's own spelling. TipoOrdena must be ASC or DESC, in any case. For
    ''' example, " idbodega " with "desc" gives " ORDER BY IDBodega DESC", while an unknown field
    ''' such as Nombre, or a direction like UP, falls back to " ORDER BY IDConjunto".
    ''' </summary>
    Private Function _CadenaOrden() As String
        ' With either setting unset there is nothing to validate, so the key order is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return " ORDER BY IDConjunto"
        Dim strCampoBuscado As String = CampoOrdena.ToString().Trim()
        Dim strCampo As String = [Enum].GetNames(GetType(TipoBusqueda)).FirstOrDefault(Function(n) String.Equals(n, strCampoBuscado, StringComparison.OrdinalIgnoreCase))
        Dim strTipo As String = TipoOrdena.ToString().Trim().ToUpperInvariant()
        If strCampo Is Nothing OrElse (strTipo <> "ASC" AndAlso strTipo <> "DESC") Then Return " ORDER BY IDConjunto"
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function

    ''' <summary>
    ''' Turns ListaTipoTarea into the body of an SQL IN list. It keeps only items that parse as
    ''' Int32 and rewrites each from its parsed value, so " 6, 8,x,09" becomes "6,8,9". Nothing, or
    ''' a list with no numbers, gives an empty string, so the callers' IN (...) clause needs at
    ''' least one valid number in ListaTipoTarea.
    ''' </summary>
    Private Function _ListaTipoTareaSQL() As String
        Dim lista As New System.Collections.Generic.List(Of String)
        If ListaTipoTarea IsNot Nothing Then
            For Each strTipo As String In ListaTipoTarea.Split(","c)
                Dim nTipo As Int32
                If Int32.TryParse(strTipo.Trim(), nTipo) Then lista.Add(nTipo.ToString())
            Next
        End If
        Return String.Join(",", lista.ToArray())
    End Function

    ''' <summary>
    ''' Returns every ConjuntoTarea row, ordered by _CadenaOrden. Reads use the assigned Comando
    ''' first, then an assigned Conexion, then the data object's own path; every select and count
    ''' below makes the same three-way choice.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String
        Dim dtsLoad As DataSet

        strComando = "SELECT IDConjunto,IDTipoTarea,IDBodega,IDUbicacionActual,IDUbicacionFinal,"
        strComando &= " IDEquipo,IDEstadoTarea,CantidadTransito,IDUsuario,IDTarea"
        strComando &= " FROM ConjuntoTarea"
        strComando &= _CadenaOrden()

        If _EsTransaccion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Comando)
        ElseIf _ConConexion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Conexion)
        Else
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr

        Return dtsLoad
    End Function

    ''' <summary>
    ''' Query for OpcionConsulta.PorUbicacion: rows of one warehouse whose final location equals
    ''' IDUbicacionFinal and whose type is in ListaTipoTarea. IDTarea is not among the returned
    ''' columns.
    ''' </summary>
    Private Function _CreaCadenaPorUbicacion() As String
        Dim strComando As String

        strComando = "SELECT IDConjunto,IDTipoTarea,IDBodega,IDUbicacionActual,IDUbicacionFinal,"
        strComando &= " IDEquipo,IDEstadoTarea,CantidadTransito,IDUsuario"
        strComando &= " FROM ConjuntoTarea"
        strComando &= " WHERE IDBodega = " & IDBodega.ToString
        strComando &= " AND IDUbicacionFinal = " & IDUbicacionFinal.ToString
        strComando &= " AND IDTipoTarea IN (" & _ListaTipoTareaSQL() & ")"

        Return strComando
    End Function

    ''' <summary>
    ''' Same filter as _CreaCadenaPorUbicacion, narrowed through the joined Conjunto row to the
    ''' IDCompania and IDProducto set on this instance. The inner join drops tasks that have no
    ''' Conjunto row.
    ''' </summary>
    Private Function _CreaCadenaPorUbicacionProducto() As String
        Dim strComando As String

        strComando = "SELECT  CT.IDConjunto, CT.IDTipoTarea, CT.IDBodega, CT.IDUbicacionActual, CT.IDUbicacionFinal,"
        strComando &= " CT.IDEquipo, CT.IDEstadoTarea, CT.CantidadTransito, CT.IDUsuario"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN Conjunto AS C ON CT.IDConjunto = C.IDConjunto"
        strComando &= " WHERE CT.IDBodega = " & IDBodega.ToString
        strComando &= " AND IDUbicacionFinal = " & IDUbicacionFinal.ToString
        strComando &= " AND IDTipoTarea IN (" & _ListaTipoTareaSQL() & ")"
        strComando &= " AND C.IDCompania = " & IDCompania.ToString
        strComando &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        Return strComando
    End Function

    ''' <summary>
    ''' Query for OpcionConsulta.PorConfirmarSalida. It reads no property and returns every outbound
    ''' task in the listed states, across all warehouses.
    ''' </summary>
    Private Function _CreaCadenaPorConfirmarSalida() As String
        Dim strComando As String

        strComando = "SELECT IDConjunto,IDTipoTarea,IDBodega,IDUbicacionActual,IDUbicacionFinal,"
        strComando &= " IDEquipo,IDEstadoTarea,CantidadTransito,IDUsuario"
        strComando &= " FROM ConjuntoTarea"
        strComando &= " WHERE IDTipoTarea IN (8,9)" '		(8)Salida por Carga     (9)Salida por Venta 
        strComando &= " AND IDEstadoTarea IN (1,3)" '		(1)Por Atender          (3)Ejecutando
        Return strComando
    End Function

    ''' <summary>
    ''' Display query for OpcionConsulta.ConjuntosEnTipoTarea: one row per task of type IDTipoTarea
    ''' in the warehouse and company, with state name, product and the dock of the task's current
    ''' location, under short column aliases. Because every join is inner, a task is left out when
    ''' its current location has no UbicacionAnden row or its state or product row is missing.
    ''' </summary>
    Private Function _CreaCadenaConjuntosEnTipoTarea() As String
        Dim strComando As String

        strComando = "SELECT  C.IDConjunto AS Conjunto, CT.IDEstadoTarea AS IDE, ET.Nombre AS EstadoTarea,"
        strComando &= " C.IDProducto AS IDP, P.Nombre AS Producto, C.Cantidad, "
        strComando &= " UA.IDAnden AS Anden"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN"
        strComando &= " Conjunto AS C ON CT.IDConjunto = C.IDConjunto INNER JOIN"
        strComando &= " EstadoTarea AS ET ON CT.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
        strComando &= " UbicacionAnden AS UA ON CT.IDBodega = UA.IDBodega AND CT.IDUbicacionActual = UA.IDUbicacion INNER JOIN"
        strComando &= " Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto"
        strComando &= " WHERE C.IDBodega= " & IDBodega.ToString
        strComando &= " AND C.IDCompania= " & IDCompania.ToString
        strComando &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString
        ' An IDAnden of zero means no dock filter, so tasks at all docks are listed.
        If IDAnden <> 0 Then
            strComando &= " AND UA.IDAnden = " & IDAnden.ToString
        End If
        strComando &= " ORDER BY C.IDConjunto"

        Return strComando
    End Function

    ''' <summary>
    ''' Query for OpcionConsulta.AndenesEnTipoTarea. The inner select joins each matching task's
    ''' current location to its dock, dock type and dock use, and the outer DISTINCT collapses the
    ''' per-task rows to one row per dock. IDAnden zero keeps all docks; the parenthesis closing the
    ''' derived table is appended with the task type condition.
    ''' </summary>
    Private Function _CreaCadenaAndenesEnTipoTarea() As String
        Dim strComando As String

        strComando = "SELECT DISTINCT IDAnden AS IDA, NombreAnden AS Anden, IDTipoAnden AS IDT, NombreTipoAnden AS TipoAnden, IDUsoAnden AS IDU, "
        strComando &= " NombreUsoAnden AS UsoAnden"
        strComando &= " FROM (SELECT A.IDAnden, A.Nombre AS NombreAnden, A.IDTipoAnden,"
        strComando &= " TA.Nombre AS NombreTipoAnden, A.IDUsoAnden, UAn.Nombre AS NombreUsoAnden"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN"
        strComando &= " Conjunto AS C ON CT.IDConjunto = C.IDConjunto INNER JOIN"
        strComando &= " UbicacionAnden AS UA ON CT.IDBodega = UA.IDBodega AND CT.IDUbicacionActual = UA.IDUbicacion INNER JOIN"
        strComando &= " Anden AS A ON UA.IDBodega = A.IDBodega AND UA.IDAnden = A.IDAnden INNER JOIN"
        strComando &= " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        strComando &= " UsoAnden AS UAn ON A.IDUsoAnden = UAn.IDUsoAnden"
        strComando &= " WHERE C.IDBodega= " & IDBodega.ToString
        strComando &= " AND C.IDCompania= " & IDCompania.ToString
        If IDAnden <> 0 Then
            strComando &= " AND A.IDAnden = " & IDAnden.ToString
        End If
        strComando &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString & ") AS Andenes"
        strComando &= " ORDER BY IDAnden"

        Return strComando
    End Function

    ''' <summary>
    ''' Query for OpcionConsulta.UbicacionesEnTipoTarea, built like the dock query. Area, sector,
    ''' use and type details come from the task's final location, while the IDUbicacion column and
    ''' its optional filter come from the Conjunto row. The outer DISTINCT leaves one row per
    ''' distinct set of values, and IDUbicacion zero means no location filter.
    ''' </summary>
    Private Function _CreaCadenaUbicacionesEnTipoTarea() As String
        Dim strComando As String

        strComando = "SELECT DISTINCT IDUbicacion AS Ubicacion, IDNave AS Nav, IDArea AS IDA, NombreArea AS Area,"
        strComando &= " IDSector AS IDS, NombreSector AS Sector, IDPasillo AS Pas, IDLado AS Lad, "
        strComando &= " PosX AS X, PosY AS Y, IDUsoUbicacion AS IDU, NombreUsoUbicacion AS UsoUbicacion, IDTipoUbicacion AS IDT,"
        strComando &= " NombreTipoUbicacion AS TipoUbicacion"
        strComando &= " FROM (SELECT  C.IDUbicacion, U.IDNave, U.IDArea, A.Nombre AS NombreArea, U.IDSector,"
        strComando &= " S.Nombre AS NombreSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, "
        strComando &= " U.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, U.IDTipoUbicacion,"
        strComando &= " TU.Nombre AS NombreTipoUbicacion"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN"
        strComando &= " Conjunto AS C ON CT.IDConjunto = C.IDConjunto INNER JOIN"
        strComando &= " Ubicacion AS U ON CT.IDBodega = U.IDBodega AND CT.IDUbicacionFinal = U.IDUbicacion INNER JOIN"
        strComando &= " Area AS A ON U.IDBodega = A.IDBodega AND U.IDNave = A.IDNave AND U.IDArea = A.IDArea INNER JOIN"
        strComando &= " Sector AS S ON U.IDBodega = S.IDBodega AND U.IDNave = S.IDNave AND U.IDArea = S.IDArea AND U.IDSector = S.IDSector INNER JOIN"
        strComando &= " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        strComando &= " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion"
        strComando &= " WHERE C.IDBodega= " & IDBodega.ToString
        strComando &= " AND C.IDCompania= " & IDCompania.ToString
        If IDUbicacion <> 0 Then
            strComando &= " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If
        strComando &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString & ") AS Ubicaciones"
        strComando &= " ORDER BY IDUbicacion"

        Return strComando

    End Function

    ''' <summary>
    ''' Query for OpcionConsulta.ConjuntosTareaResurtido: only the IDConjunto values of the rows
    ''' whose IDTarea matches.
    ''' </summary>
    Private Function _CreaCadenaConjuntosTareaResurtido() As String
        Dim strComando As String

        strComando = "SELECT IDConjunto"
        strComando &= " FROM ConjuntoTarea"
        strComando &= " WHERE IDTarea = '" & Replace(IDTarea, "'", "''") & "'"

        Return strComando
    End Function

    ''' <summary>
    ''' Maps each OpcionConsulta value to its query builder. A number with no matching case leaves
    ''' the returned command Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim strCondicion As String

        Select Case OpcionConsulta
            Case ConjuntoTarea_Class.OpcionConsulta.PorUbicacion
                strCondicion = _CreaCadenaPorUbicacion()
            Case ConjuntoTarea_Class.OpcionConsulta.PorUbicacionProducto
                strCondicion = _CreaCadenaPorUbicacionProducto()
            Case ConjuntoTarea_Class.OpcionConsulta.PorConfirmarSalida
                strCondicion = _CreaCadenaPorConfirmarSalida()
            Case ConjuntoTarea_Class.OpcionConsulta.ConjuntosEnTipoTarea
                strCondicion = _CreaCadenaConjuntosEnTipoTarea()
            Case ConjuntoTarea_Class.OpcionConsulta.AndenesEnTipoTarea
                strCondicion = _CreaCadenaAndenesEnTipoTarea()
            Case ConjuntoTarea_Class.OpcionConsulta.UbicacionesEnTipoTarea
                strCondicion = _CreaCadenaUbicacionesEnTipoTarea()
            Case ConjuntoTarea_Class.OpcionConsulta.ConjuntosTareaResurtido
                strCondicion = _CreaCadenaConjuntosTareaResurtido()
        End Select

        Return strCondicion
    End Function

    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta and returns its DataSet under the table name
    ''' ConjuntoTarea. The properties the chosen builder reads must be set first, for example
    ''' IDBodega, IDCompania and IDTipoTarea for ConjuntosEnTipoTarea.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Int32) As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String
        Dim dtsLoad As DataSet

        strComando = _CreaCondicion(OpcionConsulta)

        If _EsTransaccion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Comando)
        ElseIf _ConConexion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Conexion)
        Else
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr

        Return dtsLoad
    End Function

    ''' <summary>
    ''' Reads the row whose IDConjunto matches. _SeleccionaProceso relies on it and copies the
    ''' result into the properties.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String
        Dim dtsLoad As DataSet

        strComando = "SELECT IDConjunto,IDTipoTarea,IDBodega,IDUbicacionActual,IDUbicacionFinal,"
        strComando &= " IDEquipo,IDEstadoTarea,CantidadTransito,IDUsuario,IDTarea"
        strComando &= " FROM ConjuntoTarea"
        strComando &= " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"

        If _EsTransaccion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Comando)
        ElseIf _ConConexion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Conexion)
        Else
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr

        Return dtsLoad
    End Function

    ''' <summary>
    ''' Returns a one-row DataSet with the column EsContenedor. The batch finds the container of the
    ''' Conjunto with this IDConjunto (only when that IDConjunto has a ConjuntoTarea row), then
    ''' looks in the same warehouse for any Conjunto in that container with no ConjuntoTarea row
    ''' there. For example, if container K holds x, y and z and only x and y have tasks, z is found
    ''' and the result is 0. Otherwise it is 1, which is also the answer when IDConjunto has no task
    ''' row at all.
    ''' </summary>
    Private Function _EsContenedorCompleto() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String
        Dim dtsLoad As DataSet

        strComando = "IF EXISTS(SELECT IDConjunto "
        strComando &= "        FROM Conjunto"
        strComando &= " WHERE IDBodega=" & IDBodega.ToString
        strComando &= " AND IDContenedor IN (SELECT IDContenedor FROM Conjunto "
        strComando &= "						WHERE IDBodega=" & IDBodega.ToString
        strComando &= " AND IDConjunto IN(SELECT TOP 1 IDConjunto FROM ConjuntoTarea "
        strComando &= "                                                           WHERE IDConjunto='" & Replace(IDConjunto, "'", "''") & "'))"
        strComando &= "	AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDBodega=" & IDBodega.ToString & "))"
        strComando &= "   SELECT 0 EsContenedor"
        strComando &= " ELSE"
        strComando &= "	SELECT 1 EsContenedor"

        If _EsTransaccion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Comando)
        ElseIf _ConConexion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Conexion)
        Else
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr

        Return dtsLoad

    End Function

    ''' <summary>
    ''' Picks the next automatic transfer task. Among type 6 rows of IDBodega with both locations
    ''' set, TOP 1 with ORDER BY IDUbicacionActual returns the one with the lowest current location,
    ''' together with Posicion from its Conjunto. _IDSector (only read, although passed ByRef) and
    ''' IDUbicacionFinal each add a filter when non-zero.
    ''' </summary>
    Private Function _SeleccionaPorTraspasoAutomatico(Optional ByRef _IDSector As Int32 = 0) As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String
        Dim dtsLoad As DataSet

        strComando = "SELECT TOP 1 CT.IDConjunto,CT.IDTipoTarea,CT.IDBodega,CT.IDUbicacionActual,CT.IDUbicacionFinal,"
        strComando &= " CT.IDEquipo,CT.IDEstadoTarea,CT.CantidadTransito,CT.IDUsuario,CT.IDTarea,C.Posicion"
        strComando &= " FROM ConjuntoTarea CT"
        strComando &= "       INNER JOIN Conjunto C ON C.IDConjunto=CT.IDConjunto AND C.IDBodega=CT.IDBodega"
        strComando &= "       INNER JOIN Ubicacion U ON U.IDUbicacion=CT.IDUbicacionActual AND U.IDBodega=CT.IDBodega"
        strComando &= " WHERE CT.IDBodega = " & IDBodega.ToString

        strComando &= "   AND CT.IDTipoTarea=6 AND CT.IDUbicacionFinal IS NOT NULL AND CT.IDUbicacionActual IS NOT NULL"
        ' Without a user only state 4 qualifies. With a user, a state 5 task held by that same
        ' user is eligible too, competing with the state 4 tasks on current location order.
        If IDUsuario <> Nothing Then
            strComando &= " AND (CT.IDEstadoTarea=4 OR (CT.IDEstadoTarea=5 AND CT.IDUsuario='" & Replace(IDUsuario.ToString, "'", "''") & "'))"
        Else
            strComando &= " AND CT.IDEstadoTarea=4 "
        End If
        If _IDSector <> 0 Then strComando &= "  AND U.IDSector=" & _IDSector.ToString
        If IDUbicacionFinal <> 0 Then strComando &= "    AND CT.IDUbicacionFinal=" & IDUbicacionFinal.ToString
        strComando &= " ORDER BY IDUbicacionActual"

        If _EsTransaccion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Comando)
        ElseIf _ConConexion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Conexion)
        Else
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr

        Return dtsLoad
    End Function

    ''' <summary>
    ''' Returns all rows in _CadenaOrden order, with the same columns and channel choice as
    ''' _Selecciona.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String
        Dim dtsLoad As DataSet

        strComando = "SELECT IDConjunto,IDTipoTarea,IDBodega,IDUbicacionActual,IDUbicacionFinal,"
        strComando &= " IDEquipo,IDEstadoTarea,CantidadTransito,IDUsuario,IDTarea"
        strComando &= " FROM ConjuntoTarea"
        strComando &= _CadenaOrden()

        If _EsTransaccion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Comando)
        ElseIf _ConConexion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Conexion)
        Else
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr

        Return dtsLoad
    End Function

    ''' <summary>
    ''' Loads the row for the current IDConjunto into the ten column properties. A NULL column comes
    ''' back as Nothing, which makes IDUbicacionFinal, IDEquipo and CantidadTransito zero and the
    ''' strings Nothing; that matches how _Agrega and _Modifica write NULL, so a load followed by
    ''' Modifica keeps those NULLs. A missing row sets the error flag with a message naming the
    ''' IDConjunto; when the select itself fails, its error state is kept and no property changes.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsLoad As DataSet
        Dim dtbLoad As DataTable
        dtsLoad = _SeleccionaLlave()

        If Not _Err Then
            dtbLoad = dtsLoad.Tables(0)
            If dtbLoad.Rows.Count > 0 Then
                IDConjunto = dtbLoad.Rows(0)("IDConjunto")
                IDTipoTarea = dtbLoad.Rows(0)("IDTipoTarea")
                IDBodega = dtbLoad.Rows(0)("IDBodega")
                IDUbicacionActual = dtbLoad.Rows(0)("IDUbicacionActual")
                ' IIf evaluates both branches, so the column is always read. A NULL yields
                ' Nothing, which converts to 0 for the Int64 property.
                IDUbicacionFinal = IIf(dtbLoad.Rows(0).IsNull("IDUbicacionFinal"), Nothing, dtbLoad.Rows(0)("IDUbicacionFinal"))
                IDEquipo = IIf(dtbLoad.Rows(0).IsNull("IDEquipo"), Nothing, dtbLoad.Rows(0)("IDEquipo"))
                IDEstadoTarea = dtbLoad.Rows(0)("IDEstadoTarea")
                CantidadTransito = IIf(dtbLoad.Rows(0).IsNull("CantidadTransito"), Nothing, dtbLoad.Rows(0)("CantidadTransito"))
                IDUsuario = IIf(dtbLoad.Rows(0).IsNull("IDUsuario"), Nothing, dtbLoad.Rows(0)("IDUsuario"))
                IDTarea = IIf(dtbLoad.Rows(0).IsNull("IDTarea"), Nothing, dtbLoad.Rows(0)("IDTarea"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConjuntoTarea para el IDConjunto " & IDConjunto.ToString
            End If
        End If

        ' Both objects are disposed on every path. dtbLoad stays Nothing when the select failed,
        ' which the second check allows for.
        If dtsLoad IsNot Nothing Then
            dtsLoad.Dispose()
            dtsLoad = Nothing
        End If
        If dtbLoad IsNot Nothing Then
            dtbLoad.Dispose()
            dtbLoad = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns the EsContenedor value from _EsContenedorCompleto into a Boolean: 1 gives True and 0
    ''' gives False. The result is also False when the query fails or returns no row; the error
    ''' state tells these cases apart.
    ''' </summary>
    Private Function _ContenedorCompleto() As Boolean
        Dim dtsLoad As DataSet
        Dim dtbLoad As DataTable
        Dim bEsContenedor As Boolean = False

        dtsLoad = _EsContenedorCompleto()

        If Not _Err Then
            dtbLoad = dtsLoad.Tables(0)
            If dtbLoad.Rows.Count > 0 Then
                If dtbLoad.Rows(0)("EsContenedor") = 1 Then
                    bEsContenedor = True
                Else
                    bEsContenedor = False
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConjuntoTarea para el IDConjunto " & IDConjunto.ToString
            End If
        End If

        If dtsLoad IsNot Nothing Then
            dtsLoad.Dispose()
            dtsLoad = Nothing
        End If
        If dtbLoad IsNot Nothing Then
            dtbLoad.Dispose()
            dtbLoad = Nothing
        End If

        Return bEsContenedor
    End Function

    ''' <summary>
    ''' Same loading pattern as _SeleccionaProceso, but fed by _SeleccionaPorTraspasoAutomatico, and
    ''' it also fills Posicion. When no task qualifies, the error flag is set with a message that
    ''' there is nothing to transfer and the properties keep their earlier values, so callers must
    ''' check the flag first.
    ''' </summary>
    Private Sub _SeleccionaTraspasoAutomatico(Optional ByRef _IDSector As Int32 = 0)
        Dim dtsLoad As DataSet
        Dim dtbLoad As DataTable
        dtsLoad = _SeleccionaPorTraspasoAutomatico(_IDSector)

        If Not _Err Then
            dtbLoad = dtsLoad.Tables(0)
            If dtbLoad.Rows.Count > 0 Then
                IDConjunto = dtbLoad.Rows(0)("IDConjunto")
                IDTipoTarea = dtbLoad.Rows(0)("IDTipoTarea")
                IDBodega = dtbLoad.Rows(0)("IDBodega")
                IDUbicacionActual = dtbLoad.Rows(0)("IDUbicacionActual")
                IDUbicacionFinal = IIf(dtbLoad.Rows(0).IsNull("IDUbicacionFinal"), Nothing, dtbLoad.Rows(0)("IDUbicacionFinal"))
                IDEquipo = IIf(dtbLoad.Rows(0).IsNull("IDEquipo"), Nothing, dtbLoad.Rows(0)("IDEquipo"))
                IDEstadoTarea = dtbLoad.Rows(0)("IDEstadoTarea")
                CantidadTransito = IIf(dtbLoad.Rows(0).IsNull("CantidadTransito"), Nothing, dtbLoad.Rows(0)("CantidadTransito"))
                IDUsuario = IIf(dtbLoad.Rows(0).IsNull("IDUsuario"), Nothing, dtbLoad.Rows(0)("IDUsuario"))
                IDTarea = IIf(dtbLoad.Rows(0).IsNull("IDTarea"), Nothing, dtbLoad.Rows(0)("IDTarea"))
                Posicion = IIf(dtbLoad.Rows(0).IsNull("Posicion"), Nothing, dtbLoad.Rows(0)("Posicion"))
            Else
                _Err = True
                _ErrorStr = "No hay tareas por el momento para Traspaso Automatico."
            End If
        End If

        If dtsLoad IsNot Nothing Then
            dtsLoad.Dispose()
            dtsLoad = Nothing
        End If
        If dtbLoad IsNot Nothing Then
            dtbLoad.Dispose()
            dtbLoad = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds a search from every filled column property. Each non-zero number and non-empty string
    ''' adds one AND condition after the always-true WHERE 1 = 1, so an instance with nothing set
    ''' returns all rows and zero can never be searched for. CantidadTransito is never used as a
    ''' filter. For example, IDBodega 3 and IDEstadoTarea 1 alone, with no sort set, give WHERE 1 =
    ''' 1 AND IDBodega = 3 AND IDEstadoTarea = 1 ORDER BY IDConjunto.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strComando As String
        Dim dtsLoad As DataSet

        strComando = "SELECT IDConjunto,IDTipoTarea,IDBodega,IDUbicacionActual,IDUbicacionFinal,"
        strComando &= " IDEquipo,IDEstadoTarea,CantidadTransito,IDUsuario,IDTarea"
        strComando &= " FROM ConjuntoTarea"
        strComando &= " WHERE 1 = 1"

        If IDConjunto <> Nothing Then
            strComando &= " AND IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        End If
        If IDTipoTarea <> Nothing Then
            strComando &= " AND IDTipoTarea = " & IDTipoTarea.ToString
        End If
        If IDBodega <> Nothing Then
            strComando &= " AND IDBodega = " & IDBodega.ToString
        End If
        If IDUbicacionActual <> Nothing Then
            strComando &= " AND IDUbicacionActual = " & IDUbicacionActual.ToString
        End If
        If IDUbicacionFinal <> Nothing Then
            strComando &= " AND IDUbicacionFinal = " & IDUbicacionFinal.ToString
        End If
        If IDEquipo <> Nothing Then
            strComando &= " AND IDEquipo = " & IDEquipo.ToString
        End If
        If IDEstadoTarea <> Nothing Then
            strComando &= " AND IDEstadoTarea = " & IDEstadoTarea.ToString
        End If
        If IDUsuario <> Nothing Then
            strComando &= " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If
        If IDTarea <> Nothing Then
            strComando &= " AND IDTarea = '" & Replace(IDTarea, "'", "''") & "'"
        End If

        strComando &= _CadenaOrden()

        If _EsTransaccion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Comando)
        ElseIf _ConConexion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Conexion)
        Else
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr

        Return dtsLoad
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Int32) As String
        'Esta entidad no requiere Combo de Selección
    End Function

    ''' <summary>
    ''' Clears the ten column properties and the error and count state so the instance can be
    ''' reused. Comando, Conexion, their flags, Posicion and the query-only properties are left as
    ''' they are.
    ''' </summary>
    Private Sub _Reinicia()
        IDConjunto = Nothing
        IDTipoTarea = Nothing
        IDBodega = Nothing
        IDUbicacionActual = Nothing
        IDUbicacionFinal = Nothing
        IDEquipo = Nothing
        IDEstadoTarea = Nothing
        CantidadTransito = Nothing
        IDUsuario = Nothing
        IDTarea = Nothing

        _Err = False
        _ErrorStr = Nothing
        _nRegistros = Nothing
    End Sub

    ''' <summary>
    ''' Count for OpcionCuenta.CuentaPorLlave: the number of rows whose IDConjunto matches.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim strComando As String

        strComando = "SELECT Count(*) AS nRegistros"
        strComando &= " FROM ConjuntoTarea"
        strComando &= " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"

        Return strComando
    End Function

    ''' <summary>
    ''' Number of tasks of type IDTipoTarea whose Conjunto belongs to the warehouse and company. It
    ''' joins only Conjunto, so it can exceed the row count of ConjuntosEnTipoTarea, whose extra
    ''' inner joins drop rows.
    ''' </summary>
    Private Function _CreaCadenaCuentaConjuntosEnTipoTarea() As String
        Dim strComando As String

        strComando = " SELECT Count(*) AS nRegistros"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN Conjunto AS C ON CT.IDConjunto = C.IDConjunto"
        strComando &= " WHERE C.IDBodega = " & IDBodega.ToString
        strComando &= " AND C.IDCompania = " & IDCompania.ToString
        strComando &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString

        Return strComando
    End Function

    ''' <summary>
    ''' The inner query makes one group per distinct current location of the matching tasks, and the
    ''' outer Count counts those groups. Tasks at locations 10, 10 and 12 give 2, so this counts
    ''' locations rather than docks.
    ''' </summary>
    Private Function _CreaCadenaCuentaAndenesEnTipoTarea() As String
        Dim strComando As String

        strComando = "SELECT Count(*) AS nRegistros FROM ("
        strComando &= " SELECT Count(*) AS nRegistros"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN Conjunto AS C ON CT.IDConjunto = C.IDConjunto"
        strComando &= " WHERE C.IDBodega = " & IDBodega.ToString
        strComando &= " AND C.IDCompania = " & IDCompania.ToString
        strComando &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString
        strComando &= " GROUP BY CT.IDUbicacionActual) AS Andenes"

        Return strComando
    End Function

    ''' <summary>
    ''' Same two-level count, grouped by final location: the number of distinct final locations
    ''' among the matching tasks.
    ''' </summary>
    Private Function _CreaCadenaCuentaUbicacionesEnTipoTarea() As String
        Dim strComando As String

        strComando = "SELECT Count(*) AS nRegistros FROM ("
        strComando &= " SELECT Count(*) AS nRegistros"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN Conjunto AS C ON CT.IDConjunto = C.IDConjunto"
        strComando &= " WHERE C.IDBodega = " & IDBodega.ToString
        strComando &= " AND C.IDCompania = " & IDCompania.ToString
        strComando &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString
        strComando &= " GROUP BY CT.IDUbicacionFinal) AS Ubicaciones"

        Return strComando
    End Function

    ''' <summary>
    ''' Count of tasks in IDBodega whose final location is IDUbicacionFinal and whose type is in
    ''' ListaTipoTarea. The Conjunto join only drops tasks that have no Conjunto row.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionTipoTarea() As String
        Dim strComando As String

        strComando = "SELECT Count(*) AS nRegistros"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN Conjunto AS C ON CT.IDConjunto = C.IDConjunto"
        strComando &= " WHERE CT.IDBodega = " & IDBodega.ToString
        strComando &= " AND CT.IDUbicacionFinal = " & IDUbicacionFinal.ToString
        strComando &= " AND CT.IDTipoTarea IN (" & _ListaTipoTareaSQL() & ")"

        Return strComando
    End Function

    ''' <summary>
    ''' Counts distinct containers instead of tasks for the same filter, skipping Conjunto rows
    ''' whose IDConjunto equals their IDContenedor. Three matching tasks in containers K, K and L
    ''' give 2.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionTipoTareaContenedor() As String
        Dim strComando As String

        strComando = "SELECT Count(Distinct C.IDContenedor) AS nRegistros"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN Conjunto AS C ON CT.IDConjunto = C.IDConjunto"
        strComando &= " WHERE CT.IDBodega = " & IDBodega.ToString
        strComando &= " AND CT.IDUbicacionFinal = " & IDUbicacionFinal.ToString
        strComando &= " AND CT.IDTipoTarea IN (" & _ListaTipoTareaSQL() & ")"
        strComando &= " AND C.IDConjunto <> C.IDContenedor"

        Return strComando
    End Function

    ''' <summary>
    ''' Same as the location and type count, narrowed to the IDCompania and IDProducto of the joined
    ''' Conjunto row.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionProductoTipoTarea() As String
        Dim strComando As String

        strComando = "SELECT Count(*) AS nRegistros"
        strComando &= " FROM ConjuntoTarea AS CT INNER JOIN Conjunto AS C ON CT.IDConjunto = C.IDConjunto"
        strComando &= " WHERE CT.IDBodega = " & IDBodega.ToString
        strComando &= " AND CT.IDUbicacionFinal = " & IDUbicacionFinal.ToString
        strComando &= " AND CT.IDTipoTarea IN (" & _ListaTipoTareaSQL() & ")"
        strComando &= " AND C.IDCompania = " & IDCompania.ToString
        strComando &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        Return strComando
    End Function

    ''' <summary>
    ''' Maps each OpcionCuenta value to its count query. Every builder returns one row with a column
    ''' named nRegistros, which _CuentaPorCondicion reads.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim strCondicion As String

        Select Case OpcionCuenta
            Case ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave
                strCondicion = _CreaCadenaCuentaPorLlave()
            Case ConjuntoTarea_Class.OpcionCuenta.CuentaConjuntosEnTipoTarea
                strCondicion = _CreaCadenaCuentaConjuntosEnTipoTarea()
            Case ConjuntoTarea_Class.OpcionCuenta.CuentaAndenesEnTipoTarea
                strCondicion = _CreaCadenaCuentaAndenesEnTipoTarea()
            Case ConjuntoTarea_Class.OpcionCuenta.CuentaUbicacionesEnTipoTarea
                strCondicion = _CreaCadenaCuentaUbicacionesEnTipoTarea()
            Case ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTarea
                strCondicion = _CreaCadenaCuentaPorUbicacionTipoTarea()
            Case ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTareaContenedor
                strCondicion = _CreaCadenaCuentaPorUbicacionTipoTareaContenedor()
            Case ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionProductoTipoTarea
                strCondicion = _CreaCadenaCuentaPorUbicacionProductoTipoTarea()
        End Select

        Return strCondicion
    End Function

    ''' <summary>
    ''' Runs the chosen count query and returns the nRegistros value of its first row. It returns 0
    ''' when that value is NULL, when no row comes back or when the query fails. The count is only
    ''' returned, not stored in the nRegistros property, and the error state is written only on
    ''' failure, so a flag left by an earlier call is not cleared here.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim strComando As String
        Dim dtsLoad As DataSet
        Dim dtbLoad As DataTable
        Dim nRegistros As Integer = 0
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim cadOUTER As String = CadenaOuter()

        strComando &= _CreaCuentaCondicion(OpcionCuenta, cadOUTER)

        If _EsTransaccion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Comando)
        ElseIf _ConConexion Then
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea", Conexion)
        Else
            dtsLoad = Obj.SeleccionaDB(strComando, "ConjuntoTarea")
        End If

        If Not Obj.err Then
            dtbLoad = dtsLoad.Tables(0)
            If dtbLoad.Rows.Count > 0 Then
                nRegistros = IIf(dtbLoad.Rows(0).IsNull("nRegistros"), Nothing, dtbLoad.Rows(0)("nRegistros"))
            End If
        Else
            _Err = Obj.Err
            _ErrorStr = Obj.ErrorStr
        End If

        If dtsLoad IsNot Nothing Then
            dtsLoad.Dispose()
            dtsLoad = Nothing
        End If
        If dtbLoad IsNot Nothing Then
            dtbLoad.Dispose()
            dtbLoad = Nothing
        End If
        Return nRegistros
    End Function

    ''' <summary>
    ''' Copies the ten column properties from another instance through the setters, so
    ''' CantidadTransito is rounded again. Posicion, the query-only properties, Comando, Conexion
    ''' and the error state are not copied.
    ''' </summary>
    Private Sub _Copia(ByVal _ConjuntoTareaOriginal As ConjuntoTarea_Class)
        IDConjunto = _ConjuntoTareaOriginal.IDConjunto
        IDTipoTarea = _ConjuntoTareaOriginal.IDTipoTarea
        IDBodega = _ConjuntoTareaOriginal.IDBodega
        IDUbicacionActual = _ConjuntoTareaOriginal.IDUbicacionActual
        IDUbicacionFinal = _ConjuntoTareaOriginal.IDUbicacionFinal
        IDEquipo = _ConjuntoTareaOriginal.IDEquipo
        IDEstadoTarea = _ConjuntoTareaOriginal.IDEstadoTarea
        CantidadTransito = _ConjuntoTareaOriginal.CantidadTransito
        IDUsuario = _ConjuntoTareaOriginal.IDUsuario
        IDTarea = _ConjuntoTareaOriginal.IDTarea

    End Sub

#End Region

#Region "Metodos Públicos de Acceso a Datos"

    ''' <summary>
    ''' The public methods below only forward to the private ones above; set the properties each one
    ''' reads before calling it.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub Modifica(ByVal OpcionModifica As TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub

    Public Enum TipoModificacion
        DesAsociaReabastoUsuario
    End Enum

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Each value selects one query builder in _CreaCondicion; the public Selecciona passes it on
    ''' as an Int32.
    ''' </summary>
    Public Enum OpcionConsulta
        PorUbicacion
        PorUbicacionProducto
        PorConfirmarSalida
        ConjuntosEnTipoTarea
        AndenesEnTipoTarea
        UbicacionesEnTipoTarea
        ConjuntosTareaResurtido
    End Enum

    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' _IDSector is passed ByRef through both layers, but neither layer changes it.
    ''' </summary>
    Public Sub SeleccionaTraspasoAutomatico(Optional ByRef _IDSector As Int32 = 0)
        _SeleccionaTraspasoAutomatico(_IDSector)
    End Sub

    ''' <summary>
    ''' True when no member of IDConjunto's container in IDBodega is left without a task, and also
    ''' when IDConjunto has no task row; _EsContenedorCompleto holds the exact rule.
    ''' </summary>
    Public Function ContenedorCompleto() As Boolean
        Return _ContenedorCompleto()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Allowed sort fields for _CadenaOrden. A sort field is accepted only if it matches one of
    ''' these names, and the matched name goes straight into the ORDER BY, so each name must equal a
    ''' ConjuntoTarea column.
    ''' </summary>
    Private Enum TipoBusqueda
        IDConjunto
        IDTipoTarea
        IDBodega
        IDUbicacionActual
        IDUbicacionFinal
        IDEquipo
        IDEstadoTarea
        CantidadTransito
        IDUsuario
        IDTarea
    End Enum

    Public Sub ComboBusqueda(ByRef ddlBusqueda)
        _ComboBusqueda("Nombre", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Int32) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub
    ''' <summary>
    ''' Each value selects one count builder in _CreaCuentaCondicion.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaConjuntosEnTipoTarea
        CuentaAndenesEnTipoTarea
        CuentaUbicacionesEnTipoTarea
        CuentaPorUbicacionTipoTarea
        CuentaPorUbicacionTipoTareaContenedor
        CuentaPorUbicacionProductoTipoTarea
    End Enum

    ''' <summary>
    ''' Returns the count as a Double, although every count query yields a whole number.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    Public Sub Copia(ByVal _ConjuntoTareaOriginal As ConjuntoTarea_Class)
        _Copia(_ConjuntoTareaOriginal)
    End Sub

#End Region
End Class
