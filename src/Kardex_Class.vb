' Wraps the Kardex inventory-period table and its AutoKardex movement summaries for one warehouse,
' company, product and period. It builds SQL text from the object's properties and hands it to the
' database object returned by TipoDB("strConnSQL"). Callers set the key properties, and optionally
' Comando and the sort and search fields, then call a public method. Each public method forwards
' to a private one that builds the statement, runs it through EjecutaDB or SeleccionaDB, and
' copies that object's Err and ErrorStr into the inherited _Err and _ErrorStr, so callers check
' those after each call. Once Comando is assigned, later statements from the instance run on that
' command.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Members reached through Me but not declared here (_Err, _ErrorStr, CampoOrdena, TipoOrdena,
''' CampoBusca, ValorBusca, _ComboBusqueda) come from EntidadGenerica_Class.
''' </summary>
Public Class Kardex_Class
    Inherits EntidadGenerica_Class

#Region " Atributos "

    ''' <summary>
    ''' Command object handed to EjecutaDB and SeleccionaDB so that statements run on the caller's
    ''' command; it is typed as Object and passed through untouched.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True the first time Comando is assigned, and nothing in the class sets it back, so
    ''' from then on every statement of this instance is sent together with Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Together with IDCompania, FechaInicial, FechaFinal and IDProducto this forms the five-part
    ''' key used by delete, update and key lookup; in the partial searches a zero here means the
    ''' warehouse is not filtered.
    ''' </summary>
    Private _IDBodega As Int64
    Private _IDCompania As Int64
    Private _FechaInicial As Date
    Private _FechaFinal As Date
    Private _IDProducto As String
    ''' <summary>
    ''' The inventory figures are kept already rounded; see the InventarioInicial property.
    ''' </summary>
    Private _InventarioInicial As Double
    Private _InventarioFinal As Double
    Private _InventarioAsignado As Double
    Private _InventarioDisponible As Double
    Private _InventarioPendienteAsignar As Double

    ''' <summary>
    ''' The names are filled only by _SeleccionaProceso from the joined Bodega, Compania and
    ''' Producto rows, and stay Nothing until then.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    ''' <summary>
    ''' Used only by _AcumulaSelecciona, to find which report columns this user has marked visible.
    ''' </summary>
    Private _IDUsuario As String

#End Region

#Region " Tipos de Opciones "

    ''' <summary>
    ''' Chooses which query _CreaCondicion builds; the explicit values matter because _Selecciona
    ''' receives the option as an Integer.
    ''' </summary>
    Enum OpcionConsulta
        FechaKardex = 0
        DetalleKardex = 1
        FechaAutoKardex = 2
        ComboKardexIni = 3
        ComboKardexFin = 4
    End Enum

#End Region

