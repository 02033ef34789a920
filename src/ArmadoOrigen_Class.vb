' Reads and writes rows of the ArmadoOrigen table, which links an IDArmado to an IDOrigen, by
' building SQL text from the object's properties and running it through the object that
' TipoDB("strConnSQL") returns. Callers first set the key properties (IDArmado and IDOrigen, plus
' IDCompania and IDProducto for some queries, or the inherited CampoBusca, ValorBusca, CampoOrdena
' and TipoOrdena), then call a public method that hands off to the private method of the same
' name. Most database methods copy the database object's Err and ErrorStr into _Err and _ErrorStr,
' so callers check those after each call. Once Comando is set, every statement except the combo
' load runs on that command. SeleccionaProceso fills the read-only name and packing properties
' from the joined row for the current key.
Imports LORSANIX.General_Module
Imports System.Web

Public Class ArmadoOrigen_Class
  Inherits LORSANIX.EntidadGenerica_Class

#Region " Propiedades "

  ''' <summary>
  ''' Held as a plain object and passed unchanged as the extra argument of EjecutaDB and
  ''' SeleccionaDB whenever _EsTransaccion is True.
  ''' </summary>
  Private _Comando    As Object
  ''' <summary>
  ''' Starts False and is only ever set True, by the Comando setter; Reinicia leaves it alone, so an
  ''' instance that was given a command keeps using it.
  ''' </summary>
  Private _EsTransaccion As Boolean = False

  ''' <summary>
  ''' Assigning any value, even Nothing, switches the instance to the overloads that take Comando.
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

  Private _IDArmado As Integer
  Public Property IDArmado() As Integer
    Get
      Return _IDArmado
    End Get
    Set(ByVal Value As Integer)
      _IDArmado = Value
    End Set
  End Property

  Private _IDOrigen As String
  Public Property IDOrigen() As String
    Get
      Return _IDOrigen
    End Get
    Set(ByVal Value As String)
      _IDOrigen = Value
    End Set
  End Property

  Private _IDProducto As String
  Public Property IDProducto() As String
    Get
      Return _IDProducto
    End Get
    Set(ByVal Value As String)
      _IDProducto = Value
    End Set
  End Property

  Private _IDCompania As String
  ''' <summary>
  ''' The value is kept as text in _IDCompania and converted to Integer on each read and write; the
  ''' queries treat 0 as no company filter.
  ''' </summary>
  Public Property IDCompania() As Integer
    Get
      Return _IDCompania
    End Get
    Set(ByVal Value As Integer)
      _IDCompania = Value
    End Set
  End Property

  Private _NombreCompania As String
  Public ReadOnly Property NombreCompania() As String
    Get
      Return _NombreCompania
    End Get
  End Property

  Private _NombreProducto As String
  Public ReadOnly Property NombreProducto() As String
    Get
      Return _NombreProducto
    End Get
  End Property

  Private _CajaXConjunto As Integer
  Public ReadOnly Property CajaXConjunto() As Integer
    Get
      Return _CajaXConjunto
    End Get
  End Property

  Private _UnidadXCaja As Double
  Public ReadOnly Property UnidadXCaja() As Double
    Get
      ' Only the read is rounded to nDECIMALES places; the stored field keeps the full value
      ' loaded by SeleccionaProceso.
      Return Math.Round(_UnidadXCaja, nDECIMALES)
    End Get
  End Property

  Private _CamaConjunto As Integer
  Public ReadOnly Property CamaConjunto() As Integer
    Get
      Return _CamaConjunto
    End Get
  End Property

  Private _NombreOrigen As String
  Public ReadOnly Property NombreOrigen() As String
    Get
      Return _NombreOrigen
    End Get
  End Property

#End Region

