' Reads and writes rows of the LadoCajon table, each identified by the four-part key IDBodega,
' IDAreaCajon, IDPasilloCajon and IDLadoCajon held in the class's properties. Callers set those
' properties, then call a public method, and each public method hands off to its private
' underscore twin. Every database method builds its SQL as text, runs it through the object
' returned by TipoDB("strConnSQL"), then copies that object's Err and ErrorStr into _Err and
' _ErrorStr, so callers check those after each call. SeleccionaProceso loads one row and its
' bodega, area and pasillo names into the instance. ComboBusqueda lists the search fields,
' ComboSeleccion turns a chosen index back into a field name, and that name drives the search in
' SeleccionaBusca.
Option Explicit On

Public Class LadoCajon_Class
    Inherits EntidadGenerica_Class

#Region "Declaracion de Variables y Enumeraciones Internas"

    ' Variables privadas para las propiedades
    Private _IDBodega As Integer
    ''' <summary>
    ''' With _IDBodega these form the composite key that _Agrega, _Elimina, _SeleccionaLlave and
    ''' _SeleccionaProceso put into their SQL in full.
    ''' </summary>
    Private _IDAreaCajon As Integer
    ''' <summary>
    ''' The only text key part, so it is quoted in SQL; in the listing queries Nothing or an empty
    ''' string means no filter on it.
    ''' </summary>
    Private _IDPasilloCajon As String
    Private _IDLadoCajon As Integer
    ''' <summary>
    ''' The three name fields are only set by _SeleccionaProceso from the joined tables and are
    ''' exposed read-only, so they stay Nothing until a row is found.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreAreaCajon As String
    Private _NombrePasilloCajon As String

#End Region

#Region "Enumeraciones para los Campos"

    ''' <summary>
    ''' The values match the positions in the field list that ComboBusqueda sends when bAlias is
    ''' False, so a selected index can be mapped back to a field name; keep both orders aligned.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDAreaCajon = 2
        AreaCajon = 3
        IDPasilloCajon = 4
        PasilloCajon = 5
        IDLadoCajon = 6
    End Enum

    ''' <summary>
    ''' Used when bAlias is True, where the search list holds only IDLadoCajon at position 0.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDLadoCajon = 0
    End Enum

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Declaracion de Propiedades"

    ' Declaracion de IDBodega
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    ' Declaracion de IDAreaCajon
    Public Property IDAreaCajon() As Integer
        Get
            Return _IDAreaCajon
        End Get
        Set(ByVal Value As Integer)
            _IDAreaCajon = Value
        End Set
    End Property

    ' Declaracion de IDPasilloCajon
    Public Property IDPasilloCajon() As String
        Get
            Return _IDPasilloCajon
        End Get
        Set(ByVal Value As String)
            _IDPasilloCajon = Value
        End Set
    End Property

    ' Declaracion de IDLadoCajon
    Public Property IDLadoCajon() As Integer
        Get
            Return _IDLadoCajon
        End Get
        Set(ByVal Value As Integer)
            _IDLadoCajon = Value
        End Set
    End Property

    ' Declaracion de NombreBodega
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    ' Declaracion de NombreAreaCajon
    Public ReadOnly Property NombreAreaCajon() As String
        Get
            Return _NombreAreaCajon
        End Get
    End Property

    ' Declaracion de NombrePasilloCajon
    Public ReadOnly Property NombrePasilloCajon() As String
        Get
            Return _NombrePasilloCajon
        End Get
    End Property

#End Region

