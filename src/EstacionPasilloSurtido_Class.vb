' Reads and writes rows of the EstacionPasilloSurtido table, which ties a warehouse station to a
' location and to a company's product, and joins them with Bodega, Estacion, Ubicacion, Compania
' and Producto. The caller sets the key properties, then calls Agrega, Elimina or a Selecciona
' method; each builds an SQL string and passes it to the object returned by TipoDB("strConnSQL"),
' using Comando when one has been assigned. After every database call that object's Err and
' ErrorStr are copied into _Err and _ErrorStr, which the caller must check. SeleccionaProceso
' loads one row into this object's fields instead of returning a DataSet. The search methods are
' driven by CampoBusca, ValorBusca, CampoOrdena and TipoOrdena, and ComboBusqueda and
' ComboSeleccion convert between a search-list position and a CampoBusca name.
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions
Public Class EstacionPasilloSurtido_Class
	Inherits EntidadGenerica_Class

	'Operaciones que soporta el Business Component.
	Public Enum OpcionConsulta As Integer
		''' <summary>
		''' The numeric values are passed as an Integer to _Selecciona(Integer) and to
		''' _SeleccionaProceso, so they must stay stable.
		''' </summary>
		SeleccionaLlave = 0
		SeleccionaXEstacion = 1
	End Enum

	'Tipos de Busqueda que soporta el Business Component
	Private Enum TipoBusqueda As Integer
        ''' <summary>
        ''' Values 0 to 15 are list positions. They must keep the same order as the name list in
        ''' ComboBusqueda, because _ComboSeleccion maps a position back to a name by using these
        ''' values.
        ''' </summary>
        IDBodega = 0
        Bodega = 1
		IDEstacion = 2
        Estacion = 3
        IDUbicacion = 4
        IDNave = 5
        IDArea = 6
        IDSector = 7
        IDPasillo = 8
        IDLado = 9
        PosX = 10
        PosY = 11
        IDCompania = 12
        Compania = 13
        IDProducto = 14
        Producto = 15
    End Enum

	'Objetos de Campos (para complemntar la tabla).
	Private _Comando As Object
	''' <summary>
	''' Set to True only by the Comando setter and never set back to False in this class, so after
	''' Comando is assigned, all later calls go through the three-argument EjecutaDB/SeleccionaDB
	''' forms.
	''' </summary>
	Private _EsTransaccion As Boolean = False
    Private _IDBodega As Integer
    Private _IDEstacion As Integer
    Private _IDUbicacion As Long
    Private _IDCompania As Integer
    Private _IDProducto As String

    Private _NombreBodega As String
    Private _NombreEstacion As String

    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer
    ''' <summary>
    ''' Capacidad and the location fields above it are filled only by _SeleccionaProceso from the
    ''' Ubicacion join, which is why they have no setters.
    ''' </summary>
    Private _Capacidad As Integer

    Private _NombreCompania As String
    Private _NombreProducto As String

    'Atributos de la Tabla EstacionPasilloSurtido
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning Comando is what switches the object into transaction mode. Assigning
            ' Nothing still leaves _EsTransaccion True.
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

    Public Property IDEstacion() As Integer
        Get
            Return _IDEstacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstacion = Value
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


    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As Integer
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As Integer)
            _IDProducto = Value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreEstacion() As String
        Get
            Return _NombreEstacion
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

    Private Sub _Agrega()
        Dim Consulta As String
        Dim Err As Object
        ' TipoDB returns a late-bound object, so EjecutaDB, Err and ErrorStr are resolved at run
        ' time and a wrong name fails only when the code runs.
        Err = TipoDB("strConnSQL")

        ' The values are inserted as unquoted literals, so all five must be numeric for the
        ' statement to be valid. For example, keys 1, 2, 300, 4, 55 give VALUES (1,2,300,4,55).
        Consulta = "INSERT INTO EstacionPasilloSurtido(IDBodega, IDEstacion, IDUbicacion, IDCompania, IDProducto)" & _
                    " VALUES (" & IDBodega.ToString & "," & IDEstacion.ToString & "," & IDUbicacion.ToString & "," & _
                        IDCompania.ToString & "," & IDProducto & ")"
        ' With a command, the insert becomes part of the caller's transaction. Without one,
        ' EjecutaDB runs it by itself.
        If _EsTransaccion = True Then
            Err.EjecutaDB(Consulta, Comando)
        Else
            Err.EjecutaDB(Consulta)
        End If
		' These are copied after the call whether it succeeded or failed, so they always describe
		' the most recent operation.
		_Err = Err.Err
		_ErrorStr = Err.ErrorStr
    End Sub


    Private Sub _Elimina()
        Dim Consulta As String
        Dim Err As Object
        Err = TipoDB("strConnSQL")

        ' Deletes only the row that matches all five key columns. Keys left at zero match only
        ' rows stored with zero.
        Consulta = "DELETE FROM EstacionPasilloSurtido" & _
                    " WHERE IDBodega = " & IDBodega.ToString & _
                    " AND IDEstacion = " & IDEstacion.ToString & _
                    " AND IDUbicacion = " & IDUbicacion.ToString & _
                    " AND IDCompania = " & IDCompania.ToString & _
                    " AND IDProducto = " & IDProducto
        If _EsTransaccion = True Then
            Err.EjecutaDB(Consulta, Comando)
        Else
            Err.EjecutaDB(Consulta)
        End If
		_Err = Err.Err
		_ErrorStr = Err.ErrorStr
    End Sub


    'Selecciona y Regresa los datos de una DB
    Private Function _Selecciona() As DataSet
        Dim Consulta As String
        Dim DS As DataSet
        Dim Err As Object
        Err = TipoDB("strConnSQL")

        ' Comma joins with WHERE equalities act as an inner join. A row whose Bodega, Estacion,
        ' Ubicacion, Compania or Producto has no match is left out. Producto is matched on both
        ' IDCompania and IDProducto.
        Consulta = "SELECT EPS.IDBodega, B.Nombre NombreBodega, EPS.IDEstacion, E.Nombre NombreEstacion," & _
                   " EPS.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado," & _
                   " U.PosX, U.PosY, U.Capacidad, EPS.IDCompania, C.Nombre NombreCompania," & _
                   " EPS.IDProducto, P.Nombre NombreProducto" & _
                   " FROM EstacionPasilloSurtido EPS, Bodega B, Estacion E, Ubicacion U, Compania C, Producto P" & _
                   " WHERE EPS.IDBodega = B.IDBodega" & _
                   " AND EPS.IDBodega = E.IDBodega" & _
                   " AND EPS.IDEstacion = E.IDEstacion" & _
                   " AND EPS.IDBodega = U.IDBodega" & _
                   " AND EPS.IDUbicacion = U.IDUbicacion" & _
                   " AND EPS.IDCompania = C.IDCompania" & _
                   " AND EPS.IDCompania = P.IDCompania" & _
                   " AND EPS.IDProducto = P.IDProducto"

        ' The caller's ordering is used only when both CampoOrdena and TipoOrdena are non-empty
        ' and _OrdenValido accepts them. An empty string counts as Nothing here, so "" falls back
        ' to the key order.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing AndAlso _OrdenValido() Then
            Consulta = Consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            Consulta = Consulta & " ORDER BY EPS.IDBodega, EPS.IDEstacion, EPS.IDUbicacion, EPS.IDCompania, EPS.IDProducto"
        End If

        If _EsTransaccion = True Then
            ' The second argument names the table inside the returned DataSet. Callers such as
            ' _SeleccionaProceso read it as Tables(0).
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido", Comando)
        Else
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido")
        End If
		_Err = Err.Err
		_ErrorStr = Err.ErrorStr

        Return DS
    End Function


    ''' <summary>
    ''' Returns a complete SELECT, not only a condition. SeleccionaXEstacion is the only case
    ''' handled, and any other value leaves Consulta at Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim Consulta As String

        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaXEstacion
                Consulta = "SELECT EPS.IDBodega, B.Nombre NombreBodega, EPS.IDEstacion, E.Nombre NombreEstacion," & _
                           " EPS.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado," & _
                           " U.PosX, U.PosY, U.Capacidad, EPS.IDCompania, C.Nombre NombreCompania," & _
                           " EPS.IDProducto, P.Nombre NombreProducto" & _
                           " FROM EstacionPasilloSurtido EPS, Bodega B, Estacion E, Ubicacion U, Compania C, Producto P" & _
                           " WHERE EPS.IDBodega = B.IDBodega" & _
                           " AND EPS.IDBodega = E.IDBodega" & _
                           " AND EPS.IDEstacion = E.IDEstacion" & _
                           " AND EPS.IDBodega = U.IDBodega" & _
                           " AND EPS.IDUbicacion = U.IDUbicacion" & _
                           " AND EPS.IDCompania = C.IDCompania" & _
                           " AND EPS.IDCompania = P.IDCompania" & _
                           " AND EPS.IDProducto = P.IDProducto" & _
                           " AND EPS.IDBodega =" & IDBodega.ToString & _
                           " AND EPS.IDEstacion = " & IDEstacion.ToString & _
                           " ORDER BY EPS.IDBodega, EPS.IDUbicacion"
        End Select

        Return Consulta
    End Function


    ''' <summary>
    ''' Overload that takes the OpcionConsulta value as an Integer. The public
    ''' Selecciona(OpcionConsulta) resolves here because the parameterless overload does not fit.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim Consulta As String
        Dim DS As DataSet
        Dim Err As Object
        Err = TipoDB("strConnSQL")

        ' The Integer is converted back to OpcionConsulta when it is passed. The query text comes
        ' entirely from _CreaCondicion.
        Consulta = _CreaCondicion(OpcionConsulta)

        If _EsTransaccion = True Then
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido", Comando)
        Else
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido")
        End If
		_Err = Err.Err
		_ErrorStr = Err.ErrorStr

        Return DS
    End Function


    'Selecciona y Regresa los datos de una DB
    ''' <summary>
    ''' Selecciona por llave primaria
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Consulta As String
        Dim DS As DataSet
        Dim Err As Object
        Err = TipoDB("strConnSQL")

        Consulta = "SELECT EPS.IDBodega, B.Nombre NombreBodega, EPS.IDEstacion, E.Nombre NombreEstacion," & _
                   " EPS.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado," & _
                   " U.PosX, U.PosY, U.Capacidad, EPS.IDCompania, C.Nombre NombreCompania," & _
                   " EPS.IDProducto, P.Nombre NombreProducto" & _
                   " FROM EstacionPasilloSurtido EPS, Bodega B, Estacion E, Ubicacion U, Compania C, Producto P" & _
                   " WHERE EPS.IDBodega = B.IDBodega" & _
                   " AND EPS.IDBodega = E.IDBodega" & _
                   " AND EPS.IDEstacion = E.IDEstacion" & _
                   " AND EPS.IDBodega = U.IDBodega" & _
                   " AND EPS.IDUbicacion = U.IDUbicacion" & _
                   " AND EPS.IDCompania = C.IDCompania" & _
                   " AND EPS.IDCompania = P.IDCompania" & _
                   " AND EPS.IDProducto = P.IDProducto" & _
                   " AND EPS.IDBodega = " & IDBodega.ToString & _
                   " AND EPS.IDEstacion = " & IDEstacion.ToString & _
                   " AND EPS.IDUbicacion = " & IDUbicacion.ToString & _
                   " AND EPS.IDCompania = " & IDCompania.ToString & _
                   " AND EPS.IDProducto = " & IDProducto

        ' This uses the same transaction switch as the other queries, so a lookup made inside a
        ' transaction can see rows that have not been committed yet.
        If _EsTransaccion = True Then
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido", Comando)
        Else
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido")
        End If
		_Err = Err.Err
		_ErrorStr = Err.ErrorStr

        Return DS
    End Function


    'Selecciona y Regresa los datos buscandolos en un campo especìfico de una DB
    ''' <summary>
    ''' Selecciona y Regresa los datos buscandolos en un campo especìfico de una DB
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim Consulta As String
        Dim DS As DataSet
        Dim Err As Object
        Err = TipoDB("strConnSQL")

        'Inicia la construcción de la Consulta
        Consulta = "SELECT EPS.IDBodega, B.Nombre NombreBodega, EPS.IDEstacion, E.Nombre NombreEstacion," & _
                   " EPS.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado," & _
                   " U.PosX, U.PosY, U.Capacidad, EPS.IDCompania, C.Nombre NombreCompania," & _
                   " EPS.IDProducto, P.Nombre NombreProducto" & _
                   " FROM EstacionPasilloSurtido EPS, Bodega B, Estacion E, Ubicacion U, Compania C, Producto P" & _
                   " WHERE EPS.IDBodega = B.IDBodega" & _
                   " AND EPS.IDBodega = E.IDBodega" & _
                   " AND EPS.IDEstacion = E.IDEstacion" & _
                   " AND EPS.IDBodega = U.IDBodega" & _
                   " AND EPS.IDUbicacion = U.IDUbicacion" & _
                   " AND EPS.IDCompania = C.IDCompania" & _
                   " AND EPS.IDCompania = P.IDCompania" & _
                   " AND EPS.IDProducto = P.IDProducto"

        ' ID and position fields are compared with a quoted literal for equality. Name fields,
        ' IDPasillo and IDProducto use a prefix LIKE: for example, CampoBusca "Bodega" with
        ' ValorBusca "Cen" adds B.Nombre LIKE 'Cen%'.
        Select Case CampoBusca
            Case "IDBodega" : Consulta = Consulta & " AND EPS.IDBodega = '" & _TextoSeguro(ValorBusca) & "'"
            Case "Bodega" : Consulta = Consulta & " AND B.Nombre LIKE '" & _TextoSeguro(ValorBusca) & "%'"
            Case "IDEstacion" : Consulta = Consulta & " AND EPS.IDEstacion = '" & _TextoSeguro(ValorBusca) & "'"
            Case "Estacion" : Consulta = Consulta & " AND E.Nombre LIKE '" & _TextoSeguro(ValorBusca) & "%'"
            Case "IDUbicacion" : Consulta = Consulta & " AND EPS.IDUbicacion = '" & _TextoSeguro(ValorBusca) & "'"
            Case "IDNave" : Consulta = Consulta & " AND U.IDNave = '" & _TextoSeguro(ValorBusca) & "'"
            Case "IDArea" : Consulta = Consulta & " AND U.IDArea = '" & _TextoSeguro(ValorBusca) & "'"
            Case "IDSector" : Consulta = Consulta & " AND U.IDSector = '" & _TextoSeguro(ValorBusca) & "'"
            Case "IDPasillo" : Consulta = Consulta & " AND U.IDPasillo LIKE '" & _TextoSeguro(ValorBusca) & "%'"
            Case "IDLado" : Consulta = Consulta & " AND U.IDLado = '" & _TextoSeguro(ValorBusca) & "'"
            Case "PosX" : Consulta = Consulta & " AND U.PosX = '" & _TextoSeguro(ValorBusca) & "'"
            Case "PosY" : Consulta = Consulta & " AND U.Posy = '" & _TextoSeguro(ValorBusca) & "'"
            Case "IDCompania" : Consulta = Consulta & " AND EPS.IDCompania = '" & _TextoSeguro(ValorBusca) & "'"
            Case "Compania" : Consulta = Consulta & " AND C.Nombre LIKE '" & _TextoSeguro(ValorBusca) & "%'"
            Case "IDProducto" : Consulta = Consulta & " AND EPS.IDProducto  LIKE '" & _TextoSeguro(ValorBusca) & "%'"
            Case "Producto" : Consulta = Consulta & " AND P.Nombre LIKE '" & _TextoSeguro(ValorBusca) & "%'"
        End Select

        ' This applies the same ordering rule as _Selecciona, so an invalid CampoOrdena such as
        ' "Nombre;X" quietly falls back to the key order.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing AndAlso _OrdenValido() Then
            Consulta = Consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            Consulta = Consulta & " ORDER BY EPS.IDBodega, EPS.IDEstacion, EPS.IDUbicacion, EPS.IDCompania, EPS.IDProducto"
        End If

        If _EsTransaccion = True Then
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido", Comando)
        Else
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido")
        End If
		_Err = Err.Err
		_ErrorStr = Err.ErrorStr

        Return DS
    End Function


    ''' <summary>
    ''' Runs the chosen query and copies its first row into the properties and private fields. With
    ''' no rows, it marks an error instead.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim DS As DataSet
        Dim DR As DataTable

        Select Case OpcionConsulta
            ' The two cases call different query builders: the full five-key lookup, or the
            ' station lookup through _Selecciona(Integer).
            Case Is = OpcionConsulta.SeleccionaLlave : DS = _SeleccionaLlave()
            Case OpcionConsulta.SeleccionaXEstacion : DS = _Selecciona(OpcionConsulta)
        End Select

        ' Fields are loaded only when the query reported no error. On an error they keep their
        ' earlier values.
        If _Err = False Then
            DR = DS.Tables(0)
            ' Only the first row is used. With SeleccionaXEstacion that is the first row in
            ' IDUbicacion order, and any further rows are ignored.
            If DR.Rows.Count > 0 Then

                ' Key columns go through the public setters, and the read-only values go straight
                ' into the private fields. Any NULL column would make CType throw, so every joined
                ' column must hold a value.
                IDBodega = CType(DR.Rows(0).Item("IDBodega"), Integer)
                _NombreBodega = CType(DR.Rows(0).Item("NombreBodega"), String)
                IDEstacion = CType(DR.Rows(0).Item("IDEstacion"), Integer)
                _NombreEstacion = CType(DR.Rows(0).Item("NombreEstacion"), String)
                IDUbicacion = CType(DR.Rows(0).Item("IDUbicacion"), Long)

                _IDNave = CType(DR.Rows(0).Item("IDNave"), Integer)
                _IDArea = CType(DR.Rows(0).Item("IDArea"), Integer)
                _IDSector = CType(DR.Rows(0).Item("IDSector"), Integer)
                _IDPasillo = CType(DR.Rows(0).Item("IDPasillo"), String)
                _IDLado = CType(DR.Rows(0).Item("IDLado"), Integer)
                _PosX = CType(DR.Rows(0).Item("PosX"), Integer)
                _PosY = CType(DR.Rows(0).Item("PosY"), Integer)
                _Capacidad = CType(DR.Rows(0).Item("Capacidad"), Integer)

                ' DataTable column lookup falls back to a case-insensitive match, so "IDcompania"
                ' and "idproducto" still find the IDCompania and IDProducto columns.
                IDCompania = CType(DR.Rows(0).Item("IDcompania"), Integer)
                _NombreCompania = CType(DR.Rows(0).Item("NombreCompania"), String)
                IDProducto = CType(DR.Rows(0).Item("idproducto"), Integer)
                _NombreProducto = CType(DR.Rows(0).Item("NombreProducto"), String)
            Else
                ' An empty result is reported as an error, and the message lists the keys that
                ' were searched. For example, IDBodega 3 with IDEstacion 7 under
                ' SeleccionaXEstacion reports "...para el IDBodega 3 IDEstacion 7".
                _Err = True

                Select Case OpcionConsulta
                    Case Is = OpcionConsulta.SeleccionaLlave : _ErrorStr = "Falta información en la entidad EstacionPasilloSurtido para el IDBodega " & IDBodega.ToString & " IDEstacion " & IDEstacion.ToString & " IDUbicacion " & IDUbicacion.ToString & " IDCompania " & IDCompania.ToString & " IDProducto " & IDProducto
                    Case OpcionConsulta.SeleccionaXEstacion : _ErrorStr = "Falta información en la entidad EstacionPasilloSurtido para el IDBodega " & IDBodega.ToString & " IDEstacion " & IDEstacion.ToString

                End Select

            End If
        End If

        ' The DataSet and table are released here, because the data has already been copied into
        ' fields and nothing is returned.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DR Is Nothing Then
            DR.Dispose()
            DR = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Selecciona y Regresa los datos buscandolos en un campo especìfico de una DB
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Consulta As String
        Dim DS As DataSet
        Dim Err As Object
        Err = TipoDB("strConnSQL")

        'Inicia la construcción de la Consulta
        Consulta = "SELECT EPS.IDBodega, B.Nombre NombreBodega, EPS.IDEstacion, E.Nombre NombreEstacion," & _
                    " EPS.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado," & _
                    " U.PosX, U.PosY, U.Capacidad" & _
                    " FROM EstacionPasilloSurtido EPS, Bodega B, Estacion E, Ubicacion U" & _
                    " WHERE EPS.IDBodega = B.IDBodega" & _
                    " AND EPS.IDBodega = E.IDBodega" & _
                    " AND EPS.IDEstacion = E.IDEstacion" & _
                    " AND EPS.IDBodega = U.IDBodega" & _
                    " AND EPS.IDUbicacion = U.IDUbicacion"

        ' For example, IDBodega 3 with IDEstacion and IDUbicacion at 0 adds only " AND
        ' EPS.IDBodega = 3" and lists every station and location in warehouse 3.
        If IDBodega <> Nothing Then
            Consulta = Consulta & " AND EPS.IDBodega = " & IDBodega.ToString
        End If
        If IDEstacion <> Nothing Then
            Consulta = Consulta & " AND EPS.IDEstacion = " & IDEstacion.ToString
        End If
        If IDUbicacion <> Nothing Then
            Consulta = Consulta & " AND EPS.IDUbicacion = " & IDUbicacion.ToString
        End If

        If CampoOrdena <> Nothing And TipoOrdena <> Nothing AndAlso _OrdenValido() Then
            Consulta = Consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Else
            ' The default order here is warehouse, then location, then station. This differs from
            ' the key order used by the other searches.
            Consulta = Consulta & " ORDER BY EPS.IDBodega, EPS.IDUbicacion, EPS.IDEstacion"
        End If

        If _EsTransaccion = True Then
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido", Comando)
        Else
            DS = Err.SeleccionaDB(Consulta, "EstacionPasilloSurtido")
        End If
        _Err = Err.Err
        _ErrorStr = Err.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Regresa el valor de la Base de Datos segun el combo de selección
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega : Return "IDBodega"
            Case TipoBusqueda.Bodega : Return "Bodega"
            Case TipoBusqueda.IDEstacion : Return "IDEstacion"
            Case TipoBusqueda.Estacion : Return "Estacion"
            Case TipoBusqueda.IDUbicacion : Return "IDUbicacion"
            Case TipoBusqueda.IDNave : Return "IDNave"
            Case TipoBusqueda.IDArea : Return "IDArea"
            Case TipoBusqueda.IDSector : Return "IDSector"
            Case TipoBusqueda.IDPasillo : Return "IDPasillo"
            Case TipoBusqueda.IDLado : Return "IDLado"
            Case TipoBusqueda.PosX : Return "PosX"
            Case TipoBusqueda.PosY : Return "PosY"
            Case TipoBusqueda.IDCompania : Return "IDCompania"
            Case TipoBusqueda.Compania : Return "Compania"
            Case TipoBusqueda.IDProducto : Return "IDProducto"
            Case TipoBusqueda.Producto : Return "Producto"
        End Select
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside the quoted SQL literal. For example,
    ''' Pa'sillo becomes Pa''sillo, and the database reads it back as one quote.
    ''' </summary>
    Private Function _TextoSeguro(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    Private Function _OrdenValido() As Boolean
        ' CampoOrdena may contain only word characters, dots, commas and spaces, so "B.Nombre,
        ' EPS.IDEstacion" passes. TipoOrdena must be exactly ASC or DESC in any letter case. If()
        ' turns Nothing into "", which fails both patterns because they need at least one
        ' character.
        Return Regex.IsMatch(If(CampoOrdena, ""), "^[\w\., ]+$") And Regex.IsMatch(If(TipoOrdena, ""), "^(ASC|DESC)$", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' The public members only forward to the private implementations. Callers set the properties
    ''' first, because every query reads them when it runs.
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
    Public Function Selecciona(ByVal OpcionConsulta As EstacionPasilloSurtido_Class.OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    ''' <summary>
    ''' Callers should read _Err after this call, because an empty result sets it to True without
    ''' throwing.
    ''' </summary>
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As EstacionPasilloSurtido_Class.OpcionConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub
    ''' <summary>
    ''' Set to 0 any key that should not filter before calling this, because a leftover value from
    ''' an earlier SeleccionaProceso call would narrow the results.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names appear in the same order as the TipoBusqueda values 0 to 15, which is the
        ' order ComboSeleccion maps positions back from. Adding or reordering a name means
        ' updating both.
        _ComboBusqueda("IDBodega, Bodega, IDEstacion, Estacion, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosX, PosY, IDCompania, Compania, IDProducto, Producto", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
End Class
