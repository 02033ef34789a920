''' <summary>
''' Maps one BodegaCompaniaCajon row to properties and builds SQL text for inserting, deleting,
''' updating priority, listing, key lookup and filtered search. The row is keyed by bodega, company,
''' area, aisle, side and cajon, and also holds a priority. Each public method hands off to a
''' private one that gets a DB object from TipoDB("strConnSQL"), runs the statement, and copies
''' DB.Err and DB.ErrorStr into _Err and _ErrorStr, so callers check those after every call. The key
''' properties must be set before Elimina, Modifica, SeleccionaLlave or SeleccionaProceso.
''' SeleccionaProceso also fills the read-only name properties. Filtering and sorting come from
''' CampoBusca, ValorBusca, CampoOrdena and TipoOrdena.
''' </summary>
Public Class BodegaCompaniaCajon_Class
    Inherits EntidadGenerica_Class
#Region "Propiedades"
    Private _IDBodega As Int64
    Public Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Int64)
            _IDBodega = Value
        End Set
    End Property

    Private _IDCompania As Int64
    Public Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Int64)
            _IDCompania = Value
        End Set
    End Property

    Private _IDAreaCajon As Integer
    Public Property IDAreaCajon() As Integer
        Get
            Return _IDAreaCajon
        End Get
        Set(ByVal Value As Integer)
            _IDAreaCajon = Value
        End Set
    End Property

    ''' <summary>
    ''' IDPasilloCajon is the only text part of the key, so every statement quotes it and doubles
    ''' embedded apostrophes; for example O'B is written as 'O''B'.
    ''' </summary>
    Private _IDPasilloCajon As String
    Public Property IDPasilloCajon() As String
        Get
            Return _IDPasilloCajon
        End Get
        Set(ByVal Value As String)
            _IDPasilloCajon = Value
        End Set
    End Property

    Private _IDLadoCajon As Integer
    Public Property IDLadoCajon() As Integer
        Get
            Return _IDLadoCajon
        End Get
        Set(value As Integer)
            _IDLadoCajon = value
        End Set
    End Property

    Private _IDCajon As Integer
    Public Property IDCajon() As Integer
        Get
            Return _IDCajon
        End Get
        Set(ByVal Value As Integer)
            _IDCajon = Value
        End Set
    End Property

    ''' <summary>
    ''' Prioridad is the only column outside the key, and it is the only one _Modifica changes.
    ''' </summary>
    Private _Prioridad As Integer
    Public Property Prioridad() As Integer
        Get
            Return _Prioridad
        End Get
        Set(ByVal Value As Integer)
            _Prioridad = Value
        End Set
    End Property
    ''' <summary>
    ''' The name fields have no setter; only _SeleccionaProceso fills them from the joined query, so
    ''' they stay Nothing until that call finds a row.
    ''' </summary>
    Private _NombreBodega As String
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Private _NombreCompania As String
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Private _NombreAreaCajon As String
    Public ReadOnly Property NombreAreaCajon() As String
        Get
            Return _NombreAreaCajon
        End Get
    End Property

    Private _NombrePasilloCajon As String
    Public ReadOnly Property NombrePasilloCajon() As String
        Get
            Return _NombrePasilloCajon
        End Get
    End Property

#End Region

#Region "Métodos Generador"
    ''' <summary>
    ''' Builds a literal INSERT from the current properties; for example bodega 3, company 1, area
    ''' 2, aisle "A", side 1, cajon 7 and priority 5 give VALUES (3,1,2,'A',1,7,5). Failures are not
    ''' raised here but read back from DB.Err.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Sql As String = "INSERT INTO BodegaCompaniaCajon (IDBodega,IDCompania,IDAreaCajon,IDPasilloCajon,"
        Sql &= "IDLadoCajon,IDCajon,Prioridad)"
        Sql &= " VALUES ("
        Sql &= IDBodega.ToString & ","
        Sql &= IDCompania.ToString & "," & IDAreaCajon.ToString & ",'"
        Sql &= Replace(IDPasilloCajon, "'", "''") & "'," & IDLadoCajon.ToString & "," & IDCajon.ToString & "," & Prioridad.ToString & ")"
        DB.EjecutaDB(Sql)
        ' Each call overwrites _Err and _ErrorStr with the DB status, so the caller must read them
        ' before running another statement.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes only rows matching all six key values; Prioridad plays no part in the match.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Sql As String = "DELETE FROM BodegaCompaniaCajon"
        Sql &= " WHERE IDBodega = " & IDBodega.ToString
        Sql &= " AND IDCompania = " & IDCompania.ToString
        Sql &= " AND IDAreaCajon = " & IDAreaCajon.ToString
        Sql &= " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        Sql &= " AND IDLadoCajon = " & IDLadoCajon.ToString
        Sql &= " AND IDCajon = " & IDCajon.ToString
        DB.EjecutaDB(Sql)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Changes only Prioridad of the row matching the six-part key, so a key part cannot be changed
    ''' through this method.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Sql As String = "UPDATE BodegaCompaniaCajon SET "
        Sql &= " Prioridad = " & Prioridad.ToString
        Sql &= " WHERE IDBodega = " & IDBodega.ToString
        Sql &= " AND IDCompania = " & IDCompania.ToString
        Sql &= " AND IDAreaCajon = " & IDAreaCajon.ToString
        Sql &= " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        Sql &= " AND IDLadoCajon = " & IDLadoCajon.ToString
        Sql &= " AND IDCajon = " & IDCajon.ToString
        DB.EjecutaDB(Sql)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists assignments with their names through inner joins down the chain Cajon, LadoCajon,
    ''' PasilloCajon, AreaCajon, so a row whose cajon or any parent is absent from those tables is
    ''' not returned.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Sql As String = " SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, Cia.Nombre AS NombreCompania, BC.IDAreaCajon, "
        Sql &= "  A.Nombre AS NombreAreaCajon, BC.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, BC.IDLadoCajon, BC.IDCajon, BC.Prioridad"
        Sql &= " FROM BodegaCompaniaCajon AS BC INNER JOIN"
        Sql &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql &= " Compania AS Cia ON BC.IDCompania = Cia.IDCompania INNER JOIN"
        Sql &= " Cajon AS C ON BC.IDBodega = C.IDBodega AND BC.IDAreaCajon = C.IDAreaCajon AND BC.IDPasilloCajon = C.IDPasilloCajon AND "
        Sql &= " BC.IDLadoCajon = C.IDLadoCajon AND BC.IDCajon = C.IDCajon INNER JOIN"
        Sql &= " LadoCajon AS L ON C.IDBodega = L.IDBodega AND C.IDAreaCajon = L.IDAreaCajon AND C.IDPasilloCajon = L.IDPasilloCajon AND "
        Sql &= " C.IDLadoCajon = L.IDLadoCajon INNER JOIN"
        Sql &= " PasilloCajon AS P ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND L.IDPasilloCajon = P.IDPasilloCajon INNER JOIN"
        Sql &= " AreaCajon AS A ON P.IDBodega = A.IDBodega AND P.IDAreaCajon = A.IDAreaCajon"

        ' IDCompania is Int64, so comparing it with Nothing compares it with 0: company 0 lists
        ' every company, and any other value limits the list to that company.
        If IDCompania <> Nothing Then
            Sql &= " WHERE BC.IDCompania = " & IDCompania.ToString
        End If

        ' Or and OrElse are evaluated left to right, so _OrdenValido runs only when both
        ' CampoOrdena and TipoOrdena are set. Any missing or rejected value falls back to ordering
        ' by the six key columns.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Sql &= " ORDER BY BC.IDBodega, BC.IDCompania, BC.IDAreaCajon, BC.IDPasilloCajon, BC.IDLadoCajon, BC.IDCajon"
        Else
            ' The trimmed text goes straight into ORDER BY after _OrdenValido has checked its
            ' shape; for example " B.Nombre " with " desc" becomes ORDER BY B.Nombre desc, keeping
            ' the caller's case.
            Sql &= " ORDER BY " & CStr(CampoOrdena).Trim() & " " & CStr(TipoOrdena).Trim()
        End If

        Dim Ds As DataSet = DB.SeleccionaDB(Sql, "BodegaCompaniaCajon")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return Ds
    End Function
    ''' <summary>
    ''' Uses the same joins as _Selecciona but filters on all six key parts, and here IDCompania is
    ''' applied even when it is 0. _SeleccionaProceso reads only the first returned row.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Sql As String = "SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, Cia.Nombre AS NombreCompania, BC.IDAreaCajon, A.Nombre AS NombreAreaCajon, BC.IDPasilloCajon,"
        Sql &= " P.Nombre AS NombrePasilloCajon, BC.IDLadoCajon, BC.IDCajon, BC.Prioridad"
        Sql &= " FROM BodegaCompaniaCajon AS BC INNER JOIN"
        Sql &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql &= " Compania AS Cia ON BC.IDCompania = Cia.IDCompania INNER JOIN"
        Sql &= " Cajon AS C ON BC.IDBodega = C.IDBodega AND BC.IDAreaCajon = C.IDAreaCajon AND BC.IDPasilloCajon = C.IDPasilloCajon AND "
        Sql &= " BC.IDLadoCajon = C.IDLadoCajon AND BC.IDCajon = C.IDCajon INNER JOIN"
        Sql &= " LadoCajon AS L ON C.IDBodega = L.IDBodega AND C.IDAreaCajon = L.IDAreaCajon AND C.IDPasilloCajon = L.IDPasilloCajon AND "
        Sql &= " C.IDLadoCajon = L.IDLadoCajon INNER JOIN"
        Sql &= " PasilloCajon AS P ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND L.IDPasilloCajon = P.IDPasilloCajon INNER JOIN"
        Sql &= " AreaCajon AS A ON P.IDBodega = A.IDBodega AND P.IDAreaCajon = A.IDAreaCajon"
        Sql &= " WHERE BC.IDCompania = " & IDCompania.ToString
        Sql &= " AND BC.IDBodega = " & IDBodega.ToString
        Sql &= " AND BC.IDAreaCajon = " & IDAreaCajon.ToString
        Sql &= " AND BC.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        Sql &= " AND BC.IDLadoCajon = " & IDLadoCajon.ToString
        Sql &= " AND BC.IDCajon = " & IDCajon.ToString
        Dim Ds As DataSet = DB.SeleccionaDB(Sql, "BodegaCompaniaCajon")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return Ds
    End Function
    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim Sql As String = "SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, Cia.Nombre AS NombreCompania, BC.IDAreaCajon, "
        Sql &= " A.Nombre AS NombreAreaCajon, BC.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, BC.IDLadoCajon, BC.IDCajon, BC.Prioridad"
        Sql &= " FROM BodegaCompaniaCajon AS BC INNER JOIN"
        Sql &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql &= " Compania AS Cia ON BC.IDCompania = Cia.IDCompania INNER JOIN"
        Sql &= " Cajon AS C ON BC.IDBodega = C.IDBodega AND BC.IDAreaCajon = C.IDAreaCajon AND BC.IDPasilloCajon = C.IDPasilloCajon AND "
        Sql &= " BC.IDLadoCajon = C.IDLadoCajon AND BC.IDCajon = C.IDCajon INNER JOIN"
        Sql &= " LadoCajon AS L ON C.IDBodega = L.IDBodega AND C.IDAreaCajon = L.IDAreaCajon AND C.IDPasilloCajon = L.IDPasilloCajon AND "
        Sql &= " C.IDLadoCajon = L.IDLadoCajon INNER JOIN"
        Sql &= " PasilloCajon AS P ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND L.IDPasilloCajon = P.IDPasilloCajon INNER JOIN"
        ' WHERE 1 = 1 lets every later filter start with AND, whether or not the company filter is
        ' added.
        Sql &= " AreaCajon AS A ON P.IDBodega = A.IDBodega AND P.IDAreaCajon = A.IDAreaCajon WHERE 1 = 1"
        If IDCompania <> Nothing Then
            Sql &= " AND BC.IDCompania = " & IDCompania.ToString
        End If
        ' CampoBusca picks the column. ID fields compare with =, while names and IDPasilloCajon
        ' use a prefix LIKE, so "Cen" on Bodega matches names starting with Cen. ValorBusca is
        ' quoted in every case, and an unlisted or empty CampoBusca adds no filter.
        Select Case CampoBusca
            Case "IDBodega"
                Sql &= " AND BC.IDBodega= '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Bodega"
                Sql &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            ' The IDCompania and Compania cases are reached only by setting CampoBusca directly,
            ' because neither ComboBusqueda nor _ComboSeleccion offers them.
            Case "IDCompania"
                Sql &= " AND BC.IDCompania= '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Compania"
                Sql &= " AND Cia.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDAreaCajon"
                Sql &= " AND BC.IDAreaCajon = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "AreaCajon"
                Sql &= " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDPasilloCajon"
                Sql &= " AND BC.IDPasilloCajon LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "PasilloCajon"
                Sql &= " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDLadoCajon"
                Sql &= " AND BC.IDLadoCajon = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "IDCajon"
                Sql &= " AND BC.IDCajon= '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Prioridad"
                Sql &= " AND Prioridad= '" & Replace(ValorBusca, "'", "''") & "'"
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            Sql &= " ORDER BY BC.IDBodega, BC.IDCompania, BC.IDAreaCajon, BC.IDPasilloCajon, BC.IDLadoCajon, BC.IDCajon"
        Else
            Sql &= " ORDER BY " & CStr(CampoOrdena).Trim() & " " & CStr(TipoOrdena).Trim()
        End If
        Dim Ds As DataSet = DB.SeleccionaDB(Sql, "BodegaCompaniaCajon")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return Ds
    End Function
    ''' <summary>
    ''' Loads the row for the set key into the properties, including the read-only names. If the
    ''' query fails, the properties stay unchanged and _Err already holds the DB status.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet = _SeleccionaLlave()
        Dim Dt As DataTable
        If _Err = False Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                IDBodega = Dt.Rows(0)("IDBodega")
                _NombreBodega = Dt.Rows(0)("NombreBodega")
                IDCompania = CLng(Dt.Rows(0)("IDCompania"))
                _NombreCompania = Dt.Rows(0)("NombreCompania")
                IDAreaCajon = Dt.Rows(0)("IDAreaCajon")
                _NombreAreaCajon = Dt.Rows(0)("NombreAreaCajon")
                IDPasilloCajon = Dt.Rows(0)("IDPasilloCajon")
                _NombrePasilloCajon = Dt.Rows(0)("NombrePasilloCajon")
                IDLadoCajon = Dt.Rows(0)("IDLadoCajon")
                IDCajon = Dt.Rows(0)("IDCajon")
                Prioridad = Dt.Rows(0)("Prioridad")
            Else
                ' Zero rows is reported through _Err and a message listing the key values rather
                ' than an exception, so callers must check _Err after SeleccionaProceso.
                _Err = True
                _ErrorStr = "Falta información en la entidad BodegaCompaniaCajon para el IBodega " & IDBodega.ToString & " y IDCompania " & IDCompania.ToString & " y para el IDAreaCajon " & IDAreaCajon.ToString & " y para el IDPasilloCajon " & IDPasilloCajon & " y para el IDLadoCajon " & IDLadoCajon.ToString & " y IDCajon " & IDCajon.ToString
            End If
        End If

        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        ' Dt stays Nothing when the query failed, so this check guards the Dispose call.
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Accepts a field made of letters, digits and underscores, optionally prefixed by one alias
    ''' and a dot, and not starting with a digit. The direction must be ASC or DESC in any case
    ''' after trimming. For example "B.Nombre" with "desc" passes, but "Nombre DESC" as the field
    ''' fails because of the space and falls back to the default order.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim Campo As String = CStr(CampoOrdena).Trim()
        If Not System.Text.RegularExpressions.Regex.IsMatch(Campo, "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$") Then
            Return False
        End If
        Dim Tipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        Return Tipo = "ASC" OrElse Tipo = "DESC"
    End Function
    ''' <summary>
    ''' Maps a list position to a search field name. The enum members take 0 to 8 in declaration
    ''' order, matching the name order ComboBusqueda passes, so position 3 gives "AreaCajon". A
    ''' value outside 0 to 8 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim CampoSeleccion As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                CampoSeleccion = "IDBodega"
            Case TipoBusqueda.Bodega
                CampoSeleccion = "Bodega"
            Case TipoBusqueda.IDAreaCajon
                CampoSeleccion = "IDAreaCajon"
            Case TipoBusqueda.AreaCajon
                CampoSeleccion = "AreaCajon"
            Case TipoBusqueda.IDPasilloCajon
                CampoSeleccion = "IDPasilloCajon"
            Case TipoBusqueda.PasilloCajon
                CampoSeleccion = "PasilloCajon"
            Case TipoBusqueda.IDLadoCajon
                CampoSeleccion = "IDLadoCajon"
            Case TipoBusqueda.IDCajon
                CampoSeleccion = "IDCajon"
            Case TipoBusqueda.Prioridad
                CampoSeleccion = "Prioridad"

        End Select
        Return CampoSeleccion
    End Function
#End Region

#Region "Metodos Públicos"
    ''' <summary>
    ''' The public methods only delegate; statement text and status handling live in their private
    ''' counterparts.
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
    ''' <summary>
    ''' The DataSet is returned as SeleccionaDB gave it, so _Err should be checked before using it.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return (_Selecciona)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return (_SeleccionaLlave)
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return (_SeleccionaBusca)
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Passes the comma-separated field names and the control to _ComboBusqueda. Their order must
    ''' match TipoBusqueda, because ComboSeleccion maps a chosen index back through that enum.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDAreaCajon,AreaCajon,IDPasilloCajon,PasilloCajon,IDLadoCajon,IDCajon,Prioridad", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    ''' <summary>
    ''' The values are implicit, from 0 upward, so inserting a member shifts every later value and
    ''' must be mirrored in the ComboBusqueda string.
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
        Prioridad
    End Enum
#End Region
End Class