#Region " Funciones y Procedimientos Privados "
  ''' <summary>
  ''' Doubles each single quote so the value can sit inside a SQL string literal, e.g. O'Neil
  ''' becomes O''Neil; Nothing is returned as is, and VB concatenation then writes it as an empty
  ''' literal ''.
  ''' </summary>
  Private Function _EscapaTexto(ByVal Valor As String) As String
    If Valor Is Nothing Then
      Return Valor
    End If
    Return Valor.Replace("'", "''")
  End Function

  ''' <summary>
  ''' Parses with NumberStyles.Number under the invariant culture (sign, decimal point, thousands
  ''' separators, surrounding spaces), e.g. " 1,250.5" gives "1250.5"; text that fails to parse, or
  ''' Nothing, gives the SQL keyword NULL, and a comparison with NULL matches no rows under standard
  ''' null semantics.
  ''' </summary>
  Private Function _ValorNumerico(ByVal Valor As String) As String
    Dim numero As Decimal
    If Valor IsNot Nothing AndAlso Decimal.TryParse(Valor.Trim(), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, numero) Then
      Return numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End If
    Return "NULL"
  End Function

  ''' <summary>
  ''' Builds the ORDER BY clause from the inherited CampoOrdena and TipoOrdena; Convert.ToString
  ''' turns Nothing into an empty string, and an empty field name gives no ordering.
  ''' </summary>
  Private Function _CadenaOrdena() As String
    Dim campo As String = Convert.ToString(CampoOrdena).Trim()
    Dim tipo As String = Convert.ToString(TipoOrdena).Trim()
    ' The field may hold only word characters, dots, brackets, commas and spaces, e.g. "P.Nombre,
    ' O.Nombre"; anything else drops the whole clause rather than the bad part.
    If campo.Length = 0 OrElse Not System.Text.RegularExpressions.Regex.IsMatch(campo, "^[\w\.\[\], ]+$") Then
      Return ""
    End If
    ' Direction must be ASC, DESC (any case) or empty; anything else is dropped, so CampoOrdena
    ' "P.Nombre" with TipoOrdena "up" gives " ORDER BY P.Nombre ".
    If Not System.Text.RegularExpressions.Regex.IsMatch(tipo, "^(ASC|DESC)?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
      tipo = ""
    End If
    Return " ORDER BY " & campo & " " & tipo
  End Function

  Private Sub _Agrega()
    Dim dbTabla
    Dim strSQL As String
    dbTabla = TipoDB("strConnSQL")

    strSQL = "INSERT INTO ArmadoOrigen(IDArmado, IDOrigen)"

    ' IDArmado goes in as a bare number and IDOrigen as a quoted, escaped string.
    strSQL = strSQL & " VALUES (" & IDArmado.ToString & ",'" & _EscapaTexto(IDOrigen) & "')"

    ' The same branch appears in every method that runs SQL: with a command the statement joins
    ' the caller's transaction, otherwise the database object runs it alone.
    If _EsTransaccion Then
      Call dbTabla.EjecutaDB(strSQL, Comando)
    Else
      Call dbTabla.EjecutaDB(strSQL)
    End If

    ' The outcome is reported only through these two fields; nothing is thrown or returned.
    _Err = dbTabla.Err
    _ErrorStr = dbTabla.ErrorStr
  End Sub

  ''' <summary>
  ''' Deletes only the link matching both IDArmado and IDOrigen.
  ''' </summary>
  Private Sub _Elimina()
    Dim dbTabla
    Dim strSQL As String

    dbTabla = TipoDB("strConnSQL")
    strSQL = "DELETE FROM ArmadoOrigen"
    strSQL = strSQL & " WHERE IDArmado = " & IDArmado.ToString
    strSQL = strSQL & " AND IDOrigen = '" & _EscapaTexto(IDOrigen) & "'"

    If _EsTransaccion Then
      Call dbTabla.EjecutaDB(strSQL, Comando)
    Else
      Call dbTabla.EjecutaDB(strSQL)
    End If

    _Err = dbTabla.Err
    _ErrorStr = dbTabla.ErrorStr
  End Sub

#Region "Eliminacion"

  ''' <summary>
  ''' PorArmado, the only member of TipoEliminacion, limits the delete to the current IDArmado, so
  ''' every origin linked to that armado is removed in one statement.
  ''' </summary>
  Private Function _CreaCadenaElimina(ByVal TipoEliminacion As ArmadoOrigen_Class.TipoEliminacion)
    Dim strSQL As String

    strSQL = "DELETE FROM ArmadoOrigen"
    Select Case TipoEliminacion
      Case ArmadoOrigen_Class.TipoEliminacion.PorArmado
        strSQL = strSQL & " WHERE IDArmado = " & IDArmado.ToString
    End Select

    Return (strSQL)
  End Function

  Private Sub _Elimina(ByVal TipoEliminacion As ArmadoOrigen_Class.TipoEliminacion)
    Dim dbTabla
    Dim strSQL As String

    dbTabla = TipoDB("strConnSQL")
    strSQL = _CreaCadenaElimina(TipoEliminacion)

    If _EsTransaccion Then
      Call dbTabla.EjecutaDB(strSQL, Comando)
    Else
      Call dbTabla.EjecutaDB(strSQL)
    End If

    _Err = dbTabla.Err
    _ErrorStr = dbTabla.ErrorStr
  End Sub

