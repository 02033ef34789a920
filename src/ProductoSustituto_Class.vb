' Reads and writes rows of the ProductoSustituto table, each keyed by destination, company, base
' product and substitute product. It builds SQL text from the object's properties and hands it to
' the database object returned by TipoDB. The public methods are thin wrappers over private ones,
' and the data methods copy Err and ErrorStr from that database object after each call (the count
' does so only on failure), so callers check them afterwards. Reads join Destino, Compania and
' Producto to add display names, and SeleccionaProceso loads one keyed row back into the
' properties. Writes either run alone or, through ProcesaBloque, on the command of a transaction
' that spans several calls and is ended by a final call that commits or rolls back.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
''' <summary>
''' Holds one substitute product for a destination, company and base product, identified by
''' those three plus the substitute product. It writes through TipoDB directly, or inside a
''' shared transaction via ProcesaBloque.
''' </summary>
Public Class ProductoSustituto_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Selects the query that CuentaPorCondicion builds; CuentaPorSustituto (0) is the only member,
    ''' and any other value produces no query text.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorSustituto = 0
    End Enum

    ''' <summary>
    ''' Chooses the fixed query used by Selecciona(OpcionConsulta); AsignaExistencias (0) is the
    ''' only member, built in _CreaCadenaConsulta.
    ''' </summary>
    Enum TipoConsulta
        AsignaExistencias = 0
    End Enum

    ''' <summary>
    ''' Command of the running ProcesaBloque transaction, passed as the extra argument to EjecutaDB
    ''' and SeleccionaDB while _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Every data method checks this flag to choose between the plain database call and the one
    ''' that takes Comando. The Comando setter sets it, and _ProcesaBloque clears it only when a
    ''' block ends or is rolled back.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Once a command is assigned the object stays bound to it until a ProcesaBloque
            ' block ends or is rolled back.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property
    '************************************************************************
    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property
    Private _IDDestino As String

    ''' <summary>
    ''' Written into SQL as a bare number through ToString, so unlike the three String keys it is
    ''' never quoted or escaped.
    ''' </summary>
    Public Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Int64)
            _IDCompania = Value
        End Set
    End Property
    Private _IDCompania As Int64

    Public Property IDProductoBase() As String
        Get
            Return _IDProductoBase
        End Get
        Set(ByVal Value As String)
            _IDProductoBase = Value
        End Set
    End Property
    Private _IDProductoBase As String

    Public Property IDProductoSustituto() As String
        Get
            Return _IDProductoSustituto
        End Get
        Set(ByVal Value As String)
            _IDProductoSustituto = Value
        End Set
    End Property
    Private _IDProductoSustituto As String

    ''' <summary>
    ''' Changed by Modifica and read back by SeleccionaProceso. SeleccionaBusca with CampoBusca
    ''' "Prioridad" matches it exactly, not by prefix.
    ''' </summary>
    Public Property Prioridad() As Integer
        Get
            Return _Prioridad
        End Get
        Set(ByVal Value As Integer)
            _Prioridad = Value
        End Set
    End Property
    Private _Prioridad As Integer

    ''' <summary>
    ''' Both factors are written and read as whole numbers with no range check, so zero or negative
    ''' values reach the table unchanged.
    ''' </summary>
    Public Property FactorSustitucionA() As Integer
        Get
            Return _FactorSustitucionA
        End Get
        Set(ByVal Value As Integer)
            _FactorSustitucionA = Value
        End Set
    End Property
    Private _FactorSustitucionA As Integer

    Public Property FactorSustitucionB() As Integer
        Get
            Return _FactorSustitucionB
        End Get
        Set(ByVal Value As Integer)
            _FactorSustitucionB = Value
        End Set
    End Property
    Private _FactorSustitucionB As Integer

    ''' <summary>
    ''' FechaInicio and FechaFin pass through FormateaFecha in Agrega and Modifica, and the text it
    ''' returns is placed in the SQL with no quotes added around it.
    ''' </summary>
    Public Property FechaInicio() As Date
        Get
            Return _FechaInicio
        End Get
        Set(ByVal Value As Date)
            _FechaInicio = Value
        End Set
    End Property
    Private _FechaInicio As Date

    Public Property FechaFin() As Date
        Get
            Return _FechaFin
        End Get
        Set(ByVal Value As Date)
            _FechaFin = Value
        End Set
    End Property
    Private _FechaFin As Date

    ''' <summary>
    ''' The read-only names are filled only by SeleccionaProceso.
    ''' </summary>
    Public ReadOnly Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
    End Property
    Private _NombreDestino As String

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Private _NombreCompania As String

    Public ReadOnly Property NombreProductoBase() As String
        Get
            Return _NombreProductoBase
        End Get
    End Property
    Private _NombreProductoBase As String

    Public ReadOnly Property NombreProductoSustituto() As String
        Get
            Return _NombreProductoSustituto
        End Get
    End Property
    Private _NombreProductoSustituto As String

    ''' <summary>
    ''' Set only by ProcesaBloque. "SI" makes _ProcesaBloque open a new transaction, and any other
    ''' value reuses the TransaccionDB passed in.
    ''' </summary>
    Private Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property
    Private _InicioTransaccion As String

    ''' <summary>
    ''' "NO" runs the operation on the transaction's command and "SI" ends the transaction; any
    ''' other value does neither.
    ''' </summary>
    Private Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property
    Private _FinTransaccion As String

    ''' <summary>
    ''' Transaction object from TipoTransaccionDB. This class uses its cmd, commit, rollback, Err
    ''' and ErrorStr members, and ProcesaBloque hands it back to the caller after each step.
    ''' </summary>
    Private Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property
    Private _TransaccionDB As Object

    ' Duplica las comillas simples para usar el valor dentro de una cadena SQL
    Private Function _EscapaCadena(ByVal Valor As String) As String
        ' Example: "O'Neil" becomes "O''Neil", so the value stays one literal inside the
        ' surrounding quotes.
        Return Replace(Valor, "'", "''")
    End Function

    ' Arma la clausula ORDER BY con el campo y tipo de ordenamiento, o la de omision
    Private Function _ClausulaOrdena(ByVal OrdenOmision As String) As String
        ' If either value is unset, the default order passed in is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return OrdenOmision
        End If
        Dim sCampo As String = CStr(CampoOrdena)
        Dim sTipo As String = CStr(TipoOrdena)
        ' The field list may hold several comma-separated names made of word characters, dots and
        ' brackets, such as "PS.Prioridad, [PS].IDDestino". Text with a space inside a name,
        ' parentheses or a semicolon fails, as does any direction other than ASC or DESC in any
        ' letter case, and the default order is used instead.
        If Not Regex.IsMatch(sCampo, "^\s*[\w\.\[\]]+(\s*,\s*[\w\.\[\]]+)*\s*$") _
           OrElse Not Regex.IsMatch(sTipo, "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase) Then
            Return OrdenOmision
        End If
        ' Example: fields "PS.Prioridad, PS.FechaFin" with "desc" give " ORDER BY PS.Prioridad,
        ' PS.FechaFin desc". In SQL the direction applies only to the last field, so PS.Prioridad
        ' stays ascending.
        Return " ORDER BY " & sCampo & " " & sTipo
    End Function

    ''' <summary>
    ''' Inserts one row from the current values of all nine writable properties; the outcome is read
    ''' afterwards from Err and ErrorStr.
    ''' </summary>
    Private Sub _Agrega()
        Dim DBtmp As Object
        Dim strConsulta As String

        DBtmp = TipoDB("strConnSQL")

        ' The column list and the VALUES list must keep the same order.
        strConsulta = "INSERT INTO ProductoSustituto (IDDestino, IDCompania, IDProductoBase,"
        strConsulta &= " IDProductoSustituto, Prioridad,FactorSustitucionA,FactorSustitucionB,"
        strConsulta &= " FechaInicio, FechaFin)"
        ' String keys are quoted and escaped while numbers are written bare, so IDDestino "D'1"
        ' with IDCompania 5 starts the list as VALUES('D''1',5,'.
        strConsulta &= " VALUES('" & _EscapaCadena(IDDestino) & "',"
        strConsulta &= IDCompania.ToString & ",'"
        strConsulta &= _EscapaCadena(IDProductoBase) & "','"
        strConsulta &= _EscapaCadena(IDProductoSustituto) & "',"
        strConsulta &= Prioridad.ToString & ","
        strConsulta &= FactorSustitucionA.ToString & ","
        strConsulta &= FactorSustitucionB.ToString & ","
        strConsulta &= FormateaFecha(FechaInicio) & ","
        strConsulta &= FormateaFecha(FechaFin) & ")"

        ' Inside a ProcesaBloque block the insert runs on the transaction's command, so it lasts
        ' only if the block later commits.
        If _EsTransaccion Then
            DBtmp.EjecutaDB(strConsulta, Comando)
        Else
            DBtmp.EjecutaDB(strConsulta)
        End If

        ' Copied after every execution so both the caller and _ProcesaBloque can test _Err.
        _Err = DBtmp.Err
        _ErrorStr = DBtmp.ErrorStr
    End Sub
    '********************************************************************************
    Private Sub _Elimina()
        Dim DBtmp As Object
        Dim strConsulta As String

        DBtmp = TipoDB("strConnSQL")

        strConsulta = "DELETE FROM ProductoSustituto"
        strConsulta &= " WHERE IDDestino = '" & _EscapaCadena(IDDestino) & "'"
        strConsulta &= " AND IDCompania = " & IDCompania.ToString
        strConsulta &= " AND IDProductoBase = '" & _EscapaCadena(IDProductoBase) & "'"
        strConsulta &= " AND IDProductoSustituto = '" & _EscapaCadena(IDProductoSustituto) & "'"

        If _EsTransaccion Then
            DBtmp.EjecutaDB(strConsulta, Comando)
        Else
            DBtmp.EjecutaDB(strConsulta)
        End If

        _Err = DBtmp.Err
        _ErrorStr = DBtmp.ErrorStr
    End Sub
    '********************************************************************************
    Private Sub _Modifica()
        Dim DBtmp As Object
        Dim strConsulta As String

        DBtmp = TipoDB("strConnSQL")

        ' Only priority, factors and dates are written. The key columns appear only in the WHERE
        ' clause, so moving a record to another key takes Elimina followed by Agrega.
        strConsulta = "UPDATE ProductoSustituto SET "
        strConsulta &= " Prioridad = " & Prioridad.ToString & ","
        strConsulta &= " FactorSustitucionA = " & FactorSustitucionA.ToString & ","
        strConsulta &= " FactorSustitucionB = " & FactorSustitucionB.ToString & ","
        strConsulta &= " FechaInicio = " & FormateaFecha(FechaInicio) & ","
        strConsulta &= " FechaFin = " & FormateaFecha(FechaFin)
        strConsulta &= " WHERE IDDestino = '" & _EscapaCadena(IDDestino) & "'"
        strConsulta &= " AND IDCompania = " & IDCompania.ToString
        strConsulta &= " AND IDProductoBase = '" & _EscapaCadena(IDProductoBase) & "'"
        strConsulta &= " AND IDProductoSustituto = '" & _EscapaCadena(IDProductoSustituto) & "'"

        If _EsTransaccion Then
            DBtmp.EjecutaDB(strConsulta, Comando)
        Else
            DBtmp.EjecutaDB(strConsulta)
        End If

        _Err = DBtmp.Err
        _ErrorStr = DBtmp.ErrorStr
    End Sub
    '********************************************************************************
    Private Function _Selecciona() As DataSet
        Dim DBtmp As Object
        Dim strConsulta As String
        Dim dsADO As DataSet

        DBtmp = TipoDB("strConnSQL")

        strConsulta = "SELECT PS.IDDestino, D.Nombre AS NombreDestino, PS.IDCompania, C.Nombre AS NombreCompania, PS.IDProductoBase, PB.Nombre AS NombreProductoBase, "
        strConsulta &= " PS.IDProductoSustituto, PST.Nombre AS NombreProductoSustituto, PS.Prioridad, PS.FactorSustitucionA, PS.FactorSustitucionB, PS.FechaInicio, PS.FechaFin"
        ' The inner joins leave out records with no matching destination, company or product.
        ' Products are matched on company as well, so both products must belong to the
        ' record's company.
        strConsulta &= " FROM ProductoSustituto AS PS INNER JOIN"
        strConsulta &= " Destino AS D ON PS.IDDestino = D.IDDestino INNER JOIN"
        strConsulta &= " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN"
        strConsulta &= " Producto AS PB ON PS.IDCompania = PB.IDCompania AND PS.IDProductoBase = PB.IDProducto INNER JOIN"
        strConsulta &= " Producto AS PST ON PS.IDCompania = PST.IDCompania AND PS.IDProductoSustituto = PST.IDProducto"

        strConsulta &= _ClausulaOrdena(" ORDER BY PS.IDDestino,PS.IDCompania, PS.IDProductoBase,PS.IDProductoSustituto")

        If _EsTransaccion Then
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto", Comando)
        Else
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto")
        End If

        _Err = DBtmp.Err
        _ErrorStr = DBtmp.ErrorStr

        Return dsADO
    End Function
    '********************************************************************************
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strConsulta As String

        Select Case OpcionConsulta
            Case TipoConsulta.AsignaExistencias
                strConsulta = "SELECT PS.IDDestino, D.Nombre AS NombreDestino, PS.IDCompania, C.Nombre AS NombreCompania, PS.IDProductoBase, PB.Nombre AS NombreProductoBase, "
                strConsulta &= " PS.IDProductoSustituto, PST.Nombre AS NombreProductoSustituto, PS.Prioridad, PS.FactorSustitucionA, PS.FactorSustitucionB, PS.FechaInicio, PS.FechaFin"
                strConsulta &= " FROM ProductoSustituto AS PS INNER JOIN"
                strConsulta &= " Destino AS D ON PS.IDDestino = D.IDDestino INNER JOIN"
                strConsulta &= " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN"
                strConsulta &= " Producto AS PB ON PS.IDCompania = PB.IDCompania AND PS.IDProductoBase = PB.IDProducto INNER JOIN"
                strConsulta &= " Producto AS PST ON PS.IDCompania = PST.IDCompania AND PS.IDProductoSustituto = PST.IDProducto"
                strConsulta &= " WHERE PS.IDDestino = '" & _EscapaCadena(IDDestino) & "'"
                strConsulta &= " AND PS.IDCompania = " & IDCompania.ToString
                strConsulta &= " AND PS.IDProductoBase = '" & _EscapaCadena(IDProductoBase) & "'"
                ' Only substitutes valid at this moment are returned, with both dates
                ' inclusive. They are ordered by ascending Prioridad, so the lowest value
                ' comes first.
                strConsulta &= " AND PS.FechaInicio <= " & FormateaFecha(Now)
                strConsulta &= " AND PS.FechaFin >= " & FormateaFecha(Now)
                strConsulta &= " ORDER BY PS.Prioridad"
            ' Any other option leaves the query as Nothing.
            Case Else
        End Select
        Return strConsulta
    End Function
    '********************************************************************************
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim DBtmp As Object
        Dim strConsulta As String
        Dim dsADO As DataSet

        DBtmp = TipoDB("strConnSQL")

        strConsulta = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto", Comando)
        Else
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto")
        End If

        _Err = DBtmp.Err
        _ErrorStr = DBtmp.ErrorStr

        Return dsADO
    End Function
    ''' <summary>
    ''' Reads the record for the full key together with its joined names; _SeleccionaProceso takes
    ''' the first row of this result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DBtmp As Object
        Dim strConsulta As String
        Dim dsADO As DataSet

        DBtmp = TipoDB("strConnSQL")

        strConsulta = "SELECT  PS.IDDestino, D.Nombre AS NombreDestino, PS.IDCompania, C.Nombre AS NombreCompania, PS.IDProductoBase, PB.Nombre AS NombreProductoBase, "
        strConsulta &= " PS.IDProductoSustituto, PST.Nombre AS NombreProductoSustituto, PS.Prioridad, PS.FactorSustitucionA, PS.FactorSustitucionB, PS.FechaInicio, PS.FechaFin"
        strConsulta &= " FROM ProductoSustituto AS PS INNER JOIN"
        strConsulta &= " Destino AS D ON PS.IDDestino = D.IDDestino INNER JOIN"
        strConsulta &= " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN"
        strConsulta &= " Producto AS PB ON PS.IDCompania = PB.IDCompania AND PS.IDProductoBase = PB.IDProducto INNER JOIN"
        strConsulta &= " Producto AS PST ON PS.IDCompania = PST.IDCompania AND PS.IDProductoSustituto = PST.IDProducto"
        strConsulta &= " WHERE PS.IDDestino = '" & _EscapaCadena(IDDestino) & "'"
        strConsulta &= " AND PS.IDCompania = " & IDCompania.ToString
        strConsulta &= " AND PS.IDProductoBase = '" & _EscapaCadena(IDProductoBase) & "'"
        strConsulta &= " AND PS.IDProductoSustituto = '" & _EscapaCadena(IDProductoSustituto) & "'"

        If _EsTransaccion Then
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto", Comando)
        Else
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto")
        End If

        _Err = DBtmp.Err
        _ErrorStr = DBtmp.ErrorStr

        Return dsADO
    End Function
    '******************************************************************************
    Private Enum TipoBusqueda
        IDDestino
        Destino
        IDProductoBase
        ProductoBase
        IDProductoSustituto
        ProductoSustituto
        Prioridad
    End Enum

    ''' <summary>
    ''' Filters on the one field named by CampoBusca, using the text in ValorBusca. For example,
    ''' CampoBusca "Destino" with ValorBusca "Nor" adds D.Nombre LIKE 'Nor%'.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim DBtmp As Object
        Dim strConsulta As String
        Dim dsADO As DataSet

        DBtmp = TipoDB("strConnSQL")

        strConsulta = "SELECT PS.IDDestino, D.Nombre AS NombreDestino, PS.IDCompania, C.Nombre AS NombreCompania, PS.IDProductoBase, PB.Nombre AS NombreProductoBase, "
        strConsulta &= " PS.IDProductoSustituto, PST.Nombre AS NombreProductoSustituto, PS.Prioridad, PS.FactorSustitucionA, PS.FactorSustitucionB, PS.FechaInicio, PS.FechaFin"
        strConsulta &= " FROM ProductoSustituto AS PS INNER JOIN"
        strConsulta &= " Destino AS D ON PS.IDDestino = D.IDDestino INNER JOIN"
        strConsulta &= " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN"
        strConsulta &= " Producto AS PB ON PS.IDCompania = PB.IDCompania AND PS.IDProductoBase = PB.IDProducto INNER JOIN"
        strConsulta &= " Producto AS PST ON PS.IDCompania = PST.IDCompania AND PS.IDProductoSustituto = PST.IDProducto"
        ' The always-true condition lets each optional filter start with AND.
        strConsulta &= " WHERE 1 = 1"

        ' Any CampoBusca value not listed adds no filter, so the search returns every record.
        ' Text fields match by prefix, and because only quotes are escaped, % or _ in
        ' ValorBusca still act as LIKE wildcards.
        Select Case CampoBusca
            Case "IDDestino"
                strConsulta &= " AND PS.IDDestino LIKE '" & _EscapaCadena(ValorBusca) & "%'"
            Case "Destino"
                strConsulta &= " AND D.Nombre LIKE '" & _EscapaCadena(ValorBusca) & "%'"
            Case "IDCompania"
                ' Val reads only the leading number and Str adds a leading space, so "12abc"
                ' becomes " 12". Text with no number becomes 0, which matches company 0.
                strConsulta &= " AND PS.IDCompania = " & Str(Val(ValorBusca))
            Case "Compania"
                strConsulta &= " AND C.Nombre LIKE '" & _EscapaCadena(ValorBusca) & "%'"
            Case "IDProductoBase"
                strConsulta &= " AND PS.IDProductoBase LIKE '" & _EscapaCadena(ValorBusca) & "%'"
            Case "ProductoBase"
                strConsulta &= " AND PB.Nombre LIKE '" & _EscapaCadena(ValorBusca) & "%'"
            Case "IDProductoSustituto"
                strConsulta &= " AND PS.IDProductoSustituto LIKE '" & _EscapaCadena(ValorBusca) & "%'"
            Case "ProductoSustituto"
                strConsulta &= " AND PST.Nombre LIKE '" & _EscapaCadena(ValorBusca) & "%'"
            Case "Prioridad"
                strConsulta &= " AND PS.Prioridad = " & Str(Val(ValorBusca))
        End Select

        strConsulta &= _ClausulaOrdena(" ORDER BY PS.IDDestino,PS.IDCompania, PS.IDProductoBase,PS.IDProductoSustituto")

        If _EsTransaccion Then
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto", Comando)
        Else
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto")
        End If

        _Err = DBtmp.Err
        _ErrorStr = DBtmp.ErrorStr

        Return dsADO
    End Function
    '******************************************************************************
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DBtmp As Object
        Dim strConsulta As String
        Dim dsADO As DataSet

        DBtmp = TipoDB("strConnSQL")

        strConsulta = "SELECT  PS.IDDestino, D.Nombre AS NombreDestino, PS.IDCompania, C.Nombre AS NombreCompania, PS.IDProductoBase, PB.Nombre AS NombreProductoBase, "
        strConsulta &= " PS.IDProductoSustituto, PST.Nombre AS NombreProductoSustituto, PS.Prioridad, PS.FactorSustitucionA, PS.FactorSustitucionB, PS.FechaInicio, PS.FechaFin"
        strConsulta &= " FROM ProductoSustituto AS PS INNER JOIN"
        strConsulta &= " Destino AS D ON PS.IDDestino = D.IDDestino INNER JOIN"
        strConsulta &= " Compania AS C ON PS.IDCompania = C.IDCompania INNER JOIN"
        strConsulta &= " Producto AS PB ON PS.IDCompania = PB.IDCompania AND PS.IDProductoBase = PB.IDProducto INNER JOIN"
        strConsulta &= " Producto AS PST ON PS.IDCompania = PST.IDCompania AND PS.IDProductoSustituto = PST.IDProducto"
        strConsulta &= " WHERE 1 = 1"
        ' A String equals Nothing when it is empty too, so an empty key also leaves its filter
        ' out.
        If IDDestino <> Nothing Then
            strConsulta &= " AND PS.IDDestino = '" & _EscapaCadena(IDDestino) & "'"
        End If
        ' An Int64 compared with Nothing is compared with 0, so company 0 can never be used as
        ' a filter here.
        If IDCompania <> Nothing Then
            strConsulta &= " AND PS.IDCompania = " & IDCompania.ToString
        End If
        If IDProductoBase <> Nothing Then
            strConsulta &= " AND PS.IDProductoBase = '" & _EscapaCadena(IDProductoBase) & "'"
        End If
        If IDProductoSustituto <> Nothing Then
            strConsulta &= " AND PS.IDProductoSustituto = '" & _EscapaCadena(IDProductoSustituto) & "'"
        End If

        strConsulta &= _ClausulaOrdena(" ORDER BY PS.IDDestino,PS.IDcompania,PS.IDProductoBase,PS.IDProductoSustituto")

        If _EsTransaccion Then
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto", Comando)
        Else
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto")
        End If

        _Err = DBtmp.Err
        _ErrorStr = DBtmp.ErrorStr

        Return dsADO
    End Function
    '******************************************************************************
    Private Sub _SeleccionaProceso()
        Dim dsADO As DataSet
        Dim dtTable As DataTable

        dsADO = _SeleccionaLlave()
        ' When the query fails, _Err is already set by _SeleccionaLlave and the properties keep
        ' their previous values.
        If Not _Err Then
            dtTable = dsADO.Tables(0)

            ' Only the first row is read.
            If dtTable.Rows.Count > 0 Then
                _NombreDestino = dtTable.Rows(0).Item("NombreDestino")
                _NombreCompania = dtTable.Rows(0).Item("NombreCompania")
                _NombreProductoBase = dtTable.Rows(0).Item("NombreProductoBase")
                _NombreProductoSustituto = dtTable.Rows(0).Item("NombreProductoSustituto")
                Prioridad = dtTable.Rows(0).Item("Prioridad")
                FactorSustitucionA = dtTable.Rows(0).Item("FactorSustitucionA")
                FactorSustitucionB = dtTable.Rows(0).Item("FactorSustitucionB")
                FechaInicio = dtTable.Rows(0).Item("FechaInicio")
                FechaFin = dtTable.Rows(0).Item("FechaFin")
            Else
                ' The key values are joined with no separator, so IDDestino "D1" with
                ' IDCompania 5 shows as "D15" followed by both product IDs.
                _Err = True
                _ErrorStr = "Falta información en la entidad ProductoSustituto para el IDDestino,IDCompania, "
                _ErrorStr &= " IDProductoBase,IDProductoSustituto " & IDDestino & IDCompania.ToString
                _ErrorStr &= IDProductoBase & IDProductoSustituto
            End If
        End If
        ' Both objects are released on every path. dtTable is still Nothing when the query failed,
        ' so its check passes over it.
        If Not dsADO Is Nothing Then
            dsADO.Dispose()
            dsADO = Nothing
        End If
        If Not dtTable Is Nothing Then
            dtTable.Dispose()
            dtTable = Nothing
        End If
    End Sub
    '******************************************************************************
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim ComboSeleccionRegreso As String

        Select Case Seleccion
            Case 0
                ComboSeleccionRegreso = "IDDestino"
            Case 1
                ComboSeleccionRegreso = "Destino"
            Case 2
                ComboSeleccionRegreso = "IDProductoBase"
            Case 3
                ComboSeleccionRegreso = "ProductoBase"
            Case 4
                ComboSeleccionRegreso = "IDProductoSustituto"
            Case 5
                ComboSeleccionRegreso = "ProductoSustituto"
            Case 6
                ComboSeleccionRegreso = "Prioridad"

        End Select
        Return ComboSeleccionRegreso
    End Function
    '******************************************************************************
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
    '******************************************************************************
    Private Sub _Procesa()
        ' A commit that fails is followed by a rollback; if that rollback also fails, its
        ' error replaces the commit error in _Err and _ErrorStr.
        If Not _Err Then ' Ya que no hubo error empezamos commit
            ' Only a successful commit clears the error state, so Err is False after the closing
            ' step only when the changes were actually committed.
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
                Exit Sub
            End If
        Else ' hay error empezamos rollback()
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub
    '******************************************************************************
    Private Enum TipoOperacion
        Agrega
        Modifica
        Elimina
    End Enum
    ''' <summary>
    ''' Runs one step of a shared transaction. With InicioTransaccion "SI" a new transaction is
    ''' opened, otherwise the one passed in by the caller is reused. With FinTransaccion "NO"
    ''' the operation runs on that transaction's command; with "SI" no operation runs and the
    ''' transaction is only committed or rolled back. A block is therefore ("SI", Agrega, "NO")
    ''' then ("NO", Modifica, "NO") then ("NO", any, "SI"), and the last call commits both
    ''' changes.
    ''' </summary>
    Private Sub _ProcesaBloque(ByVal bTipoOperacion As TipoOperacion)
        ' "SI" replaces whatever transaction the caller passed in, so sending "SI" in the middle
        ' of a block starts a second, separate transaction without ending the first.
        If InicioTransaccion = "SI" Then ' inicio de transaccion
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        If FinTransaccion = "NO" Then    ' no es final de transaccion
            ' Assigning Comando also sets _EsTransaccion, so every later call on this object
            ' runs on that command until the block ends or is rolled back.
            Comando = TransaccionDB.cmd 'preparamos comando para transaccion multiple
            ' A bTipoOperacion outside 0 to 2 falls to Case Else and runs nothing, but Comando is
            ' still bound.
            Select Case bTipoOperacion
                Case TipoOperacion.Agrega
                    _Agrega()
                Case TipoOperacion.Modifica
                    _Modifica()
                Case TipoOperacion.Elimina
                    _Elimina()
                Case Else
            End Select
        End If
        ' A call with "SI" at both ends opens a transaction with no statements and commits it at
        ' once.
        If FinTransaccion = "SI" Then
            _Procesa()
            ' Later calls on this object run outside any transaction, although _Comando still
            ' holds the old command.
            _EsTransaccion = False
        Else
            ' A failed middle step rolls the whole transaction back at once, so the caller
            ' must not send the closing "SI" call after it.
            If _Err Then
                _Rollback()
                _EsTransaccion = False
            End If
        End If
    End Sub
    '******************************************************************************
    '******************************************************************************
    '******************************************************************************
    '******************************************************************************
    Private Function _CreaCadenaCuentaPorSustituto() As String
        Dim strConsulta As String

        strConsulta = "SELECT Count(*) AS nRegistros"
        strConsulta &= " FROM ProductoSustituto "
        strConsulta &= " WHERE IDCompania= " & IDCompania.ToString
        strConsulta &= " AND IDProductoSustituto = '" & _EscapaCadena(IDProductoSustituto) & "'"

        Return strConsulta
    End Function
    '********************************************************************************
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim strConsulta As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorSustituto
                strConsulta = _CreaCadenaCuentaPorSustituto()
            Case Else
        End Select
        Return strConsulta
    End Function
    '********************************************************************************
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim DBtmp As Object
        Dim strConsulta As String
        Dim cadOuter As String
        Dim dsADO As DataSet
        Dim dtTable As DataTable
        Dim nRegistros As Integer = 0

        DBtmp = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        strConsulta = _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto", Comando)
        Else
            dsADO = DBtmp.SeleccionaDB(strConsulta, "ProductoSustituto")
        End If

        ' On success _Err is left as it was, so an error from an earlier call remains.
        If Not DBtmp.err Then
            dtTable = dsADO.Tables(0)
            If dtTable.Rows.Count > 0 Then
                ' A null count yields Nothing, which becomes 0 when stored in the Integer.
                nRegistros = IIf(dtTable.Rows(0).IsNull("nRegistros"), Nothing, dtTable.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = DBtmp.Err
            _ErrorStr = DBtmp.ErrorStr
        End If
        If Not dsADO Is Nothing Then
            dsADO.Dispose()
            dsADO = Nothing
        End If
        If Not dtTable Is Nothing Then
            dtTable.Dispose()
            dtTable = Nothing
        End If

        Return nRegistros
    End Function
    '********************************************************************************
    Public Sub Agrega()
        _Agrega()
    End Sub
    '********************************************************************************
    Public Sub Elimina()
        _Elimina()
    End Sub
    '********************************************************************************
    Public Sub Modifica()
        _Modifica()
    End Sub
    '********************************************************************************
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    '********************************************************************************
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function
    '********************************************************************************
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    '********************************************************************************
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    '********************************************************************************
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    '********************************************************************************
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    '********************************************************************************
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        '**** Nombre logico que aparecera en el Combo de Busquedas
        '****    Le sigue el Nombre Fisico que es el mismo que el de la forma y DataGrid
        '****      se separan por una ","
        _ComboBusqueda("IDDestino,Destino,IDProductoBase,ProductoBase,IDProductoSustituto,ProductoSustituto,Prioridad", ddlBusqueda)
    End Sub
    '********************************************************************************
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    '********************************************************************************
    Public Sub ProcesaBloque(ByVal sInicioTransaccion As String, ByVal bTipoOperacion As Integer, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        ' The error state is cleared first, so each step reports only its own result.
        _Err = False
        _ErrorStr = Nothing
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        ' This check comes after the InicioTransaccion one, so when both values are missing
        ' ErrorStr names FinTransaccion.
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' The check applies only to "NO", because "SI" opens its own transaction and accepts a
        ' Nothing argument.
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If
        If _Err = False Then
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _ProcesaBloque(bTipoOperacion)
            ' oTransaccionDB is ByRef. After a "SI" start it receives the new transaction, which
            ' the caller passes back on the later steps of the block.
            oTransaccionDB = TransaccionDB
        End If
    End Sub
    '********************************************************************************
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
    '********************************************************************************
End Class