#Region "Metodos Privados"

    '___________________________
    ' sbAgrega
    '
    Private Sub _Agrega()
        ' Inserts a single row from the four key properties; a duplicate key or a missing parent
        ' row is reported only through whatever Err and ErrorStr EjecutaDB sets.
        Const ksProcedimiento As String = "sbAgrega()"

        ' Checa el tipo de conexión
        With TipoDB("strConnSQL")
            ' Crea SQL
            Dim sSQL As String = "INSERT INTO LadoCajon(IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon)"
            ' Numbers go in bare and IDPasilloCajon is quoted with each single quote doubled, e.g.
            ' keys 3, 5, "A'1", 2 give VALUES (3,5,'A''1',2).
            sSQL = sSQL & " VALUES (" & IDBodega.ToString() & "," & IDAreaCajon.ToString() & ",'" & Replace(IDPasilloCajon, "'", "''") & "'," & IDLadoCajon.ToString & ")"

            ' Ejecuta
            .EjecutaDB(sSQL)

            ' Checa error
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Sub ' sbAgrega

    '___________________________
    ' sbElimina
    '
    Private Sub _Elimina()
        ' Deletes the row matching all four key parts; if none matches, this code sets no error of
        ' its own.
        Const ksProcedimiento As String = "sbElimina()"

        ' Checa el tipo de conexión
        With TipoDB("strConnSQL")
            ' Crea SQL
            Dim sSQL As String = "DELETE FROM LadoCajon"
            sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
            sSQL = sSQL & " AND IDAreaCajon = " & IDAreaCajon.ToString()
            sSQL = sSQL & " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
            sSQL = sSQL & " AND IDLadoCajon = " & IDLadoCajon.ToString

            ' Ejecuta
            .EjecutaDB(sSQL)

            ' Checa error
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Sub ' sbElimina

    '___________________________
    ' fdtsSelecciona
    '
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        ' Lists sides with their bodega, area and pasillo names, narrowed only by the key parts
        ' that are set, and sorted by CampoOrdena then TipoOrdena, which are appended as given.
        Const ksProcedimiento As String = "fdtsSelecciona()"

        ' Checa el tipo de conexión
        With TipoDB("strConnSQL")

            ' Crea SQL
            Dim sSQL As String = "SELECT  L.IDBodega, B.Nombre AS NombreBodega, L.IDAreaCajon,"
            sSQL = sSQL & " A.Nombre AS NombreAreaCajon, L.IDPasilloCajon, P.Nombre AS NombrePasilloCajon,"
            sSQL = sSQL & " L.IDLadoCajon"
            If bAlias Then
                ' Renames the IDLadoCajon column to Identificador in the result, so readers of the
                ' dataset must use that name.
                sSQL = sSQL & "  AS Identificador"
            End If
            ' The nested joins pair Bodega, AreaCajon and PasilloCajon first, then match LadoCajon
            ' to that result on the pasillo key, so a side whose pasillo, area or bodega row is
            ' absent does not appear.
            sSQL = sSQL & " FROM LadoCajon AS L INNER JOIN"
            sSQL = sSQL & " Bodega AS B INNER JOIN"
            sSQL = sSQL & " AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
            sSQL = sSQL & " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon "
            sSQL = sSQL & " ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND L.IDPasilloCajon = P.IDPasilloCajon"

            ' Muestra todos los registros
            sSQL = sSQL & " WHERE 1 = 1"

            ' Muestra Filtrada
            If IDBodega <> 0 Then
                ' Zero means no filter, so IDBodega 0 with IDAreaCajon 0 returns every side in
                ' every area.
                sSQL = sSQL & " AND L.IDBodega = " & IDBodega.ToString
            End If
            If IDAreaCajon <> 0 Then
                sSQL = sSQL & " AND L.IDAreaCajon = " & IDAreaCajon.ToString
            End If
            ' VB compares a Nothing string as equal to "", so both skip this filter.
            If IDPasilloCajon <> Nothing Then
                sSQL = sSQL & " AND L.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
            End If

            ' Ordena
            sSQL = sSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

            ' Ejecuta
            Dim dtsTemp As Data.DataSet = .SeleccionaDB(sSQL, "LadoCajon")

            ' Checa error
            _Err = .Err
            ' The dataset is returned whatever the outcome; callers must check _Err before reading
            ' it.
            _ErrorStr = .ErrorStr

            ' Regresa el dataset
            _Selecciona = dtsTemp
        End With ' TipoDB
    End Function ' fdtsSelecciona

    '___________________________
    ' fdtsSeleccionaLlave
    '
    Private Function _SeleccionaLlave() As DataSet
        ' Unlike _Selecciona, zeros are not wildcards here: all four key parts are always
        ' compared, so the result has the one matching row or none.
        Const ksProcedimiento As String = "fdtsSeleccionaLlave()"

        ' Checa el tipo de conexión
        With TipoDB("strConnSQL")

            ' Crea SQL
            Dim sSQL As String = "SELECT L.IDBodega, B.Nombre AS NombreBodega, L.IDAreaCajon,"
            sSQL = sSQL & " A.Nombre AS NombreAreaCajon, L.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, L.IDLadoCajon"
            sSQL = sSQL & " FROM LadoCajon AS L INNER JOIN"
            sSQL = sSQL & " Bodega AS B INNER JOIN"
            sSQL = sSQL & " AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
            sSQL = sSQL & " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon"
            sSQL = sSQL & " ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND "
            sSQL = sSQL & " L.IDPasilloCajon = P.IDPasilloCajon"
            sSQL = sSQL & " WHERE L.IDBodega = " & IDBodega.ToString()
            sSQL = sSQL & " AND L.IDAreaCajon = " & IDAreaCajon.ToString()
            sSQL = sSQL & " AND L.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
            sSQL = sSQL & " AND IDLadoCajon = " & IDLadoCajon.ToString

            ' Ejecuta
            Dim dtsTemp As Data.DataSet = .SeleccionaDB(sSQL, "LadoCajon")

            ' Checa error
            _Err = .Err
            _ErrorStr = .ErrorStr

            ' Regresa el dataset
            _SeleccionaLlave = dtsTemp
        End With ' TipoDB
    End Function ' fdtsSeleccionaLlave

    '___________________________
    ' fdtsSeleccionaBusca
    '
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        ' Applies the same optional key filters as _Selecciona, then adds at most one search
        ' condition chosen by CampoBusca with ValorBusca as the value.
        Const ksProcedimiento As String = "fdtsSeleccionaBusca()"

        ' Checa el tipo de conexión
        With TipoDB("strConnSQL")

            ' Crea SQL
            Dim sSQL As String = "SELECT  L.IDBodega, B.Nombre AS NombreBodega, L.IDAreaCajon,"
            sSQL = sSQL & " A.Nombre AS NombreAreaCajon, L.IDPasilloCajon, P.Nombre AS NombrePasilloCajon, L.IDLadoCajon"
            If bAlias Then
                sSQL = sSQL & " AS Identificador"
            End If
            sSQL = sSQL & " FROM LadoCajon AS L INNER JOIN"
            sSQL = sSQL & " Bodega AS B INNER JOIN"
            sSQL = sSQL & " AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
            ' Same nested join as in _Selecciona, so only sides with a full bodega, area and
            ' pasillo chain are searched.
            sSQL = sSQL & " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon ON L.IDBodega = P.IDBodega AND L.IDAreaCajon = P.IDAreaCajon AND "
            sSQL = sSQL & " L.IDPasilloCajon = P.IDPasilloCajon"

            ' Muestra todos los registros
            sSQL = sSQL & " WHERE 1 = 1"

            ' Muestra Filtrada
            If IDBodega <> 0 Then
                sSQL = sSQL & " AND L.IDBodega = " & IDBodega.ToString
            End If
            If IDAreaCajon <> 0 Then
                sSQL = sSQL & " AND L.IDAreaCajon = " & IDAreaCajon.ToString
            End If
            If IDPasilloCajon <> Nothing Then
                sSQL = sSQL & " AND L.IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
            End If

            ' Si hay busqueda
            Select Case CampoBusca
                ' A CampoBusca that matches no case adds nothing; name fields use a prefix LIKE,
                ' e.g. "Bodega" with ValorBusca "Nor" adds B.Nombre LIKE 'Nor%'.
                Case "IDBodega"
                    sSQL = sSQL & " AND L.IDBodega = '" & Replace(ValorBusca, "'", "''") & "'"
                Case "Bodega"
                    sSQL = sSQL & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDAreaCajon"
                    sSQL = sSQL & " AND L.IDAreaCajon = '" & Replace(ValorBusca, "'", "''") & "'"
                Case "AreaCajon"
                    sSQL = sSQL & " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDPasilloCajon"
                    ' IDPasilloCajon is matched as a prefix, while the numeric IDs are compared
                    ' for equality against the quoted value.
                    sSQL = sSQL & " AND L.IDPasilloCajon LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "PasilloCajon"
                    sSQL = sSQL & " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDLadoCajon"
                    sSQL = sSQL & " AND IDLadoCajon = '" & Replace(ValorBusca, "'", "''") & "'"
            End Select

            ' Ordena
            sSQL = sSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

            ' Ejecuta
            Dim dtsTemp As Data.DataSet = .SeleccionaDB(sSQL, "LadoCajon")

            ' Checa error
            _Err = .Err
            _ErrorStr = .ErrorStr

            ' Regresa el dataset
            _SeleccionaBusca = dtsTemp
        End With ' TipoDB
    End Function ' fdtsSeleccionaBusca

    '___________________________
    ' sbSeleccionaProceso
    '
    Private Sub _SeleccionaProceso()
        ' Fetches the row by its full key and, on success, overwrites the key properties and fills
        ' the three read-only names from the first row.
        Const ksProcedimiento As String = "sbSeleccionaProceso()"

        ' Recupera la llave
        Dim dtsTemp As Data.DataSet = _SeleccionaLlave()
        Dim dttTemp As Data.DataTable

        ' Verifica que este bien
        If Not _Err Then
            ' Crea la tabla nueva
            dttTemp = dtsTemp.Tables(0)
            With dttTemp
                ' Verifica si si hay
                If .Rows.Count > 0 Then
                    ' Lee la informacion
                    IDBodega = CInt(.Rows(0)("IDBodega"))
                    ' The conversions expect non-null values; CStr or CInt on a DBNull field
                    ' throws.
                    _NombreBodega = CStr(.Rows(0)("NombreBodega"))
                    IDAreaCajon = CInt(.Rows(0)("IDAreaCajon"))
                    _NombreAreaCajon = CStr(.Rows(0)("NombreAreaCajon"))
                    IDPasilloCajon = CStr(.Rows(0)("IDPasilloCajon"))
                    _NombrePasilloCajon = CStr(.Rows(0)("NombrePasilloCajon"))
                    IDLadoCajon = CInt(.Rows(0)("IDLadoCajon"))

                Else
                    ' No hubo registros
                    _Err = True
                    ' No row leaves the properties unchanged and sets an error naming all four key
                    ' values, e.g. IDBodega 3, IDAreaCajon 5, IDPasilloCajon A1 and IDLadoCajon 2.
                    _ErrorStr = "Falta información en la entidad LadoCajon para el IDBodega " & IDBodega.ToString() & " y " _
                        & "para el IDAreaCajon " & IDAreaCajon.ToString() & " y " _
                        & "para el IDPasilloCajon " & IDPasilloCajon & " y " _
                        & "para el IDLadoCajon " & IDLadoCajon.ToString()
                End If
            End With
        End If

        ' Libera recursos
        If Not dtsTemp Is Nothing Then
            ' If _SeleccionaLlave reported an error, dttTemp was never assigned and stays Nothing,
            ' so only the dataset is disposed.
            dtsTemp.Dispose()
            dtsTemp = Nothing
        End If
        If Not dttTemp Is Nothing Then
            dttTemp.Dispose()
            dttTemp = Nothing
        End If
    End Sub ' sbSeleccionaProceso

    '___________________________
    ' fsComboSeleccion
    '
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, ByVal bAlias As Boolean) As String
        ' Turns a search-list index into the field name that _SeleccionaBusca expects in
        ' CampoBusca, e.g. 3 without alias gives "AreaCajon", which searches A.Nombre. An index
        ' with no matching case returns Nothing.
        Const ksProcedimiento As String = "fsComboSeleccion()"

        ' Revisa el combo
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
            End Select
        Else
            ' With the alias list, only index 0 maps, to IDLadoCajon.
            Select Case Seleccion
                Case TipoBusquedaAlias.IDLadoCajon
                    _ComboSeleccion = "IDLadoCajon"
            End Select
        End If
    End Function ' fsComboSeleccion

    '___________________________
    ' sbCargaComboDB
    '
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        ' Fills a drop-down with every IDLadoCajon under the current bodega, area and pasillo, in
        ' key order; IDLadoCajon itself is not used as a filter.
        Const ksProcedimiento As String = "sbCargaComboDB()"

        ' Checa el tipo de conexion
        With TipoDB("strConnSQL")
            ' Crea SQL
            Dim sSQL As String = "SELECT IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon FROM LadoCajon"
            sSQL = sSQL & " WHERE IDBodega = " & IDBodega.ToString()
            sSQL = sSQL & " AND IDAreaCajon = " & IDAreaCajon.ToString()
            sSQL = sSQL & " AND IDPasilloCajon = '" & Replace(IDPasilloCajon, "'", "''") & "'"
            sSQL = sSQL & " ORDER BY IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon"

            ' Ejecuta
            Dim dtsTemp As Data.DataSet = .SeleccionaDB(sSQL, "LadoCajon")
            Dim dttTemp As Data.DataTable
            Dim dtrFila As DataRow

            ' Checa error
            _Err = .Err
            _ErrorStr = .ErrorStr

            ' Verifica que este bien
            If Not _Err Then
                ' Crea la tabla nueva
                dttTemp = dtsTemp.Tables(0)

                ' Limpia el combo
                ComboBox.Items.Clear()

                ' Verifica si si hay registros
                If dttTemp.Rows.Count > 0 Then
                    ' The list is cleared only when the query succeeded, so on error it keeps its
                    ' earlier items.
                    For Each dtrFila In dttTemp.Rows
                        ' Agrega los datos
                        ComboBox.Items.Add(dtrFila("IDLadoCajon"))
                        ' Sets the value of the item just added to the same IDLadoCajon, so its
                        ' text and value match.
                        ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(dtrFila("IDLadoCajon"))
                    Next dtrFila
                End If ' hay registros

            End If ' checa error

            ' Libera recursos
            If Not dtsTemp Is Nothing Then
                ' dttTemp is Nothing here when the query failed, which the check below allows for.
                dtsTemp.Dispose()
                dtsTemp = Nothing
            End If
            If Not dttTemp Is Nothing Then
                dttTemp.Dispose()
                dttTemp = Nothing
            End If
        End With ' TipoDB
    End Sub ' sbCargaComboDB

