' Builds the SQL that searches conjuntos and counts or totals them by key, location, product,
' container, income document and task, and resets or copies the instance's fields. Every builder
' reads its filters from the instance's properties, so callers set those first; in the search,
' zero and Nothing mean no filter. Only _SeleccionaBuscaGeneral2 runs its SQL, through the object
' from TipoDB, using the same transaction-then-connection choice as the rest of the class. The
' count and total builders return text whose one result column is named nRegistros, while
' _CreaAgrupadoCuentaConjuntos returns only a GROUP BY fragment. Quoted text values pass through
' _Cadena.
#Region "Imports"

Imports System.Web
Imports System.Configuration
Imports System.Web.UI.WebControls

#End Region

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class

    Implements IDisposable

#Region "Declaraciones de Variables"

#End Region

#Region "Metodos Generador"

    ''' <summary>
    ''' Runs a general search over Conjunto joined to Producto and Bodega. Ubicacion and Destino are
    ''' left outer joins, so conjuntos without a matching location or destination still appear, with
    ''' NULL in those columns. The DataSet is returned even when the query failed, so callers must
    ''' check _Err.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral2(ByVal bSeguridad As Boolean) As DataSet

        Dim DB As Object
        Dim StrSql As String
        Dim ds As DataSet

        DB = TipoDB("strConnSQL")

        CadenaOuter()

        StrSql = "SELECT IDConjunto, C.IDBodega, B.Nombre as NombreBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso," _
                    & " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida," _
                    & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad," _
                    & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto," _
                    & " C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion" _
                    & " FROM Producto P(NOLOCK),Bodega B(NOLOCK), Conjunto C(NOLOCK) " _
                    & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion " _
                    & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino " _
                    & " WHERE C.IDCompania = P.IDCompania" _
                    & " AND C.IDProducto = P.IDProducto" _
                    & " AND C.IDBodega = B.IDBodega"


        ' With bSeguridad, results are limited to IDCompania and to warehouses linked to IDUsuario
        ' in UsuarioBodegaCompania. The company filter here is always applied, while the unsecured
        ' branch skips it when IDCompania is 0.
        If bSeguridad Then

            StrSql = StrSql & " AND C.IDCompania = " & Me.IDCompania.ToString
            StrSql = StrSql & " AND C.IDBodega  IN (SELECT IDBodega FROM UsuarioBodegaCompania"
            StrSql = StrSql & " WHERE IDCompania = " & Me.IDCompania.ToString
            StrSql = StrSql & " AND IDUsuario = '" & _Cadena(Me.IDUsuario) & "')"
            If Me.IDBodega <> 0 Then StrSql = StrSql & " AND C.IDBodega = " & Me.IDBodega.ToString

        Else

            If Me.IDCompania <> 0 Then StrSql = StrSql & " AND C.IDCompania = " & Me.IDCompania.ToString
            If Me.IDBodega <> 0 Then StrSql = StrSql & " AND C.IDBodega = " & Me.IDBodega.ToString

        End If

        If Me.IDConjunto <> Nothing Then StrSql = StrSql & " AND IDConjunto IN ('" & _Cadena(Me.IDConjunto) & "')"
        If Me.IDTipoContenedor <> 0 Then StrSql = StrSql & " AND IDTipoContenedor = " & Me.IDTipoContenedor.ToString
        ' Container, product, lot and origin filters are prefix matches through LIKE: IDProducto
        ' "AB" matches AB, AB1 and ABX.
        If Me.IDContenedor <> Nothing Then StrSql = StrSql & " AND IDContenedor LIKE '" & _Cadena(Me.IDContenedor) & "%'"
        If Me.IDDocumentoIngreso <> Nothing Then StrSql = StrSql & " AND IDDocumentoIngreso = '" & _Cadena(Me.IDDocumentoIngreso) & "'"
        If Me.IDDetalleIngreso <> Nothing Then StrSql = StrSql & " AND IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        If Me.IDProducto <> Nothing Then StrSql = StrSql & " AND C.IDProducto LIKE '" & _Cadena(Me.IDProducto) & "%'"
        ' IDUbicacion is numeric, so comparing it to Nothing compares it to 0.
        If Me.IDUbicacion <> Nothing Then StrSql = StrSql & " AND C.IDUbicacion = " & Me.IDUbicacion.ToString
        If Me.IDEstadoCalidad <> Nothing Then StrSql = StrSql & " AND C.IDEstadoCalidad = '" & _Cadena(Me.IDEstadoCalidad) & "'"

        If Me.LoteInterno <> Nothing Then StrSql = StrSql & " AND LoteInterno LIKE '" & _Cadena(Me.LoteInterno) & "%'"
        If Me.LoteProveedor <> Nothing Then StrSql = StrSql & " AND C.LoteProveedor LIKE '" & _Cadena(Me.LoteProveedor) & "%'"
        If Me.LoteFabricante <> Nothing Then StrSql = StrSql & " AND C.LoteFabricante LIKE '" & _Cadena(Me.LoteFabricante) & "%'"

        If Me.ConjuntoOrigen <> Nothing Then StrSql = StrSql & " AND C.ConjuntoOrigen LIKE '" & _Cadena(Me.ConjuntoOrigen) & "%'"

        ' An empty sort field or sort direction, or a pair rejected by _EsOrdenValido, falls back
        ' to ORDER BY IDConjunto. OrElse keeps CStr and _EsOrdenValido from running when a value
        ' is missing.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _EsOrdenValido(CStr(Me.CampoOrdena), CStr(Me.TipoOrdena)) Then
            StrSql = StrSql & " ORDER BY IDConjunto"
        Else
            StrSql = StrSql & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        If Me._EsTransaccion Then
            ds = DB.SeleccionaDB(StrSql, "Conjunto", Me.Comando)
        ElseIf Me._ConConexion Then
            ds = DB.SeleccionaDB(StrSql, "Conjunto", Me.Conexion)
        Else
            ds = DB.SeleccionaDB(StrSql, "Conjunto")
        End If

        ' The error state is copied every time, so each search overwrites any earlier _Err and
        ' _ErrorStr.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return ds

    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. a'b becomes
    ''' a''b. Nothing is returned as Nothing, which &amp; then treats as an empty string.
    ''' </summary>
    Private Shared Function _Cadena(ByVal valor As String) As String
        If valor Is Nothing Then Return Nothing
        Return valor.Replace("'", "''")
    End Function

#End Region

#Region "DB Combo Selecciona"


    ''' <summary>
    ''' Maps 0, 1 and 2 to the names IDConjunto, Bodega and Compania; any other value returns
    ''' Nothing, the default result of a String function.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion

            Case 0

                _ComboSeleccion = "IDConjunto"

            Case 1

                _ComboSeleccion = "Bodega"

            Case 2

                _ComboSeleccion = "Compania"

        End Select

    End Function