#End Region

#Region "Seleccion"

  ''' <summary>
  ''' The inner joins pull company, product and origin names and the packing columns from Armado, so
  ''' a link whose Armado, Origen, Producto or Compania row is absent is left out of the result.
  ''' </summary>
  Private Function _Selecciona() As DataSet
    Dim dbTabla
    Dim strSQL As String
    Dim ds As DataSet

    dbTabla = TipoDB("strConnSQL")

    strSQL = "SELECT AO.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, "
    strSQL &= " AO.IDOrigen, O.Nombre AS NombreOrigen"
    strSQL &= " FROM ArmadoOrigen AS AO INNER JOIN"
    strSQL &= " Armado AS A ON AO.IDArmado = A.IDArmado INNER JOIN"
    strSQL &= " Origen AS O ON AO.IDOrigen = O.IDOrigen INNER JOIN"
    strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
    strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania"
    ' "1 = 1" lets each optional filter below be appended with a leading AND.
    strSQL = strSQL & " WHERE 1 = 1"
    ' An IDCompania of 0 returns links for every company.
    If IDCompania <> 0 Then
      strSQL = strSQL & " AND P.IDCompania = " & IDCompania.ToString
    End If
    strSQL = strSQL & _CadenaOrdena()

    If _EsTransaccion Then
      ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen", Comando)
    Else
      ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen")
    End If

    _Err = dbTabla.Err
    _ErrorStr = dbTabla.ErrorStr

    Return (ds)
  End Function

  ''' <summary>
  ''' Ranks the links of one company, product and origin by units per set, largest first: 12 units
  ''' per box times 40 boxes (480) comes before 24 times 10 (240).
  ''' </summary>
  Private Function _CreaSeleccionaMaxPresentacion() As String
    Dim strSQL As String

    strSQL = "SELECT AO.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, "
    strSQL &= " AO.IDOrigen, O.Nombre AS NombreOrigen"
    strSQL &= " FROM ArmadoOrigen AS AO INNER JOIN"
    strSQL &= " Armado AS A ON AO.IDArmado = A.IDArmado INNER JOIN"
    strSQL &= " Origen AS O ON AO.IDOrigen = O.IDOrigen INNER JOIN"
    strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
    strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania"
    strSQL = strSQL & " WHERE A.IDCompania = " & IDCompania.ToString
    strSQL = strSQL & " AND A.IDProducto = '" & _EscapaTexto(IDProducto) & "'"
    strSQL = strSQL & " AND AO.IDOrigen = '" & _EscapaTexto(IDOrigen) & "'"
    strSQL = strSQL & " ORDER BY (UnidadXCaja * CajaXConjunto) Desc"

    Return (strSQL)
  End Function

  ''' <summary>
  ''' Adds a label column, e.g. IDArmado 5, IDOrigen "AB" and origin name "Sur" give "Armado=5, AB
  ''' Sur", and renames CajaXConjunto to CajaXPallet and CamaConjunto to CamaPallet; Compania is not
  ''' joined, so there is no company name.
  ''' </summary>
  Private Function _CreaSeleccionaPorArmado() As String
    Dim strSQL As String

    strSQL = "SELECT 'Armado=' + CAST(AO.IDArmado AS varchar(8)) + ', ' + AO.IDOrigen + ' ' + O.Nombre AS ArmadoOrigen, AO.IDArmado, AO.IDOrigen, O.Nombre AS NombreOrigen, "
    strSQL &= " A.IDProducto, P.Nombre AS NombreProducto, A.CajaXConjunto AS CajaXPallet, A.UnidadXCaja, A.CamaConjunto AS CamaPallet"
    strSQL &= " FROM ArmadoOrigen AS AO INNER JOIN"
    strSQL &= " Armado AS A ON AO.IDArmado = A.IDArmado INNER JOIN"
    strSQL &= " Origen AS O ON AO.IDOrigen = O.IDOrigen INNER JOIN"
    strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto"
    strSQL = strSQL & " WHERE AO.IDArmado = " & IDArmado.ToString

    Return (strSQL)
  End Function

  ''' <summary>
  ''' Same columns and label as PorArmado, but the label column is named Origen and the filter is on
  ''' IDOrigen alone.
  ''' </summary>
  Private Function _CreaSeleccionaPorOrigen() As String
    Dim strSQL As String

    strSQL = "SELECT 'Armado=' + CAST(AO.IDArmado AS varchar(8)) + ', ' + AO.IDOrigen + ' ' + O.Nombre AS Origen, AO.IDArmado, AO.IDOrigen, O.Nombre AS NombreOrigen, A.IDProducto, "
    strSQL &= " P.Nombre AS NombreProducto, A.CajaXConjunto AS CajaXPallet, A.UnidadXCaja, A.CamaConjunto AS CamaPallet"
    strSQL &= " FROM ArmadoOrigen AS AO INNER JOIN"
    strSQL &= " Armado AS A ON AO.IDArmado = A.IDArmado INNER JOIN"
    strSQL &= " Origen AS O ON AO.IDOrigen = O.IDOrigen INNER JOIN"
    strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto"
    strSQL = strSQL & " WHERE AO.IDOrigen = '" & _EscapaTexto(IDOrigen) & "'"

    Return (strSQL)
  End Function

  ''' <summary>
  ''' Same filters as MaxPresentacion without the ordering.
  ''' </summary>
  Private Function _CreaSeleccionaPorOrigenProductoCompania() As String
    Dim strSQL As String

    strSQL = "SELECT AO.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, "
    strSQL &= " AO.IDOrigen, O.Nombre AS NombreOrigen"
    strSQL &= " FROM ArmadoOrigen AS AO INNER JOIN"
    strSQL &= " Armado AS A ON AO.IDArmado = A.IDArmado INNER JOIN"
    strSQL &= " Origen AS O ON AO.IDOrigen = O.IDOrigen INNER JOIN"
    strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
    strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania"
    strSQL = strSQL & " WHERE A.IDCompania = " & IDCompania.ToString
    strSQL = strSQL & " AND A.IDProducto = '" & _EscapaTexto(IDProducto) & "'"
    strSQL = strSQL & " AND AO.IDOrigen = '" & _EscapaTexto(IDOrigen) & "'"

    Return (strSQL)
  End Function
  ''' <summary>
  ''' Maps each TipoConsulta member to its builder; only the builder runs here, and _Selecciona
  ''' executes the text.
  ''' </summary>
  Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As ArmadoOrigen_Class.TipoConsulta) As String
    Dim cadena As String

    Select Case OpcionConsulta
      Case ArmadoOrigen_Class.TipoConsulta.MaxPresentacion
        cadena = _CreaSeleccionaMaxPresentacion()
      Case ArmadoOrigen_Class.TipoConsulta.PorArmado
        cadena = _CreaSeleccionaPorArmado()
      Case ArmadoOrigen_Class.TipoConsulta.PorOrigen
        cadena = _CreaSeleccionaPorOrigen()
      Case ArmadoOrigen_Class.TipoConsulta.PorOrigenProductoCompania
        cadena = _CreaSeleccionaPorOrigenProductoCompania()
    End Select
    Return (cadena)
  End Function

  Private Function _Selecciona(ByVal OpcionConsulta As ArmadoOrigen_Class.TipoConsulta) As DataSet
    Dim dbTabla
    Dim strSQL As String
    Dim ds As DataSet

    dbTabla = TipoDB("strConnSQL")
    strSQL = _CreaCadenaConsulta(OpcionConsulta)

    If _EsTransaccion Then
      ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen", Comando)
    Else
      ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen")
    End If

    _Err = dbTabla.Err
    _ErrorStr = dbTabla.ErrorStr

    Return (ds)

  End Function

  ''' <summary>
  ''' Looks up a single link by both key parts; _SeleccionaProceso reads only the first row it
  ''' returns.
  ''' </summary>
  Private Function _SeleccionaLlave() As DataSet
    Dim dbTabla
    Dim strSQL As String
    Dim ds As DataSet

    dbTabla = TipoDB("strConnSQL")

    strSQL = "SELECT  AO.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, "
    strSQL &= " AO.IDOrigen, O.Nombre AS NombreOrigen"
    strSQL &= " FROM ArmadoOrigen AS AO INNER JOIN"
    strSQL &= " Armado AS A ON AO.IDArmado = A.IDArmado INNER JOIN"
    strSQL &= " Origen AS O ON AO.IDOrigen = O.IDOrigen INNER JOIN"
    strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
    strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania"
    strSQL = strSQL & " WHERE AO.IDArmado = " & IDArmado.ToString
    strSQL = strSQL & " AND AO.IDOrigen = '" & _EscapaTexto(IDOrigen) & "'"

    If _EsTransaccion Then
      ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen", Comando)
    Else
      ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen")
    End If

    _Err = dbTabla.Err
    _ErrorStr = dbTabla.ErrorStr

    Return (ds)
  End Function

  ''' <summary>
  ''' Adds the company filter, then at most one condition picked by the inherited CampoBusca and
  ''' compared with ValorBusca; a CampoBusca not listed adds nothing and returns every link for the
  ''' company filter.
  ''' </summary>
  Private Function _SeleccionaBusca() As DataSet
    Dim dbTabla
    Dim strSQL As String
    Dim ds As DataSet

    dbTabla = TipoDB("strConnSQL")

    strSQL = "SELECT AO.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, "
    strSQL &= " AO.IDOrigen, O.Nombre AS NombreOrigen"
    strSQL &= " FROM ArmadoOrigen AS AO INNER JOIN"
    strSQL &= " Armado AS A ON AO.IDArmado = A.IDArmado INNER JOIN"
    strSQL &= " Origen AS O ON AO.IDOrigen = O.IDOrigen INNER JOIN"
    strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
    strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania"
    strSQL = strSQL & " WHERE 1 = 1"
    If IDCompania <> 0 Then
      strSQL = strSQL & " AND P.IDCompania = " & IDCompania.ToString
    End If
    ' Numeric fields go through _ValorNumerico; text fields use a prefix LIKE, e.g. CampoBusca
    ' "Producto" with ValorBusca "Gal" adds P.Nombre LIKE 'Gal%'. A % or _ in ValorBusca acts as a
    ' LIKE wildcard, and IDCompania and Compania are accepted here though _ComboSeleccion never
    ' returns them.
    Select Case CampoBusca
      Case "IDArmado"
        strSQL = strSQL & " AND AO.IDArmado = " & _ValorNumerico(ValorBusca)
      Case "IDCompania"
        strSQL = strSQL & " AND A.IDCompania = " & _ValorNumerico(ValorBusca)
      Case "Compania"
        strSQL = strSQL & " AND C.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
      Case "IDProducto"
        strSQL = strSQL & " AND A.IDProducto LIKE '" & _EscapaTexto(ValorBusca) & "%'"
      Case "Producto"
        strSQL = strSQL & " AND P.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
      Case "CajaXConjunto"
        strSQL = strSQL & " AND CajaXConjunto = " & _ValorNumerico(ValorBusca)
      Case "UnidadXCaja"
        strSQL = strSQL & " AND UnidadXCaja = " & _ValorNumerico(ValorBusca)
      Case "CamaConjunto"
        strSQL = strSQL & " AND CamaConjunto = " & _ValorNumerico(ValorBusca)
      Case "IDOrigen"
        strSQL = strSQL & " AND AO.IDOrigen LIKE '" & _EscapaTexto(ValorBusca) & "%'"
      Case "Origen"
        strSQL = strSQL & " AND O.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
    End Select
    strSQL = strSQL & _CadenaOrdena()

    If _EsTransaccion Then
      ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen", Comando)
    Else
      ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen")
    End If

    _Err = dbTabla.Err
    _ErrorStr = dbTabla.ErrorStr

    Return (ds)
  End Function

  ''' <summary>
  ''' Copies the first row of the key lookup into the fields; IDArmado and IDOrigen are rewritten
  ''' through their properties from the row.
  ''' </summary>
  Private Sub _SeleccionaProceso()
    Dim ds As DataSet
    Dim dt As DataTable

    ds = _SeleccionaLlave()
    If Not _Err Then
      dt = ds.Tables(0)
      ' When no row matches, _Err is set even though the query itself succeeded.
      If dt.Rows.Count > 0 Then
        IDArmado = dt.Rows(0).Item("IDArmado")
        _IDCompania = dt.Rows(0).Item("IDCompania")
        _NombreCompania = dt.Rows(0).Item("NombreCompania")
        _IDProducto = dt.Rows(0).Item("IDProducto")
        _NombreProducto = dt.Rows(0).Item("NombreProducto")
        _CajaXConjunto = dt.Rows(0).Item("CajaXConjunto")
        _UnidadXCaja = dt.Rows(0).Item("UnidadXCaja")          
        _CamaConjunto = dt.Rows(0).Item("CamaConjunto")
        IDOrigen = dt.Rows(0).Item("IDOrigen")
        _NombreOrigen = dt.Rows(0).Item("NombreOrigen")
      Else
        _Err = True
        ' In VB a string compared with Nothing equals an empty string too, so the short message is
        ' used when IDCompania is 0 and IDProducto is empty or unset.
        If IDCompania = 0 And IDProducto = Nothing Then
          _ErrorStr = "Falta información en la entidad ArmadoOrigen para el IDArmado " & IDArmado.ToString & " IDOrigen " & IDOrigen
        Else
          _ErrorStr = "Falta información en la entidad ArmadoOrigen para el IDArmado " & IDArmado.ToString & " IDCompania " & IDCompania.ToString & " IDProducto " & IDProducto & " IDOrigen " & IDOrigen
        End If
      End If
    End If
    ' The values have already been copied, so the DataSet and its table are disposed here.
    If Not ds Is Nothing Then
      ds.Dispose()
      ds = Nothing
    End If
    If Not dt Is Nothing Then
      dt.Dispose()
      dt = Nothing
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Values follow the order of the names ComboBusqueda passes in its full list, so a position in
  ''' that list maps back to the name _ComboSeleccion returns.
  ''' </summary>
  Private Enum TipoBusqueda
    IDArmado = 0
    IDProducto = 1
    Producto = 2
    CajaXConjunto = 3
    UnidadXCaja = 4
    CamaConjunto = 5
    IDOrigen = 6
    Origen = 7
  End Enum

  ''' <summary>
  ''' Same mapping for the short list ComboBusqueda passes when bAlias is True.
  ''' </summary>
  Private Enum TipoBusquedaAlias
    IDArmado = 0
    CajaXConjunto = 1
    UnidadXCaja = 2
  End Enum

  ''*******************************************************************
  '' ComboSeleccion
  ''
  '' Descripcion: Regresa la cadena SQL según el combo de búsqueda seleccionado
  ''*******************************************************************
  Private Function _ComboSeleccion(ByVal Seleccion As Integer, _
                                      Optional ByVal bAlias As Boolean = False) As String
    Dim strCadena As String

    ' Index 4 gives "UnidadXCaja" from the full list, while with bAlias it matches nothing; an
    ' unmatched index returns Nothing because strCadena is never assigned.
    If Not bAlias Then
      Select Case Seleccion
        Case TipoBusqueda.IDArmado
          strCadena = "IDArmado"
        Case TipoBusqueda.IDProducto
          strCadena = "IDProducto"
        Case TipoBusqueda.Producto
          strCadena = "Producto"
        Case TipoBusqueda.CajaXConjunto
          strCadena = "CajaXConjunto"
        Case TipoBusqueda.UnidadXCaja
          strCadena = "UnidadXCaja"
        Case TipoBusqueda.CamaConjunto
          strCadena = "CamaConjunto"
        Case TipoBusqueda.IDOrigen
          strCadena = "IDOrigen"
        Case TipoBusqueda.Origen
          strCadena = "Origen"
      End Select
    Else
      Select Case Seleccion
        Case TipoBusquedaAlias.IDArmado
          strCadena = "IDArmado"
        Case TipoBusquedaAlias.CajaXConjunto
          strCadena = "CajaXConjunto"
        Case TipoBusquedaAlias.UnidadXCaja
          strCadena = "UnidadXCaja"
      End Select
    End If

    Return strCadena
  End Function

  ''' <summary>
  ''' Runs the MaxPresentacion query without Comando and adds one item per armado, largest first,
  ''' with text such as "CajaXConjunto = 40 || UnidadXCaja = 12" and IDArmado as the value.
  ''' </summary>
  Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
    Dim dbTabla
    Dim strSQL As String
    Dim ds As DataSet
    Dim dt As DataTable
    Dim dr As DataRow

    dbTabla = TipoDB("strConnSQL")

    strSQL = "SELECT  AO.IDArmado, A.IDCompania, C.Nombre AS NombreCompania, A.IDProducto, P.Nombre AS NombreProducto, A.CajaXConjunto, A.UnidadXCaja, A.CamaConjunto, "
    strSQL &= " AO.IDOrigen, O.Nombre AS NombreOrigen"
    strSQL &= " FROM ArmadoOrigen AS AO INNER JOIN"
    strSQL &= " Armado AS A ON AO.IDArmado = A.IDArmado INNER JOIN"
    strSQL &= " Origen AS O ON AO.IDOrigen = O.IDOrigen INNER JOIN"
    strSQL &= " Producto AS P ON A.IDCompania = P.IDCompania AND A.IDProducto = P.IDProducto INNER JOIN"
    strSQL &= " Compania AS C ON P.IDCompania = C.IDCompania"
    strSQL = strSQL & " WHERE A.IDCompania = " & IDCompania.ToString
    strSQL = strSQL & " AND A.IDProducto = '" & _EscapaTexto(IDProducto) & "'"
    strSQL = strSQL & " AND AO.IDOrigen = '" & _EscapaTexto(IDOrigen) & "'"
    strSQL &= " ORDER BY (UnidadXCaja * CajaXConjunto) Desc"

    ds = dbTabla.SeleccionaDB(strSQL, "ArmadoOrigen")

    _Err = dbTabla.Err
    _ErrorStr = dbTabla.ErrorStr

    ' The list is cleared only after a successful query, so on error the earlier items stay in
    ' place.
    If Not _Err Then
      dt = ds.Tables(0)
      ComboBox.Items.Clear()
      If dt.Rows.Count > 0 Then
        For Each dr In dt.Rows
          ComboBox.Items.Add("CajaXConjunto = " & dr("CajaXConjunto") & " || UnidadXCaja = " & dr("UnidadXCaja"))
          ComboBox.Items(ComboBox.Items.Count - 1).Value = dr("IDArmado")
        Next
      End If
    End If
    If Not ds Is Nothing Then
      ds.Dispose()
      ds = Nothing
    End If
    If Not dt Is Nothing Then
      dt.Dispose()
      dt = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Clears only the key and the error state; IDCompania, IDProducto, the loaded names and the
  ''' Comando setting keep their values. Assigning Nothing to the Integer IDArmado stores 0.
  ''' </summary>
  Private Sub _Reinicia()
    IDArmado = Nothing
    IDOrigen = Nothing
    _Err = Nothing
    _ErrorStr = Nothing
  End Sub

  ''' <summary>
  ''' Picks which count _CreaCuentaCondicion builds.
  ''' </summary>
  Public Enum OpcionCuenta
    CuentaPorLlave
    CuentaPorArmado
  End Enum

  ''' <summary>
  ''' Picks which builder _CreaCadenaConsulta uses for Selecciona.
  ''' </summary>
  Public Enum TipoConsulta
    MaxPresentacion = 0
    PorOrigen = 1
    PorArmado = 2
    PorOrigenProductoCompania = 3
  End Enum

  Public Enum TipoEliminacion
    PorArmado = 0
  End Enum

