''' <summary>
''' Records timestamped transactions against a transport reception. It inherits the reception fields
''' from RecepcionTransporteGenerica_Class and adds the transaction key fields FechaHora, IDUsuario
''' and IDTipoTransaccion. Each public member forwards to a private worker that builds a SQL string
''' by concatenation, gets a data object from TipoDB("strConnSQL"), runs the SQL through EjecutaDB
''' or SeleccionaDB, and copies that object's Err and ErrorStr into the inherited _Err and
''' _ErrorStr, which callers must check after every call. Agrega, Elimina and Selecciona work on
''' TransRecepcionTransporte, while SeleccionaLlave and SeleccionaBusca read
''' HistTransRecepcionTransporte, which CopiaAHistorico fills from the live table. CopiaRecepcion
''' fills the reception fields but leaves the three key fields for the caller to set before Agrega.
''' </summary>
Public Class TransRecepcionTransporte_Class
    Inherits RecepcionTransporteGenerica_Class

    'Variables adicionales
    Dim _Comando As Object
    ''' <summary>
    ''' Turned on only by the Comando setter and never turned off here, so once a command is
    ''' assigned, every later statement on this instance is passed that command.
    ''' </summary>
    Dim _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Together with IDRecepcionTransporte, IDUsuario and IDTipoTransaccion, this forms the key
    ''' that _Elimina and _SeleccionaLlave match on, so it must hold the exact stored value.
    ''' </summary>
    Dim _FechaHora As Date
    Dim _IDUsuario As String
    Dim _IDTipoTransaccion As Integer
    ''' <summary>
    ''' Counts failed insert attempts for _Agrega; once it reaches 60 the insert is no longer tried.
    ''' </summary>
    Dim _Intento As Integer
    ''' <summary>
    ''' Filled from the joined Usuario name by _AsignaRecepcionTransporte; no property here exposes
    ''' it.
    ''' </summary>
    Dim _NombreUsuario As String
    Dim _NombreTipoTransaccion As String

    ''' <summary>
    ''' Assigning any value, even Nothing, also sets _EsTransaccion, which switches every query and
    ''' command to the overloads that take this command.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Part of the row key; _Agrega may move it forward one second per failed attempt, so after an
    ''' insert it holds the time actually written.
    ''' </summary>
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared with Nothing in _Selecciona and _SeleccionaBusca, so a value of 0 means "no filter"
    ''' there, while _CadenaAgrega and _Elimina always write it as a number.
    ''' </summary>
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

#Region "Metodos Generador"
    '=========================================================================================
    '	Duplica las comillas simples de un valor de texto para la cadena SQL
    '=========================================================================================
    Private Function _EscapaComillas(ByVal Valor As String) As String
        ' Doubling each quote keeps the text inside its SQL literal, e.g. O'Neil becomes O''Neil;
        ' every text value concatenated into SQL in this class passes through here.
        Return Replace(Valor, "'", "''")
    End Function

    '=========================================================================================
    '	Genera la clausula ORDER BY con el campo delimitado y la direccion ASC o DESC
    '=========================================================================================
    Private Function _CadenaOrdena() As String
        ' Splits a possibly qualified name so each part is bracketed on its own, e.g. CampoOrdena
        ' "TR.FechaHora" becomes [TR].[FechaHora].
        Dim Partes() As String = CStr(CampoOrdena).Split("."c)
        For i As Integer = 0 To Partes.Length - 1
            ' Existing brackets are trimmed first and any inner ] is doubled, so "[Peso]" yields
            ' [Peso] and "a]b" yields [a]]b].
            Partes(i) = "[" & Replace(Partes(i).Trim().Trim("["c, "]"c), "]", "]]") & "]"
        Next
        Dim Direccion As String = "ASC"
        ' Only a case-insensitive DESC, after trimming, gives descending order; any other
        ' TipoOrdena value, e.g. "desc " gives DESC but "down" gives ASC.
        If String.Equals(Trim(CStr(TipoOrdena)), "DESC", StringComparison.OrdinalIgnoreCase) Then
            Direccion = "DESC"
        End If
        Return " ORDER BY " & String.Join(".", Partes) & " " & Direccion
    End Function

    '=========================================================================================
    '	Genera la cadena para agregar nueva transaccion
    '=========================================================================================
    Private Function _CadenaAgrega() As String
        ' The column list and the VALUES list must stay in the same order; adding a column means
        ' adding its value at the matching position.
        Dim strSQL As String

        strSQL = "INSERT INTO TransRecepcionTransporte(IDRecepcionTransporte, FechaHora, IDUsuario,"
        strSQL &= " IDTipoTransaccion, IDBodega, IDCompania, IDTipoRecepcion, IDSubtipoRecepcion,"
        strSQL &= " IDEstadoRecepcion, IDEstadoOperacion, IDTipoTransporte, IDUnidadTransporte,"
        strSQL &= " IDCitaTransporte, IDAnden, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon,"
        strSQL &= " NombreOperador, Peso, PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        strSQL &= " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2)"

        ' Key values come first, unquoted for the numeric ones; FechaHora is written through
        ' FormateaFechaHora, the same formatting _Elimina and _SeleccionaLlave use to match it.
        strSQL &= " VALUES('" & _EscapaComillas(IDRecepcionTransporte) & "'," & FormateaFechaHora(FechaHora) & ",'"
        strSQL &= _EscapaComillas(IDUsuario) & "'," & IDTipoTransaccion.ToString & "," & IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & "," & IDTipoRecepcion.ToString & "," & IDSubTipoRecepcion.ToString & ","
        strSQL &= IDEstadoRecepcion.ToString & "," & IDEstadoOperacion.ToString & ","

        ' Each optional field equal to Nothing is written as SQL NULL, so for a numeric field 0
        ' becomes NULL and for a text field an empty string does too. IIf evaluates both branches
        ' before choosing.
        strSQL &= IIf(IDTipoTransporte = Nothing, "NULL", IDTipoTransporte.ToString) & ","
        strSQL &= IIf(IDUnidadTransporte = Nothing, "NULL", IDUnidadTransporte.ToString) & ","
        strSQL &= IIf(IDCitaTransporte = Nothing, "NULL", "'" & _EscapaComillas(IDCitaTransporte) & "'") & ","
        strSQL &= IIf(IDAnden = Nothing, "NULL", IDAnden.ToString) & ","
        strSQL &= IIf(IDAreaCajon = Nothing, "NULL", IDAreaCajon.ToString) & ","
        strSQL &= IIf(IDPasilloCajon = Nothing, "NULL", "'" & _EscapaComillas(IDPasilloCajon) & "'") & ","
        strSQL &= IIf(IDLadoCajon = Nothing, "NULL", IDLadoCajon.ToString) & ","
        strSQL &= IIf(IDCajon = Nothing, "NULL", IDCajon.ToString) & ","

        strSQL &= IIf(NombreOperador = Nothing, "NULL", "'" & _EscapaComillas(NombreOperador) & "'") & ","
        ' InvariantCulture keeps the decimal point as a dot whatever the machine culture, e.g.
        ' 1250.5 rather than 1250,5, which SQL would read as two values.
        strSQL &= IIf(Peso = Nothing, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","

        strSQL &= IIf(PlacaTractor = Nothing, "NULL", "'" & _EscapaComillas(PlacaTractor) & "'") & ","
        strSQL &= IIf(PlacaRemolque1 = Nothing, "NULL", "'" & _EscapaComillas(PlacaRemolque1) & "'") & ","
        strSQL &= IIf(PlacaRemolque2 = Nothing, "NULL", "'" & _EscapaComillas(PlacaRemolque2) & "'") & ","

        strSQL &= IIf(NoEcoTractor = Nothing, "NULL", "'" & _EscapaComillas(NoEcoTractor) & "'") & ","
        strSQL &= IIf(NoEcoRemolque1 = Nothing, "NULL", "'" & _EscapaComillas(NoEcoRemolque1) & "'") & ","
        strSQL &= IIf(NoEcoRemolque2 = Nothing, "NULL", "'" & _EscapaComillas(NoEcoRemolque2) & "'") & ","
        strSQL &= IIf(Observacion = Nothing, "NULL", "'" & _EscapaComillas(Observacion) & "'") & ","
        strSQL &= IIf(Nota1 = Nothing, "NULL", "'" & _EscapaComillas(Nota1) & "'") & ","
        strSQL &= IIf(Nota2 = Nothing, "NULL", "'" & _EscapaComillas(Nota2) & "'") & ")"

        'Termina cadena SQL
        Return strSQL

    End Function

    ''' <summary>
    ''' Inserts the current values. Only an exception thrown inside the Try leads to a retry; an
    ''' error the data object reports through Err is copied out and the method ends.
    ''' </summary>
    Private Sub _Agrega()

        Try
            '------------------------
            'Agrega cadena SQL
            '------------------------
            If _Intento < 60 Then
                ' A fresh data object is obtained on each attempt, including each recursive retry.
                Dim oDatos As Object = TipoDB("strConnSQL")
                Dim strSQL As String

                'La siguiente instruccion es la que genera la cadena SQL
                strSQL = _CadenaAgrega()

                'SQL server
                If _EsTransaccion = True Then
                    oDatos.EjecutaDB(strSQL, Comando)
                Else

                    oDatos.EjecutaDB(strSQL)
                End If

                '------------------------>
                _Err = oDatos.Err()
                ' When no command is set, the statement runs on its own; with Comando it joins the
                ' caller's transaction.
                _ErrorStr = oDatos.ErrorStr
            Else
                ' Reached after 60 failed attempts; the error flag and message are set without
                ' touching the database.
                _Err = True
                _ErrorStr = "No se logro insertar la transaccion"
            End If

        Catch ex As Exception
            ' A failed insert is retried one second later, e.g. a FechaHora of 10:00:00 that fails
            ' twice is finally written as 10:00:02, so a duplicate key on FechaHora can be
            ' avoided.
            _Intento += 1
            FechaHora = DateAdd(DateInterval.Second, 1, FechaHora)

            ' The retry is a recursive call, so each attempt adds a stack level up to the
            ' 60-attempt limit.
            _Agrega()
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the single transaction identified by all four key fields; FechaHora must equal the
    ''' stored value or nothing is removed and no error is raised by this code.
    ''' </summary>
    Private Sub _Elimina()
        '-------------------------
        'Inicializando objetos
        Dim oDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        '---------------------------

        '------------------------
        'Crea cadena SQL
        '------------------------
        strSQL = "DELETE FROM TransRecepcionTransporte"
        strSQL &= " WHERE IDRecepcionTransporte = '" & _EscapaComillas(IDRecepcionTransporte) & "'"
        ' Uses the same FormateaFechaHora formatting as _CadenaAgrega so the value compares
        ' against what was inserted.
        strSQL &= " AND FechaHora = " & FormateaFechaHora(FechaHora)

        strSQL &= " AND IDUsuario = '" & _EscapaComillas(IDUsuario) & "'"
        strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        'SQL server
        If _EsTransaccion = True Then
            oDatos.EjecutaDB(strSQL, Comando)
        Else
            oDatos.EjecutaDB(strSQL)
        End If

        '------------------------>
        _Err = oDatos.Err()
        _ErrorStr = oDatos.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds the DELETE for a chosen scope; for PorRecepcion it removes every transaction of the
    ''' reception regardless of date, user or type.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
        Dim strSQL As String = "DELETE FROM TransRecepcionTransporte"

        ' PorRecepcion is the only value TipoElimina defines, and the only case handled.
        Select Case TipoEliminacion
            Case TipoElimina.PorRecepcion
                strSQL &= " WHERE IDRecepcionTransporte = '" & _EscapaComillas(IDRecepcionTransporte) & "'"

        End Select
        Return strSQL
    End Function

    ''' <summary>
    ''' Same execution and error copying as the parameterless _Elimina, but with the broader WHERE
    ''' built by _CreaCadenaElimina.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        '-------------------------
        'Inicializando objetos
        Dim oDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        '---------------------------

        '------------------------
        'Crea cadena SQL
        '------------------------
        strSQL = _CreaCadenaElimina(TipoEliminacion)

        'SQL server
        If _EsTransaccion = True Then
            oDatos.EjecutaDB(strSQL, Comando)
        Else
            oDatos.EjecutaDB(strSQL)
        End If

        '------------------------>
        _Err = oDatos.Err()
        _ErrorStr = oDatos.ErrorStr
    End Sub

    ''' <summary>
    ''' Reads live transactions from TransRecepcionTransporte with lookup names joined in; each
    ''' filter below is added only when its field is not Nothing, so an object with nothing set
    ''' returns every row.
    ''' </summary>
    Private Function _Selecciona() As System.Data.DataSet

        '-------------------------
        'Inicializando objetos
        Dim oDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsDatos As DataSet
        '---------------------------
        CadenaOuter()   'Determina la cadena OUTER JOIN que se debe utilizar

        '------------------------
        'Crea cadena SQL
        '------------------------
        strSQL = " SELECT TR.IDRecepcionTransporte, TR.FechaHora, TR.IDUsuario, U.Nombre AS NombreUsuario, TR.IDTipoTransaccion, TTr.Nombre AS NombreTipoTransaccion, "
        ' Column aliases here must match the names read by _AsignaRecepcionTransporte, which takes
        ' its values from the first row of this result.
        strSQL &= " TR.IDBodega, B.Nombre AS NombreBodega, TR.IDCompania, C.Nombre AS NombreCompania, TR.IDTipoRecepcion, TRe.Nombre AS NombreTipoRecepcion, "
        strSQL &= " TR.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, TR.IDEstadoRecepcion, ER.Nombre AS NombreEstadoRecepcion, TR.IDEstadoOperacion, "
        strSQL &= " EO.Nombre AS NombreEstadoOperacion, TR.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TR.IDUnidadTransporte, "
        strSQL &= " UT.Nombre AS NombreUnidadTransporte, TR.IDCitaTransporte, TR.IDAnden, A.Nombre AS NombreAnden, TR.IDAreaCajon, AC.Nombre AS NombreAreaCajon, "
        strSQL &= " TR.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, TR.IDLadoCajon, TR.IDCajon, TR.NombreOperador, TR.Peso, TR.PlacaTractor, TR.PlacaRemolque1, "
        strSQL &= " TR.PlacaRemolque2, TR.NoEcoTractor, TR.NoEcoRemolque1, TR.NoEcoRemolque2, TR.Observacion, TR.Nota1, TR.Nota2"

        ' Inner joins drop any transaction whose user, transaction type, warehouse, company,
        ' reception type, subtype, reception state or operation state has no matching row.
        strSQL &= " FROM TransRecepcionTransporte AS TR INNER JOIN"
        strSQL &= " Usuario AS U ON TR.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL &= " TipoTransaccion AS TTr ON TR.IDTipoTransaccion = TTr.IDTipoTransaccion INNER JOIN"
        strSQL &= " Bodega AS B ON TR.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON TR.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TRe ON TR.IDTipoRecepcion = TRe.IDTipoRecepcion INNER JOIN"
        ' Subtypes are keyed by reception type and subtype together, so both must match.
        strSQL &= " SubtipoRecepcion AS STRec ON TR.IDTipoRecepcion = STRec.IDTipoRecepcion AND TR.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON TR.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        ' Optional lookups use left joins so rows with NULL transport, dock or slot fields still
        ' come back, with NULL names.
        strSQL &= " EstadoOperacion AS EO ON TR.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON TR.IDBodega = A.IDBodega AND TR.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON TR.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON TR.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON TR.IDBodega = AC.IDBodega AND TR.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON TR.IDBodega = PC.IDBodega AND TR.IDAreaCajon = PC.IDAreaCajon AND TR.IDPasilloCajon = PC.IDPasilloCajon"
        ' The always-true condition lets each optional filter below start with AND.
        strSQL &= " WHERE 1 = 1"

        ' An empty IDRecepcionTransporte counts as Nothing for text, so it adds no filter.
        If IDRecepcionTransporte <> Nothing Then
            strSQL &= " AND TR.IDRecepcionTransporte = '" & _EscapaComillas(IDRecepcionTransporte) & "'"
        End If

        ' Numeric filters treat 0 as Nothing, so a real ID of 0 cannot be filtered on.
        If IDTipoTransaccion <> Nothing Then
            strSQL &= " AND TR.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If

        If IDBodega <> Nothing Then
            strSQL &= " AND TR.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            strSQL &= " AND TR.IDCompania = " & IDCompania.ToString
        End If

        ' If either the sort field or the direction is missing, the default order by reception and
        ' then time is used; Or evaluates both sides.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY TR.IDRecepcionTransporte, TR.FechaHora"
        Else
            strSQL &= _CadenaOrdena()
        End If

        'Termina cadena SQL
        '------------------------>
        'SQL server
        If _EsTransaccion = True Then
            ' The result table is always named TransRecepcionTransporte, whichever SQL table was
            ' read.
            dsDatos = oDatos.SeleccionaDB(strSQL, "TransRecepcionTransporte", Comando)
        Else
            dsDatos = oDatos.SeleccionaDB(strSQL, "TransRecepcionTransporte")
        End If
        '------------------------>
        _Err = oDatos.Err()
        _ErrorStr = oDatos.ErrorStr

        Return dsDatos
    End Function

    ''' <summary>
    ''' Reads one transaction from the history table by its full four-part key; unlike _Selecciona,
    ''' none of the filters is optional, so all four fields must be set.
    ''' </summary>
    Private Function _SeleccionaLlave() As System.Data.DataSet
        '------------------------
        'Inicializando objetos
        Dim oDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsDatos As DataSet
        '---------------------------
        '------------------------
        'Crea cadena SQL
        '------------------------
        strSQL = "SELECT  TR.IDRecepcionTransporte, TR.FechaHora, TR.IDUsuario, U.Nombre AS NombreUsuario, TR.IDTipoTransaccion, TTr.Nombre AS NombreTipoTransaccion, "
        strSQL &= " TR.IDBodega, B.Nombre AS NombreBodega, TR.IDCompania, C.Nombre AS NombreCompania, TR.IDTipoRecepcion, TRe.Nombre AS NombreTipoRecepcion, "
        strSQL &= " TR.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, TR.IDEstadoRecepcion, ER.Nombre AS NombreEstadoRecepcion, TR.IDEstadoOperacion, "
        strSQL &= " EO.Nombre AS NombreEstadoOperacion, TR.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TR.IDUnidadTransporte, "
        strSQL &= " UT.Nombre AS NombreUnidadTransporte, TR.IDCitaTransporte, TR.IDAnden, A.Nombre AS NombreAnden, TR.IDAreaCajon, AC.Nombre AS NombreAreaCajon, "
        strSQL &= " TR.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, TR.IDLadoCajon, TR.IDCajon, TR.NombreOperador, TR.Peso, TR.PlacaTractor, TR.PlacaRemolque1, "
        strSQL &= " TR.PlacaRemolque2, TR.NoEcoTractor, TR.NoEcoRemolque1, TR.NoEcoRemolque2, TR.Observacion, TR.Nota1, TR.Nota2"

        ' Reads HistTransRecepcionTransporte, so rows are found here only after CopiaAHistorico
        ' has copied them.
        strSQL &= " FROM HistTransRecepcionTransporte AS TR INNER JOIN"
        strSQL &= " Usuario AS U ON TR.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL &= " TipoTransaccion AS TTr ON TR.IDTipoTransaccion = TTr.IDTipoTransaccion INNER JOIN"
        strSQL &= " Bodega AS B ON TR.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON TR.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TRe ON TR.IDTipoRecepcion = TRe.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON TR.IDTipoRecepcion = STRec.IDTipoRecepcion AND TR.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON TR.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON TR.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON TR.IDBodega = A.IDBodega AND TR.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON TR.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON TR.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON TR.IDBodega = AC.IDBodega AND TR.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON TR.IDBodega = PC.IDBodega AND TR.IDAreaCajon = PC.IDAreaCajon AND TR.IDPasilloCajon = PC.IDPasilloCajon"

        ' All four key values are required together; a FechaHora off by any amount returns an
        ' empty table rather than an error.
        strSQL &= " WHERE TR.IDRecepcionTransporte = '" & _EscapaComillas(IDRecepcionTransporte) & "'"
        strSQL &= " AND TR.FechaHora = " & FormateaFechaHora(FechaHora)
        strSQL &= " AND TR.IDUsuario = '" & _EscapaComillas(IDUsuario) & "'"
        strSQL &= " AND TR.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        'Termina cadena SQL
        '------------------------>
        'SQL server
        If _EsTransaccion = True Then
            dsDatos = oDatos.SeleccionaDB(strSQL, "TransRecepcionTransporte", Comando)
        Else
            dsDatos = oDatos.SeleccionaDB(strSQL, "TransRecepcionTransporte")
        End If
        '------------------------>
        _Err = oDatos.Err()
        _ErrorStr = oDatos.ErrorStr

        Return dsDatos
    End Function

    ''' <summary>
    ''' Searches the history table: the type, warehouse and company filters apply when set, and
    ''' CampoBusca with ValorBusca adds at most one search condition.
    ''' </summary>
    Private Function _SeleccionaBusca() As System.Data.DataSet
        '-------------------------
        'Inicializando objetos
        Dim oDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim dsDatos As DataSet
        '---------------------------

        CadenaOuter() 'Determina la cadena OUTER JOIN que se debe utilizar

        '------------------------
        'Crea cadena SQL
        '------------------------
        strSQL = "SELECT TR.IDRecepcionTransporte, TR.FechaHora, TR.IDUsuario, U.Nombre AS NombreUsuario, TR.IDTipoTransaccion, TTr.Nombre AS NombreTipoTransaccion, "
        ' IDTipoRecepcion is taken from the joined TipoRecepcion row, which equals
        ' TR.IDTipoRecepcion because of the inner join.
        strSQL &= " TR.IDBodega, B.Nombre AS NombreBodega, TR.IDCompania, C.Nombre AS NombreCompania, TRe.IDTipoRecepcion, TRe.Nombre AS NombreTipoRecepcion, "
        strSQL &= " TR.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, TR.IDEstadoRecepcion, ER.Nombre AS NombreEstadoRecepcion, TR.IDEstadoOperacion, "
        strSQL &= " EO.Nombre AS NombreEstadoOperacion, TR.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TR.IDUnidadTransporte, "
        strSQL &= " UT.Nombre AS NombreUnidadTransporte, TR.IDCitaTransporte, TR.IDAnden, A.Nombre AS NombreAnden, TR.IDAreaCajon, AC.Nombre AS NombreAreaCajon, "
        strSQL &= " TR.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, TR.IDLadoCajon, TR.IDCajon, TR.NombreOperador, TR.Peso, TR.PlacaTractor, TR.PlacaRemolque1, "
        strSQL &= " TR.PlacaRemolque2, TR.NoEcoTractor, TR.NoEcoRemolque1, TR.NoEcoRemolque2, TR.Observacion, TR.Nota1, TR.Nota2"

        ' Same joins as _Selecciona, but over the history table.
        strSQL &= " FROM HistTransRecepcionTransporte AS TR INNER JOIN"
        strSQL &= " Usuario AS U ON TR.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL &= " TipoTransaccion AS TTr ON TR.IDTipoTransaccion = TTr.IDTipoTransaccion INNER JOIN"
        strSQL &= " Bodega AS B ON TR.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON TR.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoRecepcion AS TRe ON TR.IDTipoRecepcion = TRe.IDTipoRecepcion INNER JOIN"
        strSQL &= " SubtipoRecepcion AS STRec ON TR.IDTipoRecepcion = STRec.IDTipoRecepcion AND TR.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSQL &= " EstadoRecepcion AS ER ON TR.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSQL &= " EstadoOperacion AS EO ON TR.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSQL &= " Anden AS A ON TR.IDBodega = A.IDBodega AND TR.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSQL &= " TipoTransporte AS TT ON TR.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSQL &= " UnidadTransporte AS UT ON TR.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSQL &= " AreaCajon AS AC ON TR.IDBodega = AC.IDBodega AND TR.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSQL &= " PasilloCajon AS PC ON TR.IDBodega = PC.IDBodega AND TR.IDAreaCajon = PC.IDAreaCajon AND TR.IDPasilloCajon = PC.IDPasilloCajon"

        strSQL &= " WHERE 1 = 1"

        If IDTipoTransaccion <> Nothing Then
            strSQL &= " AND TR.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If

        If IDBodega <> Nothing Then
            strSQL &= " AND TR.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            strSQL &= " AND TR.IDCompania = " & IDCompania.ToString
        End If


        ' CampoBusca is compared against the names _ComboSeleccion returns; any other value,
        ' including Nothing, adds no search condition.
        Select Case CampoBusca

            Case "IDRecepcionTransporte"
                ' Text searches are prefix matches, e.g. ValorBusca "RT01" becomes LIKE 'RT01%'; %
                ' or _ typed in ValorBusca keep their wildcard meaning.
                strSQL &= " AND TR.IDRecepcionTransporte LIKE '" & _EscapaComillas(ValorBusca) & "%'"

            Case "IDTipoRecepcion"
                ' Val reads the leading number, so "12abc" searches for 12 and non-numeric text
                ' searches for 0.
                strSQL &= " AND TR.IDTipoRecepcion =" & Val(ValorBusca).ToString

            Case "TipoRecepcion"
                ' Searches by the reception type's name from the joined table rather than by its
                ' ID.
                strSQL &= " AND TRe.Nombre LIKE '" & _EscapaComillas(ValorBusca) & "%'"

            Case "IDCitaTransporte"
                strSQL &= " AND TR.IDCitaTransporte LIKE '" & _EscapaComillas(ValorBusca) & "%'"

            Case "PlacaTractor"
                strSQL &= " AND TR.PlacaTractor LIKE '" & _EscapaComillas(ValorBusca) & "%'"

            Case "NoEcoTractor"
                strSQL &= " AND TR.NoEcoTractor LIKE '" & _EscapaComillas(ValorBusca) & "%'"

        End Select

        ' Same default ordering rule as in _Selecciona.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY TR.IDRecepcionTransporte, TR.FechaHora"
        Else
            strSQL &= _CadenaOrdena()
        End If

        'Termina cadena SQL
        '------------------------>
        'SQL server
        If _EsTransaccion = True Then
            dsDatos = oDatos.SeleccionaDB(strSQL, "TransRecepcionTransporte", Comando)
        Else
            dsDatos = oDatos.SeleccionaDB(strSQL, "TransRecepcionTransporte")
        End If
        '------------------------>
        _Err = oDatos.Err()
        _ErrorStr = oDatos.ErrorStr

        Return dsDatos
    End Function