#End Region

#Region "Metodos Genericos"
    ''' <summary>
    ''' Sets the record fields back to Nothing, 0 or Date.MinValue and clears the error state, so a
    ''' reused instance does not carry filters into the next query. FacturaOriginal,
    ''' IDRecepcionTransporte and Precio are not touched here, although _Copia copies them.
    ''' </summary>
    Private Sub _Reinicia()

        Me.IDConjunto = Nothing
        Me.IDBodega = 0
        Me.IDCompania = 0
        Me.IDTipoContenedor = 0
        Me.IDContenedor = Nothing
        Me.IDDocumentoIngreso = Nothing
        Me.IDDetalleIngreso = 0
        Me.IDEstadoCalidad = Nothing
        Me.IDProducto = Nothing
        Me.IDUnidadMedida = Nothing
        Me.IDUbicacion = 0
        Me.IDDestino = Nothing
        Me.ConjuntoOrigen = Nothing
        Me.EtiquetaMaestra = Nothing
        Me.Posicion = 0
        Me.LoteInterno = Nothing
        Me.LoteFabricante = Nothing
        Me.LoteProveedor = Nothing
        Me.CajaXConjunto = 0
        Me.UnidadXCaja = 0
        Me.Cantidad = 0
        Me.FechaReanalisis = Date.MinValue
        Me.FechaCaducidad = Date.MinValue
        Me.Observacion = Nothing
        Me.Nota1 = Nothing
        Me.Nota2 = Nothing
        _Err = False
        _ErrorStr = Nothing
        Me.FechaFabricacion = Date.MinValue

    End Sub

    ''' <summary>
    ''' Copies the record fields one by one from another instance; the error state and search
    ''' settings such as CondicionesBusqueda are not copied. Passing Nothing raises a
    ''' NullReferenceException on the first read.
    ''' </summary>
    Private Sub _Copia(ByVal _ConjuntoOriginal As Conjunto_Class)

        Me.IDConjunto = _ConjuntoOriginal.IDConjunto
        Me.IDBodega = _ConjuntoOriginal.IDBodega
        Me.IDCompania = _ConjuntoOriginal.IDCompania
        Me.IDTipoContenedor = _ConjuntoOriginal.IDTipoContenedor
        Me.IDContenedor = _ConjuntoOriginal.IDContenedor
        Me.IDDocumentoIngreso = _ConjuntoOriginal.IDDocumentoIngreso
        Me.IDDetalleIngreso = _ConjuntoOriginal.IDDetalleIngreso
        Me.IDEstadoCalidad = _ConjuntoOriginal.IDEstadoCalidad
        Me.IDProducto = _ConjuntoOriginal.IDProducto
        Me.IDUnidadMedida = _ConjuntoOriginal.IDUnidadMedida
        Me.IDUbicacion = _ConjuntoOriginal.IDUbicacion
        Me.IDDestino = _ConjuntoOriginal.IDDestino
        Me.ConjuntoOrigen = _ConjuntoOriginal.ConjuntoOrigen
        Me.EtiquetaMaestra = _ConjuntoOriginal.EtiquetaMaestra
        Me.Posicion = _ConjuntoOriginal.Posicion
        Me.LoteInterno = _ConjuntoOriginal.LoteInterno
        Me.LoteFabricante = _ConjuntoOriginal.LoteFabricante
        Me.LoteProveedor = _ConjuntoOriginal.LoteProveedor
        Me.FacturaOriginal = _ConjuntoOriginal.FacturaOriginal
        Me.IDRecepcionTransporte = _ConjuntoOriginal.IDRecepcionTransporte
        Me.CajaXConjunto = _ConjuntoOriginal.CajaXConjunto
        Me.UnidadXCaja = _ConjuntoOriginal.UnidadXCaja
        Me.Cantidad = _ConjuntoOriginal.Cantidad
        Me.FechaReanalisis = _ConjuntoOriginal.FechaReanalisis
        Me.FechaCaducidad = _ConjuntoOriginal.FechaCaducidad
        Me.Observacion = _ConjuntoOriginal.Observacion
        Me.Nota1 = _ConjuntoOriginal.Nota1
        Me.Nota2 = _ConjuntoOriginal.Nota2
        Me.FechaFabricacion = _ConjuntoOriginal.FechaFabricacion
        Me.Precio = _ConjuntoOriginal.Precio

    End Sub
