' Maps rows of the RotacionSector table to an object: property values are concatenated into
' INSERT, UPDATE, DELETE and SELECT text that runs through a database object returned by TipoDB
' for the "strConnSQL" key. After each query the data methods copy Err and ErrorStr from that
' object into _Err and _ErrorStr, so callers check those after every operation instead of relying
' on return values alone. Searches and sorts read CampoBusca, ValorBusca, CampoOrdena and
' TipoOrdena, which must be set before SeleccionaBusca or Selecciona. The sort column and search
' value are checked against fixed lists or parsed as numbers before they enter the SQL text.
' SeleccionaProceso reads one row by IDRotacionABC back into the properties, and most public
' methods only forward to their private counterparts.
Imports System.Web.UI
Imports System.Globalization

Public Class RotacionSector_Class
    Inherits EntidadGenerica_Class
    'Campos de la tabla 
    Private _IDRotacionABC As Integer
    ''' <summary>
    ''' Backing fields for the properties below; the key, IDRotacionABC, is the only column used in
    ''' the WHERE clause of delete, update, key select and count.
    ''' </summary>
    Private _IDBodega As String
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Double
    Private _Capacidad As String
    Private _Prioridad As String

    ''' <summary>
    ''' Chooses which count query _CreaCuentaCondicion builds; CuentaPorLlave counts the rows whose
    ''' key equals the current IDRotacionABC.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum
    ''' <summary>
    ''' Positions of the selectable columns for _ComboSeleccion without alias; values 0 through 6
    ''' follow the column order of the SELECT statements.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRotacionABC
        IDBodega
        IDNave
        IDArea
        IDSector
        Capacidad
        Prioridad
    End Enum
    ''' <summary>
    ''' With alias only the key can be chosen, so the single value 0 maps to IDRotacionABC.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDRotacionABC
    End Enum

    ''' <summary>
    ''' Key of the row; set it before Elimina, Modifica, SeleccionaLlave, SeleccionaProceso or
    ''' CuentaPorCondicion, since each of them filters on it.
    ''' </summary>
    Public Property IDRotacionABC() As Integer
        Get
            Return _IDRotacionABC
        End Get
        Set(ByVal value As Integer)
            _IDRotacionABC = value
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
    Public Property Capacidad() As Integer
        Get
            Return _Capacidad
        End Get
        Set(ByVal value As Integer)
            _Capacidad = value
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

    Private Sub _Agrega()
        'Agrega un objeto que representa a la tabla 
        Dim strSQL As String
        Dim objDBAgrega As Object

        objDBAgrega = TipoDB("strConnSQL")

        ' The key is not generated here, so IDRotacionABC must hold the new value before the call;
        ' the VALUES list follows the same column order as the INSERT list.
        strSQL = "INSERT INTO RotacionSector(IDRotacionABC, IDBodega, IDNave, IDArea, IDSector, Capacidad, Prioridad)"
        strSQL = strSQL & " VALUES (" & IDRotacionABC.ToString & "," & IDBodega.ToString & ", " & IDNave.ToString & ", " & IDArea.ToString & ", " & IDSector.ToString & ", " & Capacidad.ToString & ", " & Prioridad.ToString & ")"
        'Ejecuta el SQL en la base actual
        objDBAgrega.EjecutaDB(strSQL)

        ' The caller learns the outcome of the insert only from _Err and _ErrorStr as copied here.
        _Err = objDBAgrega.Err
        _ErrorStr = objDBAgrega.ErrorStr
    End Sub
    Private Sub _Elimina()
        'Elimina un objeto que representa a la tabla 
        Dim strSQL As String
        Dim objDBElimina As Object

        objDBElimina = TipoDB("strConnSQL")

        strSQL = "DELETE FROM RotacionSector"
        ' Removes only the row whose key matches IDRotacionABC; a key with no row leaves the table
        ' unchanged.
        strSQL = strSQL & " WHERE IDRotacionABC = " & IDRotacionABC.ToString
        objDBElimina.EjecutaDB(strSQL)

        _Err = objDBElimina.Err
        _ErrorStr = objDBElimina.ErrorStr
    End Sub
    Private Sub _Modifica()
        'Modifica un objeto que representa a la tabla 
        Dim strSQL As String
        Dim objDBModifica As Object

        objDBModifica = TipoDB("strConnSQL")

        ' Every non-key column is overwritten with the current property values, so load the row
        ' first with SeleccionaProceso when only some fields should change.
        strSQL = "UPDATE RotacionSector"
        strSQL = strSQL & " SET IDBodega = " & IDBodega.ToString & ","
        strSQL = strSQL & " IDNave =" & IDNave.ToString & ","
        strSQL = strSQL & " IDArea =" & IDArea.ToString & ","
        strSQL = strSQL & " IDSector =" & IDSector.ToString & ","
        strSQL = strSQL & " Capacidad =" & Capacidad.ToString & ","
        strSQL = strSQL & " Prioridad =" & Prioridad.ToString & " "
        strSQL = strSQL & " WHERE IDRotacionABC = " & IDRotacionABC.ToString

        objDBModifica.EjecutaDB(strSQL)

        _Err = objDBModifica.Err
        _ErrorStr = objDBModifica.ErrorStr
    End Sub
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        'Selecciona un objeto que representa a la tabla 
        Dim strSQL As String
        Dim objDBSelecciona As Object
        Dim dtsRetorno As DataSet

        objDBSelecciona = TipoDB("strConnSQL")

        strSQL = "SELECT IDRotacionABC"
        ' With bAlias the key comes back as Identificador, which is also the extra name
        ' _Ordenamiento accepts as a sort field.
        If bAlias = True Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,IDBodega, IDNave, IDArea, IDSector, Capacidad, Prioridad"
        strSQL = strSQL & " FROM RotacionSector"
        ' The ORDER BY clause is built before any query runs; an unknown column or direction ends
        ' the call with an error and Nothing, and no statement is sent.
        Dim strOrden As String = _Ordenamiento(bAlias)
        If strOrden Is Nothing Then
            _Err = True
            _ErrorStr = "Criterio de ordenamiento no válido para la entidad RotacionSector"
            Return Nothing
        End If
        strSQL = strSQL & strOrden

        dtsRetorno = objDBSelecciona.SeleccionaDB(strSQL, "RotacionSector")

        _Err = objDBSelecciona.Err
        _ErrorStr = objDBSelecciona.ErrorStr

        Return dtsRetorno

    End Function
    Private Function _SeleccionaLlave() As DataSet
        'Selecciona la llave un objeto que representa a la tabla 
        Dim strSQL As String
        Dim objDBSeleccionaLlave As Object
        Dim dtsRetorno As DataSet

        objDBSeleccionaLlave = TipoDB("strConnSQL")

        strSQL = "SELECT IDRotacionABC, IDBodega, IDNave, IDArea, IDSector, Capacidad, Prioridad FROM RotacionSector"
        ' One row at most is expected, since the filter is on the key.
        strSQL = strSQL & " WHERE IDRotacionABC = " & IDRotacionABC.ToString
        dtsRetorno = objDBSeleccionaLlave.SeleccionaDB(strSQL, "RotacionSector")

        _Err = objDBSeleccionaLlave.Err
        _ErrorStr = objDBSeleccionaLlave.ErrorStr

        Return dtsRetorno

    End Function
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        'Selecciona la llave un objeto que representa a la tabla 
        Dim strSQL As String
        Dim objDBSeleccionaBusca As Object
        Dim dtsRetorno As DataSet

        objDBSeleccionaBusca = TipoDB("strConnSQL")

        strSQL = "SELECT IDRotacionABC"
        If bAlias = True Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,IDBodega, IDNave, IDArea, IDSector, Capacidad, Prioridad"
        strSQL = strSQL & " FROM RotacionSector "
        Dim strCampo As String = ""
        ' Only these seven exact names are accepted; any other CampoBusca leaves strCampo empty
        ' and the query returns all rows with no WHERE clause.
        Select Case CampoBusca
            Case "IDRotacionABC"
                strCampo = "IDRotacionABC"
            Case "IDBodega"
                strCampo = "IDBodega"
            Case "IDNave"
                strCampo = "IDNave"
            Case "IDArea"
                strCampo = "IDArea"
            Case "IDSector"
                strCampo = "IDSector"
            Case "Capacidad"
                strCampo = "Capacidad"
            Case "Prioridad"
                strCampo = "Prioridad"
        End Select
        If strCampo <> "" Then
            Dim strValor As String = ""
            ' The search value is re-parsed as a number, so only a numeric literal reaches the
            ' WHERE clause; for example ValorBusca "12.50" becomes 12.5, while "abc" fails and
            ' returns Nothing with an error.
            If Not _ValorBuscaNumerico(strValor) Then
                _Err = True
                _ErrorStr = "Valor de búsqueda no válido para la entidad RotacionSector"
                Return Nothing
            End If
            strSQL = strSQL & " WHERE " & strCampo & " = " & strValor
        End If
        Dim strOrden As String = _Ordenamiento(bAlias)
        If strOrden Is Nothing Then
            _Err = True
            _ErrorStr = "Criterio de ordenamiento no válido para la entidad RotacionSector"
            Return Nothing
        End If
        strSQL = strSQL & strOrden
        dtsRetorno = objDBSeleccionaBusca.SeleccionaDB(strSQL, "RotacionSector")

        _Err = objDBSeleccionaBusca.Err
        _ErrorStr = objDBSeleccionaBusca.ErrorStr

        Return dtsRetorno

    End Function
    ''' <summary>
    ''' Parses ValorBusca with invariant culture, where the dot is the decimal separator and
    ''' NumberStyles.Float allows sign and exponent, then writes it back in round-trip form; "1e3"
    ''' gives "1000", and "1,5" fails because thousands separators are not allowed. strValor is set
    ''' only on success.
    ''' </summary>
    Private Function _ValorBuscaNumerico(ByRef strValor As String) As Boolean
        'Convierte el valor de búsqueda a una literal numérica
        Dim dblValor As Double
        If Not Double.TryParse(CStr(ValorBusca), NumberStyles.Float, CultureInfo.InvariantCulture, dblValor) Then
            Return False
        End If
        strValor = dblValor.ToString("R", CultureInfo.InvariantCulture)
        Return True
    End Function
    ''' <summary>
    ''' Returns Nothing for any input it does not recognise, so callers can tell a bad sort request
    ''' from a valid one.
    ''' </summary>
    Private Function _Ordenamiento(ByVal bAlias As Boolean) As String
        'Regresa la cláusula de ordenamiento con un campo de la tabla
        Dim campos() As String = {"IDRotacionABC", "IDBodega", "IDNave", "IDArea", "IDSector", "Capacidad", "Prioridad"}
        Dim strCampo As String = Trim(CStr(CampoOrdena))
        Dim strTipo As String = Trim(CStr(TipoOrdena)).ToUpperInvariant()

        ' Direction must be empty, ASC or DESC in any letter case; "desc" becomes DESC, "down" is
        ' rejected, and an empty direction leaves the database default order.
        If strTipo <> "" AndAlso strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
            Return Nothing
        End If
        ' Identificador is accepted only when the query aliases the key, because otherwise no
        ' column of that name exists.
        If bAlias AndAlso String.Equals(strCampo, "Identificador", StringComparison.OrdinalIgnoreCase) Then
            Return " ORDER BY Identificador " & strTipo
        End If
        ' The column name in the result comes from this fixed list and not from CampoOrdena; for
        ' example CampoOrdena " capacidad " with TipoOrdena "asc" yields " ORDER BY Capacidad
        ' ASC". An empty CampoOrdena matches nothing and returns Nothing.
        For Each strNombre As String In campos
            If String.Equals(strCampo, strNombre, StringComparison.OrdinalIgnoreCase) Then
                Return " ORDER BY " & strNombre & " " & strTipo
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads the row with the current IDRotacionABC into the properties; when no row exists it sets
    ''' _Err with a message naming the key and leaves the properties unchanged.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        'Selecciona un elemento de la base y lo carga al objeto
        Dim Datos As DataSet
        Dim tblTabla As DataTable

        Datos = _SeleccionaLlave()

        ' Datos is read only when the query reported no error.
        If Not _Err Then
            tblTabla = Datos.Tables(0)
            If tblTabla.Rows.Count > 0 Then
                IDRotacionABC = tblTabla.Rows(0)("IDRotacionABC")
                IDBodega = tblTabla.Rows(0)("IDBodega")
                IDNave = tblTabla.Rows(0)("IDNave")
                IDArea = tblTabla.Rows(0)("IDArea")
                IDSector = tblTabla.Rows(0)("IDSector")
                Capacidad = tblTabla.Rows(0)("Capacidad")
                Prioridad = tblTabla.Rows(0)("Prioridad")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RotacionSector para el Id " & IDRotacionABC.ToString
            End If
        End If
        ' Both objects are released whatever the outcome, after their values have been copied into
        ' the properties.
        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
        If Not tblTabla Is Nothing Then
            tblTabla.Dispose()
            tblTabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns the highest key in the table as a number.
    ''' </summary>
    Private Function _Maximo() As Long
        'Selecciona un objeto que representa a la tabla 
        Dim strSQL As String
        Dim objDBMaximo As Object
        Dim lngRetorno As Long

        objDBMaximo = TipoDB("strConnSQL")

        strSQL = "SELECT Max(IDRotacionABC) FROM RotacionSector"
        ' Val converts the text of the single returned value; text that does not begin with digits
        ' yields 0.
        lngRetorno = Val(CStr(objDBMaximo.CampoDB(strSQL)))
        _Err = objDBMaximo.Err
        _ErrorStr = objDBMaximo.ErrorStr

        Return lngRetorno

    End Function
    ''' <summary>
    ''' Maps an enum position to a column name and returns an empty string for any position outside
    ''' the enum; for example 4 without alias gives IDSector, and with alias any value but 0 gives
    ''' "".
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        'Regresa la cadena con el campo seleccionada del Enum
        Dim StrRetorno As String = "" 'Retorna el campo a utilizarse en el combo

        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDRotacionABC
                    StrRetorno = "IDRotacionABC"
                Case TipoBusqueda.IDBodega
                    StrRetorno = "IDBodega"
                Case TipoBusqueda.IDNave
                    StrRetorno = "IDNave"
                Case TipoBusqueda.IDArea
                    StrRetorno = "IDArea"
                Case TipoBusqueda.IDSector
                    StrRetorno = "IDSector"
                Case TipoBusqueda.Capacidad
                    StrRetorno = "Capacidad"
                Case TipoBusqueda.Prioridad
                    StrRetorno = "Prioridad"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDRotacionABC
                    StrRetorno = "IDRotacionABC"
            End Select
        End If

        Return StrRetorno
    End Function
    ''' <summary>
    ''' Runs the ordered query over all columns and records its error state; the DataSet table is
    ''' named RotacionABC.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As WebControls.DropDownList)
        'Carga los datos en los combos de manera generica
        Dim objDBCombo As Object
        Dim strSQL As String
        Dim dtsDatos As DataSet
        Dim tblTabla As DataTable

        objDBCombo = TipoDB("strConnSQL")

        strSQL = "SELECT IDRotacionABC, IDBodega, IDNave, IDArea, IDSector, Capacidad, Prioridad FROM RotacionSector"
        strSQL = strSQL & " ORDER BY IDRotacionABC"

        dtsDatos = objDBCombo.SeleccionaDB(strSQL, "RotacionABC")
        _Err = objDBCombo.Err
        _ErrorStr = objDBCombo.ErrorStr

        If Not dtsDatos Is Nothing Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
        If Not tblTabla Is Nothing Then
            tblTabla.Dispose()
            tblTabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the SQL text for the chosen count; the Select Case covers the single enum member.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM RotacionSector"
                strSQL = strSQL & " WHERE IDRotacionABC = " & IDRotacionABC.ToString
        End Select

        Return strSQL
    End Function
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim Contador As Integer = 0
        Dim objDB As Object
        Dim strSQL As String = ""
        Dim Datos As DataSet
        Dim tblTabla As DataTable

        objDB = TipoDB("strConnSQL")

        strSQL = ""
        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta)

        Datos = objDB.SeleccionaDB(strSQL, "RotacionSector")

        ' _Err and _ErrorStr are copied from the query on every call, so an earlier error does
        ' not carry over.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        ' Contador stays 0 when the query fails or returns no row.
        If Not objDB.err Then
            tblTabla = Datos.Tables(0)
            If tblTabla.Rows.Count > 0 Then
                ' IIf evaluates both branches, so the column is read even when it is NULL; Nothing
                ' assigned to an Integer becomes 0.
                Contador = IIf(tblTabla.Rows(0).IsNull("nRegistros"), Nothing, tblTabla.Rows(0)("nRegistros"))
            End If
        End If
        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
        If Not tblTabla Is Nothing Then
            tblTabla.Dispose()
            tblTabla = Nothing
        End If
        ' The Integer count widens to Double on return.
        Return Contador
    End Function
    Public Sub Agrega()
        'Agrega un objeto que representa a la tabla 
        _Agrega()
    End Sub
    Public Sub Elimina()
        'Elimina un objeto que representa a la tabla 
        _Elimina()
    End Sub
    Public Sub Modifica()
        'Modifica un objeto que representa a la tabla 
        _Modifica()
    End Sub
    ''' <summary>
    ''' CampoOrdena must name a column, or Identificador when bAlias is set, or the result is
    ''' Nothing with _Err set.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function
    ''' <summary>
    ''' An empty table in the result means no row has the current key.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    ''' <summary>
    ''' Set CampoBusca, ValorBusca and the sort fields before the call; an unknown CampoBusca
    ''' returns all rows.
    ''' </summary>
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function
    ''' <summary>
    ''' Set IDRotacionABC first and check _Err afterwards.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Reports the highest key currently stored; it does not reserve a value.
    ''' </summary>
    Public Function Maximo() As Long
        Return _Maximo()
    End Function
    ''' <summary>
    ''' Passes the searchable column list to _ComboBusqueda; with bAlias only the key is offered,
    ''' matching TipoBusquedaAlias.
    ''' </summary>
    Public Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDRotacionABC, IDBodega, IDNave, IDArea, IDSector, Capacidad, Prioridad", ddlBusqueda)
        Else
            _ComboBusqueda("IDRotacionABC", ddlBusqueda)
        End If
    End Sub
    ''' <summary>
    ''' The Seleccion value is read against TipoBusqueda or TipoBusquedaAlias depending on bAlias.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)

    End Function
    Public Overloads Sub CargaComboDB(ByRef ComboBox As WebControls.DropDownList)
        'Carga los datos en los combos de manera generica
        _CargaComboDB(ComboBox)
    End Sub
    ''' <summary>
    ''' Returns 0 both when no row matches and when the query fails, so check _Err to tell them
    ''' apart.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
