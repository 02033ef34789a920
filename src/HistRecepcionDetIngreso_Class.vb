''' <summary>
''' Keeps the ordered, received and customs quantities for each transport reception, entry document
''' and detail line in table HistRecepcionDetIngreso. It also reads them back, either alone or
''' joined with detail, product, document, origin and entry configuration data. Public methods hand
''' off to private ones that build SQL text from the current property values and run it through the
''' object returned by TipoDB("strConnSQL"). Most of them then copy its Err and ErrorStr into _Err
''' and _ErrorStr, so callers check those after a call. Ordering and searching read CampoOrdena,
''' TipoOrdena, CampoBusca and ValorBusca, which must be set on the object before the call.
''' </summary>
Public Class HistRecepcionDetIngreso_Class
  Inherits EntidadGenerica_Class

#Region "Declaraciones"

  ''' <summary>
  ''' Passed to every EjecutaDB and SeleccionaDB call while _EsTransaccion is True; nothing in this
  ''' class opens, commits or releases it.
  ''' </summary>
  Private _Comando As Object
  ''' <summary>
  ''' Becomes True only through the Comando setter and is not cleared by _Reinicia, so once a
  ''' command is given, every later call on this object runs with it.
  ''' </summary>
  Private _EsTransaccion As Boolean = False

  ''' <summary>
  ''' These three values form the key that single-row delete, update, SeleccionaLlave and
  ''' CuentaPorLlave filter on; the grouped delete and count use only some of them.
  ''' </summary>
  Private _IDRecepcionTransporte As String
  Private _IDDocumentoIngreso As String
  Private _IDDetalleIngreso As Integer

  Private _CantidadPedida As Double
  Private _CantidadRecibida As Double
  Private _CantidadAduana As Double

#End Region

#Region "Propiedades"

  Public Property Comando() As Object
    Get
      Return _Comando
    End Get
    Set(ByVal vComando As Object)
      _Comando = vComando
      _EsTransaccion = True
    End Set
  End Property

  Public Property IDRecepcionTransporte() As String
    Get
      Return _IDRecepcionTransporte
    End Get
    Set(ByVal vIDRecepcionTransporte As String)
      _IDRecepcionTransporte = vIDRecepcionTransporte
    End Set
  End Property

  Public Property IDDocumentoIngreso() As String
    Get
      Return _IDDocumentoIngreso
    End Get
    Set(ByVal vIDDocumentoIngreso As String)
      _IDDocumentoIngreso = vIDDocumentoIngreso
    End Set
  End Property

  Public Property IDDetalleIngreso() As Integer
    Get
      Return _IDDetalleIngreso
    End Get
    Set(ByVal vIDDetalleIngreso As Integer)
      _IDDetalleIngreso = vIDDetalleIngreso
    End Set
  End Property

  ''' <summary>
  ''' Each quantity is rounded to nDECIMALES places on both set and get, so SQL text and loaded
  ''' values share one precision; if nDECIMALES were 2, assigning 3.14159 would store 3.14.
  ''' </summary>
  Public Property CantidadPedida() As Double
    Get
      Return Math.Round(_CantidadPedida, nDECIMALES)
    End Get
    Set(ByVal vCantidadPedida As Double)
      _CantidadPedida = Math.Round(vCantidadPedida, nDECIMALES)
    End Set
  End Property

  Public Property CantidadRecibida() As Double
    Get
      Return Math.Round(_CantidadRecibida, nDECIMALES)
    End Get
    Set(ByVal vCantidadRecibida As Double)
      _CantidadRecibida = Math.Round(vCantidadRecibida, nDECIMALES)
    End Set
  End Property

  Public Property CantidadAduana() As Double
    Get
      Return Math.Round(_CantidadAduana, nDECIMALES)
    End Get
    Set(ByVal vCantidadAduana As Double)
      _CantidadAduana = Math.Round(vCantidadAduana, nDECIMALES)
    End Set
  End Property

#End Region

#Region "Enumeraciones"

  ''' <summary>
  ''' Only SeleccionaAcuseRecibo and SeleccionaRecepcionDoctoIngreso have a query in _CreaCondicion;
  ''' the full-key read is done by SeleccionaLlave.
  ''' </summary>
  Public Enum OpcionConsulta
    SeleccionaLlave
    SeleccionaAcuseRecibo
    SeleccionaRecepcionDoctoIngreso
  End Enum

  Public Enum OpcionCuenta
    CuentaPorLlave
    CuentaPorRecepcion
  End Enum

  ''' <summary>
  ''' Member names are compared as text with CampoBusca in _SeleccionaBusca, so renaming a member
  ''' changes which search field matches.
  ''' </summary>
  Private Enum TipoBusqueda
    IDRecepcionTransporte
    IDDocumentoIngreso
    IDDetalleIngreso
  End Enum

  ''' <summary>
  ''' PorRecepcion removes every history row of a reception; PorDoctoRecepcion narrows that to one
  ''' document within it.
  ''' </summary>
  Public Enum TipoElimina
    PorRecepcion
    PorDoctoRecepcion
  End Enum

  ''' <summary>
  ''' The General members overwrite one quantity column with the property value; the others add the
  ''' property value to the stored amount.
  ''' </summary>
  Public Enum TipoModificacion
    GeneralPedida
    GeneralRecibida
    GeneralAduana
    Pedida
    Recibida
    Aduana
  End Enum

#End Region

#Region "Metodos Generador"

  ''' <summary>
  ''' Inserts one row built from all six properties.
  ''' </summary>
  Private Sub _Agrega()
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = "INSERT INTO HistRecepcionDetIngreso(IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso,"
    strSQL &= " CantidadPedida, CantidadRecibida, CantidadAduana)"
    ' Doubling single quotes keeps each value a single SQL string literal, e.g. AB'C is written as
    ' 'AB''C'.
    strSQL &= " VALUES ('" & Replace(IDRecepcionTransporte, "'", "''") & "','" & Replace(IDDocumentoIngreso, "'", "''") & "',"
    strSQL &= IDDetalleIngreso.ToString & ","
    ' InvariantCulture always writes a dot as decimal separator; under a comma culture 1.5 would
    ' print as 1,5 and split into two values of the VALUES list.
    strSQL &= CantidadPedida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL &= CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL &= CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

    If _EsTransaccion Then
      dbCnn.EjecutaDB(strSQL, Comando)
    Else
      dbCnn.EjecutaDB(strSQL)
    End If
    ' Error state is overwritten after each execution, so an earlier failure is lost once a later
    ' call succeeds.
    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Sub

  ''' <summary>
  ''' Removes only the row matching all three key values.
  ''' </summary>
  Private Sub _Elimina()
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = "DELETE FROM HistRecepcionDetIngreso"
    strSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
    strSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
    strSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

    If _EsTransaccion Then
      dbCnn.EjecutaDB(strSQL, Comando)
    Else
      dbCnn.EjecutaDB(strSQL)
    End If
    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Sub

  ''' <summary>
  ''' The detail number never enters this condition, so all detail lines of the reception, or of the
  ''' document within it, are deleted together.
  ''' </summary>
  Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
    Dim strSQL As String

    strSQL = "DELETE FROM HistRecepcionDetIngreso"
    Select Case TipoEliminacion
      Case HistRecepcionDetIngreso_Class.TipoElimina.PorRecepcion
        strSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
      Case HistRecepcionDetIngreso_Class.TipoElimina.PorDoctoRecepcion
        strSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        strSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
    End Select
    Return strSQL
  End Function

  Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = _CreaCadenaElimina(TipoEliminacion)
    If _EsTransaccion Then
      dbCnn.EjecutaDB(strSQL, Comando)
    Else
      dbCnn.EjecutaDB(strSQL)
    End If
    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Sub

  ''' <summary>
  ''' Replaces all three stored quantities of the full-key row at once with the current property
  ''' values.
  ''' </summary>
  Private Sub _Modifica()
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = "UPDATE HistRecepcionDetIngreso"
    strSQL &= " SET CantidadPedida = " & CantidadPedida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL &= " CantidadRecibida = " & CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL &= " CantidadAduana = " & CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)
    strSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
    strSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
    strSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

    If _EsTransaccion Then
      dbCnn.EjecutaDB(strSQL, Comando)
    Else
      dbCnn.EjecutaDB(strSQL)
    End If
    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Sub

  ''' <summary>
  ''' Returns only the SET fragment for one column; _Modifica(TipoModificacion) adds the key
  ''' condition. With Pedida and CantidadPedida 4, a stored 10 becomes 14, while GeneralPedida would
  ''' store 4.
  ''' </summary>
  Private Function _CreaCadenaModificacion(ByVal TipoModificacion As HistRecepcionDetIngreso_Class.TipoModificacion) As String
    Dim strSQL As String

    Select Case TipoModificacion
      Case HistRecepcionDetIngreso_Class.TipoModificacion.GeneralPedida
        strSQL &= " CantidadPedida = " & CantidadPedida.ToString(System.Globalization.CultureInfo.InvariantCulture)
      Case HistRecepcionDetIngreso_Class.TipoModificacion.GeneralRecibida
        strSQL &= " CantidadRecibida = " & CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture)
      Case HistRecepcionDetIngreso_Class.TipoModificacion.GeneralAduana
        strSQL &= " CantidadAduana = " & CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)

      Case HistRecepcionDetIngreso_Class.TipoModificacion.Pedida
        strSQL &= " CantidadPedida = CantidadPedida + " & CantidadPedida.ToString(System.Globalization.CultureInfo.InvariantCulture)
      Case HistRecepcionDetIngreso_Class.TipoModificacion.Recibida
        ' The Recibida and Aduana cases pass the current column through FtoCampoCantidad before
        ' adding, whereas the Pedida case adds to the column directly.
        strSQL &= " CantidadRecibida = " & FtoCampoCantidad("CantidadRecibida") & " + " & CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture)
      Case HistRecepcionDetIngreso_Class.TipoModificacion.Aduana
        strSQL &= " CantidadAduana = " & FtoCampoCantidad("CantidadAduana") & " + " & CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Select
    Return strSQL
  End Function

  Private Sub _Modifica(ByVal TipoModificacion As HistRecepcionDetIngreso_Class.TipoModificacion)
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = "UPDATE HistRecepcionDetIngreso SET "
    strSQL &= _CreaCadenaModificacion(TipoModificacion)
    strSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
    strSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
    strSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString

    If _EsTransaccion Then
      dbCnn.EjecutaDB(strSQL, Comando)
    Else
      dbCnn.EjecutaDB(strSQL)
    End If
    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Sub

  ''' <summary>
  ''' Returns every row of the table with no filter, ordered by _CadenaOrdena with the full key as
  ''' fallback.
  ''' </summary>
  Private Function _Selecciona() As DataSet
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = "SELECT IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso,"
    strSQL &= " CantidadPedida, CantidadRecibida, CantidadAduana"
    strSQL &= " FROM HistRecepcionDetIngreso"
    strSQL &= _CadenaOrdena("IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso")

    If _EsTransaccion Then
      _Selecciona = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso", Comando)
    Else
      _Selecciona = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso")
    End If

    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Function

