''' <summary>
''' Reads and writes rows of the TipoTransporteCajon table, each linking a transport type to one box
''' location given by warehouse, area, aisle, side and box number. Every public method hands off to
''' a private one that builds SQL text, runs it through the object returned by TipoDB("strConnSQL"),
''' and copies that object's Err and ErrorStr into the inherited _Err and _ErrorStr for the caller
''' to check. Agrega, Elimina, SeleccionaLlave and SeleccionaProceso work on the six key properties,
''' so those must be set first; SeleccionaProceso then fills the four read-only names. Listing and
''' searching read the inherited CampoOrdena/TipoOrdena and CampoBusca/ValorBusca settings, and the
''' sort goes through a fixed column list.
''' </summary>
Public Class TipoTransporteCajon_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Member names are matched as text against CampoBusca in _SeleccionaBusca, and their integer
    ''' values (0 to 9 in declaration order) are turned back into names by _ComboSeleccion, so
    ''' reordering members changes which number selects which search.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoTransporte
        TipoTransporte
        IDBodega
        Bodega
        IDAreaCajon
        AreaCajon
        IDPasilloCajon
        PasilloCajon
        IDLadoCajon
        IDCajon
    End Enum

    '___________________________________'
    '_____DECLARACION DE VARIABLES_____'
    Private _IDTipoTransporte As Integer
    Private _IDBodega As Long
    Private _IDAreaCajon As Integer
    ''' <summary>
    ''' The aisle is the only text part of the key, so every statement quotes it and doubles its
    ''' apostrophes, while the other five parts are written as bare numbers.
    ''' </summary>
    Private _IDPasilloCajon As String
    Private _IDLadoCajon As Integer
    Private _IDCajon As Integer
    ''' <summary>
    ''' The four name fields have no setter and are filled only by _SeleccionaProceso from the
    ''' joined lookup tables.
    ''' </summary>
    Private _NombreTipoTransporte As String
    Private _NombreBodega As String
    Private _NombreAreaCajon As String
    Private _NombrePasilloCajon As String

    ''' <summary>
    ''' Both the result aliases and the qualified column expressions are accepted. _OrdenSolicitado
    ''' returns the matching entry from this array rather than the caller's text, so only these
    ''' strings can reach an ORDER BY clause.
    ''' </summary>
    Private Shared ReadOnly _ColumnasOrdena As String() = { _
        "IDTipoTransporte", "NombreTipoTransporte", "IDBodega", "NombreBodega", "IDAreaCajon", "NombreAreaCajon", _
        "IDPasilloCajon", "NombrePasilloCajon", "IDLadoCajon", "IDCajon", _
        "TC.IDTipoTransporte", "TT.Nombre", "TC.IDBodega", "B.Nombre", "TC.IDAreaCajon", "A.Nombre", _
        "TC.IDPasilloCajon", "P.Nombre", "TC.IDLadoCajon", "TC.IDCajon"}

    Sub New()
    End Sub

    '___________________________________'
    '____PROPIEDADES DE LAS VARIABLES___'
    Public Property IDTipoTransporte() As Integer
        Get
            Return _IDTipoTransporte
        End Get
        Set(ByVal value As Integer)
            _IDTipoTransporte = value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Public Property IDAreaCajon() As Integer
        Get
            Return _IDAreaCajon
        End Get
        Set(ByVal value As Integer)
            _IDAreaCajon = value
        End Set
    End Property

    Public Property IDPasilloCajon() As String
        Get
            Return _IDPasilloCajon
        End Get
        Set(ByVal value As String)
            _IDPasilloCajon = value
        End Set
    End Property

    Public Property IDLadoCajon() As Integer
        Get
            Return _IDLadoCajon
        End Get
        Set(ByVal value As Integer)
            _IDLadoCajon = value
        End Set
    End Property

    Public Property IDCajon() As Integer
        Get
            Return _IDCajon
        End Get
        Set(ByVal value As Integer)
            _IDCajon = value
        End Set
    End Property

    Public ReadOnly Property NombreTipoTransporte() As String
        Get
            Return _NombreTipoTransporte
        End Get
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreAreaCajon() As String
        Get
            Return _NombreAreaCajon
        End Get
    End Property

    Public ReadOnly Property NombrePasilloCajon() As String
        Get
            Return _NombrePasilloCajon
        End Get
    End Property

    '_________________________________'
    '_____PROCEDIMIENTOS PRIVADOS_____'

    Private Function _OrdenSolicitado() As String
        ' Returning Nothing tells the callers to use their own default ordering.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return Nothing
        ' Concatenating with "" turns a Nothing value into an empty string before Trim is called.
        Dim campo As String = (CampoOrdena & "").Trim()
        Dim tipo As String = (TipoOrdena & "").Trim().ToUpperInvariant()
        ' Only ASC or DESC pass. For example, TipoOrdena " desc " becomes "DESC", and CampoOrdena
        ' "tt.nombre" matches "TT.Nombre" ignoring case, giving "TT.Nombre DESC". An unknown
        ' column falls through to Nothing.
        If tipo <> "ASC" AndAlso tipo <> "DESC" Then Return Nothing
        For Each columna As String In _ColumnasOrdena
            If String.Equals(columna, campo, StringComparison.OrdinalIgnoreCase) Then Return columna & " " & tipo
        Next
        Return Nothing
    End Function

    Private Sub _Agrega()
        ' dbLn is typed Object, so EjecutaDB, Err and ErrorStr are resolved late, at run time.
        Dim dbLn As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO TipoTransporteCajon (IDTipoTransporte,IDBodega,IDAreaCajon,IDPasilloCajon,"
        strSQL &= "IDLadoCajon,IDCajon)"
        ' The numeric keys go in through ToString. The aisle is quoted with doubled apostrophes,
        ' so a value O'A is written as 'O''A'.
        strSQL &= " VALUES (" & IDTipoTransporte.ToString & "," & IDBodega.ToString & "," & IDAreaCajon.ToString & ",'"
        strSQL &= Replace(IDPasilloCajon, "'", "''") & "'," & IDLadoCajon.ToString & "," & IDCajon.ToString & ")"

        ' Err and ErrorStr are copied right after execution, so _Err reflects this insert only.
        dbLn.EjecutaDB(strSQL)
        _Err = dbLn.Err
        _ErrorStr = dbLn.ErrorStr

    End Sub

    ''' <summary>
    ''' The delete matches all six key parts, so one row at most is targeted, and only when every
    ''' key property holds the stored value.
    ''' </summary>
    Private Sub _Elimina()
        Dim dbLn As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM TipoTransporteCajon"
        strSQL &= " WHERE IDTipoTransporte = " & IDTipoTransporte.ToString
        strSQL &= " AND IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDAreaCajon = " & IDAreaCajon.ToString
        strSQL &= " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        strSQL &= " AND IDLadoCajon = " & IDLadoCajon.ToString
        strSQL &= " AND IDCajon = " & IDCajon.ToString

        dbLn.EjecutaDB(strSQL)
        _Err = dbLn.Err
        _ErrorStr = dbLn.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet
        Dim dbLn As Object
        Dim strSQL As String
        Dim dsDatos As DataSet

        dbLn = TipoDB("strConnSQL")

        ' The joins run from TC to Cajon on all five location parts, then to LadoCajon,
        ' PasilloCajon and AreaCajon on ever shorter key prefixes. A link row appears only when
        ' its transport type, warehouse and every level of its location exist. The area and aisle
        ' names come from A and P.
        strSQL = "SELECT TC.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TC.IDBodega, B.Nombre AS NombreBodega, TC.IDAreaCajon, A.Nombre AS NombreAreaCajon, "
        strSQL &= " TC.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, TC.IDLadoCajon, TC.IDCajon"
        strSQL &= " FROM TipoTransporteCajon AS TC INNER JOIN"
        strSQL &= " TipoTransporte AS TT ON TC.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
        strSQL &= " Bodega AS B ON TC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Cajon AS C ON TC.IDBodega = C.IDBodega AND TC.IDAreaCajon = C.IDAreaCajon AND TC.IDPasilloCajon = C.IDPasilloCajon AND "
        strSQL &= " TC.IDLadoCajon = C.IDLadoCajon AND TC.IDCajon = C.IDCajon INNER JOIN"
        strSQL &= " LadoCajon AS L ON C.IDBodega = L.IDBodega AND C.IDAreaCajon = L.IDAreaCajon AND C.IDPasilloCajon = L.IDPasilloCajon AND "
        strSQL &= " C.IDLadoCajon = L.IDLadoCajon INNER JOIN"
        strSQL &= " PasilloCajon AS P ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND L.IDPasilloCajon = P.IDPasilloCajon INNER JOIN"
        strSQL &= " AreaCajon AS A ON P.IDBodega = A.IDBodega AND P.IDAreaCajon = A.IDAreaCajon"

        Dim strOrden As String = _OrdenSolicitado()
        If strOrden Is Nothing Then
            ' The default listing groups by warehouse first.
            strSQL &= " ORDER BY TC.IDBodega, TC.IDTipoTransporte, TC.IDAreaCajon, TC.IDPasilloCajon, TC.IDLadoCajon, TC.IDCajon"
        Else
            strSQL &= " ORDER BY " & strOrden
        End If

        dsDatos = dbLn.SeleccionaDB(strSQL, "TipoTransporteCajon")

        _Err = dbLn.Err
        _ErrorStr = dbLn.ErrorStr

        Return dsDatos

    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim dbLn As Object
        Dim strSQL As String
        Dim dsDatos As DataSet

        dbLn = TipoDB("strConnSQL")

        ' This is the same joined select as _Selecciona, narrowed by the WHERE below to the one
        ' row whose six key parts equal the current properties.
        strSQL = "SELECT TC.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TC.IDBodega, B.Nombre AS NombreBodega, TC.IDAreaCajon, A.Nombre AS NombreAreaCajon, "
        strSQL &= " TC.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, TC.IDLadoCajon, TC.IDCajon"
        strSQL &= " FROM TipoTransporteCajon AS TC INNER JOIN"
        strSQL &= " TipoTransporte AS TT ON TC.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
        strSQL &= " Bodega AS B ON TC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Cajon AS C ON TC.IDBodega = C.IDBodega AND TC.IDAreaCajon = C.IDAreaCajon AND TC.IDPasilloCajon = C.IDPasilloCajon AND "
        strSQL &= " TC.IDLadoCajon = C.IDLadoCajon AND TC.IDCajon = C.IDCajon INNER JOIN"
        strSQL &= " LadoCajon AS L ON C.IDBodega = L.IDBodega AND C.IDAreaCajon = L.IDAreaCajon AND C.IDPasilloCajon = L.IDPasilloCajon AND "
        strSQL &= " C.IDLadoCajon = L.IDLadoCajon INNER JOIN"
        strSQL &= " PasilloCajon AS P ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND L.IDPasilloCajon = P.IDPasilloCajon INNER JOIN"
        strSQL &= " AreaCajon AS A ON P.IDBodega = A.IDBodega AND P.IDAreaCajon = A.IDAreaCajon"

        strSQL &= " WHERE TC.IDTipoTransporte = " & IDTipoTransporte.ToString
        strSQL &= " AND TC.IDBodega = " & IDBodega.ToString
        strSQL &= " AND TC.IDAreaCajon = " & IDAreaCajon.ToString
        strSQL &= " AND TC.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
        strSQL &= " AND TC.IDLadoCajon = " & IDLadoCajon.ToString
        strSQL &= " AND TC.IDCajon = " & IDCajon.ToString

        dsDatos = dbLn.SeleccionaDB(strSQL, "TipoTransporteCajon")

        _Err = dbLn.Err
        _ErrorStr = dbLn.ErrorStr

        Return dsDatos

    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim dbLn As Object
        Dim strSQL As String
        Dim dsDatos As DataSet

        dbLn = TipoDB("strConnSQL")

        strSQL = "SELECT TC.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, TC.IDBodega, B.Nombre AS NombreBodega, TC.IDAreaCajon, A.Nombre AS NombreAreaCajon, "
        strSQL &= " TC.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, TC.IDLadoCajon, TC.IDCajon"
        strSQL &= " FROM TipoTransporteCajon AS TC INNER JOIN"
        strSQL &= " TipoTransporte AS TT ON TC.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
        strSQL &= " Bodega AS B ON TC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Cajon AS C ON TC.IDBodega = C.IDBodega AND TC.IDAreaCajon = C.IDAreaCajon AND TC.IDPasilloCajon = C.IDPasilloCajon AND "
        strSQL &= " TC.IDLadoCajon = C.IDLadoCajon AND TC.IDCajon = C.IDCajon INNER JOIN"
        strSQL &= " LadoCajon AS L ON C.IDBodega = L.IDBodega AND C.IDAreaCajon = L.IDAreaCajon AND C.IDPasilloCajon = L.IDPasilloCajon AND "
        strSQL &= " C.IDLadoCajon = L.IDLadoCajon INNER JOIN"
        strSQL &= " PasilloCajon AS P ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND L.IDPasilloCajon = P.IDPasilloCajon INNER JOIN"
        strSQL &= " AreaCajon AS A ON P.IDBodega = A.IDBodega AND P.IDAreaCajon = A.IDAreaCajon"

        ' The always-true condition lets each case below simply append " AND ...". If CampoBusca
        ' matches no case, no filter is added and every joined row is returned.
        strSQL &= " WHERE 1 = 1"

        ' CampoBusca must equal one of the TipoBusqueda member names, because each case compares
        ' it with the member's ToString text.
        Select Case CampoBusca

            Case TipoBusqueda.IDTipoTransporte.ToString
                ' Val reads the leading number of ValorBusca, so "12abc" gives 12 and "abc" gives
                ' 0. The result is always numeric and is appended without quotes.
                strSQL &= " AND TC.IDTipoTransporte= " & Val(ValorBusca)

            Case TipoBusqueda.TipoTransporte.ToString
                ' Name searches are prefix matches: ValorBusca "Ca" finds names starting with Ca.
                ' Apostrophes are doubled, but % and _ typed by the user still act as LIKE
                ' wildcards.
                strSQL &= " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case TipoBusqueda.IDBodega.ToString
                strSQL &= " AND TC.IDBodega= " & Val(ValorBusca)

            Case TipoBusqueda.Bodega.ToString
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case TipoBusqueda.IDAreaCajon.ToString
                strSQL &= " AND TC.IDAreaCajon = " & Val(ValorBusca)

            Case TipoBusqueda.AreaCajon.ToString
                strSQL &= " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case TipoBusqueda.IDPasilloCajon.ToString
                ' The aisle ID is text, so it is searched by prefix like the names instead of
                ' going through Val.
                strSQL &= " AND TC.IDPasilloCajon LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case TipoBusqueda.PasilloCajon.ToString
                strSQL &= " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case TipoBusqueda.IDLadoCajon.ToString
                strSQL &= " AND TC.IDLadoCajon = " & Val(ValorBusca)

            Case TipoBusqueda.IDCajon.ToString
                strSQL &= " AND TC.IDCajon= " & Val(ValorBusca)

        End Select

        Dim strOrden As String = _OrdenSolicitado()
        If strOrden Is Nothing Then
            ' Unlike _Selecciona, the default order here starts with the transport type.
            strSQL &= " ORDER BY TC.IDTipoTransporte, TC.IDBodega, TC.IDAreaCajon, TC.IDPasilloCajon, TC.IDLadoCajon, TC.IDCajon"
        Else
            strSQL &= " ORDER BY " & strOrden
        End If

        dsDatos = dbLn.SeleccionaDB(strSQL, "TipoTransporteCajon")

        _Err = dbLn.Err
        _ErrorStr = dbLn.ErrorStr

        Return dsDatos
    End Function

    Private Sub _SeleccionaProceso()
        Dim dsDatos As DataSet
        Dim dtLista As DataTable

        ' Loads the row for the current key. Its values are copied back into the properties only
        ' when the query succeeded and found something.
        dsDatos = _SeleccionaLlave()

        If Not _Err Then
            ' When the query succeeded, the dataset is expected to hold at least one table.
            dtLista = dsDatos.Tables(0)
            If dtLista.Rows.Count > 0 Then
                ' The key properties are rewritten from the row, and the four name fields are
                ' filled in the same pass.
                IDTipoTransporte = dtLista.Rows(0)("IDTipoTransporte")
                _NombreTipoTransporte = dtLista.Rows(0)("NombreTipoTransporte")
                IDBodega = dtLista.Rows(0)("IDBodega")
                _NombreBodega = dtLista.Rows(0)("NombreBodega")
                IDAreaCajon = dtLista.Rows(0)("IDAreaCajon")
                _NombreAreaCajon = dtLista.Rows(0)("NombreAreaCajon")
                IDPasilloCajon = dtLista.Rows(0)("IDPasilloCajon")
                _NombrePasilloCajon = dtLista.Rows(0)("NombrePasilloCajon")
                IDLadoCajon = dtLista.Rows(0)("IDLadoCajon")
                IDCajon = dtLista.Rows(0)("IDCajon")
            Else
                ' No match counts as an error. The message lists all six key values, and the name
                ' fields keep whatever they held before.
                _Err = True
                _ErrorStr = "Falta información en la entidad TipoTransporteCajon para el IDTipoTransporte " & IDTipoTransporte.ToString & " y para el IDBodega " & IDBodega.ToString & " y para el IDAreaCajon " & IDAreaCajon.ToString & " y para el IDPasilloCajon " & IDPasilloCajon & " y para el IDLadoCajon " & IDLadoCajon.ToString & " y IDCajon " & IDCajon.ToString
            End If
        End If


        ' Cleanup runs on both paths. On a failed query dtLista was never assigned and is still
        ' Nothing, so its check is skipped.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        If Not dtLista Is Nothing Then
            dtLista.Dispose()
            dtLista = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Turns a numeric choice into the TipoBusqueda name that _SeleccionaBusca expects; for
    ''' example, 4 gives "IDAreaCajon". A number outside 0 to 9 matches no case, so the function
    ''' returns Nothing, the default for String.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case TipoBusqueda.IDTipoTransporte
                _ComboSeleccion = TipoBusqueda.IDTipoTransporte.ToString
            Case TipoBusqueda.TipoTransporte
                _ComboSeleccion = TipoBusqueda.TipoTransporte.ToString
            Case TipoBusqueda.IDBodega
                _ComboSeleccion = TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega
                _ComboSeleccion = TipoBusqueda.Bodega.ToString
            Case TipoBusqueda.IDAreaCajon
                _ComboSeleccion = TipoBusqueda.IDAreaCajon.ToString
            Case TipoBusqueda.AreaCajon
                _ComboSeleccion = TipoBusqueda.AreaCajon.ToString
            Case TipoBusqueda.IDPasilloCajon
                _ComboSeleccion = TipoBusqueda.IDPasilloCajon.ToString
            Case TipoBusqueda.PasilloCajon
                _ComboSeleccion = TipoBusqueda.PasilloCajon.ToString
            Case TipoBusqueda.IDLadoCajon
                _ComboSeleccion = TipoBusqueda.IDLadoCajon.ToString
            Case TipoBusqueda.IDCajon
                _ComboSeleccion = TipoBusqueda.IDCajon.ToString
        End Select

    End Function

    '___________________________________'
    '____FUNCIONES Y PROCEDIMIENTOS_____'
    Public Overloads Sub Agrega()
        ' Agrega and the public members below add nothing and only delegate to their private
        ' counterparts.
        _Agrega()
    End Sub

    Public Overloads Sub Elimina()
        _Elimina()
    End Sub

    Public Overloads Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Overloads Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Overloads Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub


    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The ten names follow TipoBusqueda's order and spelling, which ComboSeleccion and
        ' _SeleccionaBusca rely on, so this text must change along with the enum.
        _ComboBusqueda("IDTipoTransporte,TipoTransporte,IDBodega,Bodega,IDAreaCajon,AreaCajon,IDPasilloCajon,PasilloCajon,IDLadoCajon,IDCajon", ddlBusqueda)
    End Sub


    ''' <summary>
    ''' The result is one of the names _SeleccionaBusca compares with CampoBusca, or Nothing for an
    ''' unknown number.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
