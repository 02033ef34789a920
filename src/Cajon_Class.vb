' Maps one row of the Cajon table, identified by five key columns (IDBodega, IDAreaCajon,
' IDPasilloCajon, IDLadoCajon, IDCajon), and builds SQL text from the instance's properties to
' insert, delete, update, read, search, count and find the highest IDCajon. Callers set the key
' and data properties, then call a public method, which forwards to a private one. The private
' method concatenates the SQL, runs it through the helper returned by TipoDB("strConnSQL"), and
' copies that helper's Err and ErrorStr into the inherited _Err and _ErrorStr. Setting Comando
' makes the write methods and some read methods pass that object to the helper. SeleccionaProceso
' loads a row back into the properties instead of returning a DataSet.
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions

Public Class Cajon_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Object supplied by the caller through Comando; it is passed as the extra last argument to
    ''' EjecutaDB or SeleccionaDB whenever _EsTransaccion is True.
    ''' </summary>
    Dim _Comando As Object
    ''' <summary>
    ''' Starts False and is set True only by the Comando setter; nothing in the class clears it, so
    ''' once Comando is assigned every later call on this instance that checks the flag uses that
    ''' object.
    ''' </summary>
    Dim _EsTransaccion As Boolean = False


    ''' <summary>
    ''' Chooses the query built by _CreaCadenaConsulta for Selecciona(TipoConsulta);
    ''' SeleccionaLibres is its only member.
    ''' </summary>
    Public Enum TipoConsulta
        SeleccionaLibres
    End Enum

    ''' <summary>
    ''' Chooses the count query built by _CreaCuentaCondicion; CuentaPorLlave counts rows matching
    ''' the full five-part key.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    ''' <summary>
    ''' Chooses which UPDATE _CreaCadenaModificacion builds; EstadoCajon changes only IDEstadoCajon.
    ''' </summary>
    Public Enum TipoModificacion
        EstadoCajon
    End Enum


    ''' <summary>
    ''' Alias-mode search options for _ComboSeleccion; IDCajon has value 0, the only index that mode
    ''' maps.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDCajon
    End Enum

    ''' <summary>
    ''' Member values 0 to 7 follow declaration order and are the indexes _ComboSeleccion maps to
    ''' field names, in the same order as the field list ComboBusqueda passes, so reordering members
    ''' changes which field each index selects.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDAreaCajon
        AreaCajon
        IDPasilloCajon
        PasilloCajon
        IDLadoCajon
        IDCajon
    End Enum

    ''' <summary>
    ''' Reading returns the stored object. Assigning any value, even Nothing, also sets
    ''' _EsTransaccion, so the statement methods that check the flag start passing this object to
    ''' the helper.
    ''' </summary>
    Public Overloads Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
#Region "Definición de Campos Privados"
    ''' <summary>
    ''' The key fields below identify one Cajon row. IDPasilloCajon is the only text key and is
    ''' written into SQL between single quotes. The other keys are numeric and written as plain
    ''' numbers. In the search methods a zero or empty key means no filter on that column.
    ''' </summary>
    Dim _IDBodega As Integer
    Dim _IDAreaCajon As Integer
    Dim _IDPasilloCajon As String
    Dim _IDLadoCajon As Integer
    Dim _IDCajon As Long
    Dim _IDEstadoCajon As Integer
    Dim _IDBloqueo As Integer

    ''' <summary>
    ''' These name fields are filled only by _SeleccionaProceso from the joined lookup tables and
    ''' stay Nothing until it finds a row.
    ''' </summary>
    Dim _NombreBodega As String
    Dim _NombreAreaCajon As String
    Dim _NombrePasilloCajon As String
    Dim _NombreEstadoCajon As String
    Dim _NombreBloqueo As String

    'Campos para los campos enlazados
    Dim _IDCompania As Long
    ''' <summary>
    ''' IDCompania and IDTipoTransporte are read only by the SeleccionaLibres query, where they
    ''' filter through the BodegaCompaniaCajon and TipoTransporteCajon link tables.
    ''' </summary>
    Dim _IDTipoTransporte As Integer


#End Region

