' Stores, deletes, counts and queries rows of the UbicacionAnden table, each of which links a
' location (IDUbicacion) to an Anden inside a Bodega through the three-part key IDBodega,
' IDUbicacion, IDAnden. The query methods join that table with Bodega, Ubicacion and Anden so that
' names and location details come back alongside the key. Each data method gets a late-bound
' connection object from TipoDB("strConnSQL") and runs its SQL text through it. It passes Comando
' when one has been assigned, then copies the connection's Err and ErrorStr into the inherited
' _Err and _ErrorStr instead of throwing. The public methods are one-line wrappers over the
' private ones. The read-only joined properties get values only when SeleccionaProceso loads a
' row.
Option Strict Off
Option Explicit On
Public Class UbicacionAnden_Class
    Inherits EntidadGenerica_Class

#Region " CAMPOS DE LA ENTIDAD "
    ''' <summary>
    ''' Command object that is passed on to the connection object so statements run with the
    ''' caller's command. It is held as Object, so its type is decided by whoever assigns it.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Selects which overload of EjecutaDB and SeleccionaDB each data method calls. Only the
    ''' Comando setter changes it, and nothing in this class sets it back to False, so once a
    ''' command is assigned this entity keeps using it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Integer
    Private _IDUbicacion As Long
    Private _IDAnden As Integer
    ''' <summary>
    ''' This field and the ones below it are written only by _SeleccionaProceso from the joined
    ''' query row, which is why their properties have no setter.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreAnden As String
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    ''' <summary>
    ''' Unlike the other location fields this is a String, so _SeleccionaBusca filters on it with a
    ''' prefix LIKE rather than numeric equality.
    ''' </summary>
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer
    Private _Capacidad As Integer
#End Region

#Region " PROPIEDADES "
    ''' <summary>
    ''' Assigning any value, including Nothing, switches the entity into command mode for every
    ''' later data call.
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
    ''' <summary>
    ''' IDBodega, IDUbicacion and IDAnden together form the key used by insert, delete, key select
    ''' and counts. In SeleccionaBuscaGeneral a value of 0 means no filter on that column.
    ''' </summary>
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property
    Public Property IDAnden() As Integer
        Get
            Return _IDAnden
        End Get
        Set(ByVal Value As Integer)
            _IDAnden = Value
        End Set
    End Property
    ''' <summary>
    ''' NombreBodega and NombreAnden come from the Bodega and Anden joins, not from UbicacionAnden
    ''' itself.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreAnden() As String
        Get
            Return _NombreAnden
        End Get
    End Property
    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property
    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property
    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property
    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property
    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property
    Public ReadOnly Property PosX() As Integer
        Get
            Return _PosX
        End Get
    End Property
    Public ReadOnly Property PosY() As Integer
        Get
            Return _PosY
        End Get
    End Property
    Public ReadOnly Property Capacidad() As Integer
        Get
            Return _Capacidad
        End Get
    End Property
#End Region

