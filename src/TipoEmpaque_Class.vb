''' <summary>
''' Maps one row of the TipoEmpaque table to properties and turns those properties into SQL text for
''' insert, delete, update, several kinds of select and a maximum-key query. Callers set the
''' properties, or the inherited search and sort values, and then call a public method, which only
''' forwards to its private counterpart. Each method that talks to the database gets a late-bound
''' connection from TipoDB("strConnSQL"), runs the SQL with EjecutaDB, SeleccionaDB or CampoDB, and
''' then copies cnn.Err and cnn.ErrorStr into the inherited _Err and _ErrorStr. Once Comando is
''' assigned, the insert, delete, update and select calls pass it along, but the maximum query does
''' not. SeleccionaProceso reads a row by key and writes its values back into the same properties.
''' </summary>
Public Class TipoEmpaque_Class
    Inherits EntidadGenerica_Class

    '+ Referencia al comando de la transacción.
    Private _Comando As Object

    '+ Indicador de transacción.
    Private _EsTransaccion As Boolean

    '+ Declaración de variables.
    Private _IDTipoEmpaque As Integer
    Private _Nombre As String
    Private _Tolerancia As Double
    Private _Peso As Double
    Private _Largo As Double
    Private _Ancho As Double
    Private _Alto As Double
    Private _Volumen As Double

    '- Constructor.
    Public Sub New()
        ' Starts non-transactional, so statements run without a command object until Comando is
        ' set.
        _EsTransaccion = False
    End Sub

    '< Referencia al comando de la transacción.
    Public Property [Comando]() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' Any assignment to Comando, even Nothing, switches the instance to transactional
            ' mode, and no member here sets _EsTransaccion back to False.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    '< Propiedades.
    Public Property [IDTipoEmpaque]() As Integer
        Get
            Return _IDTipoEmpaque
        End Get
        Set(ByVal Value As Integer)
            _IDTipoEmpaque = Value
        End Set
    End Property
    Public Property [Nombre]() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property
    Public Property [Tolerancia]() As Double
        Get
            ' The measurement properties round both when stored and when read to nDECIMALES places
            ' with Math.Round's default banker's rounding, so the SQL builders below always format
            ' values that are already rounded.
            Return Math.Round(_Tolerancia, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Tolerancia = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property [Peso]() As Double
        Get
            Return Math.Round(_Peso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Peso = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property [Largo]() As Double
        Get
            Return Math.Round(_Largo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Largo = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property [Ancho]() As Double
        Get
            Return Math.Round(_Ancho, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Ancho = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property [Alto]() As Double
        Get
            Return Math.Round(_Alto, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Alto = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property [Volumen]() As Double
        Get
            Return Math.Round(_Volumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Volumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    '+ Enumeración de columnas para tipo de búsqueda ComboBox.
    Private Enum TipoBusqueda
        ''' <summary>
        ''' Members are numbered 0 to 7 in declared order, and _ComboSeleccion matches an incoming
        ''' combo index against these values.
        ''' </summary>
        IDTipoEmpaque
        Nombre
        Tolerancia
        Peso
        Largo
        Ancho
        Alto
        Volumen
    End Enum
    Private Enum TipoBusquedaAlias
        ''' <summary>
        ''' The alias variant offers only the key and Nombre, with indexes 0 and 1, matching the
        ''' two-column list used by ComboBusqueda.
        ''' </summary>
        IDTipoEmpaque
        Nombre
    End Enum

    '- Devuelve el valor numérico de búsqueda como literal SQL, o Nothing si no es numérico.
    Private Function _ValorNumerico(ByVal valor As String) As String
        Dim numero As Double
        ' Parsing uses the invariant culture with Float style, which accepts a sign, a decimal
        ' point and an exponent but no thousands separator, so "1e3" becomes "1000" and "2,5" is
        ' rejected.
        If Double.TryParse(valor, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, numero) Then
            ' The "R" round-trip format keeps the full double precision, so the literal written
            ' into the WHERE clause compares equal to the parsed value.
            Return numero.ToString("R", Globalization.CultureInfo.InvariantCulture)
        End If
        Return Nothing
    End Function

    '- Indica si el campo y el tipo de ordenamiento corresponden a la entidad.
    Private Function _OrdenValido() As Boolean
        ' CampoOrdena and TipoOrdena are inherited and go into ORDER BY as raw text, so this check
        ' gates that text.
        Dim campo As String = CStr(CampoOrdena)
        Dim tipo As String = CStr(TipoOrdena)
        If campo Is Nothing Or tipo Is Nothing Then
            Return False
        End If
        campo = campo.Trim()
        tipo = tipo.Trim()
        If Not (String.Equals(tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(tipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        ' The column name is accepted only if it matches one of these entries, ignoring case and
        ' surrounding spaces, and "Identificador" is allowed so the key can be sorted when it is
        ' selected under its alias; for example, " peso " with "desc" passes and yields ORDER BY
        ' peso desc.
        For Each columna As String In New String() {"IDTipoEmpaque", "Identificador", "Nombre", "Tolerancia", "Peso", "Largo", "Ancho", "Alto", "Volumen"}
            If String.Equals(campo, columna, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    '- Agrega un nuevo registro.
    Private Sub _Agrega()
        Dim cnn As Object
        ' TipoDB returns a late-bound object, so EjecutaDB, Err and ErrorStr are resolved at run
        ' time.
        cnn = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "INSERT INTO TipoEmpaque("
        strSQL = strSQL + " IDTipoEmpaque, Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen)"
        strSQL = strSQL + " VALUES ("
        strSQL = strSQL + IDTipoEmpaque.ToString + ",'"
        ' Doubling single quotes keeps a name such as O'Neil inside the string literal as
        ' 'O''Neil'.
        strSQL = strSQL + Replace(Nombre, "'", "''") + "',"
        strSQL = strSQL + Tolerancia.ToString(Globalization.CultureInfo.InvariantCulture) + ","
        strSQL = strSQL + Peso.ToString(Globalization.CultureInfo.InvariantCulture) + ","
        ' A dimension of 0 is written as SQL NULL while Tolerancia, Peso and Volumen always get a
        ' number, so Largo 0 and Ancho 1.5 produce ",NULL,1.5," in the values list.
        strSQL = strSQL + IIf(Largo = 0, "NULL", Largo.ToString(Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + IIf(Ancho = 0, "NULL", Ancho.ToString(Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + IIf(Alto = 0, "NULL", Alto.ToString(Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + Volumen.ToString(Globalization.CultureInfo.InvariantCulture) + ")"
        ' Transactional mode passes the stored command so the insert joins whatever transaction
        ' that command carries.
        If _EsTransaccion Then
            cnn.EjecutaDB(strSQL, Comando)
        Else
            cnn.EjecutaDB(strSQL)
        End If

        ' The error state is taken from the connection after the call and overwrites any earlier
        ' value, so callers check _Err right after each operation.
        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Sub

    '- Borra un registro
    Private Sub _Elimina()
        Dim cnn As Object
        cnn = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "DELETE FROM TipoEmpaque"
        ' The delete is keyed only by IDTipoEmpaque, so that property must hold the target key
        ' before Elimina is called.
        strSQL = strSQL + " WHERE IDTipoEmpaque = " + IDTipoEmpaque.ToString
        If _EsTransaccion Then
            cnn.EjecutaDB(strSQL, Comando)
        Else
            cnn.EjecutaDB(strSQL)
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Sub

    '- Actualiza el registro.
    Private Sub _Modifica()
        Dim cnn As Object
        cnn = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "UPDATE TipoEmpaque SET "
        ' The update rewrites every non-key column from the current properties, so load the row
        ' first with SeleccionaProceso if only some fields are meant to change.
        strSQL = strSQL + " Nombre     = '" + Replace(Nombre, "'", "''") + "',"
        strSQL = strSQL + " Tolerancia = " + Tolerancia.ToString(Globalization.CultureInfo.InvariantCulture) + ","
        strSQL = strSQL + " Peso       = " + Peso.ToString(Globalization.CultureInfo.InvariantCulture) + ","
        ' The same zero-to-NULL rule as the insert applies here, so clearing a dimension to 0
        ' stores NULL.
        strSQL = strSQL + " Largo      = " + IIf(Largo = 0, "NULL", Largo.ToString(Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + " Ancho      = " + IIf(Ancho = 0, "NULL", Ancho.ToString(Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + " Alto       = " + IIf(Alto = 0, "NULL", Alto.ToString(Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + " Volumen    = " + Volumen.ToString(Globalization.CultureInfo.InvariantCulture)
        strSQL = strSQL + " WHERE IDTipoEmpaque = " + IDTipoEmpaque.ToString
        If _EsTransaccion Then
            cnn.EjecutaDB(strSQL, Comando)
        Else
            cnn.EjecutaDB(strSQL)
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Sub

    '- Selecciona y devuelve un conjunto de registros abierto.
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim cnn As Object
        cnn = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT IDTipoEmpaque "
        ' With the alias, the key column comes back named Identificador, which is why _OrdenValido
        ' also accepts that name for sorting.
        If bAlias Then
            strSQL = strSQL + " AS Identificador"
        End If
        strSQL = strSQL + " ,Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        strSQL = strSQL + " FROM TipoEmpaque"
        ' When either sort value is empty or fails the whitelist, the result falls back to
        ' ascending key order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL = strSQL + " ORDER BY IDTipoEmpaque"
        Else
            strSQL = strSQL + " ORDER BY " & CStr(CampoOrdena).Trim() & " " & CStr(TipoOrdena).Trim()
        End If
        If _EsTransaccion Then
            _Selecciona = cnn.SeleccionaDB(strSQL, "TipoEmpaque", Comando)
        Else
            _Selecciona = cnn.SeleccionaDB(strSQL, "TipoEmpaque")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Function

    '- Selecciona y devuelve un conjunto de registros abierto.
    Private Function _SeleccionaLlave() As DataSet
        Dim cnn As Object
        cnn = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT IDTipoEmpaque, Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        strSQL = strSQL + " FROM TipoEmpaque"
        ' Returns at most one row for the current IDTipoEmpaque; _SeleccionaProceso relies on this
        ' query.
        strSQL = strSQL + " WHERE IDTipoEmpaque = " + IDTipoEmpaque.ToString
        If _EsTransaccion Then
            _SeleccionaLlave = cnn.SeleccionaDB(strSQL, "TipoEmpaque", Comando)
        Else
            _SeleccionaLlave = cnn.SeleccionaDB(strSQL, "TipoEmpaque")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Function

    '- Selecciona y devuelve un conjunto de registros abierto.
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim cnn As Object
        cnn = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT IDTipoEmpaque "
        If bAlias Then
            strSQL = strSQL + " AS Identificador"
        End If
        strSQL = strSQL + " ,Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        strSQL = strSQL + " FROM TipoEmpaque"
        ' The numeric literal is computed once from ValorBusca and used by every numeric branch
        ' below.
        Dim strValor As String = _ValorNumerico(ValorBusca)
        ' The match on CampoBusca is an exact string comparison, and a value matching no case adds
        ' no WHERE clause, so the whole table is returned.
        Select Case CampoBusca
            Case "IDTipoEmpaque"
                strSQL = strSQL + " WHERE IDTipoEmpaque = " + strValor
            Case "Nombre"
                ' Nombre is searched by prefix, so "Ca" finds every name starting with "Ca", with
                ' quotes doubled as in the insert.
                strSQL = strSQL + " WHERE Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
            Case "Tolerancia"
                strSQL = strSQL + " WHERE Tolerancia = " + strValor
            Case "Peso"
                strSQL = strSQL + " WHERE Peso = " + strValor
            Case "Largo"
                strSQL = strSQL + " WHERE Largo = " + strValor
            Case "Ancho"
                strSQL = strSQL + " WHERE Ancho = " + strValor
            Case "Alto"
                strSQL = strSQL + " WHERE Alto = " + strValor
            Case "Volumen"
                strSQL = strSQL + " WHERE Volumen = " + strValor

        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL = strSQL + " ORDER BY IDTipoEmpaque"
        Else
            strSQL = strSQL + " ORDER BY " & CStr(CampoOrdena).Trim() & " " & CStr(TipoOrdena).Trim()
        End If
        If _EsTransaccion Then
            _SeleccionaBusca = cnn.SeleccionaDB(strSQL, "TipoEmpaque", Comando)
        Else
            _SeleccionaBusca = cnn.SeleccionaDB(strSQL, "TipoEmpaque")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Function

    '- Para búsquedas coplejas para selección.
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        ' The key must be set beforehand, and the keyed select determines both the loaded values
        ' and the error state checked next.
        ds = _SeleccionaLlave()
        Dim dt As DataTable
        If Not _Err Then
            dt = ds.Tables(0)
            ' An empty result counts as an error, and the properties keep their previous values
            ' apart from the key already set.
            If dt.Rows.Count > 0 Then
                IDTipoEmpaque = dt.Rows(0).Item("IDTipoEmpaque")
                Nombre = dt.Rows(0).Item("Nombre")
                Tolerancia = dt.Rows(0).Item("Tolerancia")
                Peso = dt.Rows(0).Item("Peso")
                ' A NULL dimension loads as Nothing, which becomes 0 in a Double, and since the
                ' writers turn 0 back into NULL, the value round-trips unchanged.
                Largo = IIf(dt.Rows(0).IsNull("Largo"), Nothing, dt.Rows(0).Item("Largo"))
                Ancho = IIf(dt.Rows(0).IsNull("Ancho"), Nothing, dt.Rows(0).Item("Ancho"))
                Alto = IIf(dt.Rows(0).IsNull("Alto"), Nothing, dt.Rows(0).Item("Alto"))
                Volumen = dt.Rows(0).Item("Volumen")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad TipoEmpaque para IDTipoEmpaque " + IDTipoEmpaque.ToString
            End If
        End If

        ' The dataset and table are released whether or not the load succeeded, and the Nothing
        ' checks cover the path where the select failed and dt was never assigned.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    '- Selecciona y devuelve un conjunto de registros abierto.
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim cnn As Object
        cnn = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT IDTipoEmpaque, Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen"

        strSQL = strSQL + " FROM TipoEmpaque"
        ' "1 = 1" lets every later filter be added uniformly with AND, whether or not an earlier
        ' one was added.
        strSQL = strSQL + " WHERE 1 = 1"
        ' Only non-default properties become filters; an Integer key is treated as True when
        ' nonzero, and a Double compared with Nothing is compared with 0; for example, Nombre
        ' "Caja" and Peso 2.5 give WHERE 1 = 1 AND Nombre = 'Caja' AND Peso = 2.5.
        If IDTipoEmpaque Then
            strSQL = strSQL & " AND IDTipoEmpaque = " + IDTipoEmpaque.ToString
        End If
        ' Nombre is matched exactly here, unlike the prefix LIKE in _SeleccionaBusca.
        If Nombre <> Nothing Then
            strSQL = strSQL & " AND Nombre = '" + Replace(Nombre, "'", "''") + "'"
        End If
        If Tolerancia <> Nothing Then
            strSQL = strSQL & " AND Tolerancia = " + Tolerancia.ToString
        End If
        If Peso <> Nothing Then
            strSQL = strSQL & " AND Peso = " + Peso.ToString
        End If
        If Largo <> Nothing Then
            strSQL = strSQL & " AND Largo = " + Largo.ToString
        End If
        If Ancho <> Nothing Then
            strSQL = strSQL & " AND Ancho = " + Ancho.ToString
        End If
        If Alto <> Nothing Then
            strSQL = strSQL & " AND Alto = " + Alto.ToString
        End If
        If Volumen <> Nothing Then
            strSQL = strSQL & " AND Volumen = " + Volumen.ToString
        End If

        ' Sorting follows the same whitelist and default key order as the other selects.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            strSQL = strSQL + " ORDER BY IDTipoEmpaque"
        Else
            strSQL = strSQL + " ORDER BY " & CStr(CampoOrdena).Trim() & " " & CStr(TipoOrdena).Trim()
        End If
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = cnn.SeleccionaDB(strSQL, "TipoEmpaque", Comando)
        Else
            _SeleccionaBuscaGeneral = cnn.SeleccionaDB(strSQL, "TipoEmpaque")
        End If

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Function

    '- Devuelve el máximo + 1
    Private Function _Maximo() As Long
        Dim cnn As Object
        cnn = TipoDB("strConnSQL")

        Dim strSQL As String
        Dim sReturn As String

        ' The query has no transaction branch, so it runs through CampoDB without Comando,
        ' whatever the mode.
        strSQL = "SELECT Max(IDTipoEmpaque) FROM TipoEmpaque"
        sReturn = cnn.CampoDB(strSQL)
        ' Val reads the leading numeric part of the returned text, and the result is that maximum
        ' as read, with nothing added here.
        _Maximo = Val(sReturn)

        _Err = cnn.Err
        _ErrorStr = cnn.ErrorStr
    End Function

    '- Devuelve el campo usado para combos ordenados por combo
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ' Without the alias, the index is read against the eight-column TipoBusqueda numbering,
        ' and an index matching no case leaves the result as Nothing.
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDTipoEmpaque
                    _ComboSeleccion = "IDTipoEmpaque"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.Tolerancia
                    _ComboSeleccion = "Tolerancia"
                Case TipoBusqueda.Peso
                    _ComboSeleccion = "Peso"
                Case TipoBusqueda.Largo
                    _ComboSeleccion = "Largo"
                ' Alto is tested before Ancho, but each case compares against its own enum value,
                ' so index 6 still maps to Alto and 5 to Ancho.
                Case TipoBusqueda.Alto
                    _ComboSeleccion = "Alto"
                Case TipoBusqueda.Ancho
                    _ComboSeleccion = "Ancho"
                Case TipoBusqueda.Volumen
                    _ComboSeleccion = "Volumen"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDTipoEmpaque
                    _ComboSeleccion = "IDTipoEmpaque"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function

    '> Metodos para consumir.

    '> Agrega un nuevo registro.
    Public Sub Agrega()
        ' Each public method only forwards to its private counterpart, so changes to behavior
        ' belong in the private versions.
        _Agrega()
    End Sub

    '> Elimina un registro.
    Public Sub Elimina()
        _Elimina()
    End Sub

    '> Actualiza el registro.
    Public Sub Modifica()
        _Modifica()
    End Sub

    '> Selecciona y devuelve un conjunto de registros abierto.
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        ' bAlias only renames the key column in the result; filtering and sorting stay the same.
        Return _Selecciona(bAlias)
    End Function

    '> Selecciona y devuelve un conjunto de registros abierto.
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    '> Selecciona y devuelve un conjunto de registros abierto.
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    '> Selecciona y devuelve un conjunto de registros abierto.
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    '> Para búsquedas coplejas para selección.
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    '> Llena un combo con los datos de la entidad.
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            ' Both column lists follow the order of the matching enums, so a selected combo index
            ' can be turned back into a column name by ComboSeleccion.
            _ComboBusqueda("IDTipoEmpaque, Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen", ddlBusqueda)
        Else
            _ComboBusqueda("IDTipoEmpaque,Nombre", ddlBusqueda)
        End If
    End Sub

    '> Devuelve el máximo + 1.
    Public Function Maximo() As Long
        ' The result comes straight from _Maximo, so any increment needed for a new key has to be
        ' applied by the caller.
        Maximo = _Maximo()
    End Function

    '> Devuelve el campo usado para combos ordenados por combo
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

End Class