#Region " Cuenta"

  ''' <summary>
  ''' CuentaPorLlave counts the links for both key parts, which gives 0 when the link is not there
  ''' yet; CuentaPorArmado counts every origin linked to the IDArmado.
  ''' </summary>
  Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As ArmadoOrigen_Class.OpcionCuenta) As String
    Dim Cadena As String      

    Select Case OpcionCuenta
      Case ArmadoOrigen_Class.OpcionCuenta.CuentaPorLlave
        Cadena = "SELECT Count(*) AS nRegistros"
        Cadena &= " FROM ArmadoOrigen"
        Cadena = Cadena & " WHERE IDArmado = " & IDArmado.ToString
        Cadena = Cadena & " AND IDOrigen = '" & _EscapaTexto(IDOrigen) & "'"
      Case ArmadoOrigen_Class.OpcionCuenta.CuentaPorArmado
        Cadena = "SELECT Count(*) AS nRegistros"
        Cadena &= " FROM ArmadoOrigen"
        Cadena = Cadena & " WHERE IDArmado = " & IDArmado.ToString
    End Select

    Return (Cadena)
  End Function

  ''' <summary>
  ''' Returns the count as a Double; unlike the other methods, _Err and _ErrorStr are written only
  ''' when the query fails, so a flag left by an earlier call is not cleared here.
  ''' </summary>
  Private Function _CuentaPorCondicion(ByVal OpcionCuenta As ArmadoOrigen_Class.OpcionCuenta) As Double
    Dim db
    Dim ds As DataSet
    Dim dt As DataTable
    Dim strSQL As String      
    Dim numRegistros As Integer = 0

    db = TipoDB("strConnSQL")
    CadenaOuter()

    strSQL = _CreaCuentaCondicion(OpcionCuenta)
    If _EsTransaccion Then
      ds = db.SeleccionaDB(strSQL, "ArmadoOrigen", Comando)
    Else
      ds = db.SeleccionaDB(strSQL, "ArmadoOrigen")
    End If

    If Not db.err Then
      dt = ds.Tables(0)
      If dt.Rows.Count > 0 Then
        ' A null count becomes Nothing, which stores 0 in the Integer.
        numRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
      End If
    Else
      _Err = db.Err
      _ErrorStr = db.ErrorStr
    End If

    If Not ds Is Nothing Then
      ds.Dispose()
      ds = Nothing
    End If
    If Not dt Is Nothing Then
      dt.Dispose()
      dt = Nothing
    End If

    ' A failed query returns 0, so callers need _Err to tell a failure from an empty count.
    Return numRegistros
  End Function


