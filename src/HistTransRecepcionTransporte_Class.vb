''' <summary>
''' Keeps a history of transport-reception transactions in the HistTransRecepcionTransporte table,
''' building SQL text from this object's properties (most inherited from
''' RecepcionTransporteGenerica_Class) and handing it to the late-bound helper returned by
''' TipoDB("strConnSQL"). Each public method only forwards to a private worker; every worker builds
''' its statement, runs it either inside the caller's command (once Comando has been set) or on its
''' own, and then copies the helper's Err and ErrorStr into _Err and _ErrorStr for the caller to
''' check. Agrega, the plain Elimina and SeleccionaLlave need the four-part key
''' (IDRecepcionTransporte, FechaHora, IDUsuario, IDTipoTransaccion) set first. Selecciona and
''' SeleccionaBusca instead add only the filters whose values differ from the type's default.
''' SeleccionaProceso runs one of two queries and loads the first returned row back into the
''' properties.
''' </summary>
Public Class HistTransRecepcionTransporte_Class
    Inherits RecepcionTransporteGenerica_Class
    ''' <summary>
    ''' Opaque command object passed through unchanged as the extra argument of EjecutaDB and
    ''' SeleccionaDB.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Only the Comando setter changes this flag and nothing resets it, so after the first
    ''' assignment every later statement on this object goes through the Comando overloads.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _FechaHora As Date
    Private _IDUsuario As String
    Private _NombreUsuario As String
    ''' <summary>
    ''' Filled only by _AsignaRecepcionTransporte from the joined user name column.
    ''' </summary>
    Private _IDTipoTransaccion As Integer
    ''' <summary>
    ''' Filled only by _AsignaRecepcionTransporte from the joined transaction-type name column.
    ''' </summary>
    Private _NombreTipoTransaccion As String
    ''' <summary>
    ''' Chooses the query _SeleccionaProceso runs: SeleccionaLlave matches the exact four-part key,
    ''' while SeleccionaXTipoTransaccion uses _Selecciona's optional filters and may match several
    ''' rows.
    ''' </summary>
    Enum OpcionConsulta
        SeleccionaLlave
        SeleccionaXTipoTransaccion
    End Enum

    ''' <summary>
    ''' PorCita builds a delete filtered only by IDRecepcionTransporte, so it removes every history
    ''' row of that reception whatever its date, user or transaction type.
    ''' </summary>
    Enum TipoElimina
        PorCita
    End Enum

    ''' <summary>
    ''' Ordinals 0 to 5 are what _ComboSeleccion receives; each maps to a CampoBusca name that
    ''' _SeleccionaBusca recognizes, with PlacasTractor mapping to PlacaTractor.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRecepcionTransporte
        IDTipoRecepcion
        TipoRecepcion
        IDCitaTransporte
        PlacasTractor
        NoEcoTractor
    End Enum

    Public Property Comando() As Object
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment, even Nothing, switches the object to the Comando path for the rest
            ' of its life.
            _EsTransaccion = True
        End Set
        Get
            Comando = _Comando
        End Get
    End Property

    ''' <summary>
    ''' Part of the key used by the plain Elimina and by SeleccionaLlave; it is written through
    ''' FormateaFechaHora and compared with equality, so it must hold the same value that was
    ''' stored.
    ''' </summary>
    Public Property FechaHora() As Date
        Get
            FechaHora = _FechaHora
        End Get
        Set(ByVal value As Date)
            _FechaHora = value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    ''' <summary>
    ''' In _Selecciona and _SeleccionaBusca a value of 0 means "no filter", because an Integer
    ''' compared with Nothing is compared with 0; the insert and key-based delete always write it
    ''' literally.
    ''' </summary>
    Public Property IDTipoTransaccion() As Integer
        Get
            IDTipoTransaccion = _IDTipoTransaccion
        End Get
        Set(ByVal value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles every single quote so the value stays inside one SQL string literal, e.g. O'Hara
    ''' becomes O''Hara; other characters pass through, so % and _ in a search value still act as
    ''' LIKE wildcards.
    ''' </summary>
    Private Function _EscapaTexto(ByVal Valor As String) As String
        _EscapaTexto = Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from CampoOrdena and TipoOrdena. Each dot-separated part is
    ''' trimmed, stripped of outer brackets, has inner ] doubled and is re-bracketed; the direction
    ''' is DESC only when TipoOrdena starts with DESC in any case. Example: CampoOrdena "
    ''' HTR.FechaHora", TipoOrdena "desc" gives " ORDER BY [HTR].[FechaHora] DESC".
    ''' </summary>
    Private Function _CadenaOrdena() As String
        Dim Partes() As String = CStr(CampoOrdena).Split("."c)
        For i As Integer = 0 To Partes.Length - 1
            ' Example: a part "x]y" becomes "[x]]y]", and "[Nombre]" becomes "[Nombre]" rather
            ' than "[[Nombre]]".
            Partes(i) = "[" & Partes(i).Trim().Trim("["c, "]"c).Replace("]", "]]") & "]"
        Next
        ' Any other text, including empty, "ASC" or "abc", yields ASC.
        Dim Direccion As String = If(CStr(TipoOrdena).Trim().ToUpper().StartsWith("DESC"), "DESC", "ASC")
        _CadenaOrdena = " ORDER BY " & String.Join(".", Partes) & " " & Direccion
    End Function

    'Agrega un elemento a la base de datos
    Private Sub _Agrega()
        Dim objABCCatalogos As Object, strSql As String 'Declara variables

        ' The helper is typed Object, so EjecutaDB, Err and ErrorStr are resolved by late binding
        ' at run time.
        objABCCatalogos = TipoDB("strConnSQL")
        strSql = "INSERT INTO HistTransRecepcionTransporte(IDRecepcionTransporte, FechaHora, IDUsuario," _
                & " IDTipoTransaccion, IDBodega, IDCompania, IDTipoRecepcion, IDSubtipoRecepcion," _
                & " IDEstadoRecepcion, IDEstadoOperacion, IDTipoTransporte, IDUnidadTransporte," _
                & " IDCitaTransporte, IDAnden, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon," _
                & " NombreOperador, Peso, PlacaTractor, PlacaRemolque1, PlacaRemolque2, NoEcoTractor," _
                & " NoEcoRemolque1, NoEcoRemolque2, Observacion, Nota1, Nota2)"
        ' IDTipoTransporte and IDUnidadTransporte become NULL when 0. The other optional fields
        ' become NULL when they equal Nothing, which for numbers means zero and for strings means
        ' Nothing or "", so an empty plate or a weight of 0 is stored as NULL. Text values are
        ' quoted and escaped, and Peso uses the invariant culture so 1234.5 is written with a dot
        ' whatever the machine's locale. The mandatory IDs are always written as numbers, even 0.
        strSql = strSql & " VALUES('" & _EscapaTexto(IDRecepcionTransporte) & "'," & FormateaFechaHora(FechaHora) & ",'" & _EscapaTexto(IDUsuario) & "'," & IDTipoTransaccion.ToString & "," & IDBodega.ToString & "," & IDCompania.ToString & "," & IDTipoRecepcion.ToString & "," & IDSubTipoRecepcion.ToString & "," & IDEstadoRecepcion.ToString & "," & IDEstadoOperacion.ToString & "," & IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString) & "," & IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString) & "," & IIf(IDCitaTransporte = Nothing, "NULL", "'" & _EscapaTexto(IDCitaTransporte) & "'") & "," & IIf(IDAnden = Nothing, "NULL", IDAnden.ToString) & "," & IIf(IDAreaCajon = Nothing, "NULL", IDAreaCajon.ToString) & "," & IIf(IDPasilloCajon = Nothing, "NULL", "'" & _EscapaTexto(IDPasilloCajon) & "'") & "," & IIf(IDLadoCajon = Nothing, "NULL", IDLadoCajon.ToString) & "," & IIf(IDCajon = Nothing, "NULL", IDCajon.ToString) & "," & IIf(NombreOperador = Nothing, "NULL", "'" & _EscapaTexto(NombreOperador) & "'") & "," & IIf(Peso = Nothing, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & IIf(PlacaTractor = Nothing, "NULL", "'" & _EscapaTexto(PlacaTractor) & "'") & "," & IIf(PlacaRemolque1 = Nothing, "NULL", "'" & _EscapaTexto(PlacaRemolque1) & "'") & "," & IIf(PlacaRemolque2 = Nothing, "NULL", "'" & _EscapaTexto(PlacaRemolque2) & "'") & "," & IIf(NoEcoTractor = Nothing, "NULL", "'" & _EscapaTexto(NoEcoTractor) & "'") & "," & IIf(NoEcoRemolque1 = Nothing, "NULL", "'" & _EscapaTexto(NoEcoRemolque1) & "'") & "," & IIf(NoEcoRemolque2 = Nothing, "NULL", "'" & _EscapaTexto(NoEcoRemolque2) & "'") & "," & IIf(Observacion = Nothing, "NULL", "'" & _EscapaTexto(Observacion) & "'") & "," & IIf(Nota1 = Nothing, "NULL", "'" & _EscapaTexto(Nota1) & "'") & "," & IIf(Nota2 = Nothing, "NULL", "'" & _EscapaTexto(Nota2) & "'") & ")"

        ' The same branch appears in every worker: with a Comando the statement joins the caller's
        ' command, otherwise the helper runs it alone.
        If _EsTransaccion Then
            objABCCatalogos.EjecutaDB(strSql, Comando)
        Else
            objABCCatalogos.EjecutaDB(strSql)
        End If

        ' Copied after each call so the caller sees only the outcome of the latest statement.
        _Err = objABCCatalogos.Err
        _ErrorStr = objABCCatalogos.ErrorStr
    End Sub

    'Elimina un elemento de la base de datos
    Private Sub _Elimina()
        Dim objABCCatalogos As Object, strSql As String 'Declara variables

        objABCCatalogos = TipoDB("strConnSQL")
        'Arma cadena para eliminar de la base de datos
        strSql = "DELETE FROM HistTransRecepcionTransporte"
        strSql = strSql & " WHERE IDRecepcionTransporte = '" & _EscapaTexto(IDRecepcionTransporte) & "'"
        strSql = strSql & " AND FechaHora = " & FormateaFechaHora(FechaHora)
        strSql = strSql & " AND IDUsuario = '" & _EscapaTexto(IDUsuario) & "'"
        strSql = strSql & " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            objABCCatalogos.EjecutaDB(strSql, Comando)
        Else
            objABCCatalogos.EjecutaDB(strSql)
        End If

        _Err = objABCCatalogos.Err
        _ErrorStr = objABCCatalogos.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns the DELETE text as Object. Only PorCita adds a WHERE clause; a new TipoElimina value
    ''' needs its own Case, because otherwise the bare DELETE with no filter is returned.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina) As Object
        _CreaCadenaElimina = "DELETE FROM HistTransRecepcionTransporte"
        Select Case TipoEliminacion
            Case TipoElimina.PorCita
                _CreaCadenaElimina = _CreaCadenaElimina & " WHERE IDRecepcionTransporte = '" & _EscapaTexto(IDRecepcionTransporte) & "'"
        End Select

    End Function

    'Elimina un elemento de la base de datos
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim objABCCatalogos As Object, strSql As String 'Declara variables

        objABCCatalogos = TipoDB("strConnSQL")
        'Arma cadena para eliminar de la base de datos
        strSql = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion Then
            objABCCatalogos.EjecutaDB(strSql, Comando)
        Else
            objABCCatalogos.EjecutaDB(strSql)
        End If

        _Err = objABCCatalogos.Err
        _ErrorStr = objABCCatalogos.ErrorStr
    End Sub

    'Devuelve un DataSet con todos los elementos dee la base de datos
    Private Function _Selecciona() As DataSet
        Dim objABCCatalogos As Object, strSql As String 'Declara variables

        objABCCatalogos = TipoDB("strConnSQL")
        strSql = "SELECT  HTR.IDRecepcionTransporte, HTR.FechaHora, HTR.IDUsuario, U.Nombre AS NombreUsuario, HTR.IDTipoTransaccion, TTr.Nombre AS NombreTipoTransaccion, "
        strSql = strSql & " HTR.IDBodega, B.Nombre AS NombreBodega, HTR.IDCompania, C.Nombre AS NombreCompania, HTR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSql = strSql & " HTR.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, HTR.IDEstadoRecepcion, ER.Nombre AS NombreEstadoRecepcion, HTR.IDEstadoOperacion, "
        strSql = strSql & " EO.Nombre AS NombreEstadoOperacion, HTR.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, HTR.IDUnidadTransporte, "
        strSql = strSql & " UT.Nombre AS NombreUnidadTransporte, HTR.IDCitaTransporte, HTR.IDAnden, A.Nombre AS NombreAnden, HTR.IDAreaCajon, AC.Nombre AS NombreAreaCajon, "
        strSql = strSql & " HTR.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, HTR.IDLadoCajon, HTR.IDCajon, HTR.NombreOperador, HTR.Peso, HTR.PlacaTractor, HTR.PlacaRemolque1, "
        strSql = strSql & " HTR.PlacaRemolque2, HTR.NoEcoTractor, HTR.NoEcoRemolque1, HTR.NoEcoRemolque2, HTR.Observacion, HTR.Nota1, HTR.Nota2"
        strSql = strSql & " FROM HistTransRecepcionTransporte AS HTR INNER JOIN"
        strSql = strSql & " Usuario AS U ON HTR.IDUsuario = U.IDUsuario INNER JOIN"
        strSql = strSql & " TipoTransaccion AS TTr ON HTR.IDTipoTransaccion = TTr.IDTipoTransaccion INNER JOIN"
        strSql = strSql & " Bodega AS B ON HTR.IDBodega = B.IDBodega INNER JOIN"
        strSql = strSql & " Compania AS C ON HTR.IDCompania = C.IDCompania INNER JOIN"
        strSql = strSql & " TipoRecepcion AS TR ON HTR.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSql = strSql & " SubtipoRecepcion AS STRec ON HTR.IDTipoRecepcion = STRec.IDTipoRecepcion AND HTR.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSql = strSql & " EstadoRecepcion AS ER ON HTR.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSql = strSql & " EstadoOperacion AS EO ON HTR.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSql = strSql & " Anden AS A ON HTR.IDBodega = A.IDBodega AND HTR.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSql = strSql & " TipoTransporte AS TT ON HTR.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSql = strSql & " UnidadTransporte AS UT ON HTR.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSql = strSql & " AreaCajon AS AC ON HTR.IDBodega = AC.IDBodega AND HTR.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSql = strSql & " PasilloCajon AS PC ON HTR.IDBodega = PC.IDBodega AND HTR.IDAreaCajon = PC.IDAreaCajon AND HTR.IDPasilloCajon = PC.IDPasilloCajon"

        ' An always-true base so each optional filter below can start with AND.
        strSql = strSql & " WHERE 1 = 1"
        ' Nothing or "" skips this filter, so with no reception set the query spans all
        ' receptions.
        If IDRecepcionTransporte <> Nothing Then
            strSql = strSql & " AND HTR.IDRecepcionTransporte = '" & _EscapaTexto(IDRecepcionTransporte) & "'"
        End If

        If IDTipoTransaccion <> Nothing Then
            strSql = strSql & " AND HTR.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If

        ' IDBodega and IDCompania of 0 add no filter.
        If IDBodega <> Nothing Then
            strSql = strSql & " AND HTR.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            strSql = strSql & " AND HTR.IDCompania = " & IDCompania.ToString
        End If

        ' If either CampoOrdena or TipoOrdena is unset, the fixed order by reception then date is
        ' used instead of _CadenaOrdena.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSql = strSql & " ORDER BY HTR.IDRecepcionTransporte, HTR.FechaHora"
        Else
            strSql = strSql & _CadenaOrdena()
        End If

        If _EsTransaccion Then
            _Selecciona = objABCCatalogos.SeleccionaDB(strSql, "HistTransRecepcionTransporte", Comando)
        Else
            _Selecciona = objABCCatalogos.SeleccionaDB(strSql, "HistTransRecepcionTransporte")
        End If

        _Err = objABCCatalogos.Err
        _ErrorStr = objABCCatalogos.ErrorStr
    End Function

    'Seleccion la llave primaria en la base de datos
    Private Function _SeleccionaLlave() As DataSet
        Dim objABCCatalogos As Object, strSql As String 'Declara variables

        objABCCatalogos = TipoDB("strConnSQL")

        CadenaOuter()
        strSql = "SELECT  HTR.IDRecepcionTransporte, HTR.FechaHora, HTR.IDUsuario, U.Nombre AS NombreUsuario, HTR.IDTipoTransaccion, TTr.Nombre AS NombreTipoTransaccion, "
        strSql = strSql & " HTR.IDBodega, B.Nombre AS NombreBodega, HTR.IDCompania, C.Nombre AS NombreCompania, HTR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSql = strSql & " HTR.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, HTR.IDEstadoRecepcion, ER.Nombre AS NombreEstadoRecepcion, HTR.IDEstadoOperacion, "
        strSql = strSql & " EO.Nombre AS NombreEstadoOperacion, HTR.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, HTR.IDUnidadTransporte, "
        strSql = strSql & " UT.Nombre AS NombreUnidadTransporte, HTR.IDCitaTransporte, HTR.IDAnden, A.Nombre AS NombreAnden, HTR.IDAreaCajon, AC.Nombre AS NombreAreaCajon, "
        strSql = strSql & " HTR.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, HTR.IDLadoCajon, HTR.IDCajon, HTR.NombreOperador, HTR.Peso, HTR.PlacaTractor, HTR.PlacaRemolque1, "
        strSql = strSql & " HTR.PlacaRemolque2, HTR.NoEcoTractor, HTR.NoEcoRemolque1, HTR.NoEcoRemolque2, HTR.Observacion, HTR.Nota1, HTR.Nota2"
        strSql = strSql & " FROM HistTransRecepcionTransporte AS HTR INNER JOIN"
        strSql = strSql & " Usuario AS U ON HTR.IDUsuario = U.IDUsuario INNER JOIN"
        strSql = strSql & " TipoTransaccion AS TTr ON HTR.IDTipoTransaccion = TTr.IDTipoTransaccion INNER JOIN"
        strSql = strSql & " Bodega AS B ON HTR.IDBodega = B.IDBodega INNER JOIN"
        strSql = strSql & " Compania AS C ON HTR.IDCompania = C.IDCompania INNER JOIN"
        strSql = strSql & " TipoRecepcion AS TR ON HTR.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSql = strSql & " SubtipoRecepcion AS STRec ON HTR.IDTipoRecepcion = STRec.IDTipoRecepcion AND HTR.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSql = strSql & " EstadoRecepcion AS ER ON HTR.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSql = strSql & " EstadoOperacion AS EO ON HTR.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSql = strSql & " Anden AS A ON HTR.IDBodega = A.IDBodega AND HTR.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSql = strSql & " TipoTransporte AS TT ON HTR.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSql = strSql & " UnidadTransporte AS UT ON HTR.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSql = strSql & " AreaCajon AS AC ON HTR.IDBodega = AC.IDBodega AND HTR.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSql = strSql & " PasilloCajon AS PC ON HTR.IDBodega = PC.IDBodega AND HTR.IDAreaCajon = PC.IDAreaCajon AND HTR.IDPasilloCajon = PC.IDPasilloCajon"

        strSql = strSql & " WHERE HTR.IDRecepcionTransporte = '" & _EscapaTexto(IDRecepcionTransporte) & "'"
        strSql = strSql & " AND HTR.FechaHora = " & FormateaFechaHora(FechaHora)
        strSql = strSql & " AND HTR.IDUsuario = '" & _EscapaTexto(IDUsuario) & "'"
        strSql = strSql & " AND HTR.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = objABCCatalogos.SeleccionaDB(strSql, "HistTransRecepcionTransporte", Comando)
        Else
            _SeleccionaLlave = objABCCatalogos.SeleccionaDB(strSql, "HistTransRecepcionTransporte")
        End If

        _Err = objABCCatalogos.Err
        _ErrorStr = objABCCatalogos.ErrorStr
    End Function

    'Busca elementos con los criterios que vienen en la clase
    'Devuelve un DataSet, si no hubiera datos entonces el DataSet viene vacio
    Private Function _SeleccionaBusca() As DataSet
        Dim objABCCatalogos As Object, strSql As String 'Declara variables

        objABCCatalogos = TipoDB("strConnSQL")

        strSql = "SELECT  HTR.IDRecepcionTransporte, HTR.FechaHora, HTR.IDUsuario, U.Nombre AS NombreUsuario, HTR.IDTipoTransaccion, TTr.Nombre AS NombreTipoTransaccion, "
        strSql = strSql & " HTR.IDBodega, B.Nombre AS NombreBodega, HTR.IDCompania, C.Nombre AS NombreCompania, HTR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSql = strSql & " HTR.IDSubtipoRecepcion, STRec.Nombre AS NombreSubtipoRecepcion, HTR.IDEstadoRecepcion, ER.Nombre AS NombreEstadoRecepcion, HTR.IDEstadoOperacion, "
        strSql = strSql & " EO.Nombre AS NombreEstadoOperacion, HTR.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, HTR.IDUnidadTransporte, "
        strSql = strSql & " UT.Nombre AS NombreUnidadTransporte, HTR.IDCitaTransporte, HTR.IDAnden, A.Nombre AS NombreAnden, HTR.IDAreaCajon, AC.Nombre AS NombreAreaCajon, "
        strSql = strSql & " HTR.IDPasilloCajon, PC.Nombre AS NombrePasilloCajon, HTR.IDLadoCajon, HTR.IDCajon, HTR.NombreOperador, HTR.Peso, HTR.PlacaTractor, HTR.PlacaRemolque1, "
        strSql = strSql & " HTR.PlacaRemolque2, HTR.NoEcoTractor, HTR.NoEcoRemolque1, HTR.NoEcoRemolque2, HTR.Observacion, HTR.Nota1, HTR.Nota2"
        strSql = strSql & " FROM HistTransRecepcionTransporte AS HTR INNER JOIN"
        strSql = strSql & " Usuario AS U ON HTR.IDUsuario = U.IDUsuario INNER JOIN"
        strSql = strSql & " TipoTransaccion AS TTr ON HTR.IDTipoTransaccion = TTr.IDTipoTransaccion INNER JOIN"
        strSql = strSql & " Bodega AS B ON HTR.IDBodega = B.IDBodega INNER JOIN"
        strSql = strSql & " Compania AS C ON HTR.IDCompania = C.IDCompania INNER JOIN"
        strSql = strSql & " TipoRecepcion AS TR ON HTR.IDTipoRecepcion = TR.IDTipoRecepcion INNER JOIN"
        strSql = strSql & " SubtipoRecepcion AS STRec ON HTR.IDTipoRecepcion = STRec.IDTipoRecepcion AND HTR.IDSubtipoRecepcion = STRec.IDSubtipoRecepcion INNER JOIN"
        strSql = strSql & " EstadoRecepcion AS ER ON HTR.IDEstadoRecepcion = ER.IDEstadoRecepcion INNER JOIN"
        strSql = strSql & " EstadoOperacion AS EO ON HTR.IDEstadoOperacion = EO.IDEstadoOperacion LEFT OUTER JOIN"
        strSql = strSql & " Anden AS A ON HTR.IDBodega = A.IDBodega AND HTR.IDAnden = A.IDAnden LEFT OUTER JOIN"
        strSql = strSql & " TipoTransporte AS TT ON HTR.IDTipoTransporte = TT.IDTipoTransporte LEFT OUTER JOIN"
        strSql = strSql & " UnidadTransporte AS UT ON HTR.IDUnidadTransporte = UT.IDUnidadTransporte LEFT OUTER JOIN"
        strSql = strSql & " AreaCajon AS AC ON HTR.IDBodega = AC.IDBodega AND HTR.IDAreaCajon = AC.IDAreaCajon LEFT OUTER JOIN"
        strSql = strSql & " PasilloCajon AS PC ON HTR.IDBodega = PC.IDBodega AND HTR.IDAreaCajon = PC.IDAreaCajon AND HTR.IDPasilloCajon = PC.IDPasilloCajon"

        strSql = strSql & " WHERE 1 = 1"
        If IDTipoTransaccion <> Nothing Then
            strSql = strSql & " AND HTR.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If

        If IDBodega <> Nothing Then
            strSql = strSql & " AND HTR.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            strSql = strSql & " AND HTR.IDCompania = " & IDCompania.ToString
        End If

        ' The names match _ComboSeleccion's outputs; any other CampoBusca adds no condition, so
        ' all rows passing the earlier filters are returned. Most cases are prefix matches:
        ' ValorBusca "ABC" gives LIKE 'ABC%'.
        Select Case CampoBusca
            Case "IDRecepcionTransporte"
                strSql = strSql & " AND HTR.IDRecepcionTransporte LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "IDTipoRecepcion"
                ' The only exact match; the value is still written as a quoted literal.
                strSql = strSql & " AND HTR.IDTipoRecepcion ='" & _EscapaTexto(ValorBusca) & "'"
            Case "TipoRecepcion"
                ' Searches the joined reception-type name rather than a column of the history
                ' table.
                strSql = strSql & " AND TR.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "IDCitaTransporte"
                strSql = strSql & " AND HTR.IDCitaTransporte LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "PlacaTractor"
                strSql = strSql & " AND HTR.PlacaTractor LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "NoEcoTractor"
                strSql = strSql & " AND HTR.NoEcoTractor LIKE '" & _EscapaTexto(ValorBusca) & "%'"
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSql = strSql & " ORDER BY HTR.IDRecepcionTransporte, HTR.FechaHora"
        Else
            strSql = strSql & _CadenaOrdena()
        End If

        If _EsTransaccion Then
            _SeleccionaBusca = objABCCatalogos.SeleccionaDB(strSql, "HistTransRecepcionTransporte", Comando)
        Else
            _SeleccionaBusca = objABCCatalogos.SeleccionaDB(strSql, "HistTransRecepcionTransporte")
        End If

        _Err = objABCCatalogos.Err
        _ErrorStr = objABCCatalogos.ErrorStr
    End Function

    ''' <summary>
    ''' Copies the first row of TablaDatos into the properties and name fields; the caller must
    ''' ensure at least one row exists. The first group is read without a DBNull check, so a NULL
    ''' there raises a conversion error; the later fields map DBNull to Nothing, which becomes 0 or
    ''' Nothing by property type.
    ''' </summary>
    Private Sub _AsignaRecepcionTransporte(ByVal TablaDatos As DataTable)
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
        ' The query returns IDSubtipoRecepcion; the lookup still works because DataRow column
        ' names are matched case-insensitively when only one column fits.
        IDSubTipoRecepcion = TablaDatos.Rows(0)("IDSubTipoRecepcion")
        _NombreSubtipoRecepcion = TablaDatos.Rows(0)("NombreSubtipoRecepcion")
        IDEstadoRecepcion = TablaDatos.Rows(0)("IDEstadoRecepcion")
        _NombreEstadoRecepcion = TablaDatos.Rows(0)("NombreEstadoRecepcion")
        IDEstadoOperacion = TablaDatos.Rows(0)("IDEstadoOperacion")
        _NombreEstadoOperacion = TablaDatos.Rows(0)("NombreEstadoOperacion")
        ' IIf evaluates both branches, which is harmless here because reading a DBNull column
        ' returns DBNull.Value rather than throwing.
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
    ''' Runs the chosen query and loads the first row into this object. An empty result is turned
    ''' into an error with _Err set to True and a message naming the key used, so the caller only
    ''' needs to check _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim objDataSet As DataSet 'Declara variable
        Dim objDataTable As DataTable

        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaLlave
                objDataSet = _SeleccionaLlave()
            Case OpcionConsulta.SeleccionaXTipoTransaccion
                objDataSet = _Selecciona()
        End Select

        ' When the query itself failed, the DataSet is not read and the helper's error stays in
        ' place.
        If Not _Err Then
            objDataTable = objDataSet.Tables(0)
            ' With several matches, only the first row in the query's ORDER BY order is loaded.
            If objDataTable.Rows.Count > 0 Then
                _AsignaRecepcionTransporte(objDataTable)
            Else
                _Err = True
                Select Case OpcionConsulta
                    Case OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para el IDRecepcionTransporte " & IDRecepcionTransporte
                    Case OpcionConsulta.SeleccionaXTipoTransaccion
                        ' Example message ending: "... IDRecepcionTransporte, IDTipoTransaccion
                        ' R100,5".
                        _ErrorStr = "Falta información en la entidad RecepcionTransporte para el IDRecepcionTransporte, IDTipoTransaccion " & IDRecepcionTransporte & "," & IDTipoTransaccion.ToString
                End Select
            End If
        End If

        If Not objDataSet Is Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If

        ' objDataTable stays Nothing when _Err was set before it was assigned, so this check skips
        ' disposal in that case.
        If Not objDataTable Is Nothing Then
            objDataTable.Dispose()
            objDataTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Converts a TipoBusqueda ordinal into the CampoBusca name, e.g. 4 gives "PlacaTractor"; a
    ''' value outside 0 to 5 leaves the result as Nothing, which matches no search case.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDRecepcionTransporte
                _ComboSeleccion = "IDRecepcionTransporte"
            Case TipoBusqueda.IDTipoRecepcion
                _ComboSeleccion = "IDTipoRecepcion"
            Case TipoBusqueda.TipoRecepcion
                _ComboSeleccion = "TipoRecepcion"
            Case TipoBusqueda.IDCitaTransporte
                _ComboSeleccion = "IDCitaTransporte"
            Case TipoBusqueda.PlacasTractor
                _ComboSeleccion = "PlacaTractor"
            Case TipoBusqueda.NoEcoTractor
                _ComboSeleccion = "NoEcoTractor"
        End Select
    End Function

    ''' <summary>
    ''' Inserts using the current properties; check _Err and _ErrorStr afterwards.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Deletes the single entry identified by the four-part key.
    ''' </summary>
    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' Deletes all entries of the current IDRecepcionTransporte when given PorCita.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' After this call, the properties hold the loaded row unless _Err is True.
    ''' </summary>
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names follow the order of TipoBusqueda, whose ordinals ComboSeleccion turns back
        ' into CampoBusca names, so the list and the enum must change together.
        _ComboBusqueda("IDRecepcionTransporte, IDTipoRecepcion, TipoRecepcion, IDCitaTransporte, PlacasTractor, NoEcoTractor", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

End Class