#Region " METODOS "
    'Agrega un registro(s) a la tabla 'UbicacionAnden' en la Base de Datos.
    Private Sub _Agrega()
        ' General is typed Object, so with Option Strict Off its EjecutaDB, Err and ErrorStr
        ' members are resolved at run time.
        Dim General As Object = TipoDB("strConnSQL")
        Dim SQL As String

        ' Values are written as numeric literals. For example, IDBodega 3, IDUbicacion 1205 and
        ' IDAnden 2 give "INSERT INTO UbicacionAnden(IDBodega, IDUbicacion, IDAnden) VALUES
        ' (3,1205,2)".
        SQL = "INSERT INTO UbicacionAnden(IDBodega, IDUbicacion, IDAnden)" & _
                  " VALUES (" & CStr(IDBodega) & "," & _
                              CStr(IDUbicacion) & "," & _
                              CStr(IDAnden) & ")"

        ' With a command assigned, that command is handed to EjecutaDB. Otherwise the connection
        ' object runs the statement on its own.
        If (_EsTransaccion) Then
            General.EjecutaDB(SQL, Comando)
        Else
            General.EjecutaDB(SQL)
        End If

        ' Failures surface only through these two inherited fields. The next data call overwrites
        ' them, so callers must read them right after this one.
        _Err = General.Err
        _ErrorStr = General.ErrorStr
    End Sub
    'Elimina un registro(s) a la tabla 'UbicacionAnden' en la Base de Datos.
    Private Sub _Elimina()
        Dim General As Object = TipoDB("strConnSQL")
        Dim SQL As String

        ' Matches on all three key parts, so only link rows with exactly that IDBodega,
        ' IDUbicacion and IDAnden are removed.
        SQL = "DELETE FROM UbicacionAnden" & _
                " WHERE IDBodega = " & CStr(IDBodega) & _
                " AND IDUbicacion = " & CStr(IDUbicacion) & _
                " AND IDAnden = " & CStr(IDAnden)


        If (_EsTransaccion) Then
            General.EjecutaDB(SQL, Comando)
        Else
            General.EjecutaDB(SQL)
        End If

        _Err = General.Err
        _ErrorStr = General.ErrorStr
    End Sub
    'Selecciona un registro(s) a la tabla 'UbicacionAnden' en la Base de Datos.
    Private Function _Selecciona() As DataSet
        Dim General As Object = TipoDB("strConnSQL")
        Dim SQL As String

        ' Inner joins drop any link row whose Bodega, Ubicacion or Anden row is absent. The
        ' aliases NombreBodega and NombreAnden are the column names _SeleccionaProceso reads.
        SQL = "SELECT UA.IDBodega, B.Nombre AS NombreBodega, UA.IDUbicacion, U.IDNave, U.IDArea," & _
                  " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY," & _
                  " U.Capacidad, UA.IDAnden, A.Nombre AS NombreAnden" & _
                  " FROM UbicacionAnden AS UA INNER JOIN" & _
                  " Bodega AS B ON UA.IDBodega = B.IDBodega INNER JOIN" & _
                  " Ubicacion AS U ON UA.IDBodega = U.IDBodega AND UA.IDUbicacion = U.IDUbicacion INNER JOIN" & _
                  " Anden AS A ON UA.IDBodega = A.IDBodega AND UA.IDAnden = A.IDAnden"

        'Ordenamiento de las columnas del Grid
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            ' The grid's ordering is used only when both CampoOrdena and TipoOrdena are set. If
            ' either is missing, the default key order below applies.
            SQL += _Ordenamiento()
        Else
            SQL += " ORDER BY UA.IDBodega, UA.IDUbicacion, UA.IDAnden"
        End If

        Dim DS As DataSet
        If (_EsTransaccion) Then
            ' The returned DataSet names its table "UbicacionAnden" whichever overload is used.
            DS = General.SeleccionaDB(SQL, "UbicacionAnden", Comando)
        Else
            DS = General.SeleccionaDB(SQL, "UbicacionAnden")
        End If

        _Err = General.Err
        _ErrorStr = General.ErrorStr
        Return DS
    End Function
    'Arma la clausula ORDER BY con la columna y la direccion del Grid
    Private Function _Ordenamiento() As String
        ' Each comma-separated field and each dot-separated part of it is bracketed, so a grid column
        ' name can only be used as a quoted identifier. Example: "UA.IDBodega, UA.IDAnden" becomes
        ' "[UA].[IDBodega], [UA].[IDAnden]", and "[B].[Nombre]" keeps its brackets and is not
        ' bracketed twice.
        Dim Campos() As String = CStr(CampoOrdena).Split(","c)
        For c As Integer = 0 To Campos.Length - 1
        Dim Partes() As String = Campos(c).Split("."c)
        For i As Integer = 0 To Partes.Length - 1
            Dim Parte As String = Partes(i).Trim()
            ' A part already in brackets is unwrapped and its doubled "]]" turned back into "]"
            ' before it is wrapped again. For example, "[A]]B]" becomes "A]B" and then "[A]]B]"
            ' once more, so applying this twice changes nothing.
            If Parte.Length >= 2 AndAlso Parte.StartsWith("[") AndAlso Parte.EndsWith("]") Then
                Parte = Parte.Substring(1, Parte.Length - 2).Replace("]]", "]")
            End If
            ' Any "]" inside a name is doubled so it stays part of the identifier, for example
            ' "x]y" becomes "[x]]y]".
            Partes(i) = "[" & Parte.Replace("]", "]]") & "]"
        Next
        Campos(c) = String.Join(".", Partes)
        Next
        ' Only a trimmed, case-insensitive "DESC" sorts descending, and any other text sorts
        ' ascending. The direction is appended once after the whole list, so for "UA.IDBodega,
        ' UA.IDAnden" with DESC only IDAnden descends and IDBodega uses SQL's default ascending
        ' order.
        Dim Direccion As String = If(String.Equals(CStr(TipoOrdena).Trim(), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
        Return " ORDER BY " & String.Join(", ", Campos) & " " & Direccion
    End Function
    'Crea la condicion SQL para la transacción respectiva regresa la cadena formateada con la condicion
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim SQL As String

        ' Only SeleccionaXAnden is built here. The callers route SeleccionaLlave to
        ' _SeleccionaLlave instead.
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaXAnden
                SQL = "SELECT UA.IDBodega, B.Nombre AS NombreBodega, UA.IDUbicacion, U.IDNave, U.IDArea," & _
                      " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, " & _
                      " U.Capacidad, UA.IDAnden, A.Nombre AS NombreAnden" & _
                      " FROM UbicacionAnden AS UA INNER JOIN" & _
                      " Bodega AS B ON UA.IDBodega = B.IDBodega INNER JOIN" & _
                      " Ubicacion AS U ON UA.IDBodega = U.IDBodega AND UA.IDUbicacion = U.IDUbicacion INNER JOIN" & _
                      " Anden AS A ON UA.IDBodega = A.IDBodega AND UA.IDAnden = A.IDAnden"

                ' Filters on Bodega and Anden only, so several locations can match. They come back
                ' in IDUbicacion order, which means _SeleccionaProceso takes the lowest
                ' IDUbicacion.
                SQL += " WHERE UA.IDBodega =" & CStr(IDBodega)

                SQL += " AND UA.IDAnden = " & CStr(IDAnden)

                SQL += " ORDER BY UA.IDBodega, UA.IDUbicacion"

        End Select

        Return SQL
    End Function
    'Selecciona un registro(s) a la tabla 'UbicacionAnden' en la Base de Datos.
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim General As Object = TipoDB("strConnSQL")
        Dim SQL As String

        ' The Integer parameter is cast back to the enum. Public Selecciona passes an
        ' OpcionConsulta, which widens to Integer on the way in.
        SQL = _CreaCondicion(CType(OpcionConsulta, OpcionConsulta))

        Dim DS As DataSet
        If (_EsTransaccion) Then
            DS = General.SeleccionaDB(SQL, "UbicacionAnden", Comando)
        Else
            DS = General.SeleccionaDB(SQL, "UbicacionAnden")
        End If

        _Err = General.Err
        _ErrorStr = General.ErrorStr
        Return DS
    End Function
    'Selecciona un registro(s) de la tabla 'UbicacionAnden' por el campo llave en la Base de Datos.
    Private Function _SeleccionaLlave() As DataSet
        Dim General As Object = TipoDB("strConnSQL")
        Dim SQL As String

        ' Same four-table join as the other queries, narrowed by all three key parts.
        SQL = "SELECT UA.IDBodega, B.Nombre AS NombreBodega, UA.IDUbicacion, U.IDNave, U.IDArea"
        SQL += " ,U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UA.IDAnden, "
        SQL += " A.Nombre AS NombreAnden"
        SQL += " FROM UbicacionAnden AS UA INNER JOIN"
        SQL += " Bodega AS B ON UA.IDBodega = B.IDBodega INNER JOIN"
        SQL += " Ubicacion AS U ON UA.IDBodega = U.IDBodega AND UA.IDUbicacion = U.IDUbicacion INNER JOIN"
        SQL += " Anden AS A ON UA.IDBodega = A.IDBodega AND UA.IDAnden = A.IDAnden"
        SQL += " WHERE UA.IDBodega = " & CStr(IDBodega)
        SQL += " AND UA.IDUbicacion = " & CStr(IDUbicacion)
        SQL += " AND UA.IDAnden = " & CStr(IDAnden)

        Dim DS As DataSet
        If (_EsTransaccion) Then
            DS = General.SeleccionaDB(SQL, "UbicacionAnden", Comando)
        Else
            DS = General.SeleccionaDB(SQL, "UbicacionAnden")
        End If

        _Err = General.Err
        _ErrorStr = General.ErrorStr
        Return DS
    End Function
    'Selecciona los registros de la tabla 'UbicacionAnden' realizando una búsqueda en la Base de Datos.
    Private Function _SeleccionaBusca() As DataSet
        Dim General As Object = TipoDB("strConnSQL")
        Dim SQL As String

        SQL = "SELECT  UA.IDBodega, B.Nombre AS NombreBodega, UA.IDUbicacion, "
        SQL += " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, UA.IDAnden, "
        SQL += " A.Nombre AS NombreAnden"
        SQL += " FROM UbicacionAnden AS UA INNER JOIN"
        SQL += " Bodega AS B ON UA.IDBodega = B.IDBodega INNER JOIN"
        SQL += " Ubicacion AS U ON UA.IDBodega = U.IDBodega AND UA.IDUbicacion = U.IDUbicacion INNER JOIN"
        SQL += " Anden AS A ON UA.IDBodega = A.IDBodega AND UA.IDAnden = A.IDAnden"
        ' The always-true condition lets each optional filter below begin with AND.
        SQL += " WHERE 1=1"

        ' Single quotes are doubled so the text stays inside its SQL literal, for example "A'1"
        ' becomes "A''1". Val keeps only the leading number, so "12abc" gives "12" and "abc" gives
        ' "0".
        Dim ValorTexto As String = Replace(CStr(ValorBusca), "'", "''")
        Dim ValorNumero As String = CStr(Val(ValorBusca))

        ' The keys are the same strings _ComboSeleccion returns. An unknown CampoBusca adds no
        ' filter and all joined rows are returned. Name and aisle searches are prefix matches, so
        ' "Nor" finds any name starting with Nor.
        Select Case CampoBusca
            Case "IDBodega"
                SQL = SQL & " AND UA.IDBodega = " & ValorNumero
            Case "Bodega"
                SQL = SQL & " AND B.Nombre LIKE '" & ValorTexto & "%'"
            Case "IDUbicacion"
                SQL = SQL & " AND UA.IDUbicacion = " & ValorNumero
            Case "IDNave"
                SQL = SQL & " AND U.IDNave = " & ValorNumero
            Case "IDArea"
                SQL = SQL & " AND U.IDArea = " & ValorNumero
            Case "IDSector"
                SQL = SQL & " AND U.IDSector = " & ValorNumero
            Case "IDPasillo"
                SQL = SQL & " AND U.IDPasillo LIKE '" & ValorTexto & "%'"
            Case "IDLado"
                SQL = SQL & " AND U.IDLado = " & ValorNumero
            Case "PosX"
                SQL = SQL & " AND U.PosX = " & ValorNumero
            Case "PosY"
                SQL = SQL & " AND U.Posy = " & ValorNumero
            Case "IDAnden"
                SQL = SQL & " AND UA.IDAnden = " & ValorNumero
            Case "Anden"
                SQL = SQL & " AND A.Nombre LIKE '" & ValorTexto & "%'"
        End Select

        'Ordenamiento de las columnas del Grid
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            SQL += _Ordenamiento()
        Else
            SQL += " ORDER BY UA.IDBodega, UA.IDUbicacion, UA.IDAnden"
        End If

        Dim DS As DataSet
        If (_EsTransaccion) Then
            DS = General.SeleccionaDB(SQL, "UbicacionAnden", Comando)
        Else
            DS = General.SeleccionaDB(SQL, "UbicacionAnden")
        End If

        _Err = General.Err
        _ErrorStr = General.ErrorStr
        Return DS
    End Function
    'Ejecuta procesos "SeleccionaXXXX" y llena los campos de la entidad
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim DS As DataSet
        Dim DT As DataTable

        ' Both options fill DS. An empty result is not an error at this stage.
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaLlave
                DS = _SeleccionaLlave()
            Case OpcionConsulta.SeleccionaXAnden
                DS = _Selecciona(OpcionConsulta)
        End Select

        ' Only the first row is used. The key properties are overwritten too, so after
        ' SeleccionaXAnden IDUbicacion holds the location that was found.
        If Not _Err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' Each selected column must hold a value, because these conversions do not accept
                ' DBNull.
                IDBodega = CInt(DT.Rows(0).Item("IDBodega"))
                _NombreBodega = CStr(DT.Rows(0).Item("NombreBodega"))
                IDUbicacion = CLng(DT.Rows(0).Item("IDUbicacion"))
                _IDNave = CInt(DT.Rows(0).Item("IDNave"))
                _IDArea = CInt(DT.Rows(0).Item("IDArea"))
                _IDSector = CInt(DT.Rows(0).Item("IDSector"))
                _IDPasillo = CStr(DT.Rows(0).Item("IDPasillo"))
                _IDLado = CInt(DT.Rows(0).Item("IDLado"))
                _PosX = CInt(DT.Rows(0).Item("PosX"))
                _PosY = CInt(DT.Rows(0).Item("PosY"))
                _Capacidad = CInt(DT.Rows(0).Item("Capacidad"))
                IDAnden = CInt(DT.Rows(0).Item("IDAnden"))
                _NombreAnden = CStr(DT.Rows(0).Item("NombreAnden"))
            Else
                ' Finding no row counts as an error. The message lists the key values that were
                ' searched, and which values appear depends on the option.
                _Err = True
                Select Case OpcionConsulta
                    Case OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad UbicacionAnden para el IDBodega " & IDBodega.ToString & " IDUbicacion " & IDUbicacion.ToString & " IDAnden " & IDAnden.ToString
                    Case OpcionConsulta.SeleccionaXAnden
                        _ErrorStr = "Falta información en la entidad UbicacionAnden para el IDBodega " & IDBodega.ToString & " IDAnden " & IDAnden.ToString
                End Select
            End If
        End If
        ' The DataSet and table are released on every path, once the fields have been copied or
        ' the error recorded.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub
    'Busca los registros de la tabla 'UbicacionAnden' segun los parametros pasados, para desplegarlos en el Grid.
    Private Function _SeleccionaBuscaGeneral() As DataSet
        ' Only nonzero key properties become filters. For example, IDBodega 3 with the others at 0
        ' returns every link in warehouse 3, and all three at 0 return the whole table.
        Dim General As Object = TipoDB("strConnSQL")
        Dim SQL As String

        SQL = "SELECT UA.IDBodega, B.Nombre AS NombreBodega, UA.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, "
        SQL += " U.Capacidad, UA.IDAnden, A.Nombre AS NombreAnden"
        SQL += " FROM UbicacionAnden AS UA INNER JOIN"
        SQL += " Bodega AS B ON UA.IDBodega = B.IDBodega INNER JOIN"
        SQL += " Ubicacion AS U ON UA.IDBodega = U.IDBodega AND UA.IDUbicacion = U.IDUbicacion INNER JOIN"
        SQL += " Anden AS A ON UA.IDBodega = A.IDBodega AND UA.IDAnden = A.IDAnden"
        SQL += " WHERE 1=1"

        If IDBodega <> 0 Then
            SQL = SQL & " AND UA.IDBodega = " & CStr(IDBodega)
        End If
        If IDUbicacion <> 0 Then
            SQL = SQL & " AND UA.IDUbicacion = " & CStr(IDUbicacion)
        End If
        If IDAnden <> 0 Then
            SQL = SQL & " AND UA.IDAnden = " & CStr(IDAnden)
        End If

        'Ordenamiento de las columnas del Grid
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then
            SQL += _Ordenamiento()
        Else
            SQL += " ORDER BY UA.IDBodega, UA.IDUbicacion, UA.IDAnden"
        End If

        Dim DS As DataSet
        If (_EsTransaccion) Then
            DS = General.SeleccionaDB(SQL, "UbicacionAnden", Comando)
        Else
            DS = General.SeleccionaDB(SQL, "UbicacionAnden")
        End If

        _Err = General.Err
        _ErrorStr = General.ErrorStr
        Return DS
    End Function
    'Realiza la selección de las columnas que serán visibles para los combos de búsqueda
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Maps a TipoBusqueda number to the text key _SeleccionaBusca switches on, so 0 gives
        ' "IDBodega" and 11 gives "Anden". A number outside 0 to 11 returns Nothing.
        Dim SQL As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                SQL = "IDBodega"
            Case TipoBusqueda.Bodega
                SQL = "Bodega"
            Case TipoBusqueda.IDUbicacion
                SQL = "IDUbicacion"
            Case TipoBusqueda.IDNave
                SQL = "IDNave"
            Case TipoBusqueda.IDArea
                SQL = "IDArea"
            Case TipoBusqueda.IDSector
                SQL = "IDSector"
            Case TipoBusqueda.IDPasillo
                SQL = "IDPasillo"
            Case TipoBusqueda.IDLado
                SQL = "IDLado"
            Case TipoBusqueda.PosX
                SQL = "PosX"
            Case TipoBusqueda.PosY
                SQL = "PosY"
            Case TipoBusqueda.IDAnden
                SQL = "IDAnden"
            Case TipoBusqueda.Anden
                SQL = "Anden"
        End Select
        Return SQL
    End Function
    'Crea la condicion SQL para la transacción respectiva regresa la cadena formateada con la condicion
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim SQL As String

        ' CuentaPorLlave tests one exact link. CuentaPorUbicacion counts the Andenes linked to a
        ' location, so IDBodega 3 with IDUbicacion 1205 counts every Anden tied to that location.
        ' CuentaPorAnden counts the locations linked to an Anden.
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                SQL = "SELECT Count(*) AS nRegistros"
                SQL += " FROM UbicacionAnden"
                SQL += " WHERE IDBodega = " & CStr(IDBodega)
                SQL += " AND IDUbicacion = " & CStr(IDUbicacion)
                SQL += " AND IDAnden = " & CStr(IDAnden)
            Case OpcionCuenta.CuentaPorUbicacion
                SQL = "SELECT Count(*) AS nRegistros"
                SQL += " FROM UbicacionAnden"
                SQL += " WHERE IDBodega = " & CStr(IDBodega)
                SQL += " AND IDUbicacion = " & CStr(IDUbicacion)
            Case OpcionCuenta.CuentaPorAnden
                SQL = "SELECT Count(*) AS nRegistros"
                SQL += " FROM UbicacionAnden"
                SQL += " WHERE IDBodega = " & CStr(IDBodega)
                SQL += " AND IDAnden = " & CStr(IDAnden)
        End Select

        Return SQL
    End Function
    'Obtiene el numero de registros que cumplen con la condicion
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim General As Object
        Dim Cuenta As Integer = 0

        General = TipoDB("strConnSQL")

        Dim SQL As String
        ' SQL starts as Nothing, and concatenating with Nothing yields just the built condition
        ' text.
        SQL += _CreaCuentaCondicion(OpcionCuenta)

        Dim DS As DataSet
        Dim DT As DataTable
        If (_EsTransaccion) Then
            DS = General.SeleccionaDB(SQL, "UbicacionAnden", Comando)
        Else
            DS = General.SeleccionaDB(SQL, "UbicacionAnden")
        End If

        ' _Err and _ErrorStr are copied from the connection after every count.
        _Err = General.Err
        _ErrorStr = General.ErrorStr
        ' The result table is read only when the connection reports no error. Otherwise the count
        ' stays 0.
        If Not General.err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' A null nRegistros yields Nothing, which becomes 0 in the Integer Cuenta.
                Cuenta = IIf(DT.Rows(0).IsNull("nRegistros"), Nothing, DT.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = General.Err
            _ErrorStr = General.ErrorStr
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        ' The Integer count widens to Double on return. 0 comes back both for no matches and for a
        ' failed query, so check _Err to tell them apart.
        Return Cuenta
    End Function

    ''' <summary>
    ''' The public members below only delegate to the private implementations.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    ''' <summary>
    ''' SeleccionaLlave is sent to _SeleccionaLlave here because _CreaCondicion builds SQL only for
    ''' SeleccionaXAnden.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        If OpcionConsulta = OpcionConsulta.SeleccionaLlave Then Return _SeleccionaLlave()
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' The comma-separated list names the same twelve search keys, in the same order as
    ''' TipoBusqueda. It goes to the inherited _ComboBusqueda along with the dropdown passed ByRef.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosX, PosY, IDAnden, Anden", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region


#Region " OPCIONES PARA TRANSACCIONES "
    ''' <summary>
    ''' SeleccionaLlave is 0 and SeleccionaXAnden is 1. These numbers matter because _Selecciona
    ''' receives the option as an Integer.
    ''' </summary>
    Public Enum OpcionConsulta
        SeleccionaLlave = 0
        SeleccionaXAnden
    End Enum
    ''' <summary>
    ''' Numbered from 0 in the order shown. Each value picks one WHERE clause in
    ''' _CreaCuentaCondicion.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorUbicacion
        CuentaPorAnden
    End Enum
#End Region

#Region " OPCIONES PARA EL COMBO DE BUSQUEDA "
    ''' <summary>
    ''' Values run from 0 to 11 in declaration order, and _ComboSeleccion relies on that numbering
    ''' to turn an integer into its text key.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDUbicacion
        IDNave
        IDArea
        IDSector
        IDPasillo
        IDLado
        PosX
        PosY
        IDAnden
        Anden
    End Enum
#End Region

End Class