#End Region

#Region "Metodos Muestra Acuse Recibo"

  Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
    Dim strSQL As String

    Select Case OpcionConsulta
      Case HistRecepcionDetIngreso_Class.OpcionConsulta.SeleccionaAcuseRecibo
        strSQL &= "SELECT HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, HRDI.IDDetalleIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDProducto,"
        strSQL &= " P.Nombre AS NombreProducto, DTI.CantidadImportada, HRDI.CantidadPedida, HRDI.CantidadRecibida, HRDI.CantidadAduana, ConfI.AplicaModuloPatios, "
        ' Peso and Volumen are per-unit product values times the customs quantity, with nulls
        ' counting as zero: Peso 2.5 and CantidadAduana 4 give 10, and a null Peso gives 0.
        strSQL &= " DI.FechaInicio, DI.FechaFin, ISNULL(P.Peso, 0) * ISNULL(HRDI.CantidadAduana, 0) AS Peso, ISNULL(P.Volumen, 0) * ISNULL(HRDI.CantidadAduana, 0) "
        strSQL &= " AS Volumen"
        ' Because every join is inner, a history row lacking a matching detail, product, document,
        ' origin or entry configuration is left out of the result.
        strSQL &= " FROM HistRecepcionDetIngreso AS HRDI INNER JOIN"
        strSQL &= " DetalleIngreso AS DTI ON HRDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND HRDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
        strSQL &= " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " DocumentoIngreso AS DI ON DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        strSQL &= " WHERE HRDI.IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        strSQL &= " ORDER BY HRDI.IDDocumentoIngreso, HRDI.IDDetalleIngreso"
      Case HistRecepcionDetIngreso_Class.OpcionConsulta.SeleccionaRecepcionDoctoIngreso
        strSQL &= "SELECT HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, HRDI.IDDetalleIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDProducto,"
        strSQL &= " P.Nombre AS NombreProducto, HRDI.CantidadPedida, HRDI.CantidadRecibida, HRDI.CantidadAduana"
        strSQL &= " FROM HistRecepcionDetIngreso AS HRDI INNER JOIN"
        strSQL &= " DetalleIngreso AS DTI ON HRDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND HRDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
        strSQL &= " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
        strSQL &= " DocumentoIngreso AS DI ON DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen"
        strSQL &= " WHERE HRDI.IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        strSQL &= " AND HRDI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        ' Uses the fixed order when either ordering value is unset; otherwise _CadenaOrdena still
        ' checks both and may fall back to the same default.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
          strSQL &= " ORDER BY HRDI.IDDocumentoIngreso, HRDI.IDDetalleIngreso"
        Else
          strSQL &= _CadenaOrdena("HRDI.IDDocumentoIngreso, HRDI.IDDetalleIngreso")
        End If
    End Select
    Return strSQL
  End Function

  ''' <summary>
  ''' Takes an Integer, so the OpcionConsulta value from the public overload converts implicitly
  ''' before _CreaCondicion picks the query.
  ''' </summary>
  Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = _CreaCondicion(OpcionConsulta)
    If _EsTransaccion Then
      _Selecciona = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso", Comando)
    Else
      _Selecciona = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso")
    End If

    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Function

