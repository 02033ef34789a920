' Maps one row of the RangoOrigen table to properties and builds the SQL to insert, delete, update
' and query it. A row is keyed by warehouse, company, origin, quality state, a
' nave/area/sector/aisle/side location, and an X and a Y span. Callers fill the key properties and
' call a public method, which forwards to a private method that assembles a SQL string and hands
' it to the late-bound handler from TipoDB("strConnSQL"). After each database call the handler's
' Err and ErrorStr are copied into _Err and _ErrorStr, and callers read failures from those.
' Assigning Comando before any call sends every later statement through that command, so several
' entities can share one transaction.
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Web.UI.Page

Public Class RangoOrigen_Class
  Inherits EntidadGenerica_Class

#Region "Definiciones"

#Region "Propiedades de Clase"

  ''' <summary>
  ''' Command object passed to the handler once _EsTransaccion is set; its type is not checked here.
  ''' </summary>
  Private _Comando As Object
  ''' <summary>
  ''' Starts False, so each statement runs on its own. Only the Comando setter turns it on, and
  ''' nothing in this class turns it off again.
  ''' </summary>
  Private _EsTransaccion As Boolean = False

  ''' <summary>
  ''' These nine ID fields and the four Pos fields below are the thirteen values that _Elimina,
  ''' _Modifica and _SeleccionaLlave match on; Prioridad is the only other column.
  ''' </summary>
  Private _IDBodega As Integer
  Private _IDCompania As Integer
  Private _IDOrigen As String
  Private _IDEstadoCalidad As String
  Private _IDNave As Integer
  Private _IDArea As Integer
  Private _IDSector As Integer
  Private _IDPasillo As String
  Private _IDLado As Integer
  ''' <summary>
  ''' Start and end of the X span and of the Y span; every key filter compares them by exact
  ''' equality, not as a range test.
  ''' </summary>
  Private _PosXI As Integer
  Private _PosXF As Integer
  Private _PosYI As Integer
  Private _PosYF As Integer
  ''' <summary>
  ''' The only column _Modifica writes, and it never appears in a WHERE clause.
  ''' </summary>
  Private _Prioridad As Integer

  ''' <summary>
  ''' Display names are filled only by _SeleccionaProceso from the joined lookup tables. They stay
  ''' Nothing until a key lookup finds a row.
  ''' </summary>
  Private _NombreBodega As String
  Private _NombreCompania As String
  Private _NombreOrigen As String
  Private _NombreEstadoCalidad As String
  Private _NombreNave As String
  Private _NombreArea As String
  Private _NombreSector As String
  Private _NombrePasillo As String

  Public Property Comando() As Object
    Get
      Return _Comando
    End Get
    Set(ByVal value As Object)
      _Comando = value
      ' Any assignment, even Nothing, switches the entity to transactional mode for the rest of
      ' its life, so every later EjecutaDB and SeleccionaDB call receives Comando.
      _EsTransaccion = True
    End Set
  End Property

  Public Property IDBodega() As Integer
    Get
      Return _IDBodega
    End Get
    Set(ByVal value As Integer)
      _IDBodega = value
    End Set
  End Property

  Public Property IDCompania() As Integer
    Get
      Return _IDCompania
    End Get
    Set(ByVal value As Integer)
      _IDCompania = value
    End Set
  End Property

  Public Property IDOrigen() As String
    Get
      Return _IDOrigen
    End Get
    Set(ByVal value As String)
      _IDOrigen = value
    End Set
  End Property

  Public Property IDEstadoCalidad() As String
    Get
      Return _IDEstadoCalidad
    End Get
    Set(ByVal value As String)
      _IDEstadoCalidad = value
    End Set
  End Property

  Public Property IDNave() As Integer
    Get
      Return _IDNave
    End Get
    Set(ByVal value As Integer)
      _IDNave = value
    End Set
  End Property

  Public Property IDArea() As Integer
    Get
      Return _IDArea
    End Get
    Set(ByVal value As Integer)
      _IDArea = value
    End Set
  End Property

  Public Property IDSector() As Integer
    Get
      Return _IDSector
    End Get
    Set(ByVal value As Integer)
      _IDSector = value
    End Set
  End Property

  Public Property IDPasillo() As String
    Get
      Return _IDPasillo
    End Get
    Set(ByVal value As String)
      _IDPasillo = value
    End Set
  End Property

  Public Property IDLado() As Integer
    Get
      Return _IDLado
    End Get
    Set(ByVal value As Integer)
      _IDLado = value
    End Set
  End Property

  Public Property PosXI() As Integer
    Get
      Return _PosXI
    End Get
    Set(ByVal value As Integer)
      _PosXI = value
    End Set
  End Property

  Public Property PosXF() As Integer
    Get
      Return _PosXF
    End Get
    Set(ByVal value As Integer)
      _PosXF = value
    End Set
  End Property

  Public Property PosYI() As Integer
    Get
      Return _PosYI
    End Get
    Set(ByVal value As Integer)
      _PosYI = value
    End Set
  End Property

  Public Property PosYF() As Integer
    Get
      Return _PosYF
    End Get
    Set(ByVal value As Integer)
      _PosYF = value
    End Set
  End Property

  Public Property Prioridad() As Integer
    Get
      Return _Prioridad
    End Get
    Set(ByVal value As Integer)
      _Prioridad = value
    End Set
  End Property

