' Builds SQL SELECT statements over the Conjunto table, joined to its warehouse, company,
' container type, quality state, product, unit and location lookups, and returns the rows as a
' DataSet whose table is named "Conjunto". Each query method calls CadenaOuter first and then runs
' its statement through the database object from TipoDB("strConnSQL"). It uses the current command
' when _EsTransaccion is set, else the open connection when _ConConexion is set, else no shared
' command or connection. After each run, Err and ErrorStr are copied into _Err and _ErrorStr so
' callers read the outcome from the instance. String values taken from instance properties have
' their single quotes doubled before being embedded, and sort input passes through _ClausulaOrden.
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class

#Region " Metodos de la clase"

    ''' <summary>
    ''' Finds rows whose IDConjunto or IDContenedor equals the instance's IDConjunto value, so one
    ''' key returns either a single set or every set held in that container. Each IN list has one
    ''' quoted literal, so it acts as equality; for example, the value AB'1 is embedded as 'AB''1'
    ''' in both conditions.
    ''' </summary>
    Private Function _SeleccionaLlaveContenedor() As DataSet

        Dim sSQL As New StringBuilder
        Dim cBaseDatos = TipoDB("strConnSQL")
        Dim mdtsPalet As DataSet

        ' The string CadenaOuter returns is not used here.
        CadenaOuter()
        sSQL.Append("SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,")
        sSQL.Append(" Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,")
        sSQL.Append(" IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,")
        sSQL.Append(" C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,")
        sSQL.Append(" C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,")
        sSQL.Append(" C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,")
        sSQL.Append(" C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen")
        sSQL.Append(" FROM Bodega B(NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), ")
        sSQL.Append(" UnidadMedida UM(NOLOCK), Conjunto C(NOLOCK) ")
        ' Producto is inner joined, so a set with no matching product row is dropped. The left
        ' joins keep sets that have no location, pick criteria or destination, and those columns
        ' come back NULL.
        sSQL.Append(" INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto ")
        sSQL.Append(" LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion ")
        sSQL.Append(" LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto ")
        sSQL.Append(" LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino ")
        sSQL.Append(" WHERE C.IDBodega = B.IDBodega")
        sSQL.Append(" AND C.IDCompania = Cia.IDCompania")
        sSQL.Append(" AND C.IDTipoContenedor = TC.IDTipoContenedor")
        sSQL.Append(" AND C.IDEstadoCalidad = EC.IDEstadoCalidad")
        sSQL.Append(" AND C.IDCompania = P.IDCompania")
        sSQL.Append(" AND C.IDProducto = P.IDProducto")
        sSQL.Append(" AND C.IDUnidadMedida = UM.IDUnidadMedida")
        sSQL.Append(" AND (IDConjunto IN ('")
        sSQL.Append(Replace(CStr(IDConjunto), "'", "''"))
        sSQL.Append("')")
        sSQL.Append(" OR IDContenedor IN ('")
        sSQL.Append(Replace(CStr(IDConjunto), "'", "''"))
        sSQL.Append("'))")

        ' The same three-way choice appears in every query method, so a caller inside a
        ' transaction sees rows through the transaction's command.
        If _EsTransaccion Then
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL.ToString, "Conjunto", Me.Comando)
        ElseIf _ConConexion Then
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL.ToString, "Conjunto", Me.Conexion)
        Else
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL.ToString, "Conjunto")
        End If

        ' These are overwritten on every call, so they reflect only the latest query.
        _Err = cBaseDatos.Err
        _ErrorStr = cBaseDatos.ErrorStr

        cBaseDatos = Nothing
        sSQL = Nothing

        Return mdtsPalet

    End Function

    ''' <summary>
    ''' Lists sets for a search screen, with an optional company filter, a prefix match and a
    ''' caller-chosen order. Unlike the key lookup, it has no CriterioSurtido join, so the result
    ''' has no Pesar column.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim sSQL As String
        Dim cBaseDatos = TipoDB("strConnSQL")
        Dim mdtsPalet As DataSet

        CadenaOuter()
        sSQL = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        sSQL = sSQL & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        sSQL = sSQL & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        sSQL = sSQL & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        sSQL = sSQL & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        sSQL = sSQL & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        sSQL = sSQL & " C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen"
        sSQL = sSQL & " FROM Bodega B(NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), Producto P(NOLOCK), "
        sSQL = sSQL & " UnidadMedida UM(NOLOCK), Conjunto C(NOLOCK) "
        sSQL = sSQL & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        sSQL = sSQL & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        sSQL = sSQL & " WHERE C.IDBodega = B.IDBodega"
        sSQL = sSQL & " AND C.IDCompania = Cia.IDCompania"
        sSQL = sSQL & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        sSQL = sSQL & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        sSQL = sSQL & " AND C.IDCompania = P.IDCompania"
        sSQL = sSQL & " AND C.IDProducto = P.IDProducto"
        sSQL = sSQL & " AND C.IDUnidadMedida = UM.IDUnidadMedida"

        ' When IDCompania equals its type's default value, no company filter is added and every
        ' company is searched. The value is appended without quotes.
        If Me.IDCompania <> Nothing Then
            sSQL = sSQL & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If

        ' Only "IDConjunto" adds a filter. Any other CampoBusca leaves the search unfiltered. For
        ' example, ValorBusca "PA" becomes IDConjunto LIKE 'PA%', which matches every set whose
        ' key starts with PA.
        Select Case Me.CampoBusca
            Case "IDConjunto"
                sSQL = sSQL & " AND IDConjunto LIKE '" & Replace(CStr(Me.ValorBusca), "'", "''") & "%'"
        End Select

        ' Appends nothing when the sort field fails validation, so the rows come back in the
        ' database's own order.
        sSQL = sSQL & _ClausulaOrden(CStr(Me.CampoOrdena), CStr(Me.TipoOrdena))

        If _EsTransaccion Then
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto", Me.Comando)
        ElseIf _ConConexion Then
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto", Me.Conexion)
        Else
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto")
        End If

        _Err = cBaseDatos.Err
        _ErrorStr = cBaseDatos.ErrorStr

        Return mdtsPalet

    End Function

    ''' <summary>
    ''' Builds the ORDER BY text only from input that looks like column names. The pattern accepts
    ''' one or more comma-separated identifiers, each with an optional single table prefix. So
    ''' "C.IDBodega, Cantidad" passes, while "Cantidad DESC", an empty string or Nothing all fail
    ''' and yield an empty string. Any direction other than ASC or DESC, in any letter case, is
    ''' blanked. The result keeps the caller's casing and a trailing space: Campo "IDConjunto" with
    ''' Tipo "desc" gives " ORDER BY IDConjunto desc".
    ''' </summary>
    Private Function _ClausulaOrden(ByVal Campo As String, ByVal Tipo As String) As String

        Dim sCampo As String = If(Campo, String.Empty).Trim()
        Dim sTipo As String = If(Tipo, String.Empty).Trim()

        If Not Regex.IsMatch(sCampo, "^[A-Za-z_][\w]*(\.[A-Za-z_][\w]*)?(\s*,\s*[A-Za-z_][\w]*(\.[A-Za-z_][\w]*)?)*$") Then
            Return String.Empty
        End If

        If Not (String.Equals(sTipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
                String.Equals(sTipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            sTipo = String.Empty
        End If

        Return " ORDER BY " & sCampo & " " & sTipo

    End Function

    ''' <summary>
    ''' The whole statement comes from _CreaCondicion, built from the option and the text
    ''' CadenaOuter returns. sSQL starts as Nothing, and VB concatenation treats Nothing as an empty
    ''' string, so the result is just that generated text.
    ''' </summary>
    Private Function _SeleccionaTipoTarea(ByVal OpcionConsulta As Integer) As DataSet

        Dim sSQL As String
        Dim cBaseDatos = TipoDB("strConnSQL")
        Dim mdtsPalet As DataSet
        Dim Condicion As String

        Condicion = CadenaOuter()
        sSQL = sSQL & _CreaCondicion(OpcionConsulta, Condicion)

        If _EsTransaccion Then
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto", Me.Comando)
        ElseIf _ConConexion Then
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto", Me.Conexion)
        Else
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto")
        End If

        _Err = cBaseDatos.Err
        _ErrorStr = cBaseDatos.ErrorStr

        Return mdtsPalet

    End Function

    ''' <summary>
    ''' Returns the sets in the container given by IDContainer whose location has usage code 5,
    ''' along with the container volume of the Armado row named in IDArmadoOrigen and a constant
    ''' NULL column called IDOrigen.
    ''' </summary>
    Private Function _SeleccionaPorContenedorEnPatio() As DataSet

        Dim sSQL As String
        Dim cBaseDatos = TipoDB("strConnSQL")
        Dim mdtsPalet As DataSet

        CadenaOuter()
        sSQL = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        sSQL = sSQL & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        sSQL = sSQL & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        sSQL = sSQL & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        sSQL = sSQL & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        sSQL = sSQL & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        sSQL = sSQL & " C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, U.NombreUbicacion, C.IDArmadoOrigen, A.VolumenContenedor,NULL IDOrigen"
        sSQL = sSQL & " FROM Bodega B(NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), "
        ' Ubicacion is joined through the WHERE clause rather than a left join, so sets without a
        ' matching location are excluded.
        sSQL = sSQL & " UnidadMedida UM(NOLOCK), Ubicacion U(NOLOCK), Conjunto C(NOLOCK) "
        sSQL = sSQL & " INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto "
        sSQL = sSQL & " LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto "
        sSQL = sSQL & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        sSQL = sSQL & " LEFT OUTER JOIN Armado A ON A.IDArmado = C.IDArmadoOrigen "
        sSQL = sSQL & " WHERE C.IDBodega = B.IDBodega"
        sSQL = sSQL & " AND C.IDCompania = Cia.IDCompania"
        sSQL = sSQL & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        sSQL = sSQL & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        sSQL = sSQL & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        sSQL = sSQL & " AND C.IDBodega = U.IDBodega"
        sSQL = sSQL & " AND C.IDUbicacion = U.IDUbicacion"
        ' Matches the container key exactly, with single quotes doubled, unlike the prefix match
        ' used by the search method.
        sSQL = sSQL & " AND C.IDContenedor = '" & Replace(CStr(Me.IDContenedor), "'", "''") & "'"
        sSQL = sSQL & " AND U.IDUsoUbicacion = 5"

        If _EsTransaccion Then
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto", Me.Comando)
        ElseIf _ConConexion Then
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto", Me.Conexion)
        Else
            mdtsPalet = cBaseDatos.SeleccionaDB(sSQL, "Conjunto")
        End If

        _Err = cBaseDatos.Err
        _ErrorStr = cBaseDatos.ErrorStr

        Return mdtsPalet

    End Function

#End Region

End Class