#Region "Definición de Propiedades Públicas"
    Public Property IDBodega() As Integer
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDAreaCajon() As Integer
        Get
            IDAreaCajon = _IDAreaCajon
        End Get
        Set(ByVal Value As Integer)
            _IDAreaCajon = Value
        End Set
    End Property

    Public Property IDPasilloCajon() As String
        Get
            IDPasilloCajon = _IDPasilloCajon
        End Get
        Set(ByVal Value As String)
            _IDPasilloCajon = Value
        End Set
    End Property

    Public Property IDLadoCajon() As Integer
        Get
            IDLadoCajon = _IDLadoCajon
        End Get
        Set(ByVal Value As Integer)
            _IDLadoCajon = Value
        End Set
    End Property

    Public Property IDCajon() As Long
        Get
            IDCajon = _IDCajon
        End Get
        Set(ByVal Value As Long)
            _IDCajon = Value
        End Set
    End Property

    Public Property IDEstadoCajon() As Integer
        Get
            IDEstadoCajon = _IDEstadoCajon
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoCajon = Value
        End Set
    End Property


    Public Property IDBloqueo() As Integer
        Get
            IDBloqueo = _IDBloqueo
        End Get
        Set(ByVal Value As Integer)
            _IDBloqueo = Value
        End Set
    End Property

    ''' <summary>
    ''' The read-only name properties expose values loaded by SeleccionaProceso; setting the ID
    ''' properties does not refresh them.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreAreaCajon() As String
        Get
            NombreAreaCajon = _NombreAreaCajon
        End Get
    End Property

    Public ReadOnly Property NombrePasilloCajon() As String
        Get
            NombrePasilloCajon = _NombrePasilloCajon
        End Get
    End Property

    Public ReadOnly Property NombreEstadoCajon() As String
        Get
            NombreEstadoCajon = _NombreEstadoCajon
        End Get
    End Property

    Public ReadOnly Property NombreBloqueo() As String
        Get
            NombreBloqueo = _NombreBloqueo
        End Get
    End Property

    'Propiedades creadas para control de campos enlazados
    Public Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDTipoTransporte() As Integer
        Get
            IDTipoTransporte = _IDTipoTransporte
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransporte = Value
        End Set
    End Property

#End Region


#Region "Métodos Privados"

    ''' <summary>
    ''' Inserts one Cajon row with all seven column values taken from the properties; the caller
    ''' must supply IDCajon, since nothing here generates it.
    ''' </summary>
    Private Sub _Agrega()
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = "INSERT INTO Cajon(IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon,"
        sSql = sSql & "IDEstadoCajon, IDBloqueo)"
        ' Single quotes inside IDPasilloCajon are doubled so the value stays one SQL string
        ' literal, e.g. A'1 becomes 'A''1'.
        sSql = sSql & " VALUES (" & IDBodega.ToString & "," & IDAreaCajon.ToString & ",'" & _
                                    Replace(IDPasilloCajon, "'", "''") & "'," & IDLadoCajon.ToString & "," & _
                                    IDCajon.ToString & "," & IDEstadoCajon.ToString & "," & _
                                    IDBloqueo.ToString & ")"

        ' With Comando set, the insert runs through that object; otherwise the helper runs it on
        ' its own.
        If _EsTransaccion Then
            dbsel.EjecutaDB(sSql, Comando)
        Else
            dbsel.EjecutaDB(sSql)
        End If

        ' Error state is copied after every run, so callers check Err and ErrorStr right after
        ' Agrega.
        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by the full five-part key. Unlike the search methods, zero or empty keys are not
    ''' skipped, so they match rows whose key column holds that literal value.
    ''' </summary>
    Private Sub _Elimina()
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = "DELETE FROM Cajon"
        sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND IDAreaCajon = " & IDAreaCajon.ToString
        sSql = sSql & " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        sSql = sSql & " AND IDLadoCajon = " & IDLadoCajon.ToString
        sSql = sSql & " AND IDCajon = " & IDCajon.ToString


        If _EsTransaccion Then
            dbsel.EjecutaDB(sSql, Comando)
        Else
            dbsel.EjecutaDB(sSql)
        End If

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds the UPDATE text for the chosen option; EstadoCajon sets IDEstadoCajon on the row
    ''' matched by the full key. A value with no Case returns just the opening text.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModifica As TipoModificacion) As String
        Dim sSql As String
        sSql = "UPDATE Cajon SET"

        Select Case OpcionModifica
            Case TipoModificacion.EstadoCajon
                sSql = sSql & " IDEstadoCajon = " & IDEstadoCajon.ToString
                sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
                sSql = sSql & " AND IDAreaCajon = " & IDAreaCajon.ToString
                sSql = sSql & " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
                sSql = sSql & " AND IDLadoCajon = " & IDLadoCajon.ToString
                sSql = sSql & " AND IDCajon = " & IDCajon.ToString
        End Select

        _CreaCadenaModificacion = sSql
    End Function

    ''' <summary>
    ''' Runs the single-column update chosen by OpcionModifica, through Comando when it has been
    ''' set.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then
            dbsel.EjecutaDB(sSql, Comando)
        Else
            dbsel.EjecutaDB(sSql)
        End If

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Sub

    ''' <summary>
    ''' Updates both IDEstadoCajon and IDBloqueo on the row matched by the full five-part key,
    ''' unlike the overload that changes only the estado.
    ''' </summary>
    Private Sub _Modifica()
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = "UPDATE Cajon"
        sSql = sSql & " SET IDEstadoCajon = " & IDEstadoCajon.ToString & ","
        sSql = sSql & " IDBloqueo  = " & IDBloqueo.ToString
        sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND IDAreaCajon = " & IDAreaCajon.ToString
        sSql = sSql & " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        sSql = sSql & " AND IDLadoCajon = " & IDLadoCajon.ToString
        sSql = sSql & " AND IDCajon = " & IDCajon.ToString

        If _EsTransaccion Then
            dbsel.EjecutaDB(sSql, Comando)
        Else
            dbsel.EjecutaDB(sSql)
        End If

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Sub


    ''' <summary>
    ''' The inner joins run from Bodega down through AreaCajon, PasilloCajon and LadoCajon to Cajon,
    ''' then to EstadoCajon and Bloqueo. A Cajon row lacking any parent or lookup row is left out of
    ''' the result. This read always runs without Comando.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = "SELECT C.IDBodega, B.Nombre AS NombreBodega,"
        sSql = sSql & " C.IDAreaCajon, A.Nombre AS NombreAreaCajon,"
        sSql = sSql & " C.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, C.IDLadoCajon, IDCajon"
        ' With bAlias the IDCajon column is returned as Identificador, so callers must read that
        ' column name instead.
        If bAlias = True Then
            sSql = sSql & " AS Identificador"
        End If
        sSql = sSql & " ,C.IDEstadoCajon, E.Nombre AS NombreEstadoCajon, C.IDBloqueo, Bl.Nombre AS NombreBloqueo"
        sSql = sSql & " FROM Bodega AS B INNER JOIN AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
        sSql = sSql & " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon INNER JOIN"
        sSql = sSql & " LadoCajon AS L ON P.IDBodega = L.IDBodega AND P.IDAreaCajon = L.IDAreaCajon AND P.IDPasilloCajon = L.IDPasilloCajon INNER JOIN"
        sSql = sSql & " Cajon AS C ON L.IDBodega = C.IDBodega AND L.IDAreaCajon = C.IDAreaCajon AND L.IDPasilloCajon = C.IDPasilloCajon AND"
        sSql = sSql & " L.IDLadoCajon = C.IDLadoCajon INNER JOIN "
        sSql = sSql & " EstadoCajon AS E ON C.IDEstadoCajon = E.IDEstadoCajon INNER JOIN"
        sSql = sSql & " Bloqueo AS Bl ON C.IDBloqueo = Bl.IDBloqueo"
        ' WHERE 1 = 1 lets every optional filter below begin with AND, whichever of them apply.
        sSql = sSql & " WHERE 1 = 1"

        ' Only non-zero keys filter, e.g. IDBodega 3 with IDAreaCajon 0 returns every area of
        ' bodega 3.
        If IDBodega <> 0 Then
            sSql = sSql & " AND C.IDBodega = " & IDBodega.ToString
        End If
        If IDAreaCajon <> 0 Then
            sSql = sSql & " AND C.IDAreaCajon = " & IDAreaCajon.ToString
        End If

        ' In Visual Basic a string compared with Nothing treats Nothing as empty, so both Nothing
        ' and an empty IDPasilloCajon skip this filter.
        If IDPasilloCajon <> Nothing Then
            sSql = sSql & " AND C.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        End If

        If IDLadoCajon <> 0 Then
            sSql = sSql & " AND C.IDLadoCajon = '" & IDLadoCajon & "'"
        End If
        If IDCajon <> 0 Then
            sSql = sSql & " AND C.IDCajon = '" & IDCajon & "'"
        End If

        If IDEstadoCajon <> 0 Then
            sSql = sSql & " AND C.IDEstadoCajon = '" & IDEstadoCajon & "'"
        End If

        If IDBloqueo <> 0 Then
            sSql = sSql & " AND C.IDBloqueo = '" & IDBloqueo & "'"
        End If

        ' Ordering comes last so it follows all WHERE conditions.
        sSql = sSql & _CadenaOrdena()
        _Selecciona = dbsel.SeleccionaDB(sSql, "Cajon")

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Function

    ''' <summary>
    ''' Returns the ORDER BY clause. It uses the inherited CampoOrdena and TipoOrdena only when both
    ''' are set and pass the checks below. Otherwise it falls back to the key order C.IDBodega,
    ''' C.IDAreaCajon, C.IDPasilloCajon, C.IDLadoCajon, C.IDCajon.
    ''' </summary>
    Private Function _CadenaOrdena() As String
        Const OrdenPredeterminado As String = " ORDER BY C.IDBodega, C.IDAreaCajon, C.IDPasilloCajon, C.IDLadoCajon, C.IDCajon"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return OrdenPredeterminado
        End If

        Dim Campo As String = CStr(CampoOrdena).Trim()
        Dim Tipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()

        ' Campo must be a comma list of names, each optionally prefixed by one alias and a dot.
        ' Tipo must be ASC or DESC after upper-casing. For example, "C.IDBodega , B.Nombre" with
        ' "desc" yields " ORDER BY C.IDBodega , B.Nombre DESC". "C.IDBodega DESC" as Campo fails
        ' the pattern and gives the default order.
        If Not Regex.IsMatch(Campo, "^\w+(\.\w+)?(\s*,\s*\w+(\.\w+)?)*$") OrElse _
           (Tipo <> "ASC" AndAlso Tipo <> "DESC") Then
            Return OrdenPredeterminado
        End If

        Return " ORDER BY " & Campo & " " & Tipo
    End Function

    ''' <summary>
    ''' Builds the same joined row shape plus joins to BodegaCompaniaCajon and TipoTransporteCajon
    ''' on all five key columns. Only cajones linked to the given company and transport type are
    ''' returned. The company, transport type and bodega filters are always applied, even when zero,
    ''' and IDEstadoCajon is fixed to 1.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaLibres() As String
        Dim sSql As String

        sSql = "SELECT  C.IDBodega, B.Nombre AS NombreBodega, C.IDAreaCajon, A.Nombre AS NombreAreaCajon,"
        sSql = sSql & " C.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, C.IDLadoCajon,"
        sSql = sSql & " C.IDCajon, C.IDEstadoCajon, E.Nombre AS NombreEstadoCajon, C.IDBloqueo, Bl.Nombre AS NombreBloqueo"
        sSql = sSql & " FROM Bodega AS B INNER JOIN"
        sSql = sSql & " AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
        sSql = sSql & " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon INNER JOIN"
        sSql = sSql & " LadoCajon AS L ON P.IDBodega = L.IDBodega AND P.IDAreaCajon = L.IDAreaCajon AND P.IDPasilloCajon = L.IDPasilloCajon INNER JOIN"
        sSql = sSql & " Cajon AS C ON L.IDBodega = C.IDBodega AND L.IDAreaCajon = C.IDAreaCajon AND L.IDPasilloCajon = C.IDPasilloCajon AND "
        sSql = sSql & " L.IDLadoCajon = C.IDLadoCajon INNER JOIN"
        sSql = sSql & " EstadoCajon AS E ON C.IDEstadoCajon = E.IDEstadoCajon INNER JOIN"
        sSql = sSql & " Bloqueo AS Bl ON C.IDBloqueo = Bl.IDBloqueo INNER JOIN"
        sSql = sSql & " BodegaCompaniaCajon AS BCC ON C.IDBodega = BCC.IDBodega AND C.IDAreaCajon = BCC.IDAreaCajon AND C.IDPasilloCajon = BCC.IDPasilloCajon AND "
        sSql = sSql & " C.IDLadoCajon = BCC.IDLadoCajon AND C.IDCajon = BCC.IDCajon INNER JOIN"
        sSql = sSql & " TipoTransporteCajon AS TTC ON C.IDBodega = TTC.IDBodega AND C.IDAreaCajon = TTC.IDAreaCajon AND C.IDPasilloCajon = TTC.IDPasilloCajon AND "
        sSql = sSql & " C.IDLadoCajon = TTC.IDLadoCajon And C.IDCajon = TTC.IDCajon"
        sSql = sSql & " WHERE BCC.IDCompania = " & IDCompania.ToString
        sSql = sSql & " AND TTC.IDTipoTransporte = " & IDTipoTransporte.ToString
        sSql = sSql & " AND C.IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND C.IDEstadoCajon = 1"

        sSql = sSql & _CadenaOrdena()
        _CreaCadenaSeleccionaLibres = sSql
    End Function

    ''' <summary>
    ''' Dispatches on the requested query; an option without a Case leaves the result Nothing.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Select Case OpcionConsulta
            Case TipoConsulta.SeleccionaLibres
                _CreaCadenaConsulta = _CreaCadenaSeleccionaLibres()
        End Select
    End Function

    ''' <summary>
    ''' The result table is named "Anden" here, not "Cajon", so callers reading it by name must use
    ''' "Anden". This read runs through Comando when it is set.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            _Selecciona = dbsel.SeleccionaDB(sSql, "Anden", Comando)
        Else
            _Selecciona = dbsel.SeleccionaDB(sSql, "Anden")
        End If

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Function

    ''' <summary>
    ''' Reads the joined row for the full five-part key with no optional filters and no ORDER BY.
    ''' SeleccionaProceso uses its first row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = "SELECT  C.IDBodega, B.Nombre AS NombreBodega, C.IDAreaCajon,"
        sSql = sSql & "  A.Nombre AS NombreAreaCajon, C.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, C.IDLadoCajon,"
        sSql = sSql & " C.IDCajon, C.IDEstadoCajon, E.Nombre AS NombreEstadoCajon, C.IDBloqueo, Bl.Nombre AS NombreBloqueo"
        sSql = sSql & " FROM Bodega AS B INNER JOIN"
        sSql = sSql & " AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
        sSql = sSql & " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon INNER JOIN"
        sSql = sSql & " LadoCajon AS L ON P.IDBodega = L.IDBodega AND P.IDAreaCajon = L.IDAreaCajon AND P.IDPasilloCajon = L.IDPasilloCajon INNER JOIN"
        sSql = sSql & " Cajon AS C ON L.IDBodega = C.IDBodega AND L.IDAreaCajon = C.IDAreaCajon AND L.IDPasilloCajon = C.IDPasilloCajon AND "
        sSql = sSql & " L.IDLadoCajon = C.IDLadoCajon INNER JOIN"
        sSql = sSql & " EstadoCajon AS E ON C.IDEstadoCajon = E.IDEstadoCajon INNER JOIN"
        sSql = sSql & " Bloqueo AS Bl ON C.IDBloqueo = Bl.IDBloqueo"


        sSql = sSql & " WHERE C.IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND C.IDAreaCajon = " & IDAreaCajon.ToString
        sSql = sSql & " AND C.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        sSql = sSql & " AND C.IDLadoCajon = " & IDLadoCajon.ToString
        sSql = sSql & " AND C.IDCajon = " & IDCajon.ToString

        _SeleccionaLlave = dbsel.SeleccionaDB(sSql, "Cajon")

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Function

    'Función que retorna un DataSet para la búsqueda 
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        ' Filters bodega, area and pasillo through the LadoCajon alias, which the joins keep equal
        ' to the Cajon columns. It then adds one extra condition chosen by the inherited
        ' CampoBusca and ValorBusca. This read always runs without Comando.
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = "SELECT C.IDBodega, B.Nombre AS NombreBodega, C.IDAreaCajon,"
        sSql = sSql & " A.Nombre AS NombreAreaCajon, C.IDPasilloCajon, P.Nombre AS NombrePasilloCajon,"
        sSql = sSql & " C.IDLadoCajon, C.IDCajon"
        If bAlias = True Then
            sSql = sSql & " AS Identificador"
        End If
        ' Here the estado name column comes back as Nombre, not NombreEstadoCajon as in the other
        ' reads.
        sSql = sSql & ", C.IDEstadoCajon, E.Nombre, C.IDBloqueo, Bl.Nombre AS NombreBloqueo"
        sSql = sSql & " FROM Bodega AS B INNER JOIN"
        sSql = sSql & " AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
        sSql = sSql & " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon INNER JOIN"
        sSql = sSql & " LadoCajon AS L ON P.IDBodega = L.IDBodega AND P.IDAreaCajon = L.IDAreaCajon AND P.IDPasilloCajon = L.IDPasilloCajon INNER JOIN"
        sSql = sSql & " Cajon AS C ON L.IDBodega = C.IDBodega AND L.IDAreaCajon = C.IDAreaCajon AND L.IDPasilloCajon = C.IDPasilloCajon AND "
        sSql = sSql & " L.IDLadoCajon = C.IDLadoCajon INNER JOIN"
        sSql = sSql & " EstadoCajon AS E ON C.IDEstadoCajon = E.IDEstadoCajon INNER JOIN"
        sSql = sSql & " Bloqueo AS Bl ON C.IDBloqueo = Bl.IDBloqueo"
        sSql = sSql & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            sSql = sSql & " AND L.IDBodega = " & IDBodega.ToString
        End If
        If IDAreaCajon <> 0 Then
            sSql = sSql & " AND L.IDAreaCajon = " & IDAreaCajon.ToString
        End If

        If IDPasilloCajon <> Nothing Then
            sSql = sSql & " AND L.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        End If

        ' Numeric fields go through Val, so "12abc" filters on 12 and "abc" on 0. Text fields
        ' match by prefix with LIKE, so "Nor" finds names beginning with Nor. A CampoBusca with no
        ' matching Case adds no condition. The Case labels are the strings _ComboSeleccion
        ' returns.
        Select Case CampoBusca
            Case "IDBodega"
                sSql = sSql & " AND L.IDBodega = " & Val(ValorBusca)

            Case "Bodega"
                sSql = sSql & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDAreaCajon"
                sSql = sSql & " AND L.IDAreaCajon = " & Val(ValorBusca)

            Case "AreaCajon"
                sSql = sSql & " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDPasilloCajon"
                sSql = sSql & " AND L.IDPasilloCajon LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "PasilloCajon"
                sSql = sSql & " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDLadoCajon"
                sSql = sSql & " AND L.IDLadoCajon = " & Val(ValorBusca)

            Case "IDCajon"
                sSql = sSql & " AND IDCajon = " & Val(ValorBusca)
        End Select

        sSql = sSql & _CadenaOrdena()

        _SeleccionaBusca = dbsel.SeleccionaDB(sSql, "Cajon")

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Function

    ''' <summary>
    ''' Same optional key, estado and bloqueo filters as Selecciona, but all numbers are written
    ''' unquoted. Column names match SeleccionaLlave. Unlike Selecciona(bAlias), this read runs
    ''' through Comando when it is set.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = "SELECT  C.IDBodega, B.Nombre AS NombreBodega, C.IDAreaCajon,"
        sSql = sSql & " A.Nombre AS NombreAreaCajon, C.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, "
        sSql = sSql & " C.IDLadoCajon, C.IDCajon, C.IDEstadoCajon, E.Nombre AS NombreEstadoCajon, C.IDBloqueo, Bl.Nombre AS NombreBloqueo"
        sSql = sSql & " FROM Bodega AS B INNER JOIN"
        sSql = sSql & " AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
        sSql = sSql & " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon INNER JOIN"
        sSql = sSql & " LadoCajon AS L ON P.IDBodega = L.IDBodega AND P.IDAreaCajon = L.IDAreaCajon AND P.IDPasilloCajon = L.IDPasilloCajon INNER JOIN"
        sSql = sSql & " Cajon AS C ON L.IDBodega = C.IDBodega AND L.IDAreaCajon = C.IDAreaCajon AND L.IDPasilloCajon = C.IDPasilloCajon AND "
        sSql = sSql & " L.IDLadoCajon = C.IDLadoCajon INNER JOIN"
        sSql = sSql & " EstadoCajon AS E ON C.IDEstadoCajon = E.IDEstadoCajon INNER JOIN"
        sSql = sSql & " Bloqueo AS Bl ON C.IDBloqueo = Bl.IDBloqueo"
        sSql = sSql & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            sSql = sSql & " AND C.IDBodega = " & IDBodega.ToString
        End If
        If IDAreaCajon <> 0 Then
            sSql = sSql & " AND C.IDAreaCajon = " & IDAreaCajon.ToString
        End If

        If IDPasilloCajon <> Nothing Then
            sSql = sSql & " AND C.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        End If

        If IDLadoCajon <> 0 Then
            sSql = sSql & " AND C.IDLadoCajon = " & IDLadoCajon.ToString
        End If

        If IDCajon <> 0 Then
            sSql = sSql & " AND C.IDCajon = " & IDCajon.ToString
        End If

        If IDEstadoCajon <> 0 Then
            sSql = sSql & " AND C.IDEstadoCajon = " & IDEstadoCajon.ToString
        End If

        If IDBloqueo <> 0 Then
            sSql = sSql & " AND C.IDBloqueo = " & IDBloqueo.ToString
        End If


        sSql = sSql & _CadenaOrdena()

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = dbsel.SeleccionaDB(sSql, "Cajon", Comando)
        Else
            _SeleccionaBuscaGeneral = dbsel.SeleccionaDB(sSql, "Cajon")
        End If

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Function

    ''' <summary>
    ''' Returns the highest IDCajon within one lado, matched by the first four key columns. Val
    ''' converts the helper's result to a number, e.g. "17" gives 17.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String

        sSql = "SELECT Max(IDCajon) FROM Cajon"
        sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND IDAreaCajon = " & IDAreaCajon.ToString
        sSql = sSql & " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        sSql = sSql & " AND IDLadoCajon = " & IDLadoCajon.ToString

        _Maximo = Val(CStr(dbsel.CampoDB(sSql)))

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr
    End Function

    ''' <summary>
    ''' Reads the full key and copies the first returned row into the ID properties and the
    ''' read-only name fields. When the query fails, the properties are left untouched. When it
    ''' finds no row, _Err is set with a message naming all five keys.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsLd As DataSet
        Dim tbLd As DataTable
        dsLd = _SeleccionaLlave()
        ' tbLd is assigned only on this path, which is why the cleanup below checks it for Nothing
        ' before disposing.
        If Not _Err Then
            tbLd = dsLd.Tables(0)

            If tbLd.Rows.Count > 0 Then
                IDBodega = tbLd.Rows(0).Item("IDBodega")
                _NombreBodega = tbLd.Rows(0).Item("NombreBodega")
                IDAreaCajon = tbLd.Rows(0).Item("IDAreaCajon")
                _NombreAreaCajon = tbLd.Rows(0).Item("NombreAreaCajon")
                IDPasilloCajon = tbLd.Rows(0).Item("IDPasilloCajon")
                _NombrePasilloCajon = tbLd.Rows(0).Item("NombrePasilloCajon")
                IDLadoCajon = tbLd.Rows(0).Item("IDLadoCajon")
                IDCajon = tbLd.Rows(0).Item("IDCajon")
                IDEstadoCajon = tbLd.Rows(0).Item("IDEstadoCajon")
                _NombreEstadoCajon = tbLd.Rows(0).Item("NombreEstadoCajon")
                IDBloqueo = tbLd.Rows(0).Item("IDBloqueo")
                _NombreBloqueo = tbLd.Rows(0).Item("NombreBloqueo")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad LadoCajon para el IDBodega " & _
                             IDBodega.ToString & " y para el IDAreaCajon " & IDAreaCajon.ToString & _
                            " y para el IDPasilloCajon " & IDPasilloCajon & _
                            " y para el IDLadoCajon " & _
                            IDLadoCajon.ToString & " y para el IDCajon " & _
                            IDCajon.ToString
            End If
        End If

        If Not dsLd Is Nothing Then
            dsLd.Dispose()
            dsLd = Nothing
        End If

        If Not tbLd Is Nothing Then
            tbLd.Dispose()
            tbLd = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns a search-combo index into a field name that matches a Case label in _SeleccionaBusca,
    ''' e.g. index 1 gives "Bodega" and index 7 "IDCajon". In alias mode only index 0 maps, to
    ''' "IDCajon". An index with no Case returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, _
                                     ByVal bAlias As Boolean) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDBodega
                    _ComboSeleccion = "IDBodega"

                Case TipoBusqueda.Bodega
                    _ComboSeleccion = "Bodega"

                Case TipoBusqueda.IDAreaCajon
                    _ComboSeleccion = "IDAreaCajon"

                Case TipoBusqueda.AreaCajon
                    _ComboSeleccion = "AreaCajon"

                Case TipoBusqueda.IDPasilloCajon
                    _ComboSeleccion = "IDPasilloCajon"

                Case TipoBusqueda.PasilloCajon
                    _ComboSeleccion = "PasilloCajon"

                Case TipoBusqueda.IDLadoCajon
                    _ComboSeleccion = "IDLadoCajon"

                Case TipoBusqueda.IDCajon
                    _ComboSeleccion = "IDCajon"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDCajon
                    _ComboSeleccion = "IDCajon"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Fills the drop-down with the IDCajon of each row matching the full five-part key; each
    ''' item's text and value are both that IDCajon.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim dbsel As Object
        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")

        Dim sSql As String
        Dim dsLd As DataSet
        Dim tbLd As DataTable
        Dim tbRow As DataRow

        sSql = "SELECT IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon,"
        sSql = sSql & " IDEstadoCajon, IDBloqueo FROM Cajon"
        sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
        sSql = sSql & " AND IDAreaCajon = " & IDAreaCajon.ToString
        sSql = sSql & " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        sSql = sSql & " AND IDLadoCajon = " & IDLadoCajon.ToString
        sSql = sSql & " AND IDCajon = " & IDCajon.ToString
        sSql = sSql & " ORDER BY IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon"
        dsLd = dbsel.SeleccionaDB(sSql, "Cajon")

        _Err = dbsel.Err
        _ErrorStr = dbsel.ErrorStr

        ' The list is cleared only after a successful query, so on error the drop-down keeps its
        ' previous items.
        If Not _Err Then
            tbLd = dsLd.Tables(0)

            'Limpio el combo
            ComboBox.Items.Clear()

            If tbLd.Rows.Count > 0 Then
                For Each tbRow In tbLd.Rows
                    With tbRow
                        'Adiciono elementos al combo
                        ComboBox.Items.Add(.Item("IDCajon"))
                        ' Items.Add with a value sets only the text, so the value of the
                        ' just-added last item is set separately.
                        ComboBox.Items(ComboBox.Items.Count - 1).Value = .Item("IDCajon")
                    End With

                Next

            End If
        End If

        If Not dsLd Is Nothing Then
            dsLd.Dispose()
            dsLd = Nothing
        End If

        If Not tbLd Is Nothing Then
            tbLd.Dispose()
            tbLd = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Builds the count query for the chosen option; CuentaPorLlave counts Cajon rows matching all
    ''' five key columns, returned in the nRegistros column.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim sSql As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                sSql = " SELECT Count(*) AS nRegistros"
                sSql = sSql & " FROM Cajon"
                sSql = sSql & " WHERE IDBodega = " & IDBodega.ToString
                sSql = sSql & " AND IDAreaCajon = " & IDAreaCajon.ToString
                sSql = sSql & " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
                sSql = sSql & " AND IDLadoCajon = " & IDLadoCajon.ToString
                sSql = sSql & " AND IDCajon = " & IDCajon.ToString

        End Select

        _CreaCuentaCondicion = sSql
    End Function

    ''' <summary>
    ''' Runs the count, through Comando when set, and returns it. The result is 0 when the query
    ''' fails, returns no row or returns a null count. Error state is copied only on failure, so
    ''' after a success _Err keeps whatever it held before.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim sSql As String
        Dim dbsel As Object
        Dim dsLd As DataSet
        Dim tbLd As DataTable
        Dim cadOuter As String
        Dim Cuantos As Integer = 0

        dbsel = LORSANIX.General_Module.TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        sSql = _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            dsLd = dbsel.SeleccionaDB(sSql, "Conjunto", Comando)
        Else
            dsLd = dbsel.SeleccionaDB(sSql, "Conjunto")
        End If

        If Not dbsel.err Then
            tbLd = dsLd.Tables(0)
            If tbLd.Rows.Count > 0 Then
                ' IIf evaluates both branches. A null count gives Nothing, which converts to 0 in
                ' the Integer Cuantos.
                Cuantos = IIf(tbLd.Rows(0).IsNull("nRegistros"), Nothing, tbLd.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = dbsel.Err
            _ErrorStr = dbsel.ErrorStr
        End If

        If Not dsLd Is Nothing Then
            dsLd.Dispose()
            dsLd = Nothing
        End If

        If Not tbLd Is Nothing Then
            tbLd.Dispose()
            tbLd = Nothing
        End If

        _CuentaPorCondicion = Cuantos
    End Function

#End Region

#Region "Métodos públicos"
    ''' <summary>
    ''' The public methods below only forward to the private ones; the properties they read must be
    ''' set beforehand.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica(ByVal OpcionModifica As TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    ''' <summary>
    ''' Returns the filtered joined read; bAlias renames IDCajon to Identificador.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Selecciona = _Selecciona(bAlias)
    End Function

    ''' <summary>
    ''' Returns the named query chosen by OpcionConsulta, in a table called "Anden".
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        SeleccionaBusca = _SeleccionaBusca(bAlias)
    End Function

    ''' <summary>
    ''' After this call the properties describe the first row found for the key, or _Err explains
    ''' that none was found.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Set the first four key properties before calling; IDCajon itself is not used.
    ''' </summary>
    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

    ''' <summary>
    ''' Hands the inherited _ComboBusqueda a comma list of searchable fields, or just "Cajon" in
    ''' alias mode; the list order matches the TipoBusqueda values.
    ''' </summary>
    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            _ComboBusqueda("IDBodega, Bodega, IDAreaCajon, AreaCajon, IDPasilloCajon, PasilloCajon, IDLadoCajon, IDCajon", _
                            ddlBusqueda)
        Else
            _ComboBusqueda("Cajon", ddlBusqueda)
        End If
    End Sub

    ''' <summary>
    ''' Converts the combo index back to the field name to assign to CampoBusca before
    ''' SeleccionaBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Overloads Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' The count is computed as an Integer and returned as a Double.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region

End Class