#End Region

#Region "Propiedades de Salida"

  Public ReadOnly Property NombreBodega() As String
    Get
      Return _NombreBodega
    End Get
  End Property

  Public ReadOnly Property NombreCompania() As String
    Get
      Return _NombreCompania
    End Get
  End Property

  Public ReadOnly Property NombreOrigen() As String
    Get
      Return _NombreOrigen
    End Get
  End Property

  Public ReadOnly Property NombreEstadoCalidad() As String
    Get
      Return _NombreEstadoCalidad
    End Get
  End Property

  Public ReadOnly Property NombreNave() As String
    Get
      Return _NombreNave
    End Get
  End Property

  Public ReadOnly Property NombreArea() As String
    Get
      Return _NombreArea
    End Get
  End Property

  Public ReadOnly Property NombreSector() As String
    Get
      Return _NombreSector
    End Get
  End Property

  Public ReadOnly Property NombrePasillo() As String
    Get
      Return _NombrePasillo
    End Get
  End Property

#End Region

#Region "Enumeraciones"
  ''' <summary>
  ''' Values follow the order of the field list passed in ComboBusqueda, and _ComboSeleccion maps
  ''' them back to field names. IDCompania and Compania are handled by _SeleccionaBusca but have no
  ''' entry here.
  ''' </summary>
  Private Enum TipoBusqueda
    IDBodega = 0
    Bodega = 1
    IDOrigen = 2
    Origen = 3
    IDEstadoCalidad = 4
    EstadoCalidad = 5
  End Enum
#End Region

#End Region

#Region "Constructores"
#End Region

#Region "Metodos Generador"
  Private Sub _Agrega()
    ' The handler is typed Object, so EjecutaDB, SeleccionaDB, Err and ErrorStr are resolved by
    ' late binding at run time.
    Dim dbManejador As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    ' Numbers go in unquoted. Each string value is wrapped in quotes with embedded single quotes
    ' doubled, so an IDPasillo of A'1 is sent as 'A''1'. The column list and the VALUES list must
    ' stay in the same order.
    strSQL = "INSERT INTO RangoOrigen(IDBodega, IDCompania, IDOrigen, IDEstadoCalidad," +
             " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" +
             " VALUES (" + IDBodega.ToString + "," + IDCompania.ToString + ",'" + Replace(IDOrigen, "'", "''") + "','" + Replace(IDEstadoCalidad, "'", "''") + "'," +
             IDNave.ToString + "," + IDArea.ToString + "," + IDSector.ToString + ",'" + Replace(IDPasillo, "'", "''") + "'," + IDLado.ToString + "," +
             PosXI.ToString + "," + PosXF.ToString + "," + PosYI.ToString + "," + PosYF.ToString + "," + Prioridad.ToString + ")"
    ' With a Comando assigned, the insert runs through the caller's command; otherwise the handler
    ' runs it alone.
    If _EsTransaccion Then
      dbManejador.EjecutaDB(strSQL, Comando)
    Else
      dbManejador.EjecutaDB(strSQL)
    End If

    ' Failure is reported only by copying Err and ErrorStr here; the Sub itself returns nothing.
    _Err = dbManejador.Err
    _ErrorStr = dbManejador.ErrorStr
  End Sub


  ''' <summary>
  ''' Deletes the rows whose thirteen key columns all equal the current properties; Prioridad is not
  ''' compared. A key that matches no row deletes nothing.
  ''' </summary>
  Private Sub _Elimina()
    Dim dbManejador As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = "DELETE FROM RangoOrigen"
    strSQL += " WHERE IDBodega = " + IDBodega.ToString
    strSQL += " AND IDCompania = " + IDCompania.ToString
    strSQL += " AND IDOrigen = '" + Replace(IDOrigen, "'", "''") + "'"
    strSQL += " AND IDEstadoCalidad = '" + Replace(IDEstadoCalidad, "'", "''") + "'"
    strSQL += " AND IDNave = " + IDNave.ToString
    strSQL += " AND IDArea = " + IDArea.ToString
    strSQL += " AND IDSector = " + IDSector.ToString
    strSQL += " AND IDPasillo = '" + Replace(IDPasillo, "'", "''") + "'"
    strSQL += " AND IDLado = " + IDLado.ToString()
    strSQL += " AND PosXI = " + PosXI.ToString()
    strSQL += " AND PosXF = " + PosXF.ToString()
    strSQL += " AND PosYI = " + PosYI.ToString()
    strSQL += " AND PosYF = " + PosYF.ToString()

    If _EsTransaccion Then
      dbManejador.EjecutaDB(strSQL, Comando)
    Else
      dbManejador.EjecutaDB(strSQL)
    End If
    _Err = dbManejador.Err
    _ErrorStr = dbManejador.ErrorStr
  End Sub

  ''' <summary>
  ''' Only Prioridad can change in place. Every key column sits in the WHERE clause, so changing a
  ''' key value takes an Elimina of the old row and an Agrega of the new one.
  ''' </summary>
  Private Sub _Modifica()
    Dim dbManejador As Object = TipoDB("strConnSQL")
    Dim strSQL As String

    strSQL = "UPDATE RangoOrigen"
    strSQL += " SET Prioridad = " + Prioridad.ToString
    strSQL += " WHERE IDBodega = " + IDBodega.ToString
    strSQL += " AND IDCompania = " + IDCompania.ToString
    strSQL += " AND IDOrigen = '" + Replace(IDOrigen, "'", "''") + "'"
    strSQL += " AND IDEstadoCalidad = '" + Replace(IDEstadoCalidad, "'", "''") + "'"
    strSQL += " AND IDNave = " + IDNave.ToString
    strSQL += " AND IDArea = " + IDArea.ToString
    strSQL += " AND IDSector = " + IDSector.ToString
    strSQL += " AND IDPasillo = '" + Replace(IDPasillo, "'", "''") + "'"
    strSQL += " AND IDLado = " + IDLado.ToString()
    strSQL += " AND PosXI = " + PosXI.ToString()
    strSQL += " AND PosXF = " + PosXF.ToString()
    strSQL += " AND PosYI = " + PosYI.ToString()
    strSQL += " AND PosYF = " + PosYF.ToString()

    If _EsTransaccion Then
      dbManejador.EjecutaDB(strSQL, Comando)
    Else
      dbManejador.EjecutaDB(strSQL)
    End If

    _Err = dbManejador.Err
    _ErrorStr = dbManejador.ErrorStr
  End Sub

  ''' <summary>
  ''' Lists ranges together with their lookup names. The comma joins act as inner joins, so a range
  ''' is left out when its warehouse, company, origin, quality state or location chain has no
  ''' matching lookup row.
  ''' </summary>
  Private Function _Selecciona() As DataSet
    Dim dbManejador As Object = TipoDB("strConnSQL")
    Dim strSQL As String
    Dim dtsDatos As DataSet

    strSQL = "SELECT RO.IDBodega, B.Nombre NombreBodega, RO.IDCompania, C.Nombre NombreCompania,"
    strSQL += " RO.IDOrigen, D.Nombre NombreOrigen, RO.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
    strSQL += " RO.IDNave, N.Nombre NombreNave, RO.IDArea, A.Nombre NombreArea, RO.IDSector, "
    strSQL += " S.Nombre NombreSector, RO.IDPasillo, P.Nombre NombrePasillo, IDLado, PosXI, PosXF, PosYI,"
    strSQL += " PosYF, Prioridad FROM RangoOrigen RO, Bodega B, Compania C, Origen D, EstadoCalidad EC,"
    strSQL += " Nave N, Area A, Sector S, Pasillo P"
    strSQL += " WHERE RO.IDBodega = B.IDBodega"
    strSQL += " AND RO.IDCompania = C.IDCompania"
    strSQL += " AND RO.IDOrigen = D.IDOrigen"
    strSQL += " AND RO.IDEstadoCalidad = EC.IDEstadoCalidad"
    ' Nave, Area, Sector and Pasillo are matched on growing composite keys, with each level
    ' repeating its parent IDs. An aisle therefore matches only under the same warehouse, nave,
    ' area and sector.
    strSQL += " AND RO.IDBodega = N.IDBodega"
    strSQL += " AND RO.IDNave = N.IDNave"
    strSQL += " AND RO.IDBodega = A.IDBodega"
    strSQL += " AND RO.IDNave = A.IDNave"
    strSQL += " AND RO.IDArea = A.IDArea"
    strSQL += " AND RO.IDBodega = S.IDBodega"
    strSQL += " AND RO.IDNave = S.IDNave"
    strSQL += " AND RO.IDArea = S.IDArea"
    strSQL += " AND RO.IDSector = S.IDSector "
    strSQL += " AND RO.IDBodega = P.IDBodega"
    strSQL += " AND RO.IDNave = P.IDNave"
    strSQL += " AND RO.IDArea = P.IDArea"
    strSQL += " AND RO.IDSector = P.IDSector"
    strSQL += " AND RO.IDPasillo = P.IDPasillo"
    ' An Integer compared with Nothing is compared with 0. The company filter is added only for a
    ' nonzero IDCompania, and with 0 all companies are listed.
    If IDCompania <> Nothing Then
      strSQL += " AND RO.IDCompania = " + IDCompania.ToString
    End If
    ' CampoOrdena and TipoOrdena are pasted in unquoted, so they must hold a column from the
    ' select list and a sort direction before this runs.
    strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena

    If _EsTransaccion Then
      dtsDatos = dbManejador.SeleccionaDB(strSQL, "RangoOrigen", Comando)
    Else
      dtsDatos = dbManejador.SeleccionaDB(strSQL, "RangoOrigen")
    End If

    ' The error state comes from the handler whatever DataSet is returned; _SeleccionaProceso
    ' relies on _Err to decide whether the DataSet can be read.
    _Err = dbManejador.Err
    _ErrorStr = dbManejador.ErrorStr

    Return dtsDatos
  End Function

  ''' <summary>
  ''' Returns the rows matching the full thirteen-column key, with the same joined names as
  ''' _Selecciona. The key filters come before the join conditions, but the order does not change
  ''' the result.
  ''' </summary>
  Private Function _SeleccionaLlave() As DataSet
    Dim dbManejador As Object = TipoDB("strConnSQL")
    Dim strSQL As String
    Dim dtsDatos As DataSet

    strSQL = "SELECT RO.IDBodega, B.Nombre NombreBodega, RO.IDCompania, C.Nombre NombreCompania,"
    strSQL += " RO.IDOrigen, D.Nombre NombreOrigen, RO.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
    strSQL += " RO.IDNave, N.Nombre NombreNave, RO.IDArea, A.Nombre NombreArea, RO.IDSector, "
    strSQL += " S.Nombre NombreSector, RO.IDPasillo, P.Nombre NombrePasillo, IDLado, PosXI, PosXF, PosYI,"
    strSQL += " PosYF, Prioridad FROM RangoOrigen RO, Bodega B, Compania C, Origen D, EstadoCalidad EC,"
    strSQL += " Nave N, Area A, Sector S, Pasillo P"
    ' Unlike _Selecciona, IDCompania is always filtered here, so a company of 0 matches only rows
    ' stored with 0.
    strSQL += " WHERE RO.IDBodega = " + IDBodega.ToString
    strSQL += " AND RO.IDCompania = " + IDCompania.ToString
    strSQL += " AND RO.IDOrigen = '" + Replace(IDOrigen, "'", "''") + "'"
    strSQL += " AND RO.IDEstadoCalidad = '" + Replace(IDEstadoCalidad, "'", "''") + "'"
    strSQL += " AND RO.IDNave = " + IDNave.ToString
    strSQL += " AND RO.IDArea = " + IDArea.ToString
    strSQL += " AND RO.IDSector = " + IDSector.ToString
    strSQL += " AND RO.IDPasillo = '" + Replace(IDPasillo, "'", "''") + "'"
    strSQL += " AND RO.IDLado = " + IDLado.ToString
    strSQL += " AND RO.PosXI = " + PosXI.ToString
    strSQL += " AND RO.PosXF = " + PosXF.ToString
    strSQL += " AND RO.PosYI = " + PosYI.ToString
    strSQL += " AND RO.PosYF = " + PosYF.ToString
    strSQL += " AND RO.IDBodega = B.IDBodega"
    strSQL += " AND RO.IDCompania = C.IDCompania"
    strSQL += " AND RO.IDOrigen = D.IDOrigen"
    strSQL += " AND RO.IDEstadoCalidad = EC.IDEstadoCalidad"
    strSQL += " AND RO.IDBodega = N.IDBodega"
    strSQL += " AND RO.IDNave = N.IDNave"
    strSQL += " AND RO.IDBodega = A.IDBodega"
    strSQL += " AND RO.IDNave = A.IDNave"
    strSQL += " AND RO.IDArea = A.IDArea"
    strSQL += " AND RO.IDBodega = S.IDBodega"
    strSQL += " AND RO.IDNave = S.IDNave"
    strSQL += " AND RO.IDArea = S.IDArea"
    strSQL += " AND RO.IDSector = S.IDSector "
    strSQL += " AND RO.IDBodega = P.IDBodega"
    strSQL += " AND RO.IDNave = P.IDNave"
    strSQL += " AND RO.IDArea = P.IDArea"
    strSQL += " AND RO.IDSector = P.IDSector"
    strSQL += " AND RO.IDPasillo = P.IDPasillo"

    If _EsTransaccion Then
      dtsDatos = dbManejador.SeleccionaDB(strSQL, "RangoOrigen", Comando)
    Else
      dtsDatos = dbManejador.SeleccionaDB(strSQL, "RangoOrigen")
    End If

    _Err = dbManejador.Err
    _ErrorStr = dbManejador.ErrorStr

    Return dtsDatos
  End Function

  ''' <summary>
  ''' Same listing as _Selecciona, narrowed by one extra filter chosen by CampoBusca and filled from
  ''' ValorBusca.
  ''' </summary>
  Private Function _SeleccionaBusca() As DataSet
    Dim dbManejador As Object = TipoDB("strConnSQL")
    Dim strSQL As String
    Dim dtsDatos As DataSet

    strSQL = "SELECT RO.IDBodega, B.Nombre NombreBodega, RO.IDCompania, C.Nombre NombreCompania,"
    strSQL += " RO.IDOrigen, D.Nombre NombreOrigen, RO.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
    strSQL += " RO.IDNave, N.Nombre NombreNave, RO.IDArea, A.Nombre NombreArea, RO.IDSector, "
    strSQL += " S.Nombre NombreSector, RO.IDPasillo, P.Nombre NombrePasillo, IDLado, PosXI, PosXF, PosYI,"
    strSQL += " PosYF, Prioridad FROM RangoOrigen RO, Bodega B, Compania C, Origen D, EstadoCalidad EC,"
    strSQL += " Nave N, Area A, Sector S, Pasillo P"
    strSQL += " WHERE RO.IDBodega = B.IDBodega"
    strSQL += " AND RO.IDCompania = C.IDCompania"
    strSQL += " AND RO.IDOrigen = D.IDOrigen"
    strSQL += " AND RO.IDEstadoCalidad = EC.IDEstadoCalidad"
    strSQL += " AND RO.IDBodega = N.IDBodega"
    strSQL += " AND RO.IDNave = N.IDNave"
    strSQL += " AND RO.IDBodega = A.IDBodega"
    strSQL += " AND RO.IDNave = A.IDNave"
    strSQL += " AND RO.IDArea = A.IDArea"
    strSQL += " AND RO.IDBodega = S.IDBodega"
    strSQL += " AND RO.IDNave = S.IDNave"
    strSQL += " AND RO.IDArea = S.IDArea"
    strSQL += " AND RO.IDSector = S.IDSector "
    strSQL += " AND RO.IDBodega = P.IDBodega"
    strSQL += " AND RO.IDNave = P.IDNave"
    strSQL += " AND RO.IDArea = P.IDArea"
    strSQL += " AND RO.IDSector = P.IDSector"
    strSQL += " AND RO.IDPasillo = P.IDPasillo"
    If IDCompania <> Nothing Then
      strSQL += " AND RO.IDCompania = " + IDCompania.ToString
    End If

    ' Name fields and string ID fields use a prefix LIKE, so ValorBusca Cen on Bodega gives
    ' B.Nombre LIKE 'Cen%'. Integer IDs go through _ValorEntero. A CampoBusca outside these cases
    ' adds no filter and returns the full list.
    Select Case CampoBusca
      Case "IDBodega"
        strSQL += " AND RO.IDBodega = " + _ValorEntero(ValorBusca)
      Case "Bodega"
        ' Quotes are doubled, but % and _ in ValorBusca still act as LIKE wildcards.
        strSQL += " AND B.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
      Case "IDCompania"
        ' This can stack with the IDCompania filter added above; when both are present, a row must
        ' satisfy both.
        strSQL += " AND RO.IDCompania = " + _ValorEntero(ValorBusca)
      Case "Compania"
        strSQL += " AND C.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
      Case "IDOrigen"
        strSQL += " AND RO.IDOrigen LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
      Case "Origen"
        strSQL += " AND D.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
      Case "IDEstadoCalidad"
        strSQL += " AND RO.IDEstadoCalidad LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
      Case "EstadoCalidad"
        strSQL += " AND EC.Nombre LIKE '" + Replace(ValorBusca, "'", "''") + "%'"
    End Select
    strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena

    If _EsTransaccion Then
      dtsDatos = dbManejador.SeleccionaDB(strSQL, "RangoOrigen", Comando)
    Else
      dtsDatos = dbManejador.SeleccionaDB(strSQL, "RangoOrigen")
    End If

    _Err = dbManejador.Err
    _ErrorStr = dbManejador.ErrorStr

    Return dtsDatos
  End Function

  ''' <summary>
  ''' Loads the row for the current key into this object. When a row is found, every key property,
  ''' Prioridad and display name is overwritten from the first row. An empty result sets _Err with a
  ''' message listing the whole key, and a query error keeps the handler's error and copies nothing.
  ''' </summary>
  Private Sub _SeleccionaProceso()
    Dim dtsDatos As DataSet = _SeleccionaLlave()
    Dim dtbTabla As DataTable

    If _Err = False Then
      dtbTabla = dtsDatos.Tables(0)
      If dtbTabla.Rows.Count > 0 Then
        ' Row items are Objects and are converted implicitly to the property types, which compiles
        ' only with Option Strict Off.
        IDBodega = dtbTabla.Rows(0).Item("IDBodega")
        _NombreBodega = dtbTabla.Rows(0).Item("NombreBodega")
        IDCompania = dtbTabla.Rows(0).Item("IDCompania")
        _NombreCompania = dtbTabla.Rows(0).Item("NombreCompania")
        IDOrigen = dtbTabla.Rows(0).Item("IDOrigen")
        _NombreOrigen = dtbTabla.Rows(0).Item("NombreOrigen")
        IDEstadoCalidad = dtbTabla.Rows(0).Item("IDEstadoCalidad")
        _NombreEstadoCalidad = dtbTabla.Rows(0).Item("NombreEstadoCalidad")
        IDNave = dtbTabla.Rows(0).Item("IDNave")
        _NombreNave = dtbTabla.Rows(0).Item("NombreNave")
        IDArea = dtbTabla.Rows(0).Item("IDArea")
        _NombreArea = dtbTabla.Rows(0).Item("NombreArea")
        IDSector = dtbTabla.Rows(0).Item("IDSector")
        _NombreSector = dtbTabla.Rows(0).Item("NombreSector")
        IDPasillo = dtbTabla.Rows(0).Item("IDPasillo")
        _NombrePasillo = dtbTabla.Rows(0).Item("NombrePasillo")
        IDLado = dtbTabla.Rows(0).Item("IDLado")
        PosXI = dtbTabla.Rows(0).Item("PosXI")
        PosXF = dtbTabla.Rows(0).Item("PosXF")
        PosYI = dtbTabla.Rows(0).Item("PosYI")
        PosYF = dtbTabla.Rows(0).Item("PosYF")
        Prioridad = dtbTabla.Rows(0).Item("Prioridad")
      Else
        ' An empty result counts as an error even though the query ran, so callers see a missing
        ' row through _Err like any other failure.
        _Err = True
        _ErrorStr = "Falta información en la entidad RangoOrigen para el IDBodega " + IDBodega.ToString + " IDCompania " + IDCompania.ToString + " IDOrigen " + IDOrigen + " IDEstadoCalidad " + IDEstadoCalidad + " IDNave " + IDNave.ToString + " IDArea " + IDArea.ToString + " IDSector " + IDSector.ToString + " IDPasillo " + IDPasillo + " IDLado " + IDLado.ToString + " PosXI " + PosXI.ToString + " PosXF " + PosXF.ToString + " PosYI " + PosYI.ToString + " PosYF " + PosYF.ToString
      End If
    End If

    ' dtbTabla stays Nothing when _Err was already set, hence the Nothing checks before each
    ' Dispose.
    If IsNothing(dtsDatos) = False Then
      dtsDatos.Dispose()
      dtsDatos = Nothing
    End If

    If IsNothing(dtbTabla) = False Then
      dtbTabla.Dispose()
      dtbTabla = Nothing
    End If

  End Sub