#Region " Propiedades "

    Public Property Comando() As Object
        Get
            Return Me._Comando
        End Get
        Set(ByVal Value As Object)
            Me._Comando = Value
            ' Assigning any command, even Nothing, switches the instance to sending Comando with
            ' every later statement.
            Me._EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Int64
        Get
            Return Me._IDBodega
        End Get
        Set(ByVal Value As Int64)
            Me._IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Int64
        Get
            Return Me._IDCompania
        End Get
        Set(ByVal Value As Int64)
            Me._IDCompania = Value
        End Set
    End Property

    Public Property FechaInicial() As Date
        Get
            Return Me._FechaInicial
        End Get
        Set(ByVal Value As Date)
            Me._FechaInicial = Value
        End Set
    End Property

    Public Property FechaFinal() As Date
        Get
            Return Me._FechaFinal
        End Get
        Set(ByVal Value As Date)
            Me._FechaFinal = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return Me._IDProducto
        End Get
        Set(ByVal Value As String)
            Me._IDProducto = Value
        End Set
    End Property

    Public Property InventarioInicial() As Double
        Get
            ' Rounding on both read and write to nDECIMALES places means SQL text built from the
            ' getter never carries more decimals than that. Math.Round rounds halves to even by
            ' default, so with nDECIMALES at 2 a value of 0.125 becomes 0.12 while 0.375 becomes
            ' 0.38.
            Return Math.Round(Me._InventarioInicial, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._InventarioInicial = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property InventarioFinal() As Double
        Get
            Return Math.Round(Me._InventarioFinal, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._InventarioFinal = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property InventarioAsignado() As Double
        Get
            Return Math.Round(Me._InventarioAsignado, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._InventarioAsignado = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property InventarioDisponible() As Double
        Get
            Return Math.Round(Me._InventarioDisponible, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._InventarioDisponible = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property InventarioPendienteAsignar() As Double
        Get
            Return Math.Round(Me._InventarioPendienteAsignar, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._InventarioPendienteAsignar = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Read-only because the names come from joined tables and are loaded only by
    ''' _SeleccionaProceso; _Agrega writes just the IDs to Kardex.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return Me._NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return Me._NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            Return Me._NombreProducto
        End Get
    End Property

    Public Property IDUsuario() As String
        Get
            Return Me._IDUsuario
        End Get
        Set(ByVal Value As String)
            Me._IDUsuario = Value
        End Set
    End Property

#End Region

#Region " Metodos "

    ''' <summary>
    ''' Field names a search can target. _SeleccionaBusca compares CampoBusca with these names as
    ''' text, and _ComboSeleccion maps their positions, 0 to 6, back to the same names.
    ''' </summary>
    Private Enum TipoBusqueda
        IDProducto
        Producto
        InventarioInicial
        InventarioFinal
        InventarioAsignado
        InventarioDisponible
        InventarioPendienteAsignar
    End Enum

    'Duplica las comillas de un texto para usarlo dentro de una cadena SQL
    Private Function _TextoSQL(ByVal Texto As String) As String
        ' Only single quotes are doubled, so % and _ in the text keep their LIKE wildcard meaning
        ' in _SeleccionaBusca; for example d'agua becomes d''agua inside the quoted literal.
        Return Replace(Texto, "'", "''")
    End Function

    'Convierte un texto en un numero para usarlo dentro de una cadena SQL
    Private Function _NumeroSQL(ByVal Texto As String) As String
        Dim Numero As Double
        ' Trims spaces and parses with the invariant culture, so only a dot is read as the decimal
        ' separator and thousands separators are rejected: " 12.50 " gives 12.5, "1e3" gives 1000,
        ' and "12,5" fails.
        If Double.TryParse(Trim(Texto), NumberStyles.Float, CultureInfo.InvariantCulture, Numero) Then
            ' The round-trip "R" format writes enough digits to reproduce the same Double, again
            ' with a dot as separator.
            Return Numero.ToString("R", CultureInfo.InvariantCulture)
        End If
        ' Unparsable or empty input yields the SQL literal NULL; a comparison with "= NULL"
        ' matches no row under standard SQL null rules, so the search then returns an empty table
        ' rather than a syntax error.
        Return "NULL"
    End Function

    'Arma el campo y el tipo de ordenamiento como nombres de columna y direccion
    Private Function _OrdenaSQL() As String
        ' Builds the ORDER BY text from the inherited CampoOrdena and TipoOrdena, passing
        ' recognised column lists through unchanged and bracketing anything else as one
        ' identifier.
        Dim Campo As String = Trim(Me.CampoOrdena)
        Dim Tipo As String = Trim(Me.TipoOrdena)
        ' One sort item is a word, optionally in brackets and optionally dotted (K.IDProducto or
        ' [K].[IDProducto]), optionally followed by ASC or DESC; \w also accepts digits and
        ' underscores.
        Dim Columna As String = "\[?\w+\]?(\s*\.\s*\[?\w+\]?)*(\s+(ASC|DESC))?"
        ' The whole CampoOrdena must be one or more such items separated by commas; for example
        ' "K.IDBodega, FechaInicial DESC" passes untouched.
        If Not Regex.IsMatch(Campo, "^" & Columna & "(\s*,\s*" & Columna & ")*$", RegexOptions.IgnoreCase) Then
            ' Any other text is quoted as a single bracketed name, with each ] inside doubled:
            ' "Nombre Producto" becomes [Nombre Producto], and an empty CampoOrdena becomes [].
            Campo = "[" & Replace(Campo, "]", "]]") & "]"
        End If
        ' An empty TipoOrdena is kept as it is; anything other than ASC or DESC, in any letter
        ' case, is bracketed the same way, so "abajo" becomes [abajo].
        If Tipo <> "" AndAlso Not Regex.IsMatch(Tipo, "^(ASC|DESC)$", RegexOptions.IgnoreCase) Then
            Tipo = "[" & Replace(Tipo, "]", "]]") & "]"
        End If
        ' With an empty TipoOrdena the result ends in a space, as in "IDProducto ", which SQL
        ' ignores.
        Return Campo & " " & Tipo
    End Function

    ''' <summary>
    ''' Inserts one Kardex row built from the current properties; every key part and inventory
    ''' figure is written as it stands, and nothing here checks them first.
    ''' </summary>
    Private Sub _Agrega()

        'Crea el objeto a usar
        Dim ObjetoDB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Define el Query SQL para Insertar
        sSQL = "INSERT INTO Kardex (IDBodega,IDCompania,FechaInicial,FechaFinal,IDProducto,InventarioInicial,"
        sSQL &= " InventarioFinal,InventarioAsignado,InventarioDisponible,InventarioPendienteAsignar)"
        sSQL &= " VALUES ("
        ' The IDs are Int64 values, so their ToString text goes into the statement without quotes.
        sSQL &= Me.IDBodega.ToString & ","
        sSQL &= Me.IDCompania.ToString & ","
        ' FormateaFechaHora's result is appended without surrounding quotes, so it must return a
        ' complete SQL date literal; delete, update and key lookup build their date comparisons
        ' with the same helper.
        sSQL &= FormateaFechaHora(Me.FechaInicial) & ","
        sSQL &= FormateaFechaHora(Me.FechaFinal) & ",'"
        ' The product ID is the only text column, so it alone is quoted and has its quotes
        ' doubled.
        sSQL &= _TextoSQL(Me.IDProducto) & "',"
        ' The invariant culture with "R" keeps a dot as the decimal separator; a culture using a
        ' decimal comma would split one value into two entries of the VALUES list.
        sSQL &= Me.InventarioInicial.ToString("R", CultureInfo.InvariantCulture) & ","
        sSQL &= Me.InventarioFinal.ToString("R", CultureInfo.InvariantCulture) & ","
        sSQL &= Me.InventarioAsignado.ToString("R", CultureInfo.InvariantCulture) & ","
        sSQL &= Me.InventarioDisponible.ToString("R", CultureInfo.InvariantCulture) & ","
        sSQL &= Me.InventarioPendienteAsignar.ToString("R", CultureInfo.InvariantCulture) & ")"

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            ' With a command set, the insert runs on the caller's command; otherwise the database
            ' object receives only the SQL text.
            ObjetoDB.EjecutaDB(sSQL, Me.Comando)
        Else
            ObjetoDB.EjecutaDB(sSQL)
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        ' Copied after every statement, so the entity's Err and ErrorStr reflect the last call;
        ' any earlier error state is overwritten even when this call succeeds.
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes the row matching all five key parts; an unset part still becomes a condition, such
    ''' as IDBodega = 0, instead of being skipped.
    ''' </summary>
    Private Sub _Elimina()

        'Crea el objeto a usar
        Dim ObjetoDB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Define el Query SQL para Eliminar
        sSQL = "DELETE FROM Kardex"
        sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        sSQL &= " AND FechaInicial = " & FormateaFechaHora(Me.FechaInicial)
        sSQL &= " AND FechaFinal = " & FormateaFechaHora(Me.FechaFinal)
        sSQL &= " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            ObjetoDB.EjecutaDB(sSQL, Me.Comando)
        Else
            ObjetoDB.EjecutaDB(sSQL)
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Changes only the five inventory figures of the row found by the full key; the key columns
    ''' are never updated, so changing a key means deleting the row and adding a new one.
    ''' </summary>
    Private Sub _Modifica()

        'Crea el objeto a usar
        Dim ObjetoDB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Define el Query SQL para Modificar
        sSQL = "UPDATE Kardex"
        ' Values are written through the rounding getters, so the stored figures carry at most
        ' nDECIMALES decimals.
        sSQL &= " SET InventarioInicial = " & Me.InventarioInicial.ToString("R", CultureInfo.InvariantCulture) & ","
        sSQL &= " InventarioFinal = " & Me.InventarioFinal.ToString("R", CultureInfo.InvariantCulture) & ","
        sSQL &= " InventarioAsignado = " & Me.InventarioAsignado.ToString("R", CultureInfo.InvariantCulture) & ","
        sSQL &= " InventarioDisponible = " & Me.InventarioDisponible.ToString("R", CultureInfo.InvariantCulture) & ","
        sSQL &= " InventarioPendienteAsignar = " & Me.InventarioPendienteAsignar.ToString("R", CultureInfo.InvariantCulture)
        sSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        sSQL &= " AND FechaInicial = " & FormateaFechaHora(Me.FechaInicial)
        sSQL &= " AND FechaFinal = " & FormateaFechaHora(Me.FechaFinal)
        sSQL &= " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            ObjetoDB.EjecutaDB(sSQL, Me.Comando)
        Else
            ObjetoDB.EjecutaDB(sSQL)
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists Kardex rows with warehouse, company and product names, filtered by whichever of
    ''' IDBodega, IDCompania, FechaInicial and FechaFinal are set; IDProducto is not used as a
    ''' filter here.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        'Crea el objeto a usar
        Dim ObjetoDB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Define el Query SQL para Seleccionar
        sSQL = "SELECT  K.IDBodega, B.Nombre AS NombreBodega, K.IDCompania, C.Nombre AS NombreCompania, K.FechaInicial, K.FechaFinal, K.IDProducto, P.Nombre AS NombreProducto,"
        sSQL &= " K.InventarioInicial, K.InventarioFinal, K.InventarioAsignado, K.InventarioDisponible, K.InventarioPendienteAsignar"
        sSQL &= " FROM Kardex AS K INNER JOIN"
        sSQL &= " Bodega AS B ON K.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON K.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON K.IDCompania = P.IDCompania AND K.IDProducto = P.IDProducto"
        ' "WHERE 1 = 1" lets every optional filter begin with " AND" whether or not an earlier one
        ' was added.
        sSQL &= " WHERE 1 = 1"

        'Filtra la seleccion segun se precise la llave o parte de ella
        If Me.IDBodega <> 0 Then sSQL &= " AND K.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then sSQL &= " AND K.IDCompania = " & Me.IDCompania.ToString
        ' An unset Date equals Nothing, that is Date.MinValue, so only an assigned date adds an
        ' exact match.
        If Me.FechaInicial <> Nothing Then sSQL &= " AND FechaInicial = " & FormateaFechaHora(Me.FechaInicial)
        If Me.FechaFinal <> Nothing Then sSQL &= " AND FechaFinal = " & FormateaFechaHora(Me.FechaFinal)
        ' Sorting always goes through _OrdenaSQL, so CampoOrdena should name one or more result
        ' columns before this is called.
        sSQL &= " ORDER BY " & _OrdenaSQL()

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            ' The DataTable inside the returned DataSet is named "Kardex".
            _Selecciona = ObjetoDB.SeleccionaDB(sSQL, "Kardex", Me.Comando)
        Else
            _Selecciona = ObjetoDB.SeleccionaDB(sSQL, "Kardex")
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Function

    ''' <summary>
    ''' Lists one AutoKardex row per product with all its movement columns and its opening and
    ''' closing figures, joined only to Producto to get the name.
    ''' </summary>
    Private Function _AutoSelecciona() As DataSet

        'Crea el objeto a usar
        Dim ObjetoDB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Define el Query SQL para Seleccionar
        sSQL = "SELECT K.IDProducto, P.Nombre AS NombreProducto, K.InventarioInicial, K.EntradaNac, K.EntradaImp, K.EntradaFV, K.EntradaOProd, K.EntradaDevRest, K.EntradaInv, "
        sSQL &= " K.EntradaUniPins, K.EntradaTraspRetail, K.EntradaEntLav, K.EntradaTrapCiasa, K.EntradaVarios, K.InvInicial, K.InvCiclico, K.EntradaLoc, K.SaleCuarentena, "
        sSQL &= " K.SalidasGral, K.SalidasVL, K.SalidaFV, K.SalidasExtras, K.SalidasMezclas, K.SalidasFrescos, K.SalidasTIF, K.SalidasVtaEmp, K.SalidasRef, K.SalidasPendientes, "
        sSQL &= " K.SalidaTraspCIASA, K.SalidasTraspEntreInv, K.SalidasVarios, K.EntraCuarentena, K.AjusteCeroMerma, K.AjusteCeroPerdida, K.AjusteCeroCocina, "
        sSQL &= " K.AjusteCeroConsumoInt, K.AjusteCeroAMas, K.AjusteCeroPorInv, K.AjusteCeroVarios, K.AjusteMasMerma, K.AjusteMasPerdida, K.AjusteMasCocina, "
        sSQL &= " K.AjusteMasConsumoInt, K.AjusteMasAMas, K.AjusteMasPorInv, K.AjusteMasVarios, K.AjusteMenosMerma, K.AjusteMenosPerdida, K.AjusteMenosCocina, "
        sSQL &= " K.AjusteMenosConsumoInt, K.AjusteMenosAMas, K.AjusteMenosPorInv, K.AjusteMenosVarios, K.AjusteDifCarga, K.InventarioFinal, K.InventarioAsignado, "
        sSQL &= " K.InventarioDisponible"
        ' Producto is joined on company and product together, so a product ID is resolved within
        ' its own company.
        sSQL &= " FROM AutoKardex AS K INNER JOIN Producto AS P ON K.IDCompania = P.IDCompania AND K.IDProducto = P.IDProducto"
        sSQL &= " WHERE 1 = 1"

        'Filtra la seleccion segun se precise la llave o parte de ella
        If Me.IDBodega <> 0 Then sSQL &= " AND K.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then sSQL &= " AND K.IDCompania = " & Me.IDCompania.ToString
        ' DATEDIFF with n counts the minute boundaries crossed, so a stored date matches when it
        ' lies in the same clock minute as the requested one: 10:15:05 and 10:15:59 match, but
        ' 10:15:59 and 10:16:00 do not.
        If Me.FechaInicial <> Nothing Then sSQL &= " AND DATEDIFF (n, FechaInicial, " & FormateaFechaHora(Me.FechaInicial) & ") = 0 "
        If Me.FechaFinal <> Nothing Then sSQL &= " AND DATEDIFF (n, FechaFinal, " & FormateaFechaHora(Me.FechaFinal) & ") = 0 "
        ' The order is fixed by product, and CampoOrdena is not used here.
        sSQL &= " ORDER BY P.IDProducto"

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            _AutoSelecciona = ObjetoDB.SeleccionaDB(sSQL, "Kardex", Me.Comando)
        Else
            _AutoSelecciona = ObjetoDB.SeleccionaDB(sSQL, "Kardex")
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Function

    ''' <summary>
    ''' Sums AutoKardex movements per warehouse, company and product over the requested period, then
    ''' drops products whose user-visible report columns are all zero. IDBodega and IDCompania of
    ''' this object are not applied, so the result spans every warehouse and company that has rows
    ''' in the period.
    ''' </summary>
    Private Function _AcumulaSelecciona() As DataSet

        'Objetos a usar
        Dim ObjetoDB As Object
        Dim sSQL As String
        Dim sWhere As String
        Dim dsNoVisible As DataSet

        'Toma el origen de datos para seleccion segun la web.config
        Dim DataBaseType As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        'Crea el objeto para conexion a la DB segun el web.config
        ObjetoDB = TipoDB("strConnSQL")

        'Define el Query SQL para Seleccionar
        sSQL = "SELECT " & _
               "   NombreColumna " & _
               "FROM " & _
               "   vistareporte " & _
               "WHERE " & _
               "   IDUsuario = '" & _TextoSQL(Me.IDUsuario) & "' AND " & _
               "   NombreReporte = '/LORSANIX/Kardex/kar_SumAutoKardex.aspx' AND " & _
               "   Visible = 'SI' AND NombreColumna not in ('IDProducto', 'nombreProducto')"
        ' The column list is requested without Comando, and its error state is not copied to _Err.
        dsNoVisible = ObjetoDB.SeleccionaDB(sSQL, "FiltroKardex")

        'Define el Query SQL para Seleccionar
        For Each drNoVisible As DataRow In dsNoVisible.Tables("FiltroKardex").Rows
            ' Each visible column adds " AND <name> = 0". Names are inserted exactly as read, so
            ' they must match column aliases of the inner query below, such as EntradaNac or
            ' SalidasGral. sWhere starts as Nothing, which VB concatenation treats as an empty
            ' string.
            sWhere &= " AND " & Trim(drNoVisible("NombreColumna")) & " = 0"
        Next

        'Elimina el AND
        If sWhere <> "" Then
            ' Mid from position 6 drops the leading " AND ", which is five characters: " AND
            ' EntradaNac = 0 AND SalidasGral = 0" becomes " not (EntradaNac = 0 AND SalidasGral =
            ' 0)", keeping products where at least one visible column is non-zero.
            sWhere = " not (" & Mid(sWhere, 6) & ")"
        Else
            ' VB treats a Nothing string as equal to "", so this branch also covers an empty
            ' column list and keeps every product. The trailing space here, and the closing
            ' parenthesis above, separate the condition from the ORDER BY appended right after it.
            sWhere = " 1 = 1 "
        End If

        ' DataBaseType comes from the strDB app setting, and the aggregation is written for the
        ' "SQL" value. In its period test, DATEADD adds one second to the requested end, so with
        ' an end of 10:00:00 the rows ending up to 10:00:01 are accepted.
        Select Case DataBaseType
            Case "SQL"
                ' A supplies every AutoKardex row inside the period and is grouped per warehouse,
                ' company and product. B is the row whose FechaInicial falls in the same minute as
                ' the requested start, giving the opening InventarioInicial; C is the row whose
                ' FechaFinal falls in the same minute as the requested end, giving the closing
                ' figures. MAX picks the value repeated on each grouped row, and ISNULL gives 0
                ' when no B or C row exists. The outer query, aliased Resultado, lets the
                ' visibility filter test the summed aliases.
                sSQL = "SELECT * " & _
                       "FROM (" & _
                       "SELECT " & _
                       "   A.IDBodega, " & _
                       "A.IDCompania, " & _
                       "A.IDProducto, " & _
                       "MAX(D.Nombre) NombreProducto, " & _
                       "   ISNULL (MAX(B.InventarioInicial), 0) InventarioInicial, " & _
                       "   SUM (A.Entrada) Entrada, " & _
                       "   SUM (A.EntradaNac) EntradaNac, " & _
                       "   SUM (A.EntradaImp) EntradaImp, " & _
                       "   SUM (A.EntradaFV) EntradaFV,  " & _
                       "   SUM (A.EntradaOProd) EntradaOProd, " & _
                       "   SUM (A.EntradaDevRest) EntradaDevRest, " & _
                       "   SUM (A.EntradaInv) EntradaInv, " & _
                       "   SUM (A.EntradaUniPins) EntradaUniPins, " & _
                       "   SUM (A.EntradaTraspRetail) EntradaTraspRetail, " & _
                       "   SUM (A.EntradaEntLav) EntradaEntLav, " & _
                       "   SUM (A.EntradaTrapCiasa) EntradaTrapCiasa, " & _
                       "   SUM (A.EntradaVarios) EntradaVarios, " & _
                       "   SUM (A.InvInicial) InvInicial, " & _
                       "   SUM (A.InvCiclico) InvCiclico, " & _
                       "   SUM (A.EntradaLoc) EntradaLoc, " & _
                       "   SUM (A.SaleCuarentena) SaleCuarentena, " & _
                       "   SUM (A.Salidas) Salidas, " & _
                       "   SUM (A.SalidasGral) SalidasGral, " & _
                       "   SUM (A.SalidasVL) SalidasVL, " & _
                       "   SUM (A.SalidaFV) SalidaFV, " & _
                       "   SUM (A.SalidasExtras) SalidasExtras, " & _
                       "   SUM (A.SalidasMezclas) SalidasMezclas, " & _
                       "   SUM (A.SalidasFrescos) SalidasFrescos, " & _
                       "   SUM (A.SalidasTIF) SalidasTIF, " & _
                       "   SUM (A.SalidasVtaEmp) SalidasVtaEmp, " & _
                       "   SUM (A.SalidasRef) SalidasRef, " & _
                       "   SUM (A.SalidasPendientes) SalidasPendientes, " & _
                       "   SUM (A.SalidaTraspCIASA) SalidaTraspCIASA, " & _
                       "   SUM (A.SalidasTraspEntreInv) SalidasTraspEntreInv, " & _
                       "   SUM (A.SalidasVarios) SalidasVarios, " & _
                       "   SUM (A.EntraCuarentena) EntraCuarentena, " & _
                       "   SUM (A.AjusteCeroMerma) AjusteCeroMerma, " & _
                       "   SUM (A.AjusteCeroPerdida) AjusteCeroPerdida, " & _
                       "   SUM (A.AjusteCeroCocina) AjusteCeroCocina, " & _
                       "   SUM (A.AjusteCeroConsumoInt) AjusteCeroConsumoInt, " & _
                       "   SUM (A.AjusteCeroAMas) AjusteCeroAMas, " & _
                       "   SUM (A.AjusteCeroPorInv) AjusteCeroPorInv, " & _
                       "   SUM (A.AjusteCeroVarios) AjusteCeroVarios, " & _
                       "   SUM (A.AjusteMasMerma) AjusteMasMerma, " & _
                       "   SUM (A.AjusteMasPerdida) AjusteMasPerdida, " & _
                       "   SUM (A.AjusteMasCocina) AjusteMasCocina, " & _
                       "   SUM (A.AjusteMasConsumoInt) AjusteMasConsumoInt, " & _
                       "   SUM (A.AjusteMasAMas) AjusteMasAMas, " & _
                       "   SUM (A.AjusteMasPorInv) AjusteMasPorInv, " & _
                       "   SUM (A.AjusteMasVarios) AjusteMasVarios, " & _
                       "   SUM (A.AjusteMenosMerma) AjusteMenosMerma, " & _
                       "   SUM (A.AjusteMenosPerdida) AjusteMenosPerdida, " & _
                       "   SUM (A.AjusteMenosCocina) AjusteMenosCocina, " & _
                       "   SUM (A.AjusteMenosConsumoInt) AjusteMenosConsumoInt, " & _
                       "   SUM (A.AjusteMenosAMas) AjusteMenosAMas, " & _
                       "   SUM (A.AjusteMenosPorInv) AjusteMenosPorInv, " & _
                       "   SUM (A.AjusteMenosVarios) AjusteMenosVarios, " & _
                       "   SUM (A.AjusteDifCarga) AjusteDifCarga, " & _
                       "   ISNULL (MAX (C.InventarioFinal), 0) InventarioFinal, " & _
                       "   ISNULL (MAX (C.InventarioAsignado), 0) InventarioAsignado, " & _
                       "   ISNULL (MAX (C.InventarioDisponible), 0) InventarioDisponible " & _
                       "FROM " & _
                       "   AutoKardex A LEFT JOIN AutoKardex B on " & _
                       "      A.IDBodega = B.IDBodega AND " & _
                       "      A.IDCompania = B.IDCompania AND " & _
                       "      A.IDProducto = B.IDProducto AND " & _
                       "      DATEDIFF(n, B.FechaInicial, " & FormateaFechaHora(Me.FechaInicial) & ") = 0 " & _
                       "LEFT JOIN AutoKardex C on " & _
                       "      A.idBodega = C.idBodega AND " & _
                       "      A.IDCompania = C.IDCompania AND " & _
                       "      A.IDProducto = C.IDProducto AND " & _
                       "      DATEDIFF(n, C.FechaFinal, " & FormateaFechaHora(Me.FechaFinal) & ") = 0 " & _
                       "INNER JOIN Producto D on " & _
                       "      A.IDCompania = D.IDCompania AND " & _
                       "      A.IDProducto = D.IDProducto " & _
                       "WHERE " & _
                       "   A.FechaInicial >= " & FormateaFechaHora(Me.FechaInicial) & " AND " & _
                       "   A.FechaFinal <= DATEADD(s, 1, " & FormateaFechaHora(Me.FechaFinal) & ") " & _
                       "GROUP BY " & _
                       "   A.IDBodega, " & _
                       "A.IDCompania, " & _
                       "A.IDProducto " & _
                       ") Resultado " & _
                       "WHERE " & sWhere & _
                       "ORDER BY IDProducto"

            Case "ORA"
            Case "DB2"

        End Select

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            ' Only the aggregation, not the earlier column lookup, is sent with Comando when one
            ' is set.
            _AcumulaSelecciona = ObjetoDB.SeleccionaDB(sSQL, "Kardex", Me.Comando)
        Else
            _AcumulaSelecciona = ObjetoDB.SeleccionaDB(sSQL, "Kardex")
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Function


    ''' <summary>
    ''' Returns the SELECT text for one OpcionConsulta; an option outside the five cases falls
    ''' through the Select Case, and the function returns Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String

        Select Case OpcionConsulta
            ' ************************************************************************************************
            ' Consulto el Combo del Kardex Inicial
            ' ************************************************************************************************
            Case OpcionConsulta.ComboKardexIni
                ' Lists the exact start timestamps of AutoKardex periods that begin on the same
                ' calendar day as FechaInicial for one warehouse and company; DATEDIFF with d
                ' compares day boundaries, so 08:00 and 23:59 of one day both match.
                Return _
                "SELECT DISTINCT FechaInicial " & _
                "FROM AutoKardex " & _
                "WHERE IDBodega = " & Me.IDBodega.ToString & "   AND " & _
                "IDCompania = " & Me.IDCompania.ToString & "   AND " & _
                "DATEDIFF( d, FechaInicial, " & _
                FormateaFecha(Me.FechaInicial) & ") = 0 " & "ORDER BY FechaInicial"

                ' ************************************************************************************************
                ' Consulto el Combo del Kardex Final
                ' ************************************************************************************************
            Case OpcionConsulta.ComboKardexFin
                ' The same list for period ends, matched against the day of FechaFinal.
                Return _
                "SELECT DISTINCT FechaFinal " & _
                "FROM AutoKardex " & _
                "WHERE IDBodega = " & Me.IDBodega.ToString & "   AND " & _
                "IDCompania = " & Me.IDCompania.ToString & "   AND " & _
                "DATEDIFF( d, FechaFinal, " & _
                FormateaFecha(Me.FechaFinal) & ") = 0 " & "ORDER BY FechaFinal"

                ' ************************************************************************************************
                ' Solamente toma en cuenta las FechaInicial, FechaFinal
                ' ************************************************************************************************
            Case OpcionConsulta.FechaKardex
                ' In VB a string equals Nothing when it is Nothing or empty, so leaving either
                ' sort property blank selects the default date order.
                Dim sCriterio As String

                ' Genera Cadena
                sCriterio = "SELECT DISTINCT FechaInicial, FechaFinal"
                sCriterio &= " FROM Kardex"
                sCriterio &= " WHERE IDBodega = " & Me.IDBodega.ToString
                sCriterio &= " AND IDCompania = " & Me.IDCompania.ToString
                ' A period is listed when its start or its end lies in the half-open range from
                ' FechaInicial up to, but excluding, FechaFinal. With a range from day 1 to day
                ' 10, a period from day 28 of the previous month to day 3 matches by its end, and
                ' one from day 5 to day 15 matches by its start. One that starts before day 1 and
                ' ends after day 10 has neither end inside and is not listed.
                sCriterio &= " AND ((FechaInicial >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND FechaInicial < " & FormateaFecha(Me.FechaFinal) & ")"
                sCriterio &= " OR (FechaFinal >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND FechaFinal < " & FormateaFecha(Me.FechaFinal) & "))"

                ' Verifico si hay ordenamiento
                If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
                    ' No hay ordenamiento
                    sCriterio &= " ORDER BY FechaInicial, FechaFinal"
                Else
                    ' Hay ordenamiento
                    sCriterio &= " ORDER BY " & _OrdenaSQL()
                End If

                ' Retorno el criterio generado
                Return sCriterio

                ' ************************************************************************************************
                ' Solamente toma en cuenta las FechaInicial, FechaFinal
                ' ************************************************************************************************
            Case OpcionConsulta.FechaAutoKardex
                ' The same overlap query against AutoKardex, with the same ordering rule.
                Dim sCriterio As String

                ' Genera Cadena
                sCriterio = "SELECT DISTINCT FechaInicial, FechaFinal"
                sCriterio &= " FROM AutoKardex"
                sCriterio &= " WHERE IDBodega = " & Me.IDBodega.ToString
                sCriterio &= " AND IDCompania = " & Me.IDCompania.ToString
                sCriterio &= " AND ((FechaInicial >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND FechaInicial < " & FormateaFecha(Me.FechaFinal) & ")"
                sCriterio &= " OR (FechaFinal >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND FechaFinal < " & FormateaFecha(Me.FechaFinal) & "))"

                ' Verifico si hay ordenamiento
                If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
                    ' No hay ordenamiento
                    sCriterio &= " ORDER BY FechaInicial, FechaFinal"
                Else
                    ' Hay ordenamiento
                    sCriterio &= " ORDER BY " & _OrdenaSQL()
                End If

                ' Retorno el criterio generado
                Return sCriterio

                ' ************************************************************************************************
                ' Muestra el Detalle de Kardex segun producto
                ' ************************************************************************************************
            Case OpcionConsulta.DetalleKardex
                ' Joins the KardexIngreso, KardexAjuste and KardexSalida rows of one product in
                ' the period with UNION ALL, so duplicate rows are kept; each branch puts NULL in
                ' the columns meant for the other kinds.
                Dim sCriterio As String

                ' Toma los datos de los Ingresos
                sCriterio = " SELECT KI.IDBodega, B.Nombre AS NombreBodega, KI.IDCompania, C.Nombre AS NombreCompania, KI.FechaInicial, KI.FechaFinal, KI.IDProducto, "
                ' Under UNION rules the result's column names come from this first SELECT, and the
                ' later branches supply values by position only.
                sCriterio &= " P.Nombre AS NombreProducto, KI.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, KI.IDTipoTransaccion AS IDTipoTransaccionI, TTI.Nombre AS NombreTTIngreso, "
                sCriterio &= " KI.Cantidad AS CantidadI, CKI.Tipo AS TipoI, NULL AS IDTipoTransaccionA, NULL AS NombreTTAjuste, NULL AS CantidadA, NULL AS TipoA, NULL "
                sCriterio &= " AS IDTipoSalida, NULL AS NombreTipoSalida, NULL AS IDTipoTransaccionS, NULL AS NombreTTSalida, NULL AS CantidadS, NULL AS TipoS"
                sCriterio &= " FROM KardexIngreso AS KI INNER JOIN"
                sCriterio &= " Bodega AS B ON KI.IDBodega = B.IDBodega INNER JOIN"
                sCriterio &= " Compania AS C ON KI.IDCompania = C.IDCompania INNER JOIN"
                sCriterio &= " Producto AS P ON KI.IDCompania = P.IDCompania AND KI.IDProducto = P.IDProducto INNER JOIN"
                ' These INNER JOINs keep a movement only when its type pair exists in both
                ' CreaKardexIngreso and IngresoTransaccion and both type names exist.
                sCriterio &= " CreaKardexIngreso AS CKI ON KI.IDTipoIngreso = CKI.IDTipoIngreso AND KI.IDTipoTransaccion = CKI.IDTipoTransaccion INNER JOIN"
                sCriterio &= " IngresoTransaccion AS IT ON CKI.IDTipoIngreso = IT.IDTipoIngreso AND CKI.IDTipoTransaccion = IT.IDTipoTransaccion INNER JOIN"
                sCriterio &= " TipoIngreso AS TI ON IT.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
                sCriterio &= " TipoTransaccion AS TTI ON IT.IDTipoTransaccion = TTI.IDTipoTransaccion"
                sCriterio &= " WHERE KI.IDBodega = " & Me.IDBodega.ToString
                sCriterio &= " AND KI.IDCompania = " & Me.IDCompania.ToString
                sCriterio &= " AND ((KI.FechaInicial >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND KI.FechaInicial < " & FormateaFecha(Me.FechaFinal) & ")"
                sCriterio &= " OR (KI.FechaFinal >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND KI.FechaFinal < " & FormateaFecha(Me.FechaFinal) & "))"
                ' Every branch repeats the same warehouse, company, period and product filter,
                ' because UNION ALL applies no filter across branches.
                sCriterio &= " AND KI.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

                ' Hace El Union
                sCriterio &= " UNION ALL"

                ' Toma los datos de los Ajustes
                sCriterio &= " SELECT  KA.IDBodega, B.Nombre AS NombreBodega, KA.IDCompania, C.Nombre AS NombreCompania, KA.FechaInicial, KA.FechaFinal, KA.IDProducto, "
                sCriterio &= " P.Nombre AS NombreProducto, NULL AS IDTipoTransaccionA, NULL AS NombreTTAjuste, NULL AS CantidadA, NULL AS TipoA, NULL AS IDTipoSalida, NULL "
                sCriterio &= " AS NombreTipoSalida, KA.IDTipoTransaccion, TTA.Nombre AS NombreTTIngreso, KA.Cantidad, CKA.Tipo, NULL AS IDTipoTransaccionS, NULL "
                sCriterio &= " AS NombreTTSalida, NULL AS CantidadS, NULL AS TipoS, NULL, NULL"
                sCriterio &= " FROM KardexAjuste AS KA INNER JOIN"
                sCriterio &= " Bodega AS B ON KA.IDBodega = B.IDBodega INNER JOIN"
                sCriterio &= " Compania AS C ON KA.IDCompania = C.IDCompania INNER JOIN"
                sCriterio &= " Producto AS P ON KA.IDCompania = P.IDCompania AND KA.IDProducto = P.IDProducto INNER JOIN"
                ' Rows from KardexAjuste join CreaKardexAjuste on the transaction type alone, with
                ' no second type key as in the other two branches.
                sCriterio &= " CreaKardexAjuste AS CKA ON KA.IDTipoTransaccion = CKA.IDTipoTransaccion INNER JOIN"
                sCriterio &= " TipoTransaccion AS TTA ON CKA.IDTipoTransaccion = TTA.IDTipoTransaccion"
                sCriterio &= " WHERE KA.IDBodega = " & Me.IDBodega.ToString
                sCriterio &= " AND KA.IDCompania = " & Me.IDCompania.ToString
                sCriterio &= " AND ((KA.FechaInicial >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND KA.FechaInicial < " & FormateaFecha(Me.FechaFinal) & ")"
                sCriterio &= " OR (KA.FechaFinal >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND KA.FechaFinal < " & FormateaFecha(Me.FechaFinal) & "))"
                sCriterio &= " AND KA.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

                ' Hace El Union
                sCriterio &= " UNION ALL"

                ' Toma los datos de las Salidas
                sCriterio &= " SELECT KS.IDBodega, B.Nombre AS NombreBodega, KS.IDCompania, C.Nombre AS NombreCompania, KS.FechaInicial, KS.FechaFinal, KS.IDProducto, "
                sCriterio &= " P.Nombre AS NombreProducto, NULL AS IDTipoTransaccionA, NULL AS NombreTTAjuste, NULL AS CantidadA, NULL AS TipoA, NULL AS IDTipoSalida, NULL "
                sCriterio &= " AS NombreTipoSalida, NULL AS IDTipoTransaccionS, NULL AS NombreTTSalida, NULL AS CantidadS, NULL AS TipoS, KS.IDTipoSalida AS IDTipoSalida, TS.Nombre, "
                sCriterio &= " KS.IDTipoTransaccion, TTS.Nombre AS NombreTTIngreso, KS.Cantidad, CKS.Tipo"
                sCriterio &= " FROM KardexSalida AS KS INNER JOIN"
                sCriterio &= " Bodega AS B ON KS.IDBodega = B.IDBodega INNER JOIN"
                sCriterio &= " Compania AS C ON KS.IDCompania = C.IDCompania INNER JOIN"
                sCriterio &= " Producto AS P ON KS.IDCompania = P.IDCompania AND KS.IDProducto = P.IDProducto INNER JOIN"
                ' Rows from KardexSalida need their type pair in both CreaKardexSalida and
                ' SalidaTransaccion, as the first branch does with its own tables.
                sCriterio &= " CreaKardexSalida AS CKS ON KS.IDTipoSalida = CKS.IDTipoSalida AND KS.IDTipoTransaccion = CKS.IDTipoTransaccion INNER JOIN"
                sCriterio &= " SalidaTransaccion AS ST ON CKS.IDTipoSalida = ST.IDTipoSalida AND CKS.IDTipoTransaccion = ST.IDTipoTransaccion INNER JOIN"
                sCriterio &= " TipoSalida AS TS ON ST.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
                sCriterio &= " TipoTransaccion AS TTS ON ST.IDTipoTransaccion = TTS.IDTipoTransaccion"
                sCriterio &= " WHERE KS.IDBodega = " & Me.IDBodega.ToString
                sCriterio &= " AND KS.IDCompania = " & Me.IDCompania.ToString
                sCriterio &= " AND ((KS.FechaInicial >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND KS.FechaInicial < " & FormateaFecha(Me.FechaFinal) & ")"
                sCriterio &= " OR (KS.FechaFinal >= " & FormateaFecha(Me.FechaInicial)
                sCriterio &= " AND KS.FechaFinal < " & FormateaFecha(Me.FechaFinal) & "))"
                sCriterio &= " AND KS.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

                ' Ordena por Producto
                If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
                    sCriterio &= _
                    " ORDER BY KI.IDBodega, KI.IDCompania, KI.FechaInicial, KI.FechaFinal, KI.IDProducto"
                Else
                    sCriterio &= " ORDER BY " & _OrdenaSQL()
                End If

                ' Retorno el criterio generado
                Return sCriterio

        End Select

    End Function


    ''' <summary>
    ''' Runs the query that _CreaCondicion builds for the option; the Integer is converted back to
    ''' OpcionConsulta there, so values 0 to 4 select the five cases.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet

        'Crea el objeto a usar
        Dim ObjetoDB As Object = TipoDB("strConnSQL")

        Dim sSQL As String

        'Define el Query SQL para Seleccionar
        sSQL = _CreaCondicion(OpcionConsulta)


        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            ' Whichever option ran, the result table is named "Kardex".
            _Selecciona = ObjetoDB.SeleccionaDB(sSQL, "Kardex", Me.Comando)
        Else
            _Selecciona = ObjetoDB.SeleccionaDB(sSQL, "Kardex")
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Function

    ''' <summary>
    ''' Reads the row identified by all five key parts, with dates compared exactly as
    ''' FormateaFechaHora writes them; the same joins as in _Selecciona supply the names.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        'Crea el objeto a usar
        Dim ObjetoDB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Define el Query SQL para Seleccionar
        sSQL = "SELECT  K.IDBodega, B.Nombre AS NombreBodega, K.IDCompania, C.Nombre AS NombreCompania, K.FechaInicial, K.FechaFinal, K.IDProducto, P.Nombre AS NombreProducto,"
        sSQL &= " K.InventarioInicial, K.InventarioFinal, K.InventarioAsignado, K.InventarioDisponible, K.InventarioPendienteAsignar"
        sSQL &= " FROM Kardex AS K INNER JOIN"
        sSQL &= " Bodega AS B ON K.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON K.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON K.IDCompania = P.IDCompania AND K.IDProducto = P.IDProducto"
        ' Unlike the filtered searches, zero or unset key parts are still compared here, so all
        ' five must be assigned.
        sSQL &= " WHERE K.IDBodega = " & Me.IDBodega.ToString
        sSQL &= " AND K.IDCompania = " & Me.IDCompania.ToString
        sSQL &= " AND FechaInicial = " & FormateaFechaHora(Me.FechaInicial)
        sSQL &= " AND FechaFinal = " & FormateaFechaHora(Me.FechaFinal)
        sSQL &= " AND K.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            _SeleccionaLlave = ObjetoDB.SeleccionaDB(sSQL, "Kardex", Me.Comando)
        Else
            _SeleccionaLlave = ObjetoDB.SeleccionaDB(sSQL, "Kardex")
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Function

    ''' <summary>
    ''' The same listing as _Selecciona, plus one optional filter chosen by CampoBusca and
    ''' ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        'Crea el objeto a usar
        Dim ObjetoDB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        'Define el Query SQL para Seleccionar
        sSQL = "SELECT   K.IDBodega, B.Nombre AS NombreBodega, K.IDCompania, C.Nombre AS NombreCompania, K.FechaInicial, K.FechaFinal, K.IDProducto, P.Nombre AS NombreProducto,"
        sSQL &= " K.InventarioInicial, K.InventarioFinal, K.InventarioAsignado, K.InventarioDisponible, K.InventarioPendienteAsignar"
        sSQL &= " FROM Kardex AS K INNER JOIN"
        sSQL &= " Bodega AS B ON K.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON K.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON K.IDCompania = P.IDCompania AND K.IDProducto = P.IDProducto"
        sSQL &= " WHERE 1 = 1"

        'Filtra la seleccion segun se precise la llave o parte de ella
        If Me.IDBodega <> 0 Then sSQL &= " AND K.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then sSQL &= " AND K.IDCompania = " & Me.IDCompania.ToString
        If Me.FechaInicial <> Nothing Then sSQL &= " AND FechaInicial = " & FormateaFechaHora(Me.FechaInicial)
        If Me.FechaFinal <> Nothing Then sSQL &= " AND FechaFinal = " & FormateaFechaHora(Me.FechaFinal)

        'Filtra la seleccion segun el campo de busqueda
        Select Case Me.CampoBusca
            ' CampoBusca is compared with the enum member names as text. For example, "Producto"
            ' with ValorBusca "Ha" adds P.Nombre LIKE 'Ha%', a prefix match on the product name. A
            ' CampoBusca that matches no case adds no filter.
            Case TipoBusqueda.IDProducto.ToString
                sSQL &= " AND K.IDProducto LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"

            Case TipoBusqueda.Producto.ToString
                sSQL &= " AND P.Nombre LIKE '" & _TextoSQL(Me.ValorBusca) & "%'"

            Case TipoBusqueda.InventarioInicial.ToString
                ' Numeric fields require an exact match on the parsed value: "5.00" becomes 5 and
                ' matches a stored 5, while unparsable text becomes NULL and returns no rows.
                sSQL &= " AND InventarioInicial= " & _NumeroSQL(Me.ValorBusca)

            Case TipoBusqueda.InventarioFinal.ToString
                sSQL &= " AND InventarioFinal= " & _NumeroSQL(Me.ValorBusca)

            Case TipoBusqueda.InventarioAsignado.ToString
                sSQL &= " AND InventarioAsignado= " & _NumeroSQL(Me.ValorBusca)

            Case TipoBusqueda.InventarioDisponible.ToString
                sSQL &= " AND InventarioDisponible= " & _NumeroSQL(Me.ValorBusca)

            Case TipoBusqueda.InventarioPendienteAsignar.ToString
                sSQL &= " AND InventarioPendienteAsignar= " & _NumeroSQL(Me.ValorBusca)

        End Select

        'Ordena la busqueda
        sSQL &= " ORDER BY " & _OrdenaSQL()

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            _SeleccionaBusca = ObjetoDB.SeleccionaDB(sSQL, "Kardex", Me.Comando)
        Else
            _SeleccionaBusca = ObjetoDB.SeleccionaDB(sSQL, "Kardex")
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Function

    ''' <summary>
    ''' Loads the row for the current key into this object's properties. Callers set the five key
    ''' parts, call SeleccionaProceso, and then check _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim dtDatos As DataTable
        Dim dsDatos As DataSet

        'Toma los datos de la llave primaria
        dsDatos = Me._SeleccionaLlave

        'Verifica si hay error
        If Me._Err = False Then
            'Asigna la tabla de datos
            dtDatos = dsDatos.Tables(0)

            'Verifica si hay registros
            If dtDatos.Rows.Count > 0 Then
                'Asigna el valor devuelvo la columnas de la tabla
                Me.IDBodega = dtDatos.Rows(0)("IDBodega")
                ' The names go straight into the fields because their properties are read-only.
                ' The other columns go through the setters, so the inventory figures are rounded
                ' to nDECIMALES on load.
                Me._NombreBodega = dtDatos.Rows(0)("NombreBodega")
                Me.IDCompania = dtDatos.Rows(0)("IDCompania")
                Me._NombreCompania = dtDatos.Rows(0)("NombreCompania")
                Me.FechaInicial = dtDatos.Rows(0)("FechaInicial")
                Me.FechaFinal = dtDatos.Rows(0)("FechaFinal")
                Me.IDProducto = dtDatos.Rows(0)("IDProducto")
                Me._NombreProducto = dtDatos.Rows(0)("NombreProducto")
                ' A DBNull in any copied column cannot be converted to the property type and
                ' raises an InvalidCastException instead of setting _Err.
                Me.InventarioInicial = dtDatos.Rows(0)("InventarioInicial")
                Me.InventarioFinal = dtDatos.Rows(0)("InventarioFinal")
                Me.InventarioAsignado = dtDatos.Rows(0)("InventarioAsignado")
                Me.InventarioDisponible = dtDatos.Rows(0)("InventarioDisponible")
                Me.InventarioPendienteAsignar = dtDatos.Rows(0)("InventarioPendienteAsignar")
            Else
                'Genera el error porque no hay datos que llenar
                Me._Err = True
                ' A missing row is reported as an error, and the properties keep their previous
                ' values; the dates in the message use the current culture's default text
                ' conversion.
                Me._ErrorStr = "Falta información en la entidad Kardex para el IDBodega " & Me.IDBodega.ToString & " IDCompania " & Me.IDCompania.ToString & " FechaInicial " & Me.FechaInicial & " FechaFinal " & Me.FechaFinal & " IDProducto " & Me.IDProducto
            End If
        End If

    End Sub

    ''' <summary>
    ''' Like _Selecciona, but it also filters on IDProducto when that is not empty, and it falls
    ''' back to a fixed key order when no sort is given.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim ObjetoDB As Object = TipoDB("strConnSQL")
        Dim sSQL As String

        sSQL = "SELECT K.IDBodega, B.Nombre AS NombreBodega, K.IDCompania, C.Nombre AS NombreCompania, K.FechaInicial, K.FechaFinal, K.IDProducto, P.Nombre AS NombreProducto,"
        sSQL &= " K.InventarioInicial, K.InventarioFinal, K.InventarioAsignado, K.InventarioDisponible, K.InventarioPendienteAsignar"
        sSQL &= " FROM Kardex AS K INNER JOIN"
        sSQL &= " Bodega AS B ON K.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON K.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " Producto AS P ON K.IDCompania = P.IDCompania AND K.IDProducto = P.IDProducto"
        sSQL &= " WHERE 1 = 1"

        If Me.IDBodega <> 0 Then sSQL &= " AND K.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then sSQL &= " AND K.IDCompania = " & Me.IDCompania.ToString
        If Me.FechaInicial <> Nothing Then sSQL &= " AND FechaInicial = " & FormateaFechaHora(Me.FechaInicial)
        If Me.FechaFinal <> Nothing Then sSQL &= " AND FechaFinal = " & FormateaFechaHora(Me.FechaFinal)
        ' For a String, "<> Nothing" is False for both Nothing and "", so an empty product ID adds
        ' no filter.
        If Me.IDProducto <> Nothing Then sSQL &= " AND K.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"

        ' If either CampoOrdena or TipoOrdena is Nothing or empty, the key order below is used.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            ' No hay ordenamiento
            sSQL &= " ORDER BY K.IDBodega,K.IDCompania,FechaInicial,FechaFinal,K.IDProducto"
        Else
            ' Hay ordenamiento
            sSQL &= " ORDER BY " & _OrdenaSQL()
        End If

        'Ejecuta el comando SQL
        If Me._EsTransaccion Then
            _SeleccionaBuscaGeneral = ObjetoDB.SeleccionaDB(sSQL, "Kardex", Me.Comando)
        Else
            _SeleccionaBuscaGeneral = ObjetoDB.SeleccionaDB(sSQL, "Kardex")
        End If

        'Actualiza las propiedades para la excepcion
        Me._Err = ObjetoDB.Err
        Me._ErrorStr = ObjetoDB.ErrorStr

    End Function

    ''' <summary>
    ''' Maps a TipoBusqueda position to its name: 0 gives "IDProducto", 1 gives "Producto" and 6
    ''' gives "InventarioPendienteAsignar". Any other number matches no case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case TipoBusqueda.IDProducto
                Return "IDProducto"
            Case TipoBusqueda.Producto
                Return "Producto"
            Case TipoBusqueda.InventarioInicial
                Return "InventarioInicial"
            Case TipoBusqueda.InventarioFinal
                Return "InventarioFinal"
            Case TipoBusqueda.InventarioAsignado
                Return "InventarioAsignado"
            Case TipoBusqueda.InventarioDisponible
                Return "InventarioDisponible"
            Case TipoBusqueda.InventarioPendienteAsignar
                Return "InventarioPendienteAsignar"
        End Select

    End Function


#End Region

#Region " Interface Publica "

    ''' <summary>
    ''' The public members below only forward to the private methods of the same name; all the state
    ''' they use comes from properties set beforehand.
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

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function AutoSelecciona() As DataSet
        Return _AutoSelecciona()
    End Function

    Public Function AcumulaSelecciona() As DataSet
        Return _AcumulaSelecciona()
    End Function

    ''' <summary>
    ''' The enum value goes to the Integer overload of _Selecciona, which passes it on to
    ''' _CreaCondicion.
    ''' </summary>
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

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' The names are listed in TipoBusqueda order, so the n-th name equals ComboSeleccion(n) and is
    ''' also the CampoBusca text that _SeleccionaBusca recognises.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Me._ComboBusqueda("IDProducto,Producto,InventarioInicial" & _
        ",InventarioFinal,InventarioAsignado,InventarioDisponible,InventarioPendienteAsignar", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function


#End Region

End Class