#End Region

#Region "Metodos Nuevos"

    ''' <summary>
    ''' Counts rows with exactly this IDConjunto; a result above 0 means the key is present.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String

        Dim StrSql As String = "SELECT Count(*) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDConjunto = '" & _Cadena(Me.IDConjunto) & "'"

        Return StrSql

    End Function

    ''' <summary>
    ''' Counts conjuntos at the location that are their own container (IDConjunto = IDContenedor),
    ''' leaving out those with a type 3 task.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacion() As String

        Dim StrSql As String = "SELECT Count(*) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDBodega = " & Me.IDBodega.ToString _
                    & " AND IDUbicacion = " & Me.IDUbicacion.ToString _
                    & " AND IDConjunto = IDContenedor" _
                    & " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea" _
                    & " WHERE IDTipoTarea = 3)"

        Return StrSql

    End Function


    ''' <summary>
    ''' Takes the opposite rows from _CreaCadenaCuentaPorUbicacion, conjuntos held in another
    ''' container, and counts distinct containers. A container K holding conjuntos X and Y counts
    ''' once, while a standalone conjunto Z with IDContenedor Z is counted only by the previous
    ''' query.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionContenedor() As String

        Dim StrSql As String = "SELECT Count(Distinct IDContenedor) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDBodega = " & Me.IDBodega.ToString _
                    & " AND IDUbicacion = " & Me.IDUbicacion.ToString _
                    & " AND IDConjunto <> IDContenedor" _
                    & " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea" _
                    & " WHERE IDTipoTarea = 3)"

        Return StrSql

    End Function

    ''' <summary>
    ''' Counts this product's conjuntos at the location, again leaving out those with a type 3 task.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionProducto() As String

        Dim StrSql As String = "SELECT Count(*) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDBodega = " & Me.IDBodega.ToString _
                    & " AND IDUbicacion = " & Me.IDUbicacion.ToString _
                    & " AND IDCompania = " & Me.IDCompania.ToString _
                    & " AND IDProducto = '" & _Cadena(Me.IDProducto) & "'" _
                    & " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea" _
                    & " WHERE IDTipoTarea = 3)"

        Return StrSql

    End Function

    ''' <summary>
    ''' Counts over a join, so a conjunto with two matching task rows counts twice. ListaTipoTarea,
    ''' when non-empty, goes as written into IN (...) and so must be a comma-separated list of
    ''' numbers such as 3,4; otherwise the single IDTipoTarea is used.
    ''' </summary>
    Private Function _CreaCadenaCuentaTipoTareaDoctoIngreso() As String

        Dim StrSql As String

        StrSql = "SELECT Count(*) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto C, ConjuntoTarea CT"
        StrSql = StrSql & " WHERE C.IDDocumentoIngreso = '" & _Cadena(Me.IDDocumentoIngreso) & "'"
        StrSql = StrSql & " AND C.IDConjunto = CT.IDConjunto"

        If Me.ListaTipoTarea = Nothing Then
            StrSql = StrSql & " AND CT.IDTipoTarea = " & Me.IDTipoTarea.ToString
        Else
            StrSql = StrSql & " AND CT.IDTipoTarea IN (" & Me.ListaTipoTarea & ")"
        End If

        Return StrSql

    End Function

    ''' <summary>
    ''' Narrows the count to one detail line; here IDTipoTarea is always used and ListaTipoTarea is
    ''' ignored.
    ''' </summary>
    Private Function _CreaCadenaCuentaTipoTareaDetIngreso() As String

        Dim StrSql As String = "SELECT Count(*) AS nRegistros" _
                    & " FROM Conjunto C, ConjuntoTarea CT" _
                    & " WHERE C.IDDocumentoIngreso = '" & _Cadena(Me.IDDocumentoIngreso) & "'" _
                    & " AND C.IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString _
                    & " AND C.IDConjunto = CT.IDConjunto" _
                    & " AND CT.IDTipoTarea = " & Me.IDTipoTarea.ToString

        Return StrSql

    End Function


    ''' <summary>
    ''' Counts task rows of IDTipoTarea across all conjuntos, optionally for one IDContenedor only;
    ''' there is no warehouse filter.
    ''' </summary>
    Private Function _CreaCadenaCuentaTipoTarea() As String

        Dim StrSql As String

        StrSql = "SELECT Count(*) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto C, ConjuntoTarea CT"
        StrSql = StrSql & " WHERE C.IDConjunto = CT.IDConjunto"
        StrSql = StrSql & " AND CT.IDTipoTarea = " & Me.IDTipoTarea.ToString

        If Me.IDContenedor <> Nothing Then
            StrSql = StrSql & " AND C.IDContenedor = '" & _Cadena(Me.IDContenedor) & "'"
        End If
        Return StrSql

    End Function


    ''' <summary>
    ''' Counts distinct containers at the location, leaving out conjuntos with a type 3 task;
    ''' COUNT(DISTINCT) skips NULL IDContenedor values.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUbicacionPosicion() As String

        Dim StrSql As String = "SELECT COUNT(DISTINCT IDContenedor) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDBodega = " & Me.IDBodega.ToString _
                    & " AND IDUbicacion = " & Me.IDUbicacion.ToString _
                    & " AND IDConjunto NOT IN " _
                    & " (SELECT IDConjunto FROM ConjuntoTarea" _
                    & " WHERE IDTipoTarea = 3)"

        Return StrSql

    End Function

    ''' <summary>
    ''' Builds exactly the same text as _CreaCadenaCuentaPorUbicacionPosicion.
    ''' </summary>
    Private Function _ObtieneCapacidadOcupada() As String

        Dim StrSql As String = "SELECT COUNT(DISTINCT IDContenedor) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDBodega = " & Me.IDBodega.ToString _
                    & " AND IDUbicacion = " & Me.IDUbicacion.ToString _
                    & " AND IDConjunto NOT IN " _
                    & " (SELECT IDConjunto FROM ConjuntoTarea" _
                    & " WHERE IDTipoTarea = 3)"

        Return StrSql

    End Function

    ''' <summary>
    ''' Counts every conjunto in the warehouse, with no task or location filter.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorBodega() As String

        Dim StrSql As String = "SELECT Count(*) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDBodega = " & Me.IDBodega.ToString

        Return StrSql

    End Function

    ''' <summary>
    ''' Exact match on IDContenedor, unlike the prefix LIKE used by the general search.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorContenedor() As String

        Dim StrSql As String = "SELECT Count(*) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDContenedor = '" & _Cadena(Me.IDContenedor) & "'"

        Return StrSql

    End Function

    Private Function _CreaCadenaCuentaPorEtiquetaMaestra() As String

        Dim StrSql As String = "SELECT Count(*) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE EtiquetaMaestra = '" & _Cadena(Me.EtiquetaMaestra) & "'"

        Return StrSql

    End Function

    ''' <summary>
    ''' Returns the highest positive Posicion at the location, ignoring conjuntos with a type 3
    ''' task, under the nRegistros alias the counts use. When no such row exists, MAX yields NULL
    ''' rather than 0.
    ''' </summary>
    Private Function _CreaCadenaMaximaPosicion() As String

        Dim StrSql As String = "SELECT Max(Posicion) AS nRegistros" _
                    & " FROM Conjunto" _
                    & " WHERE IDBodega = " & Me.IDBodega.ToString _
                    & " AND IDUbicacion = " & Me.IDUbicacion.ToString _
                    & " AND Posicion > 0 " _
                    & " AND IDConjunto NOT IN " _
                    & " (SELECT IDConjunto FROM ConjuntoTarea" _
                    & " WHERE IDTipoTarea = 3)"

        Return StrSql

    End Function

    ''' <summary>
    ''' Counts the product's conjuntos at the location, excluding any tied to task types 3, 4, 6, 8
    ''' or 9; the next function sums Cantidad over the same rows.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicProdConjuntos() As String

        Dim StrSql As String

        StrSql = "SELECT COUNT(*) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        StrSql = StrSql & " AND IDCompania =  " & Me.IDCompania.ToString
        StrSql = StrSql & " AND IDProducto =  '" & _Cadena(Me.IDProducto) & "'"
        StrSql = StrSql & " AND IDConjunto NOT IN (SELECT IDConjunto "
        StrSql = StrSql & " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6,8,9))"

        Return StrSql

    End Function

    ''' <summary>
    ''' SUM returns NULL, not 0, when no rows match, so readers of nRegistros must handle DBNull.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicProdCantidad() As String

        Dim StrSql As String

        StrSql = "SELECT SUM(Cantidad) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        StrSql = StrSql & " AND IDCompania =  " & Me.IDCompania.ToString
        StrSql = StrSql & " AND IDProducto =  '" & _Cadena(Me.IDProducto) & "'"
        StrSql = StrSql & " AND IDConjunto NOT IN (SELECT IDConjunto "
        StrSql = StrSql & " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6,8,9))"

        Return StrSql

    End Function

    ''' <summary>
    ''' Sums the product's quantity at the location with no task exclusion, so it also includes the
    ''' stock that the two previous queries leave out.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicProdCantidadReal() As String

        Dim StrSql As String

        StrSql = "SELECT SUM(Cantidad) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        StrSql = StrSql & " AND IDCompania =  " & Me.IDCompania.ToString
        StrSql = StrSql & " AND IDProducto =  '" & _Cadena(Me.IDProducto) & "'"
        Return StrSql

    End Function

    ''' <summary>
    ''' Sums every product's quantity at the location. NOLOCK reads without waiting on row locks, so
    ''' uncommitted changes can be included.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicCantidadReal() As String

        Dim StrSql As String

        StrSql = "SELECT SUM(Cantidad) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto(NOLOCK)"
        StrSql = StrSql & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        Return StrSql

    End Function

    ''' <summary>
    ''' Adds the VolumenContenedor of the Armado each conjunto came from; a conjunto with no
    ''' matching Armado adds 0, and the outer ISNULL turns an empty location into 0. Example:
    ''' conjuntos from armados of volume 1.5 and 2 plus one without an armado give 3.5.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicVolumenReal() As String
        Return "SELECT ISNULL(SUM(ISNULL(a.VolumenContenedor, 0)),0) nRegistros " & _
            " FROM Conjunto c LEFT JOIN Armado a ON a.IDArmado = c.IDArmadoOrigen" & _
            " WHERE c.IDBodega = " & Me.IDBodega.ToString & _
            " AND c.IDUbicacion = " & Me.IDUbicacion.ToString
    End Function

    ''' <summary>
    ''' Counts conjuntos still to arrive: those with a type 3, 4 or 6 task whose IDUbicacionFinal is
    ''' this location. The warehouse filter sits inside the subquery on ConjuntoTarea, not on the
    ''' conjunto's current warehouse.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicProdConjuntosPorLlegar() As String

        Dim StrSql As String

        StrSql = "SELECT COUNT(*) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDCompania =  " & Me.IDCompania.ToString
        StrSql = StrSql & " AND IDProducto =  '" & _Cadena(Me.IDProducto) & "'"
        StrSql = StrSql & " AND IDConjunto IN (SELECT IDConjunto "
        StrSql = StrSql & " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6)"
        StrSql = StrSql & " AND IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacionFinal = " & Me.IDUbicacion.ToString & ")"

        Return StrSql

    End Function

    ''' <summary>
    ''' Only the "SQL" setting of strDB supplies the SELECT clause; the other two cases add nothing.
    ''' ROUND with a third argument of 1 truncates, so cantidad 25 with unidadxcaja 12 adds 2 whole
    ''' boxes for that conjunto before summing.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicacionProdCajas() As String

        Dim StrSql As String

        Select Case CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
            Case "SQL"
                StrSql = "SELECT SUM(ROUND((cantidad/unidadxcaja),0,1)) as nRegistros"
            Case "ORA"
            Case "DB2"
        End Select
        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        StrSql = StrSql & " AND IDCompania =  " & Me.IDCompania.ToString
        StrSql = StrSql & " AND IDProducto =  '" & _Cadena(Me.IDProducto) & "'"
        StrSql = StrSql & " AND IDConjunto NOT IN (SELECT IDConjunto "
        StrSql = StrSql & " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6,8,9))"

        Return StrSql

    End Function

    ''' <summary>
    ''' Box total for the conjuntos on their way to this location, selected as in
    ''' _CreaCadenaCuentaXUbicProdConjuntosPorLlegar.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicacionProdCajasPorLlegar() As String

        Dim StrSql As String

        Select Case CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
            Case "SQL"
                StrSql = "SELECT SUM(ROUND((cantidad/unidadxcaja),0,1)) as nRegistros"
            Case "ORA"
            Case "DB2"
        End Select

        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDCompania =  " & Me.IDCompania.ToString
        StrSql = StrSql & " AND IDProducto =  '" & _Cadena(Me.IDProducto) & "'"
        StrSql = StrSql & " AND IDConjunto IN (SELECT IDConjunto "
        StrSql = StrSql & " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6)"
        StrSql = StrSql & " AND IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacionFinal = " & Me.IDUbicacion.ToString & ")"

        Return StrSql

    End Function


    ''' <summary>
    ''' Piece total for the product at the location, with the same task exclusions as the box count.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicacionProdPzas() As String

        Dim StrSql As String

        StrSql = "SELECT SUM(cantidad) as nRegistros"
        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        StrSql = StrSql & " AND IDCompania =  " & Me.IDCompania.ToString
        StrSql = StrSql & " AND IDProducto =  '" & _Cadena(Me.IDProducto) & "'"
        StrSql = StrSql & " AND IDConjunto NOT IN (SELECT IDConjunto "
        StrSql = StrSql & " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6,8,9))"

        Return StrSql

    End Function

    ''' <summary>
    ''' Piece total for the conjuntos whose type 3, 4 or 6 task ends at this location.
    ''' </summary>
    Private Function _CreaCadenaCuentaXUbicacionProdPzasPorLlegar() As String

        Dim StrSql As String

        StrSql = "SELECT SUM(Cantidad) as nRegistros"
        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDCompania =  " & Me.IDCompania.ToString
        StrSql = StrSql & " AND IDProducto =  '" & _Cadena(Me.IDProducto) & "'"
        StrSql = StrSql & " AND IDConjunto IN (SELECT IDConjunto "
        StrSql = StrSql & " FROM ConjuntoTarea WHERE IDTipoTarea IN (3,4,6)"
        StrSql = StrSql & " AND IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacionFinal = " & Me.IDUbicacion.ToString & ")"

        Return StrSql

    End Function

    ''' <summary>
    ''' Counts conjuntos at the location that have any task of a type other than 5, 8 or 9; a
    ''' conjunto with such a task and also a type 5 task is still counted.
    ''' </summary>
    Private Function _CreaCadenaCuentaEnUbicacionPendienteTarea() As String

        Dim StrSql As String

        StrSql = "SELECT Count(*) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto "
        StrSql = StrSql & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSql = StrSql & " AND IDUbicacion = " & Me.IDUbicacion.ToString
        StrSql = StrSql & " AND IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea"
        StrSql = StrSql & " where IDTipoTarea NOT IN (5,8,9))"

        Return StrSql

    End Function


    Private Function _CreaCadenaCuentaDocumentoIngreso() As String

        Dim StrSql As String

        StrSql = "SELECT Count(*) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto"
        ' Counts every conjunto created under this income document.
        StrSql = StrSql & " WHERE IDDocumentoIngreso = '" & _Cadena(Me.IDDocumentoIngreso) & "'"

        Return StrSql

    End Function

    Private Function _CreaCadenaCuentaDetalleIngreso() As String

        Dim StrSql As String

        StrSql = "SELECT Count(*) AS nRegistros"
        StrSql = StrSql & " FROM Conjunto"
        StrSql = StrSql & " WHERE IDDocumentoIngreso = '" & _Cadena(Me.IDDocumentoIngreso) & "'"
        ' Narrows the count to one detail line of the income document.
        StrSql = StrSql & " AND IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString

        Return StrSql

    End Function

    ''' <summary>
    ''' Returns only a GROUP BY clause, so the caller's query must define the aliases DI, DetI, O,
    ''' D, P and C. The Contenedores options put C.IDContenedor first, so each container forms its
    ''' own group. An option not listed returns Nothing.
    ''' </summary>
    Private Function _CreaAgrupadoCuentaConjuntos(ByVal OpcionCuenta As OpcionCuenta) As String

        Dim StrSql As String

        Select Case OpcionCuenta

            Case OpcionCuenta.CuentaConjuntosAgrupadoDocto

                StrSql = StrSql & " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDetalle

                StrSql = StrSql & " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                StrSql = StrSql & " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoOrigen

                StrSql = StrSql & " GROUP BY DI.IDOrigen, O.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto

                StrSql = StrSql & " GROUP BY DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDestino

                StrSql = StrSql & " GROUP BY DI.IDDestino, D.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto

                StrSql = StrSql & " GROUP BY DI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaConjuntosAgrupadoProducto

                StrSql = StrSql & " GROUP BY DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDocto

                StrSql = StrSql & " GROUP BY C.IDContenedor, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDetalle

                StrSql = StrSql & " GROUP BY C.IDContenedor, DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                StrSql = StrSql & " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoOrigen

                StrSql = StrSql & " GROUP BY C.IDContenedor, DI.IDOrigen, O.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto

                StrSql = StrSql & " GROUP BY C.IDContenedor, DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDestino

                StrSql = StrSql & " GROUP BY C.IDContenedor, DI.IDDestino, D.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto

                StrSql = StrSql & " GROUP BY C.IDContenedor, DI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionCuenta.CuentaContenedoresAgrupadoProducto

                StrSql = StrSql & " GROUP BY C.IDContenedor, DetI.IDProducto, P.Nombre"

        End Select


        Return StrSql

    End Function

#End Region

End Class