#End Region

#Region "Metodos Adicionales"

  ''' <summary>
  ''' Reads RangoOrigen alone, without lookup names, and filters only on the fields that are set. An
  ''' Integer of 0 and a String that is Nothing or empty count as unset. WHERE 1 = 1 lets every
  ''' filter start with AND, so IDBodega 3 with all else unset gives WHERE 1 = 1 AND IDBodega = 3.
  ''' </summary>
  Private Function _SeleccionaBuscaGeneral() As DataSet
    Dim dbManejador As Object = TipoDB("strConnSQL")
    Dim strSQL As String
    Dim dtsDatos As DataSet

    strSQL = "SELECT IDBodega, IDCompania, IDOrigen, IDEstadoCalidad,"
    strSQL += " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad"
    strSQL += " FROM RangoOrigen"
    strSQL += " WHERE 1 = 1"
    If IDBodega <> Nothing Then
      strSQL += " AND IDBodega = " + IDBodega.ToString
    End If
    If IDCompania <> Nothing Then
      strSQL += " AND IDCompania = " + IDCompania.ToString
    End If
    ' VB compares a String with Nothing as with an empty string, so both Nothing and "" skip this
    ' filter.
    If IDOrigen <> Nothing Then
      strSQL += " AND IDOrigen = '" + Replace(IDOrigen, "'", "''") + "'"
    End If
    If IDEstadoCalidad <> Nothing Then
      strSQL += " AND IDEstadoCalidad = '" + Replace(IDEstadoCalidad, "'", "''") + "'"
    End If
    ' If either sort setting is Nothing or empty, rows are ordered by every column in table order
    ' instead.
    If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
      strSQL += " ORDER BY IDBodega, IDCompania, IDOrigen, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad"
    Else
      strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena
    End If

    If _EsTransaccion Then
      dtsDatos = dbManejador.SeleccionaDB(strSQL, "RangoOrigen", Comando)
    Else
      dtsDatos = dbManejador.SeleccionaDB(strSQL, "RangoOrigen")
    End If

    _Err = dbManejador.Err
    _ErrorStr = dbManejador.ErrorStr

    Return dtsDatos
  End Function

  ''' <summary>
  ''' Turns a TipoBusqueda value into the CampoBusca name _SeleccionaBusca expects; for example 3
  ''' gives Origen. Any other number matches no case and returns Nothing, the default of the
  ''' function's String result.
  ''' </summary>
  Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

    Select Case Seleccion
      Case TipoBusqueda.IDBodega
        _ComboSeleccion = "IDBodega"
      Case TipoBusqueda.Bodega
        _ComboSeleccion = "Bodega"
      Case TipoBusqueda.IDOrigen
        _ComboSeleccion = "IDOrigen"
      Case TipoBusqueda.Origen
        _ComboSeleccion = "Origen"
      Case TipoBusqueda.IDEstadoCalidad
        _ComboSeleccion = "IDEstadoCalidad"
      Case TipoBusqueda.EstadoCalidad
        _ComboSeleccion = "EstadoCalidad"
    End Select
  End Function

  ''' <summary>
  ''' Used for integer search columns. Input 42 comes back as 42, while text such as 4a comes back
  ''' quoted as '4a' with single quotes doubled, so non-numeric input is never pasted unquoted into
  ''' the SQL.
  ''' </summary>
  Private Function _ValorEntero(ByVal Valor As String) As String
    Dim intValor As Integer
    If Integer.TryParse(Valor, intValor) Then
      Return intValor.ToString
    End If
    Return "'" + Replace(Valor, "'", "''") + "'"
  End Function

#End Region

#Region "Metodos Publicos"

#Region "Metodos Generador"
  ''' <summary>
  ''' Each public method only forwards to its private namesake; Comando, the error state and the
  ''' sort and search settings all travel through the object's fields.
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

  Public Function SeleccionaLlave() As DataSet
    Return _SeleccionaLlave()
  End Function

  Public Function SeleccionaBusca() As DataSet
    Return _SeleccionaBusca()
  End Function

  ''' <summary>
  ''' Set all thirteen key properties first, then check _Err before reading the name properties.
  ''' </summary>
  Public Sub SeleccionaProceso()
    _SeleccionaProceso()
  End Sub

#End Region

#Region "Metodos Adicionales"

  Public Function SeleccionaBuscaGeneral() As DataSet
    Return _SeleccionaBuscaGeneral()
  End Function

  Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
    ' The order of names here matches TipoBusqueda values 0 to 5, which ComboSeleccion uses to map
    ' a chosen index back to a field name.
    _ComboBusqueda("IDBodega, Bodega, IDOrigen, Origen, IDEstadoCalidad, EstadoCalidad", ddlBusqueda)
  End Sub

  Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
    Return _ComboSeleccion(Seleccion)
  End Function

#End Region

#End Region

End Class