#End Region

#End Region

#Region " Funciones y Procedimientos Públicos "

  Public Sub Agrega()
    Call _Agrega()
  End Sub

  Public Sub Elimina()
    Call _Elimina()
  End Sub

  Public Sub Elimina(ByVal TipoEliminacion As ArmadoOrigen_Class.TipoEliminacion)
    Call _Elimina(TipoEliminacion)
  End Sub

  Public Function Selecciona() As DataSet
    Return _Selecciona()
  End Function

  Public Function Selecciona(ByVal OpcionConsulta As ArmadoOrigen_Class.TipoConsulta) As DataSet
    Return _Selecciona(OpcionConsulta)
  End Function

  Public Function SeleccionaLlave() As DataSet
    Return _SeleccionaLlave()
  End Function

  Public Function SeleccionaBusca() As DataSet
    Return _SeleccionaBusca()
  End Function

  Public Sub SeleccionaProceso()
    Call _SeleccionaProceso()
  End Sub

  ''' <summary>
  ''' Passes the search names as one comma-separated string to _ComboBusqueda, in the order of
  ''' TipoBusqueda, or of TipoBusquedaAlias when bAlias is True.
  ''' </summary>
  Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, _
                               Optional ByVal bAlias As Boolean = False)
    If Not bAlias Then
      Call _ComboBusqueda("IDArmado, IDProducto, Producto, " & _
                          "CajaXConjunto, UnidadXCaja, CamaConjunto, IDOrigen, Origen", _
                          ddlBusqueda)
    Else
      Call _ComboBusqueda("IDArmado,CajaXConjunto,UnidadXCaja", ddlBusqueda)
    End If
  End Sub

  Public Function ComboSeleccion(ByVal Seleccion As Integer, _
                                        Optional ByVal bAlias As Boolean = False) As String
    ' Turns the selected index back into the name that SeleccionaBusca expects in CampoBusca.
    Return (_ComboSeleccion(Seleccion, bAlias))
  End Function

  Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
    Call _CargaComboDB(ComboBox)
  End Sub

  Public Sub Reinicia()
    Call _Reinicia()
  End Sub

  ''' <summary>
  ''' Call it before Agrega with CuentaPorLlave to find whether the link already exists.
  ''' </summary>
  Public Function CuentaPorCondicion(ByVal OpcionCuenta As ArmadoOrigen_Class.OpcionCuenta) As Double
    Return _CuentaPorCondicion(OpcionCuenta)
  End Function
#End Region

End Class