#End Region


#Region "Metodos Logicos"
    '=========================================================================================
    '   Subrutinas Logicas de la clase
    '=========================================================================================

    Public Enum OpcionConsulta
        ''' <summary>
        ''' Selects _SeleccionaLlave, which reads history by the full key.
        ''' </summary>
        SeleccionaLlave
        ''' <summary>
        ''' Selects _Selecciona, which reads live rows filtered by whichever fields are set.
        ''' </summary>
        SeleccionaXTipoTransaccion
    End Enum

    ''' <summary>
    ''' Member order matches the comma list passed to _ComboBusqueda, so positions 0 to 5 map onto
    ''' these members in _ComboSeleccion.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRecepcionTransporte
        IDTipoRecepcion
        TipoRecepcion
        IDCitaTransporte
        PlacasTractor
        NoEcoTractor
    End Enum

    ''' <summary>
    ''' Scopes for Elimina(TipoElimina); each value needs its own case in _CreaCadenaElimina.
    ''' </summary>
    Public Enum TipoElimina
        PorRecepcion
    End Enum

    ''' <summary>
    ''' Loads the object from the first row only; callers must ensure the table has at least one
    ''' row, as _SeleccionaProceso does.
    ''' </summary>
    Private Sub _AsignaRecepcionTransporte(ByVal TablaDatos As DataTable)
        ' Columns from inner joins are read directly, since the query guarantees them; the
        ' optional ones below are checked for DBNull first.
        IDRecepcionTransporte = TablaDatos.Rows(0)("IDRecepcionTransporte")
        FechaHora = TablaDatos.Rows(0)("FechaHora")
        IDUsuario = TablaDatos.Rows(0)("IDUsuario")
        _NombreUsuario = TablaDatos.Rows(0)("NombreUsuario")
        IDTipoTransaccion = TablaDatos.Rows(0)("IDTipoTransaccion")
        _NombreTipoTransaccion = TablaDatos.Rows(0)("NombreTipoTransaccion")
        IDBodega = TablaDatos.Rows(0)("IDBodega")
        _NombreBodega = TablaDatos.Rows(0)("NombreBodega")
        IDCompania = TablaDatos.Rows(0)("IDCompania")
        _NombreCompania = TablaDatos.Rows(0)("NombreCompania")
        IDTipoRecepcion = TablaDatos.Rows(0)("IDTipoRecepcion")
        _NombreTipoRecepcion = TablaDatos.Rows(0)("NombreTipoRecepcion")
        ' The column is aliased IDSubtipoRecepcion; DataTable column lookup is case-insensitive
        ' when no exact match exists, so this name still resolves.
        IDSubTipoRecepcion = TablaDatos.Rows(0)("IDSubTipoRecepcion")
        _NombreSubtipoRecepcion = TablaDatos.Rows(0)("NombreSubtipoRecepcion")
        IDEstadoRecepcion = TablaDatos.Rows(0)("IDEstadoRecepcion")
        _NombreEstadoRecepcion = TablaDatos.Rows(0)("NombreEstadoRecepcion")
        IDEstadoOperacion = TablaDatos.Rows(0)("IDEstadoOperacion")
        _NombreEstadoOperacion = TablaDatos.Rows(0)("NombreEstadoOperacion")
        ' A DBNull becomes Nothing, which the property turns into its type's default, so a NULL
        ' numeric ID reads back as 0 and is written as NULL again by _CadenaAgrega.
        IDTipoTransporte = IIf(TablaDatos.Rows(0).IsNull("IDTipoTransporte"), Nothing, TablaDatos.Rows(0)("IDTipoTransporte"))
        _NombreTipoTransporte = IIf(TablaDatos.Rows(0).IsNull("NombreTipoTransporte"), Nothing, TablaDatos.Rows(0)("NombreTipoTransporte"))
        IDUnidadTransporte = IIf(TablaDatos.Rows(0).IsNull("IDUnidadTransporte"), Nothing, TablaDatos.Rows(0)("IDUnidadTransporte"))
        _NombreUnidadTransporte = IIf(TablaDatos.Rows(0).IsNull("NombreUnidadTransporte"), Nothing, TablaDatos.Rows(0)("NombreUnidadTransporte"))
        IDCitaTransporte = IIf(TablaDatos.Rows(0).IsNull("IDCitaTransporte"), Nothing, TablaDatos.Rows(0)("IDCitaTransporte"))
        IDAnden = IIf(TablaDatos.Rows(0).IsNull("IDAnden"), Nothing, TablaDatos.Rows(0)("IDAnden"))
        _NombreAnden = IIf(TablaDatos.Rows(0).IsNull("NombreAnden"), Nothing, TablaDatos.Rows(0)("NombreAnden"))
        IDAreaCajon = IIf(TablaDatos.Rows(0).IsNull("IDAreaCajon"), Nothing, TablaDatos.Rows(0)("IDAreaCajon"))
        _NombreAreaCajon = IIf(TablaDatos.Rows(0).IsNull("NombreAreaCajon"), Nothing, TablaDatos.Rows(0)("NombreAreaCajon"))
        IDPasilloCajon = IIf(TablaDatos.Rows(0).IsNull("IDPasilloCajon"), Nothing, TablaDatos.Rows(0)("IDPasilloCajon"))
        _NombrePasilloCajon = IIf(TablaDatos.Rows(0).IsNull("NombrePasilloCajon"), Nothing, TablaDatos.Rows(0)("NombrePasilloCajon"))
        IDLadoCajon = IIf(TablaDatos.Rows(0).IsNull("IDLadoCajon"), Nothing, TablaDatos.Rows(0)("IDLadoCajon"))
        IDCajon = IIf(TablaDatos.Rows(0).IsNull("IDCajon"), Nothing, TablaDatos.Rows(0)("IDCajon"))
        NombreOperador = IIf(TablaDatos.Rows(0).IsNull("NombreOperador"), Nothing, TablaDatos.Rows(0)("NombreOperador"))
        Peso = IIf(TablaDatos.Rows(0).IsNull("Peso"), Nothing, TablaDatos.Rows(0)("Peso"))
        PlacaTractor = IIf(TablaDatos.Rows(0).IsNull("PlacaTractor"), Nothing, TablaDatos.Rows(0)("PlacaTractor"))
        PlacaRemolque1 = IIf(TablaDatos.Rows(0).IsNull("PlacaRemolque1"), Nothing, TablaDatos.Rows(0)("PlacaRemolque1"))
        PlacaRemolque2 = IIf(TablaDatos.Rows(0).IsNull("PlacaRemolque2"), Nothing, TablaDatos.Rows(0)("PlacaRemolque2"))
        NoEcoTractor = IIf(TablaDatos.Rows(0).IsNull("NoEcoTractor"), Nothing, TablaDatos.Rows(0)("NoEcoTractor"))
        NoEcoRemolque1 = IIf(TablaDatos.Rows(0).IsNull("NoEcoRemolque1"), Nothing, TablaDatos.Rows(0)("NoEcoRemolque1"))
        NoEcoRemolque2 = IIf(TablaDatos.Rows(0).IsNull("NoEcoRemolque2"), Nothing, TablaDatos.Rows(0)("NoEcoRemolque2"))
        Observacion = IIf(TablaDatos.Rows(0).IsNull("Observacion"), Nothing, TablaDatos.Rows(0)("Observacion"))
        Nota1 = IIf(TablaDatos.Rows(0).IsNull("Nota1"), Nothing, TablaDatos.Rows(0)("Nota1"))
        Nota2 = IIf(TablaDatos.Rows(0).IsNull("Nota2"), Nothing, TablaDatos.Rows(0)("Nota2"))

    End Sub

    ''' <summary>
    ''' Runs the chosen query and, if it returns rows, loads the first one into this object; an
    ''' empty result is turned into an error with a message naming the IDs used.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)

        Dim dsDatos As DataSet
        Dim dtDatos As DataTable

        Select OpcionConsulta

            Case OpcionConsulta.SeleccionaLlave
                dsDatos = _SeleccionaLlave()

            Case OpcionConsulta.SeleccionaXTipoTransaccion
                dsDatos = _Selecciona()

        End Select

        ' _Err holds False when the query succeeded, so the table is read only after a successful
        ' query.
        If _Err = Nothing Then
            dtDatos = dsDatos.Tables(0)

            ' With several matching rows, only the first is loaded; for SeleccionaXTipoTransaccion
            ' with the default order that is the earliest FechaHora of the first reception.
            If dtDatos.Rows.Count > 0 Then
                _AsignaRecepcionTransporte(dtDatos)
            Else
                ' No rows is reported through the same _Err and _ErrorStr as a database failure,
                ' so callers can't tell the two apart by the flag alone.
                _Err = True

                Select OpcionConsulta
                    Case OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para el IDRecepcionTransporte " & IDRecepcionTransporte
                    Case OpcionConsulta.SeleccionaXTipoTransaccion
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para el IDRecepcionTransporte, IDTipoTransaccion " & IDRecepcionTransporte & "," & IDTipoTransaccion.ToString
                End Select

            End If

        End If

        ' The DataSet and its table are disposed here once the values have been copied into this
        ' object's properties.
        If Not (dsDatos Is Nothing) Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        If Not (dtDatos Is Nothing) Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Converts a TipoBusqueda position into the CampoBusca value that _SeleccionaBusca recognises,
    ''' e.g. 4 (PlacasTractor) returns the column name "PlacaTractor".
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim NombreCampo As String
        Select Case Seleccion
            Case TipoBusqueda.IDRecepcionTransporte
                NombreCampo = "IDRecepcionTransporte"

            Case TipoBusqueda.IDTipoRecepcion
                NombreCampo = "IDTipoRecepcion"

            Case TipoBusqueda.TipoRecepcion
                NombreCampo = "TipoRecepcion"
            Case TipoBusqueda.IDCitaTransporte
                NombreCampo = "IDCitaTransporte"

            Case TipoBusqueda.PlacasTractor
                NombreCampo = "PlacaTractor"

            Case TipoBusqueda.NoEcoTractor
                NombreCampo = "NoEcoTractor"

        End Select
        ' A Seleccion outside 0 to 5 matches no case and returns Nothing, which then adds no
        ' search condition in _SeleccionaBusca.
        Return NombreCampo
    End Function
