''' <summary>
''' Reads and writes rows of the Anden table, each keyed by the pair IDBodega and IDAnden, by
''' building SQL text from the instance's properties and handing it to the helper object returned by
''' TipoDB("strConnSQL"). Callers set key, filter, search or sort properties first and then call one
''' public method, and most public methods just forward to a private twin. The private methods that
''' run SQL record the helper's Err and ErrorStr in _Err and _ErrorStr, which callers check
''' afterwards. TipoConsulta and OpcionCuenta pick among fixed query builders, and SeleccionaProceso
''' and ObtenAndenLibre copy a fetched row back into the properties. Once Comando is assigned, every
''' statement from the instance is run through it.
''' </summary>
Public Class Anden_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object handed to the helper with every statement once it is set; it is typed Object,
    ''' so its members are resolved at run time.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Switches every DB call in the class to the overload that takes Comando; it starts False,
    ''' only the Comando setter sets it, and nothing in this class sets it back.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Int32
    Private _IDAnden As Int32
    Private _IDTipoAnden As Int32
    Private _IDEstadoAnden As Int32
    Private _IDUsoAnden As Int32
    Private _IDBloqueo As Int32
    Private _Nombre As String
    Private _PesoMaximo As Double
    Private _VolumenMaximo As Double
    Private _CargaPiso As String

    ''' <summary>
    ''' Lookup names joined in from Bodega, TipoAnden, EstadoAnden, UsoAnden and Bloqueo; they are
    ''' exposed read-only and are filled only when _SeleccionaProceso or _ObtenAndenLibre copies a
    ''' fetched row.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreTipoAnden As String
    Private _NombreEstadoAnden As String
    Private _NombreUsoAnden As String
    Private _NombreBloqueo As String

    ''' <summary>
    ''' Company, transport type and appointment period are used only as filters in the dock list and
    ''' count queries; Agrega and Modifica never write them.
    ''' </summary>
    Private _IDCompania As Int64
    Private _IDTipoTransporte As Int32
    Private _IDPeriodoCita As Int32
    ''' <summary>
    ''' Start and end of the appointment window; the period queries keep CitaTransporte rows whose
    ''' FechaHoraInicio falls from the first value up to, but not including, the second.
    ''' </summary>
    Private _FechaHoraInicioInicial As Date
    Private _FechaHoraInicioFinal As Date

    ''' <summary>
    ''' Indexes into the search field list built by ComboBusqueda; the values must stay in the same
    ''' order as the names passed there, or ComboSeleccion will return the wrong field.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDAnden = 2
        Nombre = 3
        IDTipoAnden = 4
        TipoAnden = 5
        IDEstadoAnden = 6
        EstadoAnden = 7
        IDUsoAnden = 8
        UsoAnden = 9
    End Enum

    ''' <summary>
    ''' Indexes used when the search list is in alias mode, where ComboBusqueda offers just IDAnden
    ''' and Nombre, in that order.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDAnden = 0
        Nombre = 1
    End Enum

    ''' <summary>
    ''' Selects which partial UPDATE _CreaCadenaModificacion builds; it has a single member, which
    ''' changes only the dock state.
    ''' </summary>
    Public Enum TipoModificacion
        EstadoAnden = 0

    End Enum

    ''' <summary>
    ''' Selects the dock list query built by _CreaCadenaConsulta; the two Libres options are also
    ''' the only ones the search overload of SeleccionaBusca builds.
    ''' </summary>
    Public Enum TipoConsulta
        LibresParaDescarga = 0
        LibresParaCarga = 1
        ParaDescargaSP = 2
        ParaCargaSP = 3
        TodosParaDescargaSP = 4
        TodosParaCargaSP = 5
        AndenXTipoPeriodoCita = 6
        AndenXTipoPeriodoCitaXTipoTransporte = 7
        LibresParaDescargaTipoAnden = 8
        LibresParaCargaTipoAnden = 9
    End Enum

    ''' <summary>
    ''' Selects the query run by CuentaPorCondicion; the first eight read a row count, while the
    ''' five AndenLibre options read the lowest matching IDAnden under the same nRegistros alias.
    ''' </summary>
    Public Enum OpcionCuenta
        PorLlave = 0
        UsoAnden = 1
        UsoAndenEstadoAnden = 2
        ConjuntosPorArrastre = 3
        AndenXTipoPeriodoCita = 4
        AndenXTipoPeriodoCitaXTipoTransporte = 5
        AndenXTipoPeriodoCitaCTPC = 6
        AndenXTipoPeriodoCitaXTipoTransporteCTPC = 7
        AndenLibreParaDescarga = 8
        AndenLibreParaCarga = 9
        AndenLibreParaDescargaSP = 10
        AndenLibreParaCargaSP = 11
        AndenLibreParaCargaVirtualSP = 12
    End Enum

    ''' <summary>
    ''' Assigning this property is what enlists the instance in a caller's transaction; reading it
    ''' does not change anything.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Setting the flag here, not in each method, means one assignment covers every later
            ' Agrega, Elimina, Modifica, select and count call on this instance.
            _EsTransaccion = True
        End Set
    End Property


    Public Property IDBodega() As Int32
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Int32)
            _IDBodega = Value
        End Set
    End Property


    Public Property IDAnden() As Int32
        Get
            Return _IDAnden
        End Get
        Set(ByVal Value As Int32)
            _IDAnden = Value
        End Set
    End Property


    Public Property IDTipoAnden() As Int32
        Get
            Return _IDTipoAnden
        End Get
        Set(ByVal Value As Int32)
            _IDTipoAnden = Value
        End Set
    End Property


    Public Property IDEstadoAnden() As Int32
        Get
            Return _IDEstadoAnden
        End Get
        Set(ByVal Value As Int32)
            _IDEstadoAnden = Value
        End Set
    End Property


    Public Property IDUsoAnden() As Int32
        Get
            Return _IDUsoAnden
        End Get
        Set(ByVal Value As Int32)
            _IDUsoAnden = Value
        End Set
    End Property


    Public Property IDBloqueo() As Int32
        Get
            Return _IDBloqueo
        End Get
        Set(ByVal Value As Int32)
            _IDBloqueo = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property


    ''' <summary>
    ''' Rounded to nDECIMALES places both when stored and when read, so a value set here and
    ''' compared later matches the one written to the database.
    ''' </summary>
    Public Property PesoMaximo() As Double
        Get
            Return Math.Round(_PesoMaximo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _PesoMaximo = Math.Round(Value, nDECIMALES)
        End Set
    End Property


    ''' <summary>
    ''' Uses the same rounding as PesoMaximo; a zero here is written to the table as NULL by Agrega
    ''' and by the full Modifica.
    ''' </summary>
    Public Property VolumenMaximo() As Double
        Get
            Return Math.Round(_VolumenMaximo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _VolumenMaximo = Math.Round(Value, nDECIMALES)
        End Set
    End Property


    Public Property CargaPiso() As String
        Get
            Return _CargaPiso
        End Get
        Set(ByVal Value As String)
            _CargaPiso = Value
        End Set
    End Property


    ''' <summary>
    ''' No setter exists, so this name only reflects the last row loaded by SeleccionaProceso or
    ''' ObtenAndenLibre, not the current IDBodega.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property


    Public ReadOnly Property NombreTipoAnden() As String
        Get
            Return _NombreTipoAnden
        End Get
    End Property

    Public ReadOnly Property NombreEstadoAnden() As String
        Get
            Return _NombreEstadoAnden
        End Get
    End Property

    Public ReadOnly Property NombreUsoAnden() As String
        Get
            Return _NombreUsoAnden
        End Get
    End Property


    Public ReadOnly Property NombreBloqueo() As String
        Get
            Return _NombreBloqueo
        End Get
    End Property

    Public Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Int64)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDTipoTransporte() As Int32
        Get
            Return _IDTipoTransporte
        End Get
        Set(ByVal Value As Int32)
            _IDTipoTransporte = Value
        End Set
    End Property

    Public Property IDPeriodoCita() As Int32
        Get
            Return _IDPeriodoCita
        End Get
        Set(ByVal Value As Int32)
            _IDPeriodoCita = Value
        End Set
    End Property

    Public Property FechaHoraInicioInicial() As Date
        Get
            Return _FechaHoraInicioInicial
        End Get
        Set(ByVal Value As Date)
            _FechaHoraInicioInicial = Value
        End Set
    End Property

    Public Property FechaHoraInicioFinal() As Date
        Get
            Return _FechaHoraInicioFinal
        End Get
        Set(ByVal Value As Date)
            _FechaHoraInicioFinal = Value
        End Set
    End Property

    ''' <summary>
    ''' Decides whether CampoOrdena and TipoOrdena may be pasted into an ORDER BY clause; every list
    ''' query falls back to its fixed order when this returns False.
    ''' </summary>
    Private Function _OrdenValido() As Boolean

        ' Without both a field and a direction there is nothing to order by, so the default order
        ' is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return False
        End If

        ' The direction is trimmed and upper-cased only for the test, so " desc " passes, while
        ' the ORDER BY clause later appends the raw TipoOrdena text.
        Dim Direccion As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        If Direccion <> "ASC" AndAlso Direccion <> "DESC" Then
            Return False
        End If

        ' Each comma-separated field must be made only of word characters, dots and square
        ' brackets: "A.Nombre, [B].Nombre" passes, while "A.Nombre DESC" fails on the space and
        ' the default order is used.
        For Each Campo As String In CStr(CampoOrdena).Split(","c)
            If Not System.Text.RegularExpressions.Regex.IsMatch(Campo.Trim(), "^[\w\.\[\]]+$") Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Inserts one dock row from the current properties; the caller supplies IDAnden, since this
    ''' method does not compute it.
    ''' </summary>
    Private Sub _Agrega()

        Dim DBErr As Object = TipoDB("strConnSQL")

        Dim cadInsert As String

        cadInsert = "INSERT INTO Anden(IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre,"
        cadInsert = cadInsert & " PesoMaximo, VolumenMaximo, CargaPiso)"
        ' The integer keys and IDs are written as bare numbers, so their order here must match the
        ' column list above.
        cadInsert = cadInsert & " VALUES (" & IDBodega.ToString() & "," & IDAnden.ToString() & ","
        cadInsert = cadInsert & IDTipoAnden.ToString() & "," & IDEstadoAnden.ToString() & ","
        ' Doubling single quotes keeps the name inside its SQL literal, for example Andén 'A'
        ' becomes 'Andén ''A'''.
        cadInsert = cadInsert & IDUsoAnden.ToString() & "," & IDBloqueo.ToString() & ",'" & Replace(Nombre, "'", "''") & "',"
        ' Zero becomes NULL, and the invariant culture keeps a dot as decimal separator, so 12.5
        ' is written as 12.5 even where the thread culture would print 12,5.
        cadInsert += IIf(PesoMaximo = 0, "NULL", PesoMaximo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        cadInsert += IIf(VolumenMaximo = 0, "NULL", VolumenMaximo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ",'"
        cadInsert = cadInsert & Replace(CargaPiso, "'", "''") + "')"

        ' Runs inside the caller's transaction when Comando has been set, otherwise as a
        ' stand-alone statement.
        If _EsTransaccion Then
            DBErr.EjecutaDB(cadInsert, Comando)
        Else
            DBErr.EjecutaDB(cadInsert)
        End If

        ' Error state is copied from the helper after every write, so callers test Err right after
        ' the call.
        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes exactly the row matching both key parts; a mismatched IDBodega deletes nothing.
    ''' </summary>
    Private Sub _Elimina()

        Dim DBErr As Object = TipoDB("strConnSQL")

        Dim CadOper As String

        CadOper = "DELETE FROM Anden"
        CadOper = CadOper & " WHERE IDBodega = " & IDBodega.ToString()
        CadOper = CadOper & " AND IDAnden = " & IDAnden.ToString()

        If _EsTransaccion Then
            DBErr.EjecutaDB(CadOper, Comando)
        Else
            DBErr.EjecutaDB(CadOper)
        End If

        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds a partial UPDATE for the chosen TipoModificacion; a value outside the enum would
    ''' leave only the bare "UPDATE Anden SET" prefix.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModifica As TipoModificacion) As String

        Dim strSQL As String = "UPDATE Anden SET"

        Select Case OpcionModifica
            Case TipoModificacion.EstadoAnden
                ' Only the state column changes, leaving name, limits and other IDs untouched,
                ' which the full Modifica would overwrite.
                strSQL = strSQL & " IDEstadoAnden = " & IDEstadoAnden.ToString()
                strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString()
                strSQL = strSQL & " AND IDAnden = " & IDAnden.ToString()
        End Select

        Return strSQL

    End Function

    ''' <summary>
    ''' Runs the partial UPDATE built by _CreaCadenaModificacion with the same transaction rule as
    ''' the other writes.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)

        Dim DBErr As Object = TipoDB("strConnSQL")

        Dim CadOper As String

        CadOper = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            DBErr.EjecutaDB(CadOper, Comando)
        Else
            DBErr.EjecutaDB(CadOper)
        End If

        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

    End Sub

    ''' <summary>
    ''' Full update of every non-key column for the row keyed by IDBodega and IDAnden; the key
    ''' itself cannot be changed through this method.
    ''' </summary>
    Private Sub _Modifica()

        Dim DBErr As Object = TipoDB("strConnSQL")

        Dim CadOper As String

        CadOper = "UPDATE Anden"
        CadOper = CadOper & " SET IDTipoAnden = " & IDTipoAnden.ToString() + ","
        CadOper = CadOper & " IDEstadoAnden  = " & IDEstadoAnden.ToString() + ","
        CadOper = CadOper & " IDUsoAnden     = " & IDUsoAnden.ToString() + ","
        CadOper = CadOper & " IDBloqueo      = " & IDBloqueo.ToString() + ","
        ' Same quote doubling as in _Agrega, so a name round-trips unchanged.
        CadOper = CadOper & " Nombre         = '" & Replace(Nombre, "'", "''") + "',"
        ' Same zero-to-NULL rule as _Agrega; together with the loaders turning NULL back into 0, a
        ' zero limit survives a save and reload.
        CadOper += " PesoMaximo     = " + IIf(PesoMaximo = 0, "NULL", PesoMaximo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        CadOper += " VolumenMaximo  = " + IIf(VolumenMaximo = 0, "NULL", VolumenMaximo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        CadOper = CadOper & " CargaPiso      = '" & Replace(CargaPiso, "'", "''") + "'"
        CadOper = CadOper & " WHERE IDBodega = " & IDBodega.ToString()
        CadOper = CadOper & " AND IDAnden = " & IDAnden.ToString()

        If _EsTransaccion Then
            DBErr.EjecutaDB(CadOper, Comando)
        Else
            DBErr.EjecutaDB(CadOper)
        End If

        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists docks with their lookup names; bAlias renames the IDAnden column to Identificador, so
    ''' callers reading by column name must match the alias mode.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet

        Dim DBErr As Object = TipoDB("strConnSQL")
        Dim CadOper As String
        Dim DS As DataSet

        CadOper = "SELECT  A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden"

        ' The alias is spliced right after A.IDAnden, which is why the next fragment starts with a
        ' comma.
        If bAlias Then
            CadOper = CadOper & " AS Identificador"
        End If

        CadOper = CadOper & " , A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden,"
        CadOper = CadOper & " EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden,"
        CadOper = CadOper & " UA.Nombre AS NombreUsoAnden, A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo,"
        CadOper = CadOper & " A.VolumenMaximo, A.CargaPiso"
        ' INNER JOINs drop any dock whose type, state, use or lock ID has no row in its lookup
        ' table.
        CadOper = CadOper & " FROM Anden AS A INNER JOIN"
        CadOper = CadOper & " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper = CadOper & " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper = CadOper & " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper = CadOper & " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper = CadOper & " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo"
        ' The always-true condition lets every optional filter below begin with AND.
        CadOper = CadOper & " WHERE 1 = 1"

        ' An IDBodega of 0 lists docks of all warehouses; any other value limits the list to that
        ' warehouse.
        If IDBodega <> 0 Then
            CadOper = CadOper & " AND A.IDBodega = " & IDBodega.ToString()
        End If

        ' Default order is warehouse then dock, so rows of one warehouse come out grouped by
        ' ascending IDAnden.
        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            ' Only reached after _OrdenValido accepted both values, so the field list holds no
            ' spaces or quotes.
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            DS = DBErr.SeleccionaDB(CadOper, "Anden", Comando)
        Else
            DS = DBErr.SeleccionaDB(CadOper, "Anden")
        End If

        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

        Return DS

    End Function

    ''' <summary>
    ''' Lists docks linked to IDCompania in BodegaCompaniaAnden and to IDTipoTransporte in
    ''' TipoTransporteAnden, within IDBodega, with the fixed state, use and lock values below.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaLibresParaDescarga() As String

        Dim CadOper As String

        CadOper = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, "
        CadOper += "  EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo, "
        CadOper += " A.VolumenMaximo, A.CargaPiso"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN"
        ' A dock with no row for the company or the transport type drops out, because both links
        ' are INNER JOINs on the full key.
        CadOper += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
        CadOper += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
        CadOper += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        CadOper += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
        CadOper += " AND A.IDBodega = " & IDBodega.ToString()
        ' State 1, use 1 or 3, and lock 1 are fixed here, not read from properties; IDBodega is
        ' always applied, unlike _Selecciona where 0 drops it.
        CadOper += " AND A.IDEstadoAnden = 1"
        CadOper += " AND A.IDUsoAnden IN (1,3)"
        CadOper += " AND A.IDBloqueo = 1"

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return CadOper

    End Function

    ''' <summary>
    ''' Same as _CreaCadenaSeleccionaLibresParaDescarga except for the use list, so a dock with use
    ''' 3 appears in both lists.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaLibresParaCarga() As String

        Dim CadOper As String

        CadOper = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, "
        CadOper += " EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden,"
        CadOper += " A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo, "
        CadOper += " A.VolumenMaximo, A.CargaPiso"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN"
        CadOper += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
        CadOper += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
        CadOper += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        CadOper += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
        CadOper += " AND A.IDBodega = " & IDBodega.ToString()
        CadOper += " AND A.IDEstadoAnden = 1"
        ' Use 2 or 3 here against 1 or 3 for the descarga list.
        CadOper += " AND A.IDUsoAnden IN (2,3)"
        CadOper += " AND A.IDBloqueo = 1"

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return CadOper

    End Function

    ''' <summary>
    ''' Lists docks linked to the company within IDBodega with use 1 or 3 and lock 1, with no
    ''' transport type link, and takes the state from the IDEstadoAnden property.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaParaDescargaSP() As String

        Dim CadOper As String

        CadOper = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden,"
        CadOper += "  EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden,"
        CadOper += "  A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo, "
        CadOper += " A.VolumenMaximo, A.CargaPiso"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN"
        CadOper += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        CadOper += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        CadOper += " AND A.IDBodega = " & IDBodega.ToString()
        ' Unlike the Libres lists, the state comes from the property, so callers must set
        ' IDEstadoAnden first; a leftover 0 matches only docks stored with state 0.
        CadOper += " AND A.IDEstadoAnden = " & IDEstadoAnden.ToString()
        CadOper += " AND A.IDUsoAnden IN (1,3)"
        CadOper += " AND A.IDBloqueo = 1"

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return CadOper

    End Function

    ''' <summary>
    ''' Carga counterpart of _CreaCadenaSeleccionaParaDescargaSP: use 2 or 3, property state, then
    ''' docks busy in DetalleEmbarque or RecepcionTransporte are removed.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaParaCargaSP() As String

        Dim CadOper As String

        CadOper = "SELECT  A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, "
        CadOper += " EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo, "
        CadOper += " A.VolumenMaximo, A.CargaPiso"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN"
        CadOper += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        CadOper += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        CadOper += " AND A.IDBodega = " & IDBodega.ToString()
        CadOper += " AND A.IDEstadoAnden = " & IDEstadoAnden.ToString()
        CadOper += " AND A.IDUsoAnden IN (2,3)"
        CadOper += " AND A.IDBloqueo = 1"
        ' Any dock of the warehouse that appears in DetalleEmbarque with embarque state 3 to 6, or
        ' that appears in RecepcionTransporte at all, is left out of the loading list. Lines with no
        ' dock are skipped, as one NULL in a NOT IN list would leave every dock out.
        CadOper += " AND A.IDAnden NOT IN ( SELECT IDAnden FROM DetalleEmbarque WHERE IDBodega = " & IDBodega.ToString() & " AND IDEstadoEmbarque IN (3,4,5,6) AND IDAnden IS NOT NULL)"
        CadOper += " AND A.IDAnden NOT IN (SELECT IDAnden FROM RecepcionTransporte WHERE IDBodega = " & IDBodega.ToString() & " AND IDAnden IS NOT NULL)"


        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return CadOper

    End Function

    ''' <summary>
    ''' Like _CreaCadenaSeleccionaParaDescargaSP but with no state condition, so docks in any state
    ''' are listed.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaTodosParaDescargaSP() As String

        Dim CadOper As String

        CadOper = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, "
        CadOper += " EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo,"
        CadOper += " Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo, "
        CadOper += " A.VolumenMaximo, A.CargaPiso"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN"
        CadOper += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        CadOper += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        CadOper += " AND A.IDBodega = " & IDBodega.ToString()
        CadOper += " AND A.IDUsoAnden IN (1,3)"
        CadOper += " AND A.IDBloqueo = 1"

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return CadOper

    End Function

    ''' <summary>
    ''' Carga counterpart of _CreaCadenaSeleccionaTodosParaDescargaSP: use 2 or 3, lock 1, any
    ''' state.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaTodosParaCargaSP() As String

        Dim CadOper As String

        CadOper = "SELECT  A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, "
        CadOper += " EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo, "
        CadOper += " A.VolumenMaximo, A.CargaPiso"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN"
        CadOper += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        CadOper += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        CadOper += " AND A.IDBodega = " & IDBodega.ToString()
        CadOper += " AND A.IDUsoAnden IN (2,3)"
        CadOper += " AND A.IDBloqueo = 1"

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return CadOper

    End Function

    ''' <summary>
    ''' Lists docks of one warehouse, company and use with lock 1 that have no CitaTransporte row in
    ''' state 1 or 4 for IDPeriodoCita starting inside the FechaHoraInicio window.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaAndenXTipoPeriodoCita() As String

        Dim CadOper As String

        ' The dock name is returned as NombreAnden, not Nombre as in the other lists, so callers
        ' must read that column; DISTINCT keeps each dock once even if joined rows repeat it.
        CadOper = "SELECT DISTINCT A.IDAnden, A.Nombre AS NombreAnden, A.IDTipoAnden,"
        CadOper += " TA.Nombre AS NombreTipoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        CadOper += " WHERE A.IDBodega = " & IDBodega.ToString()
        CadOper += " AND BCA.IDCompania = " & IDCompania.ToString()
        CadOper += " AND A.IDUsoAnden = " & IDUsoAnden.ToString()
        CadOper += " AND A.IDBloqueo = 1"
        ' The subquery is filtered by warehouse as well, since IDAnden values are only unique
        ' within one warehouse.
        CadOper += " AND A.IDAnden NOT IN (SELECT IDAnden FROM CitaTransporte"
        CadOper += " WHERE IDBodega = " & IDBodega.ToString()
        CadOper += " AND IDEstadoCita IN (1,4)"
        CadOper += " AND IDPeriodoCita = " & IDPeriodoCita.ToString()
        ' The window is half open: with an 08:00 to 09:00 window, an appointment at 08:00 excludes
        ' the dock while one at 09:00 does not.
        CadOper += " AND FechaHoraInicio >= " + General_Module.FormateaFecha(FechaHoraInicioInicial)
        CadOper += " AND FechaHoraInicio < " + General_Module.FormateaFecha(FechaHoraInicioFinal) + ")"

        If Not _OrdenValido() Then
            ' Default order is by IDAnden alone because every row belongs to the same warehouse.
            CadOper = CadOper & " ORDER BY A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return CadOper

    End Function

    ''' <summary>
    ''' Same as _CreaCadenaSeleccionaAndenXTipoPeriodoCita plus an INNER JOIN to
    ''' TipoTransporteAnden, so only docks linked to IDTipoTransporte remain.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaAndenXTipoPeriodoCitaXTipoTransporte() As String

        Dim CadOper As String

        CadOper = "SELECT DISTINCT A.IDAnden, A.Nombre AS NombreAnden, A.IDTipoAnden,"
        CadOper += " TA.Nombre AS NombreTipoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
        CadOper += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
        CadOper += " WHERE A.IDBodega = " & IDBodega.ToString()
        CadOper += " AND BCA.IDCompania = " & IDCompania.ToString()
        CadOper += " AND A.IDUsoAnden = " & IDUsoAnden.ToString()
        CadOper += " AND A.IDBloqueo = 1"
        CadOper += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
        CadOper += " AND A.IDAnden NOT IN (SELECT IDAnden FROM CitaTransporte"
        CadOper += " WHERE IDBodega = " & IDBodega.ToString()
        CadOper += " AND IDEstadoCita IN (1,4)"
        CadOper += " AND IDPeriodoCita = " & IDPeriodoCita.ToString()
        CadOper += " AND FechaHoraInicio >= " + General_Module.FormateaFecha(FechaHoraInicioInicial)
        CadOper += " AND FechaHoraInicio < " + General_Module.FormateaFecha(FechaHoraInicioFinal) + ")"

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return CadOper

    End Function

    ''' <summary>
    ''' Same query as _CreaCadenaSeleccionaLibresParaDescarga with one extra condition on
    ''' IDTipoAnden, built with a StringBuilder.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaLibresParaDescargaTipoAnden() As String

        Dim CadOper As New System.Text.StringBuilder

        CadOper.Append("SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden,")
        CadOper.Append(" EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden,")
        CadOper.Append(" A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo,")
        CadOper.Append(" A.VolumenMaximo, A.CargaPiso")
        CadOper.Append(" FROM Anden AS A INNER JOIN")
        CadOper.Append(" Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN")
        CadOper.Append(" TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN")
        CadOper.Append(" EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN")
        CadOper.Append(" UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN")
        CadOper.Append(" Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN")
        CadOper.Append(" BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN")
        CadOper.Append(" TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden")
        CadOper.Append(" WHERE BCA.IDCompania = ")
        CadOper.Append(IDCompania.ToString())
        CadOper.Append(" AND TTA.IDTipoTransporte = ")
        CadOper.Append(IDTipoTransporte.ToString())
        CadOper.Append(" AND A.IDBodega = ")
        CadOper.Append(IDBodega.ToString())
        ' The dock type comes from the property, so a leftover value narrows the result; 0 matches
        ' only docks stored with type 0.
        CadOper.Append(" AND A.IDTipoAnden = ")
        CadOper.Append(IDTipoAnden.ToString())
        CadOper.Append(" AND A.IDEstadoAnden = 1")
        CadOper.Append(" AND A.IDUsoAnden IN (1,3)")
        CadOper.Append(" AND A.IDBloqueo = 1")

        If Not _OrdenValido() Then
            CadOper.Append(" ORDER BY A.IDBodega,A.IDAnden")
        Else
            CadOper.Append(" ORDER BY ")
            CadOper.Append(CampoOrdena)
            CadOper.Append(" ")
            CadOper.Append(TipoOrdena)
        End If

        Return CadOper.ToString

    End Function

    ''' <summary>
    ''' Carga counterpart of _CreaCadenaSeleccionaLibresParaDescargaTipoAnden, differing only in the
    ''' use list of 2 or 3.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaLibresParaCargaTipoAnden() As String

        Dim CadOper As New System.Text.StringBuilder

        CadOper.Append("SELECT  A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden,")
        CadOper.Append(" A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, ")
        CadOper.Append(" EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden,")
        CadOper.Append(" A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo,")
        CadOper.Append(" A.VolumenMaximo, A.CargaPiso")
        CadOper.Append(" FROM Anden AS A INNER JOIN")
        CadOper.Append(" Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN")
        CadOper.Append(" TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN")
        CadOper.Append(" EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN")
        CadOper.Append(" UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN")
        CadOper.Append(" Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN")
        CadOper.Append(" BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN")
        CadOper.Append(" TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden")
        CadOper.Append(" WHERE BCA.IDCompania = ")
        CadOper.Append(IDCompania.ToString())
        CadOper.Append(" AND TTA.IDTipoTransporte = ")
        CadOper.Append(IDTipoTransporte.ToString())
        CadOper.Append(" AND A.IDBodega = ")
        CadOper.Append(IDBodega.ToString())
        CadOper.Append(" AND A.IDTipoAnden = ")
        CadOper.Append(IDTipoAnden.ToString())
        CadOper.Append(" AND A.IDEstadoAnden = 1")
        CadOper.Append(" AND A.IDUsoAnden IN (2,3)")
        CadOper.Append(" AND A.IDBloqueo = 1")

        If Not _OrdenValido() Then
            CadOper.Append(" ORDER BY A.IDBodega,A.IDAnden")
        Else
            CadOper.Append(" ORDER BY ")
            CadOper.Append(CampoOrdena)
            CadOper.Append(" ")
            CadOper.Append(TipoOrdena)
        End If

        Return CadOper.ToString

    End Function

    ''' <summary>
    ''' Maps a TipoConsulta to its builder; each builder reads the current properties, so they must
    ''' be set before the call.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String

        Dim strSQL As String

        Select Case OpcionConsulta
            Case TipoConsulta.LibresParaDescarga
                strSQL = _CreaCadenaSeleccionaLibresParaDescarga()
            Case TipoConsulta.LibresParaCarga
                strSQL = _CreaCadenaSeleccionaLibresParaCarga()
            Case TipoConsulta.ParaDescargaSP
                strSQL = _CreaCadenaSeleccionaParaDescargaSP()
            Case TipoConsulta.ParaCargaSP
                strSQL = _CreaCadenaSeleccionaParaCargaSP()
            Case TipoConsulta.TodosParaDescargaSP
                strSQL = _CreaCadenaSeleccionaTodosParaDescargaSP()
            Case TipoConsulta.TodosParaCargaSP
                strSQL = _CreaCadenaSeleccionaTodosParaCargaSP()
            Case TipoConsulta.AndenXTipoPeriodoCita
                strSQL = _CreaCadenaSeleccionaAndenXTipoPeriodoCita()
            Case TipoConsulta.AndenXTipoPeriodoCitaXTipoTransporte
                strSQL = _CreaCadenaSeleccionaAndenXTipoPeriodoCitaXTipoTransporte()
            Case TipoConsulta.LibresParaDescargaTipoAnden
                strSQL = _CreaCadenaSeleccionaLibresParaDescargaTipoAnden()
            Case TipoConsulta.LibresParaCargaTipoAnden
                strSQL = _CreaCadenaSeleccionaLibresParaCargaTipoAnden()
        End Select

        Return strSQL

    End Function

    ''' <summary>
    ''' Runs the list chosen by OpcionConsulta; the DataSet table is named Anden whichever query
    ''' ran.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        Dim DBErr As Object = TipoDB("strConnSQL")
        Dim CadOper As String
        Dim DS As DataSet

        CadOper = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            DS = DBErr.SeleccionaDB(CadOper, "Anden", Comando)
        Else
            DS = DBErr.SeleccionaDB(CadOper, "Anden")
        End If

        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

        Return DS

    End Function

    ''' <summary>
    ''' Fetches the single row for the IDBodega and IDAnden pair; no sort clause is added because
    ''' the key gives at most one row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim DBErr As Object = TipoDB("strConnSQL")
        Dim CadOper As String
        Dim DS As DataSet

        CadOper = "SELECT  A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden,"
        CadOper += " TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, EA.Nombre AS NombreEstadoAnden,"
        CadOper += " A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo,"
        CadOper += " Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo, A.VolumenMaximo, A.CargaPiso"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo"
        ' Both key parts are always applied here, even when 0, unlike the optional warehouse
        ' filter of _Selecciona.
        CadOper += " WHERE A.IDBodega = " & IDBodega.ToString()
        CadOper += " AND A.IDAnden = " & IDAnden.ToString()

        If _EsTransaccion Then
            DS = DBErr.SeleccionaDB(CadOper, "Anden", Comando)
        Else
            DS = DBErr.SeleccionaDB(CadOper, "Anden")
        End If

        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

        Return DS

    End Function

    ''' <summary>
    ''' List of _Selecciona narrowed by one search condition taken from CampoBusca and ValorBusca; a
    ''' CampoBusca matching no case adds no condition and returns the plain list.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet

        Dim DBErr As Object = TipoDB("strConnSQL")
        Dim CadOper As String
        Dim DS As DataSet

        CadOper = "SELECT  A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden"

        If bAlias Then
            CadOper = CadOper & " AS Identificador"
        End If

        CadOper = CadOper & " ,A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, "
        CadOper = CadOper & " EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo, Bl.Nombre AS NombreBloqueo, A.Nombre, A.PesoMaximo, "
        CadOper = CadOper & " A.VolumenMaximo, A.CargaPiso"
        CadOper = CadOper & " FROM Anden AS A INNER JOIN"
        CadOper = CadOper & " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper = CadOper & " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper = CadOper & " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper = CadOper & " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper = CadOper & " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo"
        CadOper = CadOper & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            CadOper = CadOper & " AND A.IDBodega = " & IDBodega.ToString()
        End If

        ' The names matched here are the ones _ComboSeleccion returns, plus NombreBodega as a
        ' second spelling for the warehouse name.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number of ValorBusca, so "12abc" searches for 12 and text
                ' with no leading digits searches for 0.
                CadOper = CadOper & " AND A.IDBodega = " & Val(ValorBusca).ToString()
            Case "NombreBodega", "Bodega"
                ' Name searches are prefix matches: "Norte" finds names starting with Norte;
                ' quotes are doubled, but % and _ typed by the user still act as LIKE wildcards.
                CadOper = CadOper & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDAnden"
                CadOper = CadOper & " AND A.IDAnden = " & Val(ValorBusca).ToString()
            Case "Nombre"
                CadOper = CadOper & " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoAnden"
                CadOper = CadOper & " AND A.IDTipoAnden = " & Val(ValorBusca).ToString()
            Case "TipoAnden"
                CadOper = CadOper & " AND TA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoAnden"
                CadOper = CadOper & " AND A.IDEstadoAnden = " & Val(ValorBusca).ToString()
            Case "EstadoAnden"
                CadOper = CadOper & " AND EA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDUsoAnden"
                CadOper = CadOper & " AND A.IDUsoAnden = " & Val(ValorBusca).ToString()
            Case "UsoAnden"
                CadOper = CadOper & " AND UA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            DS = DBErr.SeleccionaDB(CadOper, "Anden", Comando)
        Else
            DS = DBErr.SeleccionaDB(CadOper, "Anden")
        End If

        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

        Return DS

    End Function

    ''' <summary>
    ''' Builds the company and transport filtered lists used by the search overload, ending in a
    ''' WHERE clause so search conditions can be appended with AND; only the two Libres options are
    ''' handled.
    ''' </summary>
    Private Function _CreaCadenaConsultaBusca(ByVal OpcionConsulta As TipoConsulta) As String

        Dim strSQL As String

        Select Case OpcionConsulta
            Case TipoConsulta.LibresParaDescarga
                strSQL = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden,"
                strSQL += " TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden, EA.Nombre AS NombreEstadoAnden, "
                strSQL += " A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo, Bl.Nombre AS NombreBloqueo,"
                strSQL += " A.Nombre, A.PesoMaximo, A.VolumenMaximo, A.CargaPiso"
                strSQL += " FROM Anden AS A INNER JOIN"
                strSQL += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
                strSQL += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
                strSQL += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
                strSQL += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
                strSQL += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN"
                strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
                strSQL += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
                strSQL += " WHERE BCA.IDCompania = " & IDCompania.ToString()
                strSQL += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
                strSQL += " AND A.IDBodega = " & IDBodega.ToString()
                strSQL += " AND A.IDEstadoAnden = 1"
                strSQL += " AND A.IDUsoAnden IN (1,3)"
            Case TipoConsulta.LibresParaCarga
                strSQL = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden,"
                strSQL += " A.IDEstadoAnden, EA.Nombre AS NombreEstadoAnden, "
                strSQL += " A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo, Bl.Nombre AS NombreBloqueo,"
                strSQL += " A.Nombre, A.PesoMaximo, A.VolumenMaximo, A.CargaPiso"
                strSQL += " FROM Anden AS A INNER JOIN"
                strSQL += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
                strSQL += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
                strSQL += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
                strSQL += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
                strSQL += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo INNER JOIN"
                strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
                strSQL += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
                strSQL += " WHERE BCA.IDCompania = " & IDCompania.ToString()
                strSQL += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
                strSQL += " AND A.IDBodega = " & IDBodega.ToString()
                strSQL += " AND A.IDEstadoAnden = 1"
                strSQL += " AND A.IDUsoAnden IN (2,3)"
        End Select

        Return strSQL

    End Function

    ''' <summary>
    ''' Appends the same search conditions as the Boolean overload to the query from
    ''' _CreaCadenaConsultaBusca, then the sort clause, and runs it.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet

        '' Obtiene la cadena de conexión
        Dim DBErr As Object = TipoDB("strConnSQL")

        '' declara la clase, variables y objetos locales
        Dim CadOper As String
        Dim DS As DataSet

        '' Crea la Cadena SQL según la consulta
        CadOper = _CreaCadenaConsultaBusca(OpcionConsulta)

        ' Only "Bodega" is accepted for the warehouse name here; "NombreBodega", which the other
        ' overload also takes, adds no condition.
        Select Case CampoBusca
            Case "IDBodega"
                CadOper = CadOper & " AND A.IDBodega = " & Val(ValorBusca).ToString()
            Case "Bodega"
                CadOper = CadOper & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDAnden"
                CadOper = CadOper & " AND A.IDAnden = " & Val(ValorBusca).ToString()
            Case "Nombre"
                CadOper = CadOper & " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoAnden"
                CadOper = CadOper & " AND A.IDTipoAnden = " & Val(ValorBusca).ToString()
            Case "TipoAnden"
                CadOper = CadOper & " AND TA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoAnden"
                CadOper = CadOper & " AND A.IDEstadoAnden = " & Val(ValorBusca).ToString()
            Case "EstadoAnden"
                CadOper = CadOper & " AND EA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDUsoAnden"
                CadOper = CadOper & " AND A.IDUsoAnden = " & Val(ValorBusca).ToString()
            Case "UsoAnden"
                CadOper = CadOper & " AND UA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        '' Ejecuta la cadena SQL
        If _EsTransaccion Then
            DS = DBErr.SeleccionaDB(CadOper, "Anden", Comando)
        Else
            DS = DBErr.SeleccionaDB(CadOper, "Anden")
        End If

        '' obtiene si hubo errores
        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

        '' regresa el set de datos
        Return DS

    End Function

    ''' <summary>
    ''' Lists docks filtered by whichever of IDBodega, IDUsoAnden and IDEstadoAnden are nonzero;
    ''' with all three at 0 every dock is returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim DBErr As Object = TipoDB("strConnSQL")
        Dim CadOper As String
        Dim DS As DataSet

        CadOper = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDAnden, A.IDTipoAnden, TA.Nombre AS NombreTipoAnden, A.IDEstadoAnden,"
        CadOper += " EA.Nombre AS NombreEstadoAnden, A.IDUsoAnden, UA.Nombre AS NombreUsoAnden, A.IDBloqueo, Bl.Nombre AS NombreBloqueo,"
        CadOper += " A.Nombre, A.PesoMaximo,A.VolumenMaximo, A.CargaPiso"
        CadOper += " FROM Anden AS A INNER JOIN"
        CadOper += " Bodega AS B ON A.IDBodega = B.IDBodega INNER JOIN"
        CadOper += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadOper += " EstadoAnden AS EA ON A.IDEstadoAnden = EA.IDEstadoAnden INNER JOIN"
        CadOper += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        CadOper += " Bloqueo AS Bl ON A.IDBloqueo = Bl.IDBloqueo"
        CadOper += " WHERE 1 = 1"

        ' Each filter is skipped at 0, so setting IDUsoAnden to 0 lists docks of every use.
        If IDBodega <> 0 Then
            CadOper = CadOper & " AND A.IDBodega = " & IDBodega.ToString()
        End If
        If IDUsoAnden <> 0 Then
            CadOper = CadOper & " AND A.IDUsoAnden = " & IDUsoAnden.ToString()
        End If
        If IDEstadoAnden <> 0 Then
            CadOper = CadOper & " AND A.IDEstadoAnden = " & IDEstadoAnden.ToString()
        End If

        If Not _OrdenValido() Then
            CadOper = CadOper & " ORDER BY A.IDBodega,A.IDAnden"
        Else
            CadOper = CadOper & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            DS = DBErr.SeleccionaDB(CadOper, "Anden", Comando)
        Else
            DS = DBErr.SeleccionaDB(CadOper, "Anden")
        End If

        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

        Return DS

    End Function

    ''' <summary>
    ''' Loads the row for the current key into all properties, including the read-only names, or
    ''' sets _Err with a message when no row matches.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        '' declara la clase, variables y objetos locales
        Dim DT As DataTable, DS As DataSet

        '' Ejecuta la función que devuelve el set de datos
        DS = _SeleccionaLlave()

        '' Verifica que no hubiera error
        If Not _Err Then

            '' Obtiene la tabla del set
            DT = DS.Tables(0)

            '' Verifica que haya información
            If DT.Rows.Count > 0 Then
                ' Assigning through the properties sends PesoMaximo and VolumenMaximo through
                ' their rounding setters.
                IDBodega = DT.Rows(0)("IDBodega")
                _NombreBodega = DT.Rows(0)("NombreBodega")
                IDAnden = DT.Rows(0)("IDAnden")
                IDTipoAnden = DT.Rows(0)("IDTipoAnden")
                _NombreTipoAnden = DT.Rows(0)("NombreTipoAnden")
                IDEstadoAnden = DT.Rows(0)("IDEstadoAnden")
                _NombreEstadoAnden = DT.Rows(0)("NombreEstadoAnden")
                IDUsoAnden = DT.Rows(0)("IDUsoAnden")
                _NombreUsoAnden = DT.Rows(0)("NombreUsoAnden")
                IDBloqueo = DT.Rows(0)("IDBloqueo")
                _NombreBloqueo = DT.Rows(0)("NombreBloqueo")
                Nombre = DT.Rows(0)("Nombre")
                ' A NULL limit becomes Nothing, which a Double stores as 0, matching the
                ' zero-to-NULL rule of the writes.
                PesoMaximo = IIf(DT.Rows(0).IsNull("PesoMaximo"), Nothing, DT.Rows(0)("PesoMaximo"))
                VolumenMaximo = IIf(DT.Rows(0).IsNull("VolumenMaximo"), Nothing, DT.Rows(0)("VolumenMaximo"))
                CargaPiso = DT.Rows(0)("CargaPiso")
            Else
                ' A missing row is reported as an error so readIndex and other callers can rely on
                ' Err alone.
                _Err = True
                _ErrorStr = "Falta información en la entidad Anden para el IDAnden " + IDAnden.ToString()
            End If

        End If

        '' libera los objetos
        If Not DS Is Nothing Then
            ' The DataSet and table are released on every path, including when the query failed
            ' and DT was never assigned.
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns the highest IDAnden stored for IDBodega, read as text through CampoDB and converted
    ''' to a number.
    ''' </summary>
    Private Function _Maximo() As Int64

        '' Obtiene la cadena de conexión
        Dim DBErr As Object
        DBErr = TipoDB("strConnSQL")

        '' declara variables locales
        Dim Cad As String
        Dim CadOper As String
        ' This local named Val shadows the Visual Basic Val function, which is why the conversion
        ' below calls it by its full name.
        Dim Val As Int64

        '' Crea la cadena SQL
        CadOper = "SELECT Max(IDAnden) FROM Anden"
        ' Limited to one warehouse because IDAnden is numbered within each IDBodega.
        CadOper = CadOper & " WHERE IDBodega = " & IDBodega.ToString()

        '' Ejecuta la cadena SQL
        If _EsTransaccion Then
            Cad = DBErr.CampoDB(CadOper, Comando)
        Else
            Cad = DBErr.CampoDB(CadOper)
        End If

        '' Obtiene el valor Maximo en Long
        Val = CLng(Microsoft.VisualBasic.Val(Cad))

        '' obtiene el valor de error
        _Err = DBErr.Err
        _ErrorStr = DBErr.ErrorStr

        '' regresa el valor
        Return Val

    End Function

    ''' <summary>
    ''' Turns a combo index into the CampoBusca name understood by _SeleccionaBusca, using
    ''' TipoBusqueda normally or TipoBusquedaAlias when bAlias is True.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        '' Declara variables locales
        Dim CadCampos As String

        '' Llena el combo de selección del campo por el item seleccionado en el combo de busqueda
        If Not bAlias Then
            ' An index outside the enum matches no case and returns Nothing, which makes the
            ' search add no condition.
            Select Case Seleccion
                Case TipoBusqueda.IDBodega
                    CadCampos = "IDBodega"
                Case TipoBusqueda.Bodega
                    CadCampos = "Bodega"
                Case TipoBusqueda.IDAnden
                    CadCampos = "IDAnden"
                Case TipoBusqueda.Nombre
                    CadCampos = "Nombre"
                Case TipoBusqueda.IDTipoAnden
                    CadCampos = "IDTipoAnden"
                Case TipoBusqueda.TipoAnden
                    CadCampos = "TipoAnden"
                Case TipoBusqueda.IDEstadoAnden
                    CadCampos = "IDEstadoAnden"
                Case TipoBusqueda.EstadoAnden
                    CadCampos = "EstadoAnden"
                Case TipoBusqueda.IDUsoAnden
                    CadCampos = "IDUsoAnden"
                Case TipoBusqueda.UsoAnden
                    CadCampos = "UsoAnden"
            End Select
        Else
            ' In alias mode index 0 means IDAnden and 1 means Nombre, matching the two names
            ' ComboBusqueda lists in that mode.
            Select Case Seleccion
                Case TipoBusquedaAlias.IDAnden
                    CadCampos = "IDAnden"
                Case TipoBusquedaAlias.Nombre
                    CadCampos = "Nombre"
            End Select
        End If

        '' regresa la cadena
        Return CadCampos

    End Function

    ''' <summary>
    ''' Counts rows with this exact key, giving 0 or 1, which tells whether the dock exists before
    ''' an insert.
    ''' </summary>
    Private Function _CuentaPorLlave() As String

        Dim strSQL As String

        strSQL = " SELECT Count(*) AS nRegistros"
        strSQL = strSQL & " FROM Anden"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString()
        strSQL = strSQL & " AND IDAnden = " & IDAnden.ToString()

        Return strSQL

    End Function

    ''' <summary>
    ''' Counts docks of the warehouse that have the current IDUsoAnden.
    ''' </summary>
    Private Function _CuentaUsoAnden() As String

        Dim strSQL As String

        strSQL = " SELECT Count(*) AS nRegistros"
        strSQL = strSQL & " FROM Anden"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString()
        strSQL = strSQL & " AND IDUsoAnden = " & IDUsoAnden.ToString()

        Return strSQL

    End Function

    ''' <summary>
    ''' Same count as _CuentaUsoAnden, further limited to the current IDEstadoAnden.
    ''' </summary>
    Private Function _CuentaUsoAndenEstadoAnden() As String

        Dim strSQL As String

        strSQL = " SELECT Count(*) AS nRegistros"
        strSQL = strSQL & " FROM Anden"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString()
        strSQL = strSQL & " AND IDUsoAnden = " & IDUsoAnden.ToString()
        strSQL = strSQL & " AND IDEstadoAnden = " & IDEstadoAnden.ToString()

        Return strSQL

    End Function

    ''' <summary>
    ''' Counts ConjuntoTarea rows of task type 2 or 3 whose current location belongs to a dock of
    ''' the warehouse through UbicacionAnden.
    ''' </summary>
    Private Function _CuentaConjuntosPorArrastre() As String

        Dim strSQL As String

        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        ' Here UA stands for UbicacionAnden, not UsoAnden as in the other queries; tasks are
        ' matched on warehouse and location.
        strSQL += " UbicacionAnden AS UA ON A.IDBodega = UA.IDBodega AND A.IDAnden = UA.IDAnden INNER JOIN"
        strSQL += " ConjuntoTarea AS CT ON UA.IDBodega = CT.IDBodega AND UA.IDUbicacion = CT.IDUbicacionActual"
        strSQL += " WHERE CT.IDTipoTarea IN (2,3)"
        strSQL += " AND A.IDBodega = " & IDBodega.ToString()
        ' With IDAnden at 0 the count covers every dock of the warehouse; otherwise just that
        ' dock.
        If IDAnden <> 0 Then
            strSQL += " AND A.IDAnden = " & IDAnden.ToString()
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Counts docks matching warehouse, company and use that have no appointment in state 1 or 4
    ''' for the period inside the window; it has the filters of the matching list query except the
    ''' lock condition.
    ''' </summary>
    Private Function _CuentaAndenXTipoPeriodoCita() As String

        Dim strSQL As String

        strSQL = "SELECT DISTINCT Count(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        strSQL += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        strSQL += " WHERE A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND UA.IDUsoAnden = " & IDUsoAnden.ToString()
        ' UA.IDUsoAnden equals A.IDUsoAnden through the join, so this is the same use filter as in
        ' the list query.
        strSQL += " AND A.IDAnden NOT IN (SELECT IDAnden FROM CitaTransporte"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString()
        strSQL += " AND IDEstadoCita IN (1,4)"
        strSQL += " AND IDPeriodoCita = " & IDPeriodoCita.ToString()
        strSQL += " AND FechaHoraInicio >= " + General_Module.FormateaFecha(FechaHoraInicioInicial)
        strSQL += " AND FechaHoraInicio < " + General_Module.FormateaFecha(FechaHoraInicioFinal) + ")"

        Return strSQL

    End Function

    ''' <summary>
    ''' Same count as _CuentaAndenXTipoPeriodoCita, further limited to docks linked to
    ''' IDTipoTransporte.
    ''' </summary>
    Private Function _CuentaAndenXTipoPeriodoCitaXTipoTransporte() As String

        Dim strSQL As String

        strSQL = "SELECT DISTINCT Count(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        strSQL += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
        strSQL += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
        strSQL += " WHERE A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND UA.IDUsoAnden = " & IDUsoAnden.ToString()
        strSQL += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
        strSQL += " AND A.IDAnden NOT IN (SELECT IDAnden FROM CitaTransporte"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString()
        strSQL += " AND IDEstadoCita IN (1,4)"
        strSQL += " AND IDPeriodoCita = " & IDPeriodoCita.ToString()
        strSQL += " AND FechaHoraInicio >= " + General_Module.FormateaFecha(FechaHoraInicioInicial)
        strSQL += " AND FechaHoraInicio < " + General_Module.FormateaFecha(FechaHoraInicioFinal) + ")"

        Return strSQL

    End Function

    ''' <summary>
    ''' Reverses the period count: counts joined rows only when dock IDAnden itself has an
    ''' appointment in state 1 or 4 inside the window, so a nonzero result means that dock is taken.
    ''' </summary>
    Private Function _CuentaAndenXTipoPeriodoCitaCTPC() As String

        Dim strSQL As String

        strSQL = "SELECT DISTINCT Count(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        strSQL += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        strSQL += " WHERE A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND UA.IDUsoAnden = " & IDUsoAnden.ToString()
        ' The IN subquery is also limited to IDAnden, so only that dock can match even though the
        ' outer query spans the warehouse.
        strSQL += " AND A.IDAnden IN (SELECT IDAnden FROM CitaTransporte"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString()
        strSQL += " AND IDAnden = " & IDAnden.ToString()
        strSQL += " AND IDEstadoCita IN (1,4)"
        ' The period is matched through CitaTransportePeriodoCita, so an appointment counts when
        ' any of its linked periods equals IDPeriodoCita.
        strSQL += " AND IDCitaTransporte IN "
        strSQL += " (SELECT IDCitaTransporte FROM CitaTransportePeriodoCita"
        strSQL += " WHERE IDPeriodoCita = " & IDPeriodoCita.ToString() & ")"
        strSQL += " AND FechaHoraInicio >= " + General_Module.FormateaFecha(FechaHoraInicioInicial)
        strSQL += " AND FechaHoraInicio < " + General_Module.FormateaFecha(FechaHoraInicioFinal) + ")"

        Return strSQL

    End Function

    ''' <summary>
    ''' Same check as _CuentaAndenXTipoPeriodoCitaCTPC, further limited to docks linked to
    ''' IDTipoTransporte.
    ''' </summary>
    Private Function _CuentaAndenXTipoPeriodoCitaXTipoTransporteCTPC() As String

        Dim strSQL As String

        strSQL = "SELECT DISTINCT Count(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        strSQL += " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
        strSQL += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
        strSQL += " WHERE A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND UA.IDUsoAnden = " & IDUsoAnden.ToString()
        strSQL += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
        strSQL += " AND A.IDAnden IN (SELECT IDAnden FROM CitaTransporte"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString()
        strSQL += " AND IDAnden = " & IDAnden.ToString()
        strSQL += " AND IDEstadoCita IN (1,4)"
        strSQL += " AND IDCitaTransporte IN "
        strSQL += " (SELECT IDCitaTransporte FROM CitaTransportePeriodoCita"
        strSQL += " WHERE IDPeriodoCita = " & IDPeriodoCita.ToString() & ")"
        strSQL += " AND FechaHoraInicio >= " + General_Module.FormateaFecha(FechaHoraInicioInicial)
        strSQL += " AND FechaHoraInicio < " + General_Module.FormateaFecha(FechaHoraInicioFinal) + ")"

        Return strSQL

    End Function

    ''' <summary>
    ''' Returns the lowest IDAnden that the Libres descarga list would show, aliased nRegistros so
    ''' _CuentaPorCondicion can read it like a count.
    ''' </summary>
    Private Function _AndenLibreParaDescarga() As String

        Dim strSQL As String

        ' MIN picks the first dock in the default order of the list; with docks 3, 5 and 7
        ' matching, the result is 3, and with none it is NULL.
        strSQL = "SELECT MIN(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
        strSQL += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
        strSQL += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
        strSQL += " AND A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND A.IDEstadoAnden = 1"
        strSQL += " AND A.IDUsoAnden IN (1,3)"
        strSQL += " AND A.IDBloqueo = 1"

        Return strSQL

    End Function

    ''' <summary>
    ''' Carga counterpart of _AndenLibreParaDescarga, using use 2 or 3.
    ''' </summary>
    Private Function _AndenLibreParaCarga() As String

        Dim strSQL As String

        strSQL = "SELECT MIN(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden INNER JOIN"
        strSQL += " TipoTransporteAnden AS TTA ON A.IDBodega = TTA.IDBodega AND A.IDAnden = TTA.IDAnden"
        strSQL += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND TTA.IDTipoTransporte = " & IDTipoTransporte.ToString()
        strSQL += " AND A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND A.IDEstadoAnden = 1"
        strSQL += " AND A.IDUsoAnden IN (2,3)"
        strSQL += " AND A.IDBloqueo = 1"

        Return strSQL

    End Function

    ''' <summary>
    ''' Lowest dock linked to the company in state 1, use 1 or 3 and lock 1, without the transport
    ''' type link.
    ''' </summary>
    Private Function _AndenLibreParaDescargaSP() As String

        Dim strSQL As String

        strSQL = "SELECT MIN(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        strSQL += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND A.IDEstadoAnden = 1"
        strSQL += " AND A.IDUsoAnden IN (1,3)"
        strSQL += " AND A.IDBloqueo = 1"

        Return strSQL

    End Function

    ''' <summary>
    ''' Carga counterpart of _AndenLibreParaDescargaSP, using use 2 or 3.
    ''' </summary>
    Private Function _AndenLibreParaCargaSP() As String

        Dim strSQL As String

        strSQL = "SELECT MIN(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        strSQL += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND A.IDEstadoAnden = 1"
        strSQL += " AND A.IDUsoAnden IN (2,3)"
        strSQL += " AND A.IDBloqueo = 1"

        Return strSQL

    End Function

    ''' <summary>
    ''' Lowest dock linked to the company in state 1 and lock 1 whose use is exactly 4.
    ''' </summary>
    Private Function _AndenLibreParaCargaVirtualSP()

        Dim strSQL As String

        strSQL = "SELECT MIN(A.IDAnden) AS nRegistros"
        strSQL += " FROM Anden AS A INNER JOIN"
        strSQL += " BodegaCompaniaAnden AS BCA ON A.IDBodega = BCA.IDBodega AND A.IDAnden = BCA.IDAnden"
        strSQL += " WHERE BCA.IDCompania = " & IDCompania.ToString()
        strSQL += " AND A.IDBodega = " & IDBodega.ToString()
        strSQL += " AND A.IDEstadoAnden = 1"
        ' Use 4 appears in no other query of this class, so these docks never show in the Libres
        ' lists.
        strSQL += " AND A.IDUsoAnden = 4"
        strSQL += " AND A.IDBloqueo = 1"

        Return strSQL

    End Function

    ''' <summary>
    ''' Maps an OpcionCuenta to the SQL of its count or minimum query; every builder reads the
    ''' current properties.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        '' declara variables locales
        Dim CadSelect As String

        '' Obtiene la cadena SQL
        Select Case OpcionCuenta
            Case OpcionCuenta.PorLlave
                CadSelect = _CuentaPorLlave()
            Case OpcionCuenta.UsoAnden
                CadSelect = _CuentaUsoAnden()
            Case OpcionCuenta.UsoAndenEstadoAnden
                CadSelect = _CuentaUsoAndenEstadoAnden()
            Case OpcionCuenta.ConjuntosPorArrastre
                CadSelect = _CuentaConjuntosPorArrastre()
            Case OpcionCuenta.AndenXTipoPeriodoCita
                CadSelect = _CuentaAndenXTipoPeriodoCita()
            Case OpcionCuenta.AndenXTipoPeriodoCitaXTipoTransporte
                CadSelect = _CuentaAndenXTipoPeriodoCitaXTipoTransporte()
            Case OpcionCuenta.AndenXTipoPeriodoCitaCTPC
                CadSelect = _CuentaAndenXTipoPeriodoCitaCTPC()
            Case OpcionCuenta.AndenXTipoPeriodoCitaXTipoTransporteCTPC
                CadSelect = _CuentaAndenXTipoPeriodoCitaXTipoTransporteCTPC()
            Case OpcionCuenta.AndenLibreParaDescarga
                CadSelect = _AndenLibreParaDescarga()
            Case OpcionCuenta.AndenLibreParaCarga
                CadSelect = _AndenLibreParaCarga()
            Case OpcionCuenta.AndenLibreParaDescargaSP
                CadSelect = _AndenLibreParaDescargaSP()
            Case OpcionCuenta.AndenLibreParaCargaSP
                CadSelect = _AndenLibreParaCargaSP()
            Case OpcionCuenta.AndenLibreParaCargaVirtualSP
                CadSelect = _AndenLibreParaCargaVirtualSP()
        End Select

        Return CadSelect

    End Function

    ''' <summary>
    ''' Runs the chosen count or minimum query and returns the nRegistros value of its first row, or
    ''' 0 when the value is NULL or no row comes back.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        '' declara variables locales
        Dim nRegistros As Integer = 0
        Dim DBErr As Object
        Dim CadSelect As String
        Dim DS As DataSet
        Dim DT As DataTable

        '' Obtiene conexión
        DBErr = TipoDB("strConnSQL")

        '' Crea las cadenas de subconsultas a relaciones
        CadSelect = CadenaOuter()

        '' Obtiene la cadena SQL
        CadSelect = _CreaCuentaCondicion(OpcionCuenta, CadSelect)

        '' Ejecuta la cadena SQL
        If _EsTransaccion Then
            DS = DBErr.SeleccionaDB(CadSelect, "Anden", Comando)
        Else
            DS = DBErr.SeleccionaDB(CadSelect, "Anden")
        End If

        ' Error state is copied only on failure; the result is read only when the query succeeded.
        If Not DBErr.err Then

            '' Obtiene la tabla del set
            DT = DS.Tables(0)

            '' Verifica que haya información
            If DT.Rows.Count > 0 Then
                ' A NULL, such as MIN over no docks, becomes Nothing and then 0 in the Integer; a
                ' value beyond the Integer range throws during conversion.
                nRegistros = IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0)("nRegistros"))
            End If

        Else

            '' obtiene el valor de error
            _Err = DBErr.Err
            _ErrorStr = DBErr.ErrorStr

        End If

        '' libera los objetos
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        '' Regresa la cuenta
        Return nRegistros

    End Function

    ''' <summary>
    ''' Loads into the properties the first dock of the warehouse with the given use and state 1,
    ''' and returns True when one is found.
    ''' </summary>
    Private Function _ObtenAndenLibre(ByVal IDBodega As Int64, ByVal IDUsoAnden As Int32) As Boolean

        '' declara variables locales
        Dim DS As DataSet
        Dim DT As DataTable
        Dim bBand As Boolean = False

        '' Establece los criterios de búsqueda
        Me.IDBodega = IDBodega
        Me.IDUsoAnden = IDUsoAnden
        ' The state filter is fixed to 1, while IDUsoAnden at 0 would drop the use filter in
        ' _SeleccionaBuscaGeneral; the Int64 warehouse parameter must fit the Int32 property or
        ' the assignment throws.
        IDEstadoAnden = 1

        '' Ejecuta la cadena SQL
        DS = _SeleccionaBuscaGeneral()

        If Not _Err Then

            '' Obtiene la tabla del set
            DT = DS.Tables(0)

            '' Verifica que haya información
            If DT.Rows.Count > 0 Then

                ' The parameters shadow the properties, so Me. is needed to write to the instance;
                ' with the default sort the first row has the lowest IDAnden.
                Me.IDBodega = DT.Rows(0)("IDBodega")
                _NombreBodega = DT.Rows(0)("NombreBodega")
                IDAnden = DT.Rows(0)("IDAnden")
                IDTipoAnden = DT.Rows(0)("IDTipoAnden")
                _NombreTipoAnden = DT.Rows(0)("NombreTipoAnden")
                IDEstadoAnden = DT.Rows(0)("IDEstadoAnden")
                _NombreEstadoAnden = DT.Rows(0)("NombreEstadoAnden")
                Me.IDUsoAnden = DT.Rows(0)("IDUsoAnden")
                _NombreUsoAnden = DT.Rows(0)("NombreUsoAnden")
                IDBloqueo = DT.Rows(0)("IDBloqueo")
                _NombreBloqueo = DT.Rows(0)("NombreBloqueo")
                Nombre = DT.Rows(0)("Nombre")
                PesoMaximo = IIf(DT.Rows(0).IsNull("PesoMaximo"), Nothing, DT.Rows(0)("PesoMaximo"))
                VolumenMaximo = IIf(DT.Rows(0).IsNull("VolumenMaximo"), Nothing, DT.Rows(0)("VolumenMaximo"))
                CargaPiso = DT.Rows(0)("CargaPiso")
                ' True only after every field has been copied, so callers can trust the properties
                ' when it returns True.
                bBand = True

            Else

                ' When nothing is found the message quotes the IDAnden left over from earlier use,
                ' not a value from this search.
                _Err = True
                _ErrorStr = "Falta información en la entidad Anden para el IDAnden " + IDAnden.ToString()

            End If

        End If

        '' libera los objetos
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        '' regresa el valor
        Return bBand

    End Function

    ''' <summary>
    ''' Adds the current properties as a new row; check Err afterwards.
    ''' </summary>
    Public Sub Agrega()

        '' Agrega el objeto a la Base de datos
        _Agrega()

    End Sub

    ''' <summary>
    ''' Removes the row for the current IDBodega and IDAnden.
    ''' </summary>
    Public Sub Elimina()

        '' Elimina el Objeto de la Base de Datos
        _Elimina()

    End Sub

    ''' <summary>
    ''' Applies only the partial change chosen by OpcionModifica.
    ''' </summary>
    Public Sub Modifica(ByVal OpcionModifica As TipoModificacion)

        '' Modifica la Base de datos
        _Modifica(OpcionModifica)

    End Sub

    ''' <summary>
    ''' Rewrites every non-key column of the current row.
    ''' </summary>
    Public Sub Modifica()

        '' Modifica la Base de datos
        _Modifica()

    End Sub

    ''' <summary>
    ''' Optional bAlias keeps calls with no arguments on this overload rather than the TipoConsulta
    ''' one.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet

        '' Devuelve el set de datos
        Return _Selecciona(bAlias)

    End Function

    ''' <summary>
    ''' Returns the list picked by OpcionConsulta; set the filter properties it reads first.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        '' Devuelve el set de datos
        Return _Selecciona(OpcionConsulta)

    End Function

    ''' <summary>
    ''' Returns the row for the current key as a DataSet without copying it into the properties.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet

        '' Devuelve el set de datos
        Return _SeleccionaLlave()

    End Function

    ''' <summary>
    ''' Search over all docks, or one warehouse when IDBodega is nonzero, using CampoBusca and
    ''' ValorBusca.
    ''' </summary>
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet

        '' Devuelve el set de datos
        Return _SeleccionaBusca(bAlias)

    End Function

    ''' <summary>
    ''' Search within the two Libres lists; other TipoConsulta values build no base query.
    ''' </summary>
    Public Function SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet

        '' Devuelve el set de datos
        Return _SeleccionaBusca(OpcionConsulta)

    End Function

    ''' <summary>
    ''' Call after setting IDBodega and IDAnden; on success the properties hold the stored row.
    ''' </summary>
    Public Sub SeleccionaProceso()

        '' extrae los datos del andén
        _SeleccionaProceso()

    End Sub

    ''' <summary>
    ''' Returns docks filtered by the nonzero IDBodega, IDUsoAnden and IDEstadoAnden values.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral() As DataSet

        Return _SeleccionaBuscaGeneral()

    End Function

    ''' <summary>
    ''' Highest IDAnden stored for the current IDBodega.
    ''' </summary>
    Public Function Maximo() As Int64

        '' devuelve el valor
        Return _Maximo()

    End Function

    ''' <summary>
    ''' Fills the search combo with field names whose order must match TipoBusqueda, or
    ''' TipoBusquedaAlias in alias mode.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)

        If Not bAlias Then
            ' Position in this list is the index later passed to ComboSeleccion, so inserting a
            ' name here means renumbering TipoBusqueda too.
            _ComboBusqueda("IDBodega, Bodega, IDAnden, Nombre, IDTipoAnden, TipoAnden, IDEstadoAnden, EstadoAnden, IDUsoAnden, UsoAnden", ddlBusqueda)
        Else
            _ComboBusqueda("IDAnden,Nombre", ddlBusqueda)
        End If

    End Sub

    ''' <summary>
    ''' Converts the combo index chosen by the user into the CampoBusca value for SeleccionaBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        '' Devuelve la cadena del combo selección
        Return _ComboSeleccion(Seleccion, bAlias)

    End Function

    ''' <summary>
    ''' Looks up a dock name by key on a fresh instance, so it never runs inside a caller's
    ''' transaction; it returns Nothing when the row is missing or the query fails.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDBodega As Long, ByVal _IDAnden As Long) As String

        '' Crea el objeto
        Dim objTipoAnden As New Anden_Class()

        '' Asigna los valores de la llave
        objTipoAnden.IDBodega = _IDBodega
        ' The Long keys are narrowed to the Int32 properties, so values outside that range throw
        ' here.
        objTipoAnden.IDAnden = _IDAnden

        '' obtiene el objeto
        objTipoAnden.SeleccionaProceso()

        '' verifica si no hubo error
        If Not objTipoAnden.Err Then

            '' obtiene el nombre
            readIndex = objTipoAnden.Nombre

        Else

            '' establece el valor a null
            readIndex = Nothing

        End If

    End Function

    ''' <summary>
    ''' Returns a count, or for the AndenLibre options the lowest matching IDAnden, with 0 when
    ''' nothing matched.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        '' obtiene la cuenta
        Return _CuentaPorCondicion(OpcionCuenta)

    End Function

    ''' <summary>
    ''' Finds the first dock in state 1 for the warehouse and use, loads it into this instance and
    ''' returns whether one was found.
    ''' </summary>
    Public Function ObtenAndenLibre(ByVal IDBodega As Int64, ByVal IDUsoAnden As Int32) As Boolean

        '' obtiene el valor
        Return _ObtenAndenLibre(IDBodega, IDUsoAnden)

    End Function

End Class
