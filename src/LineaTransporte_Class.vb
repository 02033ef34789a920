''' <summary>
''' Maps the LineaTransporte table to this object: each operation builds a SQL string from the
''' object's properties, runs it through the late-bound database object that
''' LORSANIX.TipoDB("strConnSQL") returns, and then copies that object's Err and ErrorStr into _Err
''' and _ErrorStr. Callers should check _Err after every public call. IDLineaTransporte must be set
''' before Elimina, Modifica, SeleccionaLlave or SeleccionaProceso, because each of them filters on
''' it. SeleccionaBusca reads CampoBusca and ValorBusca, and the list queries sort by CampoOrdena
''' and TipoOrdena. The two enums and the comma lists in ComboBusqueda share one index order, which
''' ComboSeleccion turns back into column names.
''' </summary>
Public Class LineaTransporte_Class
    Inherits EmpresaGenerica_Class

    '*********************************************************************************
    'Propiedades
    '*********************************************************************************
    Private _IDLineaTransporte As Integer
    ''' <summary>
    ''' Key used in the WHERE clause of delete, update and single-row select, and written as-is by
    ''' the insert. SeleccionaProceso overwrites it with the value read from the row.
    ''' </summary>
    Public Property IDLineaTransporte() As Integer
        Get
            Return _IDLineaTransporte
        End Get
        Set(value As Integer)
            _IDLineaTransporte = value
        End Set
    End Property

    '*********************************************************************************
    'Enumeradores
    '*********************************************************************************
    Private Enum TipoBusqueda
        ''' <summary>
        ''' Values equal each column's position in the five-name list that ComboBusqueda passes, so
        ''' a selected index such as 3 maps back to "RFC" in _ComboSeleccion.
        ''' </summary>
        IDLineaTransporte = 0
        Nombre = 1
        RazonSocial = 2
        RFC = 3
        CorreoElectronico = 4
    End Enum

    ''' <summary>
    ''' Reduced set matching the two-name list used when bAlias is True; indexes 0 and 1 mean the
    ''' same columns as in TipoBusqueda.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDLineaTransporte = 0
        Nombre = 1
    End Enum
    '*********************************************************************************
    'Procedimientos Generadores
    '******************************************************************************
    Private Sub _Agrega()
        ' Obj is typed Object, so EjecutaDB, Err and ErrorStr are resolved at run time; a
        ' misspelled member fails only when the line executes.
        Dim Obj As Object = LORSANIX.TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO LineaTransporte(IDLineaTransporte,"
        strSQL = strSQL & " Nombre, RazonSocial, RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio,"
        strSQL = strSQL & " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax,"
        strSQL = strSQL & " CorreoElectronico, Contacto, Observacion, Nota1, Nota2)"

        ' The key is written from IDLineaTransporte unquoted. Nothing here generates it, so the
        ' caller must assign a value before calling Agrega.
        strSQL = strSQL & " VALUES (" & IDLineaTransporte.ToString & ",'"

        ' Nombre and RazonSocial are always quoted and never NULL; if either is Nothing, _Cadena
        ' returns Nothing and concatenation yields '' (an empty string).
        strSQL = strSQL & _Cadena(Nombre) & "','" & _Cadena(RazonSocial) & "',"
        ' In VB, String = Nothing is True for both Nothing and "", so an empty RFC is stored as
        ' NULL rather than ''. IIf evaluates both branches, which works here because _Cadena
        ' returns Nothing instead of failing on Nothing.
        strSQL = strSQL & IIf(RFC = Nothing, "NULL", "'" & _Cadena(RFC) & "'") & ","
        strSQL = strSQL & IIf(CalleNumero = Nothing, "NULL", "'" & _Cadena(CalleNumero) & "'") & ","
        strSQL = strSQL & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & _Cadena(ColoniaPoblacion) & "'") & ","
        strSQL = strSQL & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & _Cadena(DelegacionMunicipio) & "'") & ","
        strSQL = strSQL & IIf(EstadoFederativo = Nothing, "NULL", "'" & _Cadena(EstadoFederativo) & "'") & ","
        strSQL = strSQL & IIf(Pais = Nothing, "NULL", "'" & _Cadena(Pais) & "'") & ","
        strSQL = strSQL & IIf(CodigoPostal = Nothing, "NULL", "'" & _Cadena(CodigoPostal) & "'") & ","
        strSQL = strSQL & IIf(Lada = Nothing, "NULL", "'" & _Cadena(Lada) & "'") & ","
        strSQL = strSQL & IIf(Telefono1 = Nothing, "NULL", "'" & _Cadena(Telefono1) & "'") & ","
        strSQL = strSQL & IIf(Telefono2 = Nothing, "NULL", "'" & _Cadena(Telefono2) & "'") & ","
        strSQL = strSQL & IIf(Fax = Nothing, "NULL", "'" & _Cadena(Fax) & "'") & ","
        strSQL = strSQL & IIf(CorreoElectronico = Nothing, "NULL", "'" & _Cadena(CorreoElectronico) & "'") & ","
        strSQL = strSQL & IIf(Contacto = Nothing, "NULL", "'" & _Cadena(Contacto) & "'") & ","
        strSQL = strSQL & IIf(Observacion = Nothing, "NULL", "'" & _Cadena(Observacion) & "'") & ","
        strSQL = strSQL & IIf(Nota1 = Nothing, "NULL", "'" & _Cadena(Nota1) & "'") & ","
        strSQL = strSQL & IIf(Nota2 = Nothing, "NULL", "'" & _Cadena(Nota2) & "'") & ")"
        ' Errors are not raised here; they are only copied to _Err and _ErrorStr for the caller to
        ' inspect.
        Obj.EjecutaDB(strSQL)
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
        Obj = Nothing
    End Sub

    Private Sub _Elimina()
        Dim Obj As Object = LORSANIX.TipoDB("strConnSQL")
        Dim strSQL As String

        ' Removes at most the row whose key equals IDLineaTransporte. If no row matches, the
        ' statement simply affects nothing.
        strSQL = "DELETE FROM LineaTransporte"
        strSQL = strSQL & " WHERE IDLineaTransporte = " & IDLineaTransporte.ToString

        Obj.EjecutaDB(strSQL)
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
        Obj = Nothing
    End Sub

    Private Sub _Modifica()
        Dim Obj As Object = LORSANIX.TipoDB("strConnSQL")
        Dim strSQL As String

        ' Rewrites every column of the row. Any optional property left Nothing or "" becomes NULL,
        ' so load the record first with SeleccionaProceso to keep existing values.
        strSQL = "UPDATE LineaTransporte"
        strSQL = strSQL & " SET Nombre              = '" & _Cadena(Nombre) & "',"
        strSQL = strSQL & "     RazonSocial         = '" & _Cadena(RazonSocial) & "',"
        strSQL = strSQL & "     RFC                 = " & IIf(RFC = Nothing, "NULL", "'" & _Cadena(RFC) & "'") & ","
        strSQL = strSQL & "     CalleNumero         = " & IIf(CalleNumero = Nothing, "NULL", "'" & _Cadena(CalleNumero) & "'") & ","
        strSQL = strSQL & "     ColoniaPoblacion    = " & IIf(ColoniaPoblacion = Nothing, "NULL", "'" & _Cadena(ColoniaPoblacion) & "'") & ","
        strSQL = strSQL & "     DelegacionMunicipio = " & IIf(DelegacionMunicipio = Nothing, "NULL", "'" & _Cadena(DelegacionMunicipio) & "'") & ","
        strSQL = strSQL & "     EstadoFederativo    = " & IIf(EstadoFederativo = Nothing, "NULL", "'" & _Cadena(EstadoFederativo) & "'") & ","
        strSQL = strSQL & "     Pais                = " & IIf(Pais = Nothing, "NULL", "'" & _Cadena(Pais) & "'") & ","
        strSQL = strSQL & "     CodigoPostal        = " & IIf(CodigoPostal = Nothing, "NULL", "'" & _Cadena(CodigoPostal) & "'") & ","
        strSQL = strSQL & "     Lada                = " & IIf(Lada = Nothing, "NULL", "'" & _Cadena(Lada) & "'") & ","
        strSQL = strSQL & "     Telefono1           = " & IIf(Telefono1 = Nothing, "NULL", "'" & _Cadena(Telefono1) & "'") & ","
        strSQL = strSQL & "     Telefono2           = " & IIf(Telefono2 = Nothing, "NULL", "'" & _Cadena(Telefono2) & "'") & ","
        strSQL = strSQL & "     Fax                 = " & IIf(Fax = Nothing, "NULL", "'" & _Cadena(Fax) & "'") & ","
        strSQL = strSQL & "     CorreoElectronico   = " & IIf(CorreoElectronico = Nothing, "NULL", "'" & _Cadena(CorreoElectronico) & "'") & ","
        strSQL = strSQL & "     Contacto            = " & IIf(Contacto = Nothing, "NULL", "'" & _Cadena(Contacto) & "'") & ","
        strSQL = strSQL & "     Observacion         = " & IIf(Observacion = Nothing, "NULL", "'" & _Cadena(Observacion) & "'") & ","
        strSQL = strSQL & "     Nota1               = " & IIf(Nota1 = Nothing, "NULL", "'" & _Cadena(Nota1) & "'") & ","
        strSQL = strSQL & "     Nota2               = " & IIf(Nota2 = Nothing, "NULL", "'" & _Cadena(Nota2) & "'")
        ' Without this filter every row in the table would be updated.
        strSQL = strSQL & " WHERE IDLineaTransporte = " & IDLineaTransporte.ToString

        Obj.EjecutaDB(strSQL)
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
        Obj = Nothing
    End Sub

    '******************************************************************************
    'Procedimientos Generadores de Consultas
    '******************************************************************************
    Private Function _Selecciona(ByVal bAlias As Boolean) As System.Data.DataSet
        Dim Obj As Object = LORSANIX.TipoDB("strConnSQL")
        Dim strSQL As String
        Dim rs As System.Data.DataSet

        strSQL = "SELECT IDLineaTransporte"
        ' With bAlias the key column comes back named Identificador instead of IDLineaTransporte,
        ' so consumers reading by column name must match the flag they passed.
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,Nombre, RazonSocial, RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio,"
        strSQL = strSQL & " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax,"
        strSQL = strSQL & " CorreoElectronico, Contacto, Observacion, Nota1, Nota2"
        strSQL = strSQL & " FROM LineaTransporte"
        ' CampoOrdena and TipoOrdena are concatenated unquoted, so they must hold a column name
        ' and a sort direction that the SQL parser accepts, e.g. "Nombre" and "DESC".
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        rs = Obj.SeleccionaDB(strSQL, "LineaTransporte")
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
        Obj = Nothing
        Return rs
    End Function

    Private Function _SeleccionaLlave() As System.Data.DataSet
        Dim Obj As Object = LORSANIX.TipoDB("strConnSQL")
        Dim strSQL As String
        Dim rs As System.Data.DataSet

        ' No alias is applied, so _SeleccionaProceso can read the column by the name
        ' IDLineaTransporte.
        strSQL = "SELECT IDLineaTransporte,"
        strSQL = strSQL & " Nombre, RazonSocial, RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio,"
        strSQL = strSQL & " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax,"
        strSQL = strSQL & " CorreoElectronico, Contacto, Observacion, Nota1, Nota2"
        strSQL = strSQL & " FROM LineaTransporte"
        strSQL = strSQL & " WHERE IDLineaTransporte = " & IDLineaTransporte.ToString
        rs = Obj.SeleccionaDB(strSQL, "LineaTransporte")
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
        Obj = Nothing
        Return rs
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As System.Data.DataSet
        Dim Obj As Object = LORSANIX.TipoDB("strConnSQL")
        Dim strSQL As String
        Dim rs As System.Data.DataSet

        strSQL = "SELECT IDLineaTransporte"
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,Nombre, RazonSocial, RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio,"
        strSQL = strSQL & " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax,"
        strSQL = strSQL & " CorreoElectronico, Contacto, Observacion, Nota1, Nota2"
        strSQL = strSQL & " FROM LineaTransporte "
        ' CampoBusca is compared against exact column names, such as the strings _ComboSeleccion
        ' returns. Any other value adds no WHERE clause, so every row is returned.
        Select Case CampoBusca
            Case "IDLineaTransporte"
                Dim lngID As Long
                ' Numeric text goes in unquoted, e.g. ValorBusca "42" gives WHERE
                ' IDLineaTransporte = 42.
                If Long.TryParse(ValorBusca, lngID) Then
                    strSQL = strSQL & " WHERE IDLineaTransporte = " & lngID.ToString
                Else
                    ' Non-numeric text is compared as a quoted literal, leaving the database to
                    ' convert or reject it; the resulting error, if any, surfaces in _Err.
                    strSQL = strSQL & " WHERE IDLineaTransporte = '" & _Cadena(ValorBusca) & "'"
                End If
            Case "Nombre"
                ' Prefix match: ValorBusca "Tra" becomes LIKE 'Tra%', matching names that start
                ' with Tra. An empty ValorBusca becomes LIKE '%', which matches every non-NULL
                ' Nombre.
                strSQL = strSQL & " WHERE Nombre LIKE '" & _Cadena(ValorBusca) & "%'"
            Case "RazonSocial"
                strSQL = strSQL & " WHERE RazonSocial LIKE '" & _Cadena(ValorBusca) & "%'"
            Case "RFC"
                strSQL = strSQL & " WHERE RFC LIKE '" & _Cadena(ValorBusca) & "%'"
            Case "CorreoElectronico"
                strSQL = strSQL & " WHERE CorreoElectronico LIKE '" & _Cadena(ValorBusca) & "%'"
        End Select
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        rs = Obj.SeleccionaDB(strSQL, "LineaTransporte")
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
        Obj = Nothing
        Return rs
    End Function

    Private Sub _SeleccionaProceso()
        Dim Rs As System.Data.DataSet
        Dim Row As System.Data.DataTable

        ' Fetches the single row for the current IDLineaTransporte; on a query error no property
        ' is changed.
        Rs = _SeleccionaLlave()
        If _Err = False Then
            Row = Rs.Tables(0)
            ' The first row is used; because the filter is on the key, at most one row is
            ' expected.
            If Row.Rows.Count > 0 Then
                IDLineaTransporte = Row.Rows(0).Item("IDLineaTransporte")
                Nombre = Row.Rows(0).Item("Nombre")
                RazonSocial = Row.Rows(0).Item("RazonSocial")
                ' DBNull columns are turned into Nothing so the string properties never hold
                ' DBNull; this mirrors the NULL handling in _Agrega and _Modifica.
                RFC = IIf(Row.Rows(0).IsNull("RFC"), Nothing, Row.Rows(0).Item("RFC"))
                CalleNumero = IIf(Row.Rows(0).IsNull("CalleNumero"), Nothing, Row.Rows(0).Item("CalleNumero"))
                ColoniaPoblacion = IIf(Row.Rows(0).IsNull("ColoniaPoblacion"), Nothing, Row.Rows(0).Item("ColoniaPoblacion"))
                DelegacionMunicipio = IIf(Row.Rows(0).IsNull("DelegacionMunicipio"), Nothing, Row.Rows(0).Item("DelegacionMunicipio"))
                EstadoFederativo = IIf(Row.Rows(0).IsNull("EstadoFederativo"), Nothing, Row.Rows(0).Item("EstadoFederativo"))
                Pais = IIf(Row.Rows(0).IsNull("Pais"), Nothing, Row.Rows(0).Item("Pais"))
                CodigoPostal = IIf(Row.Rows(0).IsNull("CodigoPostal"), Nothing, Row.Rows(0).Item("CodigoPostal"))
                Lada = IIf(Row.Rows(0).IsNull("Lada"), Nothing, Row.Rows(0).Item("Lada"))
                Telefono1 = IIf(Row.Rows(0).IsNull("Telefono1"), Nothing, Row.Rows(0).Item("Telefono1"))
                Telefono2 = IIf(Row.Rows(0).IsNull("Telefono2"), Nothing, Row.Rows(0).Item("Telefono2"))
                Fax = IIf(Row.Rows(0).IsNull("Fax"), Nothing, Row.Rows(0).Item("Fax"))
                CorreoElectronico = IIf(Row.Rows(0).IsNull("CorreoElectronico"), Nothing, Row.Rows(0).Item("CorreoElectronico"))
                Contacto = IIf(Row.Rows(0).IsNull("Contacto"), Nothing, Row.Rows(0).Item("Contacto"))
                Observacion = IIf(Row.Rows(0).IsNull("Observacion"), Nothing, Row.Rows(0).Item("Observacion"))
                Nota1 = IIf(Row.Rows(0).IsNull("Nota1"), Nothing, Row.Rows(0).Item("Nota1"))
                Nota2 = IIf(Row.Rows(0).IsNull("Nota2"), Nothing, Row.Rows(0).Item("Nota2"))
            Else
                ' An existing key with no row is reported through the same _Err and _ErrorStr pair
                ' used for database errors, so callers need only one check.
                _Err = True
                _ErrorStr = "Falta información en la entidad LineaTransporte para el IDLineaTransporte " & IDLineaTransporte.ToString
            End If
        End If
        ' Both objects are disposed on every path; Row stays Nothing when the query failed, which
        ' the check below handles.
        If Not (Rs Is Nothing) Then
            Rs.Dispose()
            Rs = Nothing
        End If
        If Not (Row Is Nothing) Then
            Row.Dispose()
            Row = Nothing
        End If
    End Sub

    '******************************************************************************
    'Funciones Generadoras de Consulta
    '******************************************************************************
    Private Function _Maximo() As Long
        Dim Obj As Object = LORSANIX.TipoDB("strConnSQL")
        Dim strSQL As String
        Dim Max As Long

        strSQL = "SELECT Max(IDLineaTransporte) FROM LineaTransporte"
        ' The scalar comes back as text or a value that Val converts; Val yields 0 when there is
        ' no leading number, so an empty result gives 0. A caller can use the returned highest key
        ' when choosing a new IDLineaTransporte.
        Max = Val(Obj.CampoDB(strSQL))
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
        Obj = Nothing
        Return Max
    End Function

    '******************************************************************************
    'Funciones
    '******************************************************************************
    Private Function _Cadena(ByVal Valor As String) As String
        ' Nothing is passed through unchanged rather than converted to "", which is what lets the
        ' IIf expressions elsewhere evaluate both branches without failing.
        If Valor Is Nothing Then
            Return Valor
        End If
        ' Doubles each single quote so the value fits inside a quoted SQL literal, e.g. O'Brien
        ' becomes O''Brien.
        Return Valor.Replace("'", "''")
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Dim Opc As String = Nothing

        ' Without the alias list, indexes 0 to 4 are valid. Any other value falls to Case Else and
        ' leaves Opc as Nothing.
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDLineaTransporte
                    Opc = "IDLineaTransporte"
                Case TipoBusqueda.Nombre
                    Opc = "Nombre"
                Case TipoBusqueda.RazonSocial
                    Opc = "RazonSocial"
                Case TipoBusqueda.RFC
                    Opc = "RFC"
                Case TipoBusqueda.CorreoElectronico
                    Opc = "CorreoElectronico"
                Case Else
            End Select
        Else
            ' With the alias list, only 0 and 1 map to names; for example, 3 returns Nothing here
            ' but "RFC" without the alias.
            Select Case Seleccion
                Case TipoBusquedaAlias.IDLineaTransporte
                    Opc = "IDLineaTransporte"
                Case TipoBusquedaAlias.Nombre
                    Opc = "Nombre"
            End Select
        End If
        ' Returns Nothing for an unmapped index. Passed on as CampoBusca, that makes
        ' _SeleccionaBusca add no filter.
        Return Opc
    End Function

    '******************************************************************************
    'Métodos Exposición
    '******************************************************************************
    Public Sub Agrega()
        ' The public methods below only forward to the private implementations, which do all the
        ' SQL building and error capture.
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    ''' <summary>
    ''' bAlias defaults to False, so the key column keeps its own name unless the caller asks for
    ''' Identificador.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As System.Data.DataSet
        Return _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As System.Data.DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As System.Data.DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    ''' <summary>
    ''' Loads the record for IDLineaTransporte into this object's properties; check _Err afterwards,
    ''' since a missing row is reported there.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Returns the highest key currently in the table, or 0 when the result cannot be read as a
    ''' number.
    ''' </summary>
    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' Passes a comma-separated list of column names whose order must match TipoBusqueda or
    ''' TipoBusquedaAlias, so an index chosen from the list can be decoded by ComboSeleccion.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            Call _ComboBusqueda("IDLineaTransporte,Nombre,RazonSocial,RFC,CorreoElectronico", ddlBusqueda)
        Else
            Call _ComboBusqueda("IDLineaTransporte,Nombre", ddlBusqueda)
        End If
    End Sub

    ''' <summary>
    ''' Use the same bAlias value that filled the list, otherwise the index maps to the wrong enum.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function
End Class