#End Region

    ''' <summary>
    ''' Copies every reception field except the transaction key fields FechaHora, IDUsuario and
    ''' IDTipoTransaccion, which the caller must set before Agrega.
    ''' </summary>
    Private Sub _CopiaRecepcion(ByVal _RecepcionTransporte As RecepcionTransporte_Class)
        IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        IDBodega = _RecepcionTransporte.IDBodega
        IDCompania = _RecepcionTransporte.IDCompania
        IDTipoRecepcion = _RecepcionTransporte.IDTipoRecepcion
        IDSubTipoRecepcion = _RecepcionTransporte.IDSubTipoRecepcion
        IDEstadoRecepcion = _RecepcionTransporte.IDEstadoRecepcion
        IDEstadoOperacion = _RecepcionTransporte.IDEstadoOperacion
        IDTipoTransporte = _RecepcionTransporte.IDTipoTransporte
        IDUnidadTransporte = _RecepcionTransporte.IDUnidadTransporte
        IDCitaTransporte = _RecepcionTransporte.IDCitaTransporte
        IDAnden = _RecepcionTransporte.IDAnden
        IDAreaCajon = _RecepcionTransporte.IDAreaCajon
        IDPasilloCajon = _RecepcionTransporte.IDPasilloCajon
        IDLadoCajon = _RecepcionTransporte.IDLadoCajon
        IDCajon = _RecepcionTransporte.IDCajon
        NombreOperador = _RecepcionTransporte.NombreOperador
        Peso = _RecepcionTransporte.Peso
        PlacaTractor = _RecepcionTransporte.PlacaTractor
        PlacaRemolque1 = _RecepcionTransporte.PlacaRemolque1
        PlacaRemolque2 = _RecepcionTransporte.PlacaRemolque2
        NoEcoTractor = _RecepcionTransporte.NoEcoTractor
        NoEcoRemolque1 = _RecepcionTransporte.NoEcoRemolque1
        NoEcoRemolque2 = _RecepcionTransporte.NoEcoRemolque2
        Observacion = _RecepcionTransporte.Observacion
        Nota1 = _RecepcionTransporte.Nota1
        Nota2 = _RecepcionTransporte.Nota2
    End Sub
    ''' <summary>
    ''' Copies every live transaction row of the current IDRecepcionTransporte into the history
    ''' table with an INSERT ... SELECT; only IDRecepcionTransporte needs to be set.
    ''' </summary>
    Private Sub _CopiaAHistorico()
        Dim oDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' The target column list and the SELECT column list must stay in the same order, column
        ' for column.
        strSQL = "INSERT INTO HistTransRecepcionTransporte(IDRecepcionTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        strSQL &= " IDTipoRecepcion, IDSubtipoRecepcion, IDEstadoRecepcion, IDEstadoOperacion, IDTipoTransporte,"
        strSQL &= " IDUnidadTransporte, IDCitaTransporte, IDAnden, IDAreaCajon, IDPasilloCajon, IDLadoCajon,"
        strSQL &= " IDCajon, NombreOperador, Peso, PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        strSQL &= " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2)"


        strSQL &= " SELECT IDRecepcionTransporte, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania,"
        strSQL &= " IDTipoRecepcion, IDSubtipoRecepcion, IDEstadoRecepcion, IDEstadoOperacion, IDTipoTransporte,"
        strSQL &= " IDUnidadTransporte, IDCitaTransporte, IDAnden, IDAreaCajon, IDPasilloCajon, IDLadoCajon,"
        strSQL &= " IDCajon, NombreOperador, Peso, PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor,"
        strSQL &= " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2"


        strSQL &= " FROM TransRecepcionTransporte"
        ' Calling this twice for the same reception inserts its rows into history twice.
        strSQL &= " WHERE IDRecepcionTransporte = '" & _EscapaComillas(IDRecepcionTransporte) & "'"

        'SQL server
        If _EsTransaccion = True Then
            oDatos.EjecutaDB(strSQL, Comando)
        Else
            oDatos.EjecutaDB(strSQL)
        End If
        _Err = oDatos.Err()
        _ErrorStr = oDatos.ErrorStr
    End Sub