#End Region

#Region "Metodos Saca Acuse Recibo"

  ''' <summary>
  ''' Joined read of the full-key row; a history row with no matching detail, product, document or
  ''' origin yields an empty table rather than an error.
  ''' </summary>
  Private Function _SeleccionaLlave() As DataSet
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL &= "SELECT HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, HRDI.IDDetalleIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDProducto,"
    strSQL &= " P.Nombre AS NombreProducto, HRDI.CantidadPedida, HRDI.CantidadRecibida, HRDI.CantidadAduana"
    strSQL &= " FROM HistRecepcionDetIngreso AS HRDI INNER JOIN"
    strSQL &= " DetalleIngreso AS DTI ON HRDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND HRDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
    strSQL &= " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
    strSQL &= " DocumentoIngreso AS DI ON DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
    strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen"
    strSQL &= " WHERE HRDI.IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
    strSQL &= " AND HRDI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
    strSQL &= " AND HRDI.IDDetalleIngreso = " & IDDetalleIngreso.ToString

    If _EsTransaccion Then
      _SeleccionaLlave = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso", Comando)
    Else
      _SeleccionaLlave = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso")
    End If
    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Function

  Private Function _SeleccionaBusca() As DataSet
    Dim dbCnn As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL &= "SELECT  HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, HRDI.IDDetalleIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre AS NombreOrigen, DTI.IDProducto,"
    strSQL &= " P.Nombre AS NombreProducto, HRDI.CantidadPedida, HRDI.CantidadRecibida, HRDI.CantidadAduana"
    strSQL &= " FROM HistRecepcionDetIngreso AS HRDI INNER JOIN"
    strSQL &= " DetalleIngreso AS DTI ON HRDI.IDDocumentoIngreso = DTI.IDDocumentoIngreso AND HRDI.IDDetalleIngreso = DTI.IDDetalleIngreso INNER JOIN"
    strSQL &= " Producto AS P ON DTI.IDCompania = P.IDCompania AND DTI.IDProducto = P.IDProducto INNER JOIN"
    strSQL &= " DocumentoIngreso AS DI ON DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
    strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen"
    ' The constant condition lets each search case append with AND; when CampoBusca matches no
    ' member name, nothing is appended and every joined row is returned.
    strSQL &= " WHERE 1 = 1"

    Select Case CampoBusca
      Case TipoBusqueda.IDRecepcionTransporte.ToString
        ' Prefix match: a ValorBusca of REC finds every reception ID starting with REC.
        strSQL &= " AND HRDI.IDRecepcionTransporte LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
      Case TipoBusqueda.IDDocumentoIngreso.ToString
        strSQL &= " AND HRDI.IDDocumentoIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
      Case TipoBusqueda.IDDetalleIngreso.ToString
        ' Val reads the leading number, so 12abc searches for 12 and text with no leading digits
        ' searches for 0.
        strSQL &= " AND HRDI.IDDetalleIngreso = " & Val(ValorBusca)
    End Select
    strSQL &= _CadenaOrdena("HRDI.IDRecepcionTransporte, HRDI.IDDocumentoIngreso, HRDI.IDDetalleIngreso")

    If _EsTransaccion Then
      _SeleccionaBusca = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso", Comando)
    Else
      _SeleccionaBusca = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso")
    End If
    _Err = dbCnn.Err
    _ErrorStr = dbCnn.ErrorStr
  End Function

  ''' <summary>
  ''' Fills the properties from the full-key row through their setters, so quantities are rounded as
  ''' they are stored.
  ''' </summary>
  Private Sub _SeleccionaProceso()
    Dim rstDatos As DataSet = _SeleccionaLlave()
    Dim Renglon As DataTable

    ' When the query itself failed, the properties keep their values and _Err and _ErrorStr hold
    ' the database error.
    If Not _Err Then
      Renglon = rstDatos.Tables(0)
      If Renglon.Rows.Count > 0 Then
        IDRecepcionTransporte = Renglon.Rows(0)("IDRecepcionTransporte")
        IDDocumentoIngreso = Renglon.Rows(0)("IDDocumentoIngreso")
        IDDetalleIngreso = Renglon.Rows(0)("IDDetalleIngreso")
        CantidadPedida = Renglon.Rows(0)("CantidadPedida")
        ' A null quantity yields Nothing, which becomes 0 once assigned to the Double property.
        CantidadRecibida = IIf(Renglon.Rows(0).IsNull("CantidadRecibida"), Nothing, Renglon.Rows(0)("CantidadRecibida"))
        CantidadAduana = IIf(Renglon.Rows(0).IsNull("CantidadAduana"), Nothing, Renglon.Rows(0)("CantidadAduana"))
      Else
        ' An empty result is reported as an error whose message names the reception and document.
        _Err = True
        _ErrorStr = "Falta información en la entidad HistRecepcionDetIngreso para el IDRecepcionTransporte " & IDRecepcionTransporte & " y IDDocumentoIngreso " & IDDocumentoIngreso
      End If
    End If
    ' Renglon is a table of rstDatos, and both are disposed whatever the outcome.
    If Not rstDatos Is Nothing Then
      rstDatos.Dispose()
      rstDatos = Nothing
    End If
    If Not Renglon Is Nothing Then
      Renglon.Dispose()
      Renglon = Nothing
    End If
  End Sub

