' Maps one row of the RangoDestino table to properties and builds the SQL text for an insert, a
' delete, a priority update and several selects. Each operation gets a database object from
' TipoDB("strConnSQL"), passes it the SQL, and copies that object's Err and ErrorStr into the
' inherited error fields, which callers read after each call because nothing is thrown here.
' Setting Comando switches every later call into transaction mode, where Comando is passed along
' with the SQL. A row is identified by thirteen key values, IDBodega through PosYF, and Prioridad
' is the only column Modifica changes. SeleccionaProceso reloads the keyed row and fills the
' read-only name properties from joined tables, and each public method only forwards to its
' private counterpart.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class RangoDestino_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Passed as the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion is True;
    ''' it is typed Object, so the class puts no limit on what is stored here.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and is set True only by the Comando setter; no code in this class sets it back,
    ''' so an instance stays in transaction mode once Comando has been assigned.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    ''' <summary>
    ''' String keys are written into SQL inside quotes with single quotes doubled, while Integer
    ''' keys are written as plain digits.
    ''' </summary>
    Private _IDDestino As String
    Private _IDEstadoCalidad As String
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosXI As Integer
    Private _PosXF As Integer
    Private _PosYI As Integer
    Private _PosYF As Integer
    Private _Prioridad As Integer
    ''' <summary>
    ''' The Nombre fields have no setters and are filled only by SeleccionaProceso from the joined
    ''' tables, so they stay Nothing until it has found a row.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreDestino As String
    Private _NombreEstadoCalidad As String
    Private _NombreNave As String
    Private _NombreArea As String
    Private _NombreSector As String
    Private _NombrePasillo As String
    ''' <summary>
    ''' Members take the values 0 to 5 in declaration order, and _ComboSeleccion turns them into the
    ''' CampoBusca strings that _SeleccionaBusca tests; IDCompania and Compania, which
    ''' _SeleccionaBusca also accepts, have no entry here.
    ''' </summary>
    Private Enum TipoBusqueda

        [IDBodega]
        [Bodega]
        [IDDestino]
        [Destino]
        [IDEstadoCalidad]
        [EstadoCalidad]

    End Enum


    Public Sub New()

    End Sub
    ''' <summary>
    ''' The setter marks the instance as transactional on any assignment, including Nothing, so it
    ''' must be set before the operation that should share it.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Public Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
        Set(ByVal Value As Integer)
            _IDNave = Value
        End Set
    End Property
    Public Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
        Set(ByVal Value As Integer)
            _IDArea = Value
        End Set
    End Property
    Public Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
        Set(ByVal Value As Integer)
            _IDSector = Value
        End Set
    End Property
    Public Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
        Set(ByVal Value As String)
            _IDPasillo = Value
        End Set
    End Property
    Public Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
        Set(ByVal Value As Integer)
            _IDLado = Value
        End Set
    End Property
    ''' <summary>
    ''' PosXI, PosXF, PosYI and PosYF are part of the row key used by delete, update and keyed
    ''' select; this class does not check that an initial value is below its final value.
    ''' </summary>
    Public Property PosXI() As Integer
        Get
            Return _PosXI
        End Get
        Set(ByVal Value As Integer)
            _PosXI = Value
        End Set
    End Property
    Public Property PosXF() As Integer
        Get
            Return _PosXF
        End Get
        Set(ByVal Value As Integer)
            _PosXF = Value
        End Set
    End Property
    Public Property PosYI() As Integer
        Get
            Return _PosYI
        End Get
        Set(ByVal Value As Integer)
            _PosYI = Value
        End Set
    End Property
    Public Property PosYF() As Integer
        Get
            Return _PosYF
        End Get
        Set(ByVal Value As Integer)
            _PosYF = Value
        End Set
    End Property
    ''' <summary>
    ''' Prioridad is the only column outside the key, which is why it is the one value _Modifica can
    ''' change.
    ''' </summary>
    Public Property Prioridad() As Integer
        Get
            Return _Prioridad
        End Get
        Set(ByVal Value As Integer)
            _Prioridad = Value
        End Set
    End Property
    ''' <summary>
    ''' The read-only name properties reflect the last successful SeleccionaProceso and do not
    ''' change when the ID properties are reassigned.
    ''' </summary>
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
    Public ReadOnly Property NombreDestino() As String
        Get
            Return _NombreDestino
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
    ''' <summary>
    ''' Builds one INSERT with fourteen columns, listed in the same order as the VALUES part; for
    ''' example IDBodega 3 and IDDestino O'X produce VALUES (3,...,'O''X',...), since doubling the
    ''' quote keeps the string literal intact.
    ''' </summary>
    Private Sub _Agrega()
        Dim BDD As Object
        Dim strSQL As String
        BDD = TipoDB("strConnSQL")
        strSQL = "INSERT INTO RangoDestino(IDBodega, IDCompania, IDDestino, IDEstadoCalidad,"
        strSQL &= " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)"
        strSQL &= " VALUES (" & IDBodega.ToString & "," & IDCompania.ToString & ",'"
        strSQL &= Replace(IDDestino, "'", "''") & "','" & Replace(IDEstadoCalidad, "'", "''") & "'," & IDNave.ToString & ","
        strSQL &= IDArea.ToString & "," & IDSector.ToString & ",'" & Replace(IDPasillo, "'", "''") & "',"
        strSQL &= IDLado.ToString & "," & PosXI.ToString & "," & PosXF.ToString & ","
        strSQL &= PosYI.ToString & "," & PosYF.ToString & "," & Prioridad.ToString & ")"
        ' In transaction mode the statement runs with Comando; otherwise the database object runs
        ' it on its own.
        If _EsTransaccion Then
            BDD.EjecutaDB(strSQL, Comando)
        Else
            BDD.EjecutaDB(strSQL)
        End If
        ' Copying the error state right after execution is the only way a failure reaches the
        ' caller, so code that calls Agrega should test Err before going on.
        _Err = BDD.Err
        _ErrorStr = BDD.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by matching all thirteen key columns, Prioridad excluded; when no row matches every
    ''' value, nothing is deleted.
    ''' </summary>
    Private Sub _Elimina()
        Dim BDD As Object
        Dim strSQL As String
        BDD = TipoDB("strConnSQL")
        strSQL = "DELETE FROM RangoDestino"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        strSQL &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND IDNave = " & IDNave.ToString
        strSQL &= " AND IDArea = " & IDArea.ToString
        strSQL &= " AND IDSector = " & IDSector.ToString
        strSQL &= " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND IDLado = " & IDLado.ToString
        strSQL &= " AND PosXI = " & PosXI.ToString
        strSQL &= " AND PosXF = " & PosXF.ToString
        strSQL &= " AND PosYI = " & PosYI.ToString
        strSQL &= " AND PosYF = " & PosYF.ToString
        If _EsTransaccion Then
            BDD.EjecutaDB(strSQL, Comando)
        Else
            BDD.EjecutaDB(strSQL)
        End If
        _Err = BDD.Err
        _ErrorStr = BDD.ErrorStr
    End Sub
    ''' <summary>
    ''' Updates only Prioridad, locating the row with the same thirteen-column condition as
    ''' _Elimina; changing any key value needs a delete followed by an add.
    ''' </summary>
    Private Sub _Modifica()
        Dim BDD As Object
        Dim strSQL As String
        BDD = TipoDB("strConnSQL")
        strSQL = "UPDATE RangoDestino"
        strSQL &= " SET Prioridad = " & Prioridad.ToString
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        strSQL &= " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        strSQL &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND IDNave = " & IDNave.ToString
        strSQL &= " AND IDArea = " & IDArea.ToString
        strSQL &= " AND IDSector = " & IDSector.ToString
        strSQL &= " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND IDLado = " & IDLado.ToString
        strSQL &= " AND PosXI = " & PosXI.ToString
        strSQL &= " AND PosXF = " & PosXF.ToString
        strSQL &= " AND PosYI = " & PosYI.ToString
        strSQL &= " AND PosYF = " & PosYF.ToString
        If _EsTransaccion Then
            BDD.EjecutaDB(strSQL, Comando)
        Else
            BDD.EjecutaDB(strSQL)
        End If
        _Err = BDD.Err
        _ErrorStr = BDD.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists rows together with names from eight lookup tables using INNER JOIN, so a row without a
    ''' match in any of them is left out of the result.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim BDD As Object
        Dim oDS As DataSet
        Dim strSQL As String
        BDD = TipoDB("strConnSQL")
        strSQL = "SELECT   RD.IDBodega, B.Nombre AS NombreBodega, RD.IDCompania, C.Nombre AS NombreCompania, RD.IDDestino,"
        strSQL &= " D.Nombre AS NombreDestino, RD.IDEstadoCalidad,EC.Nombre AS NombreEstadoCalidad, RD.IDNave, N.Nombre AS NombreNave,"
        strSQL &= " RD.IDArea, A.Nombre AS NombreArea, RD.IDSector, S.Nombre AS NombreSector, "
        strSQL &= " RD.IDPasillo, P.Nombre AS NombrePasillo, RD.IDLado, RD.PosXI, RD.PosXF, RD.PosYI, RD.PosYF, RD.Prioridad"
        strSQL &= " FROM RangoDestino AS RD INNER JOIN"
        strSQL &= " Bodega AS B ON RD.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON RD.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Destino AS D ON RD.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON RD.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        ' Nave, Area, Sector and Pasillo are joined on their parent keys as well, so for example
        ' IDArea 2 matches only the Area row with the same IDBodega and IDNave.
        strSQL &= " Nave AS N ON RD.IDBodega = N.IDBodega AND RD.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON RD.IDBodega = A.IDBodega AND RD.IDNave = A.IDNave AND RD.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON RD.IDBodega = S.IDBodega AND RD.IDNave = S.IDNave AND RD.IDArea = S.IDArea AND RD.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON RD.IDBodega = P.IDBodega AND RD.IDNave = P.IDNave AND RD.IDArea = P.IDArea AND RD.IDSector = P.IDSector AND "
        strSQL &= " RD.IDPasillo = P.IDPasillo"
        strSQL &= " WHERE 1=1"
        ' IDCompania is 0 by default, and 0 means no company filter; WHERE 1=1 lets the optional
        ' condition always begin with AND.
        If IDCompania <> 0 Then strSQL &= " AND RD.IDCompania = " & IDCompania.ToString
        ' CampoOrdena and TipoOrdena are added as given, so they must hold a column name usable by
        ' this query and a sort direction, or the query fails and the error comes back through
        ' Err.
        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        If _EsTransaccion Then
            oDS = BDD.SeleccionaDB(strSQL, "RangoDestino", Comando)
        Else
            oDS = BDD.SeleccionaDB(strSQL, "RangoDestino")
        End If
        _Err = BDD.Err
        _ErrorStr = BDD.ErrorStr
        Return oDS
    End Function
    ''' <summary>
    ''' Uses the same column list and joins as _Selecciona but filters on the full thirteen-value
    ''' key and has no ORDER BY; it is the query _SeleccionaProceso reads from.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim BDD As Object
        Dim oDS As DataSet
        Dim strSQL As String
        BDD = TipoDB("strConnSQL")
        strSQL = "SELECT  RD.IDBodega, B.Nombre AS NombreBodega, RD.IDCompania, C.Nombre AS NombreCompania, RD.IDDestino"
        strSQL &= " ,D.Nombre AS NombreDestino, RD.IDEstadoCalidad,EC.Nombre AS NombreEstadoCalidad, RD.IDNave"
        strSQL &= " ,N.Nombre AS NombreNave, RD.IDArea, A.Nombre AS NombreArea, RD.IDSector, S.Nombre AS NombreSector, "
        strSQL &= " RD.IDPasillo, P.Nombre AS NombrePasillo, RD.IDLado, RD.PosXI, RD.PosXF, RD.PosYI, RD.PosYF, RD.Prioridad"
        strSQL &= " FROM RangoDestino AS RD INNER JOIN"
        strSQL &= " Bodega AS B ON RD.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON RD.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Destino AS D ON RD.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON RD.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " Nave AS N ON RD.IDBodega = N.IDBodega AND RD.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON RD.IDBodega = A.IDBodega AND RD.IDNave = A.IDNave AND RD.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON RD.IDBodega = S.IDBodega AND RD.IDNave = S.IDNave AND RD.IDArea = S.IDArea AND RD.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON RD.IDBodega = P.IDBodega AND RD.IDNave = P.IDNave AND RD.IDArea = P.IDArea AND RD.IDSector = P.IDSector AND "
        strSQL &= " RD.IDPasillo = P.IDPasillo"
        strSQL &= " WHERE RD.IDBodega = " & IDBodega.ToString
        strSQL &= " AND RD.IDCompania = " & IDCompania.ToString
        strSQL &= " AND RD.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        strSQL &= " AND RD.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        strSQL &= " AND RD.IDNave = " & IDNave.ToString
        strSQL &= " AND RD.IDArea = " & IDArea.ToString
        strSQL &= " AND RD.IDSector = " & IDSector.ToString
        strSQL &= " AND RD.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND RD.IDLado = " & IDLado.ToString
        strSQL &= " AND RD.PosXI = " & PosXI.ToString
        strSQL &= " AND RD.PosXF = " & PosXF.ToString
        strSQL &= " AND RD.PosYI = " & PosYI.ToString
        strSQL &= " AND RD.PosYF = " & PosYF.ToString
        If _EsTransaccion Then
            oDS = BDD.SeleccionaDB(strSQL, "RangoDestino", Comando)
        Else
            oDS = BDD.SeleccionaDB(strSQL, "RangoDestino")
        End If
        _Err = BDD.Err
        _ErrorStr = BDD.ErrorStr
        Return oDS
    End Function
    ''' <summary>
    ''' Starts like _Selecciona and adds at most one filter chosen by CampoBusca and ValorBusca,
    ''' then sorts by CampoOrdena and TipoOrdena.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim BDD As Object
        Dim oDS As DataSet
        Dim strSQL As String
        BDD = TipoDB("strConnSQL")
        strSQL = "SELECT  RD.IDBodega, B.Nombre AS NombreBodega, RD.IDCompania, C.Nombre AS NombreCompania"
        strSQL &= " ,RD.IDDestino, D.Nombre AS NombreDestino, RD.IDEstadoCalidad, "
        strSQL &= " EC.Nombre AS NombreEstadoCalidad, RD.IDNave, N.Nombre AS NombreNave, RD.IDArea, A.Nombre AS NombreArea"
        strSQL &= " ,RD.IDSector, S.Nombre AS NombreSector, "
        strSQL &= " RD.IDPasillo, P.Nombre AS NombrePasillo, RD.IDLado, RD.PosXI, RD.PosXF, RD.PosYI, RD.PosYF, RD.Prioridad"
        strSQL &= " FROM RangoDestino AS RD INNER JOIN"
        strSQL &= " Bodega AS B ON RD.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON RD.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " Destino AS D ON RD.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " EstadoCalidad AS EC ON RD.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL &= " Nave AS N ON RD.IDBodega = N.IDBodega AND RD.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON RD.IDBodega = A.IDBodega AND RD.IDNave = A.IDNave AND RD.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON RD.IDBodega = S.IDBodega AND RD.IDNave = S.IDNave AND RD.IDArea = S.IDArea AND RD.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON RD.IDBodega = P.IDBodega AND RD.IDNave = P.IDNave AND RD.IDArea = P.IDArea AND RD.IDSector = P.IDSector AND "
        strSQL &= " RD.IDPasillo = P.IDPasillo"
        strSQL &= " WHERE 1=1"
        ' This company filter is independent of CampoBusca, so when CampoBusca is IDCompania both
        ' conditions are applied together.
        If IDCompania <> 0 Then strSQL &= " AND RD.IDCompania = " & IDCompania.ToString
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number of ValorBusca, so "12abc" gives 12 and "abc" gives
                ' 0, which keeps the numeric comparison valid SQL.
                strSQL &= " AND RD.IDBodega = " & Val(ValorBusca)
            Case "Bodega"
                ' Name and string ID searches match by prefix: ValorBusca Cen gives LIKE 'Cen%'; a
                ' CampoBusca that matches no Case adds no filter at all.
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDCompania"
                strSQL &= " AND RD.IDCompania = " & Val(ValorBusca)
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDestino"
                strSQL &= " AND RD.IDDestino LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Destino"
                strSQL &= " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoCalidad"
                strSQL &= " AND RD.IDEstadoCalidad LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "EstadoCalidad"
                strSQL &= " AND EC.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        If _EsTransaccion Then
            oDS = BDD.SeleccionaDB(strSQL, "RangoDestino", Comando)
        Else
            oDS = BDD.SeleccionaDB(strSQL, "RangoDestino")
        End If
        _Err = BDD.Err
        _ErrorStr = BDD.ErrorStr
        Return oDS
    End Function
    ''' <summary>
    ''' Fills this instance from the row found by _SeleccionaLlave, so all thirteen key properties
    ''' must be set first; key values are rewritten from the database and the Nombre fields are
    ''' loaded too.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim oDS As DataSet
        Dim oDT As DataTable
        oDS = _SeleccionaLlave()
        ' When the query failed, no property changes and the error text from the database object
        ' is left as it is.
        If Not _Err Then
            oDT = oDS.Tables(0)
            If oDT.Rows.Count > 0 Then
                ' Each column is converted with CInt or CStr, so every selected column must be
                ' non-null for this copy to finish.
                IDBodega = CInt(oDT.Rows(0)("IDBodega"))
                _NombreBodega = CStr(oDT.Rows(0)("NombreBodega"))
                IDCompania = CInt(oDT.Rows(0)("IDCompania"))
                _NombreCompania = CStr(oDT.Rows(0)("NombreCompania"))
                IDDestino = CStr(oDT.Rows(0)("IDDestino"))
                _NombreDestino = CStr(oDT.Rows(0)("NombreDestino"))
                IDEstadoCalidad = CStr(oDT.Rows(0)("IDEstadoCalidad"))
                _NombreEstadoCalidad = CStr(oDT.Rows(0)("NombreEstadoCalidad"))
                IDNave = CInt(oDT.Rows(0)("IDNave"))
                _NombreNave = CStr(oDT.Rows(0)("NombreNave"))
                IDArea = CInt(oDT.Rows(0)("IDArea"))
                _NombreArea = CStr(oDT.Rows(0)("NombreArea"))
                IDSector = CInt(oDT.Rows(0)("IDSector"))
                _NombreSector = CStr(oDT.Rows(0)("NombreSector"))
                IDPasillo = CStr(oDT.Rows(0)("IDPasillo"))
                _NombrePasillo = CStr(oDT.Rows(0)("NombrePasillo"))
                IDLado = CInt(oDT.Rows(0)("IDLado"))
                PosXI = CInt(oDT.Rows(0)("PosXI"))
                PosXF = CInt(oDT.Rows(0)("PosXF"))
                PosYI = CInt(oDT.Rows(0)("PosYI"))
                PosYF = CInt(oDT.Rows(0)("PosYF"))
                Prioridad = CInt(oDT.Rows(0)("Prioridad"))
            Else
                ' An empty result is reported as an error, with a message listing all thirteen key
                ' values that were searched, for example IDBodega 3 IDCompania 1 and so on.
                _Err = True
                _ErrorStr = "Falta información en la entidad RangoDestino para el IDBodega " & IDBodega.ToString & " IDCompania " & IDCompania.ToString & " IDDestino " & IDDestino & " IDEstadoCalidad " & IDEstadoCalidad & " IDNave " & IDNave.ToString & " IDArea " & IDArea.ToString & " IDSector " & IDSector.ToString & " IDPasillo " & IDPasillo & " IDLado " & IDLado.ToString & " PosXI " & PosXI.ToString & " PosXF " & PosXF.ToString & " PosYI " & PosYI.ToString & " PosYF " & PosYF.ToString
            End If
        End If
        ' Cleanup runs on both the found and the not-found path and after a failed query.
        If Not (oDS Is Nothing) Then
            oDS.Dispose()
            oDS = Nothing
        End If
        ' oDT is assigned only when the query succeeded; otherwise it is still Nothing and this
        ' check skips it.
        If Not (oDT Is Nothing) Then
            oDT.Dispose()
            oDT = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reads RangoDestino alone, without joins or name columns, and filters only on the first four
    ''' key columns, each one only when set.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim BDD As Object
        Dim oDS As DataSet
        Dim strSQL As String
        BDD = TipoDB("strConnSQL")
        strSQL = "SELECT IDBodega, IDCompania, IDDestino, IDEstadoCalidad,"
        strSQL &= " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad"
        strSQL &= " FROM RangoDestino"
        strSQL &= " WHERE 1 = 1"
        ' Comparing with Nothing means comparing with 0 for Integer and with an empty string for
        ' String, so IDBodega 0 and IDDestino "" both add no filter; for example only IDDestino A
        ' gives WHERE 1 = 1 AND IDDestino = 'A'.
        If IDBodega <> Nothing Then strSQL &= " AND IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then strSQL &= " AND IDCompania = " & IDCompania.ToString
        If IDDestino <> Nothing Then strSQL &= " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        If IDEstadoCalidad <> Nothing Then strSQL &= " AND IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        ' The fixed ordering over every column is used when either sort value is Nothing or empty;
        ' Or evaluates both sides, which makes no difference here.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDBodega, IDCompania, IDDestino, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        If _EsTransaccion Then
            oDS = BDD.SeleccionaDB(strSQL, "RangoDestino", Comando)
        Else
            oDS = BDD.SeleccionaDB(strSQL, "RangoDestino")
        End If
        _Err = BDD.Err
        _ErrorStr = BDD.ErrorStr
        Return oDS
    End Function
    ''' <summary>
    ''' Translates a TipoBusqueda value into the CampoBusca text _SeleccionaBusca tests; a value
    ''' outside 0 to 5 matches no Case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim Q As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Q = "IDBodega"
            Case TipoBusqueda.Bodega
                Q = "Bodega"
            Case TipoBusqueda.IDDestino
                Q = "IDDestino"
            Case TipoBusqueda.Destino
                Q = "Destino"
            Case TipoBusqueda.IDEstadoCalidad
                Q = "IDEstadoCalidad"
            Case TipoBusqueda.EstadoCalidad
                Q = "EstadoCalidad"
        End Select
        Return Q
    End Function
    ''' <summary>
    ''' The public operations forward straight to the private ones and add no checks of their own.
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
    ''' Results appear in the properties and in Err and ErrorStr rather than as a return value.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' Hands the inherited _ComboBusqueda a comma-separated list of six search fields, in the same
    ''' order as TipoBusqueda values 0 to 5, together with the control to fill.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDDestino, Destino, IDEstadoCalidad, EstadoCalidad", ddlBusqueda)
    End Sub
    ''' <summary>
    ''' Exposes the index-to-field mapping so a chosen search option can be turned into the
    ''' CampoBusca value before calling SeleccionaBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
End Class