#Region "Metodos Shared - Logicos, Generador y Log"
    '=========================================================================================
    '   Metodos publicos de la clase
    '=========================================================================================
    Public Shadows Sub Agrega()
        ' Shadows hides the base member of the same name, so a call made through a
        ' RecepcionTransporteGenerica_Class reference runs the base version, not this one.
        _Agrega()
    End Sub
    Public Shadows Sub Elimina()
        ' Removes one transaction by its full key.
        _Elimina()
    End Sub
    Public Shadows Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        ' Removes all transactions in the given scope, e.g. every one of the reception for
        ' PorRecepcion.
        _Elimina(TipoEliminacion)
    End Sub


    Public Shadows Function Selecciona() As System.Data.DataSet
        ' Returns the live rows; the object's properties are not changed.
        Return _Selecciona()
    End Function

    Public Overloads Function SeleccionaLlave() As System.Data.DataSet
        ' Returns the history row for the full key without loading it; use SeleccionaProceso to
        ' load it into the properties.
        Return _SeleccionaLlave()
    End Function

    Public Shadows Function SeleccionaBusca() As System.Data.DataSet
        ' CampoBusca and ValorBusca must be set first, usually from ComboSeleccion's result and
        ' the user's text.
        Return _SeleccionaBusca()
    End Function

    Public Shadows Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        ' After this call, check _Err before reading the properties, since on failure they keep
        ' their previous values.
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names here are listed in the same order as TipoBusqueda's members.
        _ComboBusqueda("IDRecepcionTransporte, IDTipoRecepcion, TipoRecepcion, IDCitaTransporte, PlacasTractor, NoEcoTractor", ddlBusqueda)
    End Sub
    Public Shadows Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Maps a TipoBusqueda position to the CampoBusca value that SeleccionaBusca handles.
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Shadows Sub CopiaRecepcion(ByVal _RecepcionTransporte As RecepcionTransporte_Class)
        ' Sets only the reception fields, not the transaction key fields.
        _CopiaRecepcion(_RecepcionTransporte)
    End Sub
    Public Shadows Sub CopiaAHistorico()
        ' Reads the live table, so it must run before the rows are removed from
        ' TransRecepcionTransporte for the copy to include them.
        _CopiaAHistorico()
    End Sub

#End Region
End Class