#End Region

#Region "Metodos Auxiliares"

  ''' <summary>
  ''' Maps list index 0 and 1 to field names; any other index returns Nothing.
  ''' </summary>
  Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
    Dim strCampo As String

    Select Case Seleccion
      Case 0
        strCampo = "IDRecepcionTransporte"
      Case 1
        strCampo = "IDDocumentoIngreso"
    End Select
    Return strCampo
  End Function

  ''' <summary>
  ''' Builds the ORDER BY clause from CampoOrdena and TipoOrdena only when both pass the checks
  ''' below; otherwise OrdenDefecto is used.
  ''' </summary>
  Private Function _CadenaOrdena(ByVal OrdenDefecto As String) As String
    Dim strCampo As String = Trim(CStr(CampoOrdena))
    Dim strTipo As String = UCase(Trim(CStr(TipoOrdena)))

    ' Accepts one or more comma-separated names, each with at most one dotted prefix, and a
    ' direction of empty, ASC or DESC in any case. HRDI.CantidadAduana with desc gives ORDER BY
    ' HRDI.CantidadAduana DESC; an empty name, a space inside a name or a semicolon falls back.
    If System.Text.RegularExpressions.Regex.IsMatch(strCampo, "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?(\s*,\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?)*$") _
      AndAlso (strTipo = "" OrElse strTipo = "ASC" OrElse strTipo = "DESC") Then
      ' An empty direction leaves only a trailing space, so the database default ascending order
      ' applies.
      Return " ORDER BY " & strCampo & " " & strTipo
    End If
    Return " ORDER BY " & OrdenDefecto
  End Function

  ''' <summary>
  ''' Clears the key, the quantities and the error state, but Comando and _EsTransaccion stay as
  ''' they were.
  ''' </summary>
  Private Sub _Reinicia()
    IDRecepcionTransporte = Nothing
    IDDocumentoIngreso = Nothing
    IDDetalleIngreso = 0
    CantidadPedida = 0
    CantidadRecibida = 0
    CantidadAduana = 0
    _Err = False
    _ErrorStr = Nothing
  End Sub

  ''' <summary>
  ''' CuentaPorLlave counts rows for the full key; CuentaPorRecepcion counts every row of the
  ''' reception.
  ''' </summary>
  Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
    Dim strSQL As String

    Select Case OpcionCuenta
      Case HistRecepcionDetIngreso_Class.OpcionCuenta.CuentaPorLlave
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL &= " FROM HistRecepcionDetIngreso"
        strSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
        strSQL &= " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        strSQL &= " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
      Case HistRecepcionDetIngreso_Class.OpcionCuenta.CuentaPorRecepcion
        strSQL = "SELECT Count(*) AS nRegistros"
        strSQL &= " FROM HistRecepcionDetIngreso"
        strSQL &= " WHERE IDRecepcionTransporte = '" & Replace(IDRecepcionTransporte, "'", "''") & "'"
    End Select
    Return strSQL
  End Function

  ''' <summary>
  ''' Returns the row count as a Double, or 0 when the query fails or returns no row.
  ''' </summary>
  Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
    Dim cadOuter As String
    Dim dbCnn As Object
    Dim nRegistros As Integer = 0

    dbCnn = TipoDB("strConnSQL")
    cadOuter = CadenaOuter()
    Dim strSQL As String
    strSQL &= _CreaCuentaCondicion(OpcionCuenta, cadOuter)

    Dim rstDatos As DataSet
    Dim Renglon As DataTable
    If _EsTransaccion Then
      rstDatos = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso", Comando)
    Else
      rstDatos = dbCnn.SeleccionaDB(strSQL, "HistRecepcionDetIngreso")
    End If

    ' _Err and _ErrorStr are written only on failure; a successful count leaves any earlier error
    ' state in place.
    If Not dbCnn.err Then
      Renglon = rstDatos.Tables(0)
      If Renglon.Rows.Count > 0 Then
        ' A null count becomes Nothing, which is stored as 0 in the Integer.
        nRegistros = IIf(Renglon.Rows(0).IsNull("nRegistros"), Nothing, Renglon.Rows(0)("nRegistros"))
      End If
    Else
      _Err = dbCnn.Err
      _ErrorStr = dbCnn.ErrorStr
    End If
    If Not rstDatos Is Nothing Then
      rstDatos.Dispose()
      rstDatos = Nothing
    End If
    If Not Renglon Is Nothing Then
      Renglon.Dispose()
      Renglon = Nothing
    End If
    Return nRegistros
  End Function

#End Region

#Region "Metodos Públicos"

  Public Sub Agrega()
    _Agrega()
  End Sub

  Public Sub Elimina()
    _Elimina()
  End Sub

  Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
    _Elimina(TipoEliminacion)
  End Sub

  Public Sub Modifica()
    _Modifica()
  End Sub

  Public Sub ModificaCantidad(ByVal TipoModificacion As TipoModificacion)
    _Modifica(TipoModificacion)
  End Sub

  Public Function Selecciona() As DataSet
    Return _Selecciona()
  End Function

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
  ''' Offers the three key columns as the searchable fields, matching the names that
  ''' _SeleccionaBusca recognises.
  ''' </summary>
  Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
    _ComboBusqueda("IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso", ddlBusqueda)
  End Sub

#End Region

#Region "Metodos Generales"

  Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
    Return _ComboSeleccion(Seleccion)
  End Function

  Public Sub Reinicia()
    _Reinicia()
  End Sub

  Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
    Return _CuentaPorCondicion(OpcionCuenta)
  End Function

#End Region

End Class