#End Region

#Region "Métodos Públicos"

    '___________________________
    ' Agrega
    '
    Public Sub Agrega()
        ' Callers set all four key properties first, then check _Err and _ErrorStr.
        Const ksProcedimiento As String = "Agrega"

        ' Llamada al metodo privado
        _Agrega()
    End Sub ' Agrega

    '___________________________
    ' Elimina
    '
    Public Sub Elimina()
        ' Needs all four key properties, as _Elimina filters on each.
        Const ksProcedimiento As String = "Elimina"

        ' Llamada al metodo privado
        _Elimina()
    End Sub ' Elimina

    '___________________________
    ' Selecciona
    '
    Public Function Selecciona(ByVal Optional bAlias As Boolean = False) As DataSet
        ' bAlias defaults to False, keeping the IDLadoCajon column name in the result.
        Const ksProcedimiento As String = "Selecciona"

        ' Llamada al metodo privado
        Selecciona = _Selecciona(bAlias)
    End Function ' Selecciona

    '___________________________
    ' SeleccionaLlave
    '
    Public Function SeleccionaLlave() As DataSet
        ' Returns the dataset from _SeleccionaLlave, which compares all four key parts exactly.
        Const ksProcedimiento As String = "SeleccionaLlave"

        ' Llamada al metodo privado
        SeleccionaLlave = _SeleccionaLlave()
    End Function ' SeleccionaLlave

    '___________________________
    ' SeleccionaBusca
    '
    Public Function SeleccionaBusca(ByVal Optional bAlias As Boolean = False) As DataSet
        ' Set CampoBusca, typically from ComboSeleccion, and ValorBusca before calling.
        Const ksProcedimiento As String = "SeleccionaBusca"

        ' Llamada al metodo privado
        SeleccionaBusca = _SeleccionaBusca(bAlias)
    End Function ' SeleccionaBusca

    '___________________________
    ' SeleccionaProceso
    '
    Public Sub SeleccionaProceso()
        ' On success the instance holds the loaded row, and NombreBodega, NombreAreaCajon and
        ' NombrePasilloCajon become readable.
        Const ksProcedimiento As String = "SeleccionaProceso"

        ' Llamada al metodo privado
        _SeleccionaProceso()
    End Sub ' SeleccionaProceso

    '___________________________
    ' ComboBusqueda
    '
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, _
                    Optional ByVal bAlias As Boolean = False)
        ' The comma list order must match TipoBusqueda, and the single alias entry matches
        ' TipoBusquedaAlias, so that ComboSeleccion maps the chosen index to the same name.
        Const ksProcedimiento As String = "ComboBusqueda"

        ' Verifica el alias
        If Not bAlias Then
            ' Llamada al metodo privado
            _ComboBusqueda("IDBodega, Bodega, IDAreaCajon, AreaCajon, IDPasilloCajon, PasilloCajon, IDLadoCajon", ddlBusqueda)
        Else
            ' Llamada al metodo privado
            _ComboBusqueda("IDLadoCajon", ddlBusqueda)
        End If
    End Sub ' ComboBusqueda

    '___________________________
    ' ComboSeleccion
    '
    Public Function ComboSeleccion(ByVal Seleccion As Integer, ByVal Optional bAlias As Boolean = False) As String
        ' Pass the same bAlias as was used for ComboBusqueda, or the index will be read against
        ' the wrong list.
        Const ksProcedimiento As String = "ComboSeleccion"

        ' Llamada al metodo privado
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function ' ComboSeleccion

    '___________________________
    ' CargaComboDB
    '
    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        ' Set IDBodega, IDAreaCajon and IDPasilloCajon before calling, as they narrow the list of
        ' sides.
        Const ksProcedimiento As String = "sbCargaComboDB"

        ' LLama al metodo privado
        _CargaComboDB(ComboBox)
    End Sub ' CargaComboDB

#End Region

End Class
