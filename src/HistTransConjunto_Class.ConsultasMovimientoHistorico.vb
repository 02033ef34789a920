' Builds SQL text for reports over the HistTransConjunto transaction history and returns it as a
' string without running it, taking every filter from the instance's properties, so callers must
' set those properties before calling. Each builder starts from a fixed SELECT/JOIN block, adds an
' AND clause for each property that is not Nothing, and ends with GROUP BY and/or ORDER BY. In VB
' a property equal to Nothing holds its type's default (0 for numbers, an empty string for text),
' and such a value means "no filter". _ConsultaHistTransConjunto adds the transaction-type clause
' from _ArmaTipoTransaccion and the sort from _ArmaOrden, and _PorUsuarioTipoTransaccion also uses
' _ArmaOrden. Text values become literals with single quotes doubled, numbers go in through
' ToString, and dates through General_Module.FormateaFechaHora.
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class HistTransConjunto_Class
    Inherits ConjuntoGenerica_Class

#Region "Funciones"
#Region "20100929 - RFID - No. 70"

    ''' <summary>
    ''' Genera la consulta para obtener los movimiento del día anterior, después de Cierre de Día
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function _MovimientoHistorico() As String
        ' Summary query: one row per user, transaction type, warehouse, company, product, quality
        ' state, box layout and unit, with Cantidad added up by SUM over all matching history
        ' rows.
        Dim SQL As String

        ' The full user name is built by joining three columns with spaces, and this same
        ' expression is repeated in the GROUP BY, because a column that is not aggregated must be
        ' grouped.
        SQL = "SELECT HTC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + ' ' + U.ApellidoMaterno AS NombreUsuario, HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, "
        SQL = SQL & " HTC.IDBodega, B.Nombre AS NombreBodega, HTC.IDCompania, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDEstadoCalidad, "
        SQL = SQL & " EC.Nombre AS NombreEstadoCalidad, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, SUM(HTC.Cantidad) "
        SQL = SQL & " AS Cantidad"
        SQL = SQL & " FROM HistTransConjunto AS HTC INNER JOIN"
        SQL = SQL & " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN"
        SQL = SQL & " Bodega AS B ON HTC.IDBodega = B.IDBodega INNER JOIN"
        SQL = SQL & " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        SQL = SQL & " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        SQL = SQL & " EstadoCalidad AS EC ON HTC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        SQL = SQL & " UnidadMedida AS UM ON HTC.IDUnidadMedida = UM.IDUnidadMedida"
        SQL = SQL & " WHERE HTC.IDUsuario = U.IDUsuario"

        ' 20111004 - CR - No. 2 - Bodegas de Acceso para el Usuario
        SQL = SQL & " AND HTC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
        ' Limits rows to the warehouses that the signed-in user (IDUsuarioFirmado, not the
        ' IDUsuario filter) may access for the company. Unlike the company filter below, this
        ' clause is added whatever IDCompania holds.
        SQL = SQL & " WHERE IDCompania = " & Me.IDCompania.ToString
        ' Doubling single quotes keeps a name such as O'Hara inside the SQL literal instead of
        ' ending it early.
        SQL = SQL & " AND IDUsuario = '" & Replace(Me.IDUsuarioFirmado, "'", "''") & "')"

        '20111003 - CR - No. 2
        If Me.IDConjunto <> Nothing Then
            ' This is an exact match on the unit, whereas _ConsultaHistTransConjunto treats
            ' IDConjunto as a prefix.
            SQL = SQL & " AND HTC.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        End If

        ' Both date bounds are inclusive and independent, so setting only FechaHoraInicial gives
        ' an open-ended "from this moment on" range.
        If Me.FechaHoraInicial <> Nothing Then
            SQL = SQL & " AND HTC.FechaHora >= " & General_Module.FormateaFechaHora(Me.FechaHoraInicial)
        End If

        If Me.FechaHoraFinal <> Nothing Then
            SQL = SQL & " AND HTC.FechaHora <= " & General_Module.FormateaFechaHora(Me.FechaHoraFinal)
        End If

        If Me.IDUsuario <> Nothing Then
            SQL = SQL & " AND HTC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        End If

        If Me.IDTipoTransaccion <> Nothing Then
            SQL = SQL & " AND HTC.IDTipoTransaccion = " & Me.IDTipoTransaccion.ToString
        End If

        If Me.IDBodega <> Nothing Then
            SQL = SQL & " AND HTC.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDCompania <> Nothing Then
            SQL = SQL & " AND HTC.IDCompania = " & Me.IDCompania.ToString
        End If

        If Me.IDProducto <> Nothing Then
            SQL = SQL & " AND HTC.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            SQL = SQL & " AND HTC.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        End If

        If Me.IDUnidadMedida <> Nothing Then
            SQL = SQL & " AND HTC.IDUnidadMedida = " & Me.IDUnidadMedida.ToString
        End If

        '20110929 - CR - No. 9
        If Me.IDEstadoUsuario <> Nothing Then

            ' The user-state rule has three outcomes: Nothing adds no filter, 4 keeps only users
            ' in state 4, and any other value keeps every user whose state is not 4. For example,
            ' IDEstadoUsuario = 2 produces "<> 4", not "= 2".
            If Me.IDEstadoUsuario = 4 Then
                SQL = SQL & " AND U.IDEstadoUsuario = " & Me.IDEstadoUsuario.ToString
            Else
                SQL = SQL & " AND U.IDEstadoUsuario <> 4"
            End If

        End If

        ' This must list every non-aggregated SELECT column. A column added to the SELECT above
        ' also has to be added here, or the server rejects the query.
        SQL = SQL & " GROUP BY HTC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + ' ' + U.ApellidoMaterno,"
        SQL = SQL & " HTC.IDTipoTransaccion, TT.Nombre, HTC.IDBodega, B.Nombre, HTC.IDCompania, HTC.IDProducto, P.Nombre,"
        SQL = SQL & " HTC.IDEstadoCalidad, EC.Nombre, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.IDUnidadMedida, UM.Nombre"

        ' The sort follows the grouping keys, so the rows for one user and product sit together.
        SQL = SQL & " ORDER BY HTC.IDUsuario, HTC.IDProducto, HTC.IDTipoTransaccion, HTC.IDEstadoCalidad, HTC.IDUnidadMedida"

        Return SQL

    End Function

    ''' <summary>
    ''' Genera la consulta para obtener el detalle del movimiento del día anterior, después de Cierre de Día
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Private Function _MovimientoDetalleHistorico() As String

        ' Detail query for one summary row: it returns the individual history records behind it.
        ' User, transaction type, warehouse, company and product are always applied, so the caller
        ' must set all five, for example from a row of _MovimientoHistorico.
        Dim SQL As String

        SQL = "SELECT HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, U.Nombre + ' ' + U.ApellidoPaterno + ' ' + U.ApellidoMaterno AS NombreUsuario, HTC.IDTipoTransaccion, "
        SQL = SQL & " TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, HTC.IDCompania, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDDocumentoIngreso, "
        SQL = SQL & " HTC.IDDetalleIngreso, HTC.IDDocumentoSalida, HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, "
        SQL = SQL & " HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, HTC.Cantidad"
        SQL = SQL & " FROM HistTransConjunto AS HTC INNER JOIN"
        SQL = SQL & " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN"
        SQL = SQL & " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        SQL = SQL & " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        SQL = SQL & " EstadoCalidad AS EC ON HTC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        SQL = SQL & " UnidadMedida AS UM ON HTC.IDUnidadMedida = UM.IDUnidadMedida"
        ' These five conditions have no Nothing check, so an unset property is still compared
        ' literally and narrows the result to rows stored with that default value.
        SQL = SQL & " WHERE HTC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        SQL = SQL & " AND HTC.IDTipoTransaccion = " & Me.IDTipoTransaccion.ToString
        SQL = SQL & " AND HTC.IDBodega = " & Me.IDBodega.ToString
        SQL = SQL & " AND HTC.IDCompania = " & Me.IDCompania.ToString
        SQL = SQL & " AND HTC.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"

        '20111003 - CR - No. 2 - Folio de Movimiento
        If Me.IDConjunto <> Nothing Then
            SQL = SQL & " AND HTC.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        End If

        If Me.FechaHoraInicial <> Nothing Then
            SQL = SQL & " AND HTC.FechaHora >= " & General_Module.FormateaFechaHora(Me.FechaHoraInicial)
        End If

        If Me.FechaHoraFinal <> Nothing Then
            SQL = SQL & " AND HTC.FechaHora <= " & General_Module.FormateaFechaHora(Me.FechaHoraFinal)
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            SQL = SQL & " AND HTC.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        End If

        If Me.IDUnidadMedida <> Nothing Then
            SQL = SQL & " AND HTC.IDUnidadMedida = " & Me.IDUnidadMedida.ToString
        End If

        '20110929 - CR - No. 9
        If Me.IDEstadoUsuario <> Nothing Then

            ' This uses the same three-way user-state rule as the summary query, so detail and
            ' summary select the same users.
            If Me.IDEstadoUsuario = 4 Then
                SQL = SQL & " AND U.IDEstadoUsuario = " & Me.IDEstadoUsuario.ToString
            Else
                SQL = SQL & " AND U.IDEstadoUsuario <> 4"
            End If

        End If

        ' The rows are listed in time order, and within one timestamp by unit, user, product and
        ' type.
        SQL = SQL & " ORDER BY HTC.FechaHora, HTC.IDConjunto, HTC.IDUsuario, HTC.IDProducto, HTC.IDTipoTransaccion"

        Return SQL

    End Function
#End Region

    ''' <summary>
    ''' Returns a fragment that starts with " AND", to be appended after a WHERE clause. Each base
    ''' option and its XAgrupadoContenedor variant share the same list of transaction types.
    ''' VerificaConjuntoCeroXAgrupadoContenedor is grouped with VerificaConjunto here, so it gets
    ''' list (2), not the (52) used for VerificaConjuntoCero.
    ''' </summary>
    Private Function _ArmaTipoTransaccion(ByVal OpcionConsulta As OpcionConsulta) As String

        Dim SQL As New System.Text.StringBuilder

        ' An option that matches no Case adds no transaction-type condition to the outer query.
        Select Case OpcionConsulta
            '20111005 - INFCPO - No. 88 - Tipo Transacción Crea Conjunto
            Case HistTransConjunto_Class.OpcionConsulta.CreaConjunto, HistTransConjunto_Class.OpcionConsulta.CreaConjuntoXAgrupadoContenedor
                SQL.Append(" AND HTC.IDTipoTransaccion IN (1,16,17,21,42,43,51,54,56)")
                '20111005 - INFCPO - No. 88
            Case HistTransConjunto_Class.OpcionConsulta.VerificaConjunto, HistTransConjunto_Class.OpcionConsulta.VerificaConjuntoCeroXAgrupadoContenedor
                SQL.Append(" AND HTC.IDTipoTransaccion IN (2)")

            Case HistTransConjunto_Class.OpcionConsulta.VerificaConjuntoCero
                SQL.Append(" AND HTC.IDTipoTransaccion IN (52)")

            Case HistTransConjunto_Class.OpcionConsulta.AjustaACero
                SQL.Append(" AND HTC.IDTipoTransaccion IN (8)")
                '20111005 - INFCPO - No. 88
            Case HistTransConjunto_Class.OpcionConsulta.SurteConjunto, HistTransConjunto_Class.OpcionConsulta.SurteConjuntoXAgrupadoContenedor
                SQL.Append(" AND HTC.IDTipoTransaccion IN (5)")

            Case HistTransConjunto_Class.OpcionConsulta.SalidaConjunto, HistTransConjunto_Class.OpcionConsulta.SalidaConjuntoXAgrupadoContenedor
                SQL.Append(" AND HTC.IDTipoTransaccion IN (7)")
        End Select

        ' For every option except the two Surte ones, a row is kept only when its FechaHora equals
        ' the latest FechaHora of the same unit among the same transaction types. Each unit then
        ' appears at its most recent such transaction. For example, a unit with type 2 records at
        ' 10:00 and 11:00 yields only the 11:00 row for VerificaConjunto, while Surte options keep
        ' every row.
        If OpcionConsulta <> HistTransConjunto_Class.OpcionConsulta.SurteConjunto And OpcionConsulta <> HistTransConjunto_Class.OpcionConsulta.SurteConjuntoXAgrupadoContenedor Then

            SQL.Append(" AND HTC.FechaHora IN")
            SQL.Append(" (SELECT MAX(FechaHora) FROM  HistTransConjunto")

            Select Case OpcionConsulta
                '20111005 - INFCPO - No. 88 - Tipo Transacción Crea Conjunto
                Case HistTransConjunto_Class.OpcionConsulta.CreaConjunto, HistTransConjunto_Class.OpcionConsulta.CreaConjuntoXAgrupadoContenedor
                    ' These inner lists must match the outer lists above. If they differed, MAX
                    ' would come from another set of types, and the outer row could fail the IN
                    ' match and disappear.
                    SQL.Append(" WHERE IDTipoTransaccion IN (1,16,17,21,42,43,51,54,56)")
                    '20111005 - INFCPO - No. 88
                Case HistTransConjunto_Class.OpcionConsulta.VerificaConjunto, HistTransConjunto_Class.OpcionConsulta.VerificaConjuntoCeroXAgrupadoContenedor
                    SQL.Append(" WHERE IDTipoTransaccion IN (2)")

                Case HistTransConjunto_Class.OpcionConsulta.VerificaConjuntoCero
                    SQL.Append(" WHERE IDTipoTransaccion IN (52)")

                Case HistTransConjunto_Class.OpcionConsulta.AjustaACero
                    SQL.Append(" WHERE IDTipoTransaccion IN (8)")

                Case HistTransConjunto_Class.OpcionConsulta.SalidaConjunto, HistTransConjunto_Class.OpcionConsulta.SalidaConjuntoXAgrupadoContenedor
                    SQL.Append(" WHERE IDTipoTransaccion IN (7)")
            End Select

            ' Warehouse and company are also applied inside the subquery, so the maximum is taken
            ' within the same scope as the outer filters and not from history elsewhere.
            If Me.IDBodega <> Nothing Then
                SQL.Append(" AND IDBodega = ")
                SQL.Append(Me.IDBodega.ToString)
            End If

            If Me.IDCompania <> Nothing Then
                SQL.Append(" AND IDCompania = ")
                SQL.Append(Me.IDCompania.ToString)
            End If
            ' The subquery is tied to the outer unit, so it gives that unit's maximum FechaHora,
            ' and the outer FechaHora is matched against it with IN.
            SQL.Append(" AND IDConjunto = HTC.IDConjunto")
            ' Because the subquery is tied to a single IDConjunto, grouping by it returns at most
            ' one MAX value, which IN then compares.
            SQL.Append(" GROUP BY IDConjunto)")

        End If

        Return SQL.ToString

    End Function

    ''' <summary>
    ''' Full detail query: history rows with the names of their related entities. WITH (NOLOCK)
    ''' reads do not wait on locks held by writers and can return rows that are not yet committed.
    ''' </summary>
    Private Function _ConsultaHistTransConjunto(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim SQL As New StringBuilder

        SQL.Append("SELECT HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, B.Nombre AS NombreBodega, ")
        SQL.Append(" HTC.IDCompania, Cia.Nombre AS NombreCompania, HTC.IDTipoContenedor, TCon.Nombre AS NombreTipoContenedor, HTC.IDContenedor, HTC.IDDocumentoIngreso, ")
        SQL.Append(" HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, DI.IDTipoIngreso, HTC.IDDocumentoSalida, HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, ")
        SQL.Append(" DS.IDTipoSalida, HTC.IDEstadoCalidad, EC.Nombre AS NombreEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, ")
        SQL.Append(" UM.Nombre AS NombreUnidadMedida, HTC.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HTC.IDRol, ")
        SQL.Append(" R.Nombre AS NombreRol, HTC.IDEquipo, E.Nombre AS NombreEquipo, HTC.IDDestino, D.Nombre AS NombreDestino, HTC.ConjuntoOrigen, HTC.EtiquetaMaestra, ")
        SQL.Append(" HTC.Posicion, HTC.LoteInterno, HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, HTC.FechaReanalisis, ")
        SQL.Append(" HTC.FechaCaducidad, HTC.Observacion, HTC.Nota1, HTC.Nota2")
        SQL.Append(" FROM HistTransConjunto AS HTC WITH (NOLOCK) INNER JOIN")
        SQL.Append(" TipoTransaccion AS TT WITH (NOLOCK) ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN")
        SQL.Append(" Bodega AS B WITH (NOLOCK) ON HTC.IDBodega = B.IDBodega INNER JOIN")
        SQL.Append(" Compania AS Cia WITH (NOLOCK) ON HTC.IDCompania = Cia.IDCompania INNER JOIN")
        SQL.Append(" TipoContenedor AS TCon WITH (NOLOCK) ON HTC.IDTipoContenedor = TCon.IDTipoContenedor INNER JOIN")
        SQL.Append(" EstadoCalidad AS EC WITH (NOLOCK) ON HTC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN")
        SQL.Append(" Producto AS P WITH (NOLOCK) ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN")
        SQL.Append(" UnidadMedida AS UM WITH (NOLOCK) ON HTC.IDUnidadMedida = UM.IDUnidadMedida ")

        ' With no aisle or side filter, the location join is LEFT OUTER, so rows without a
        ' matching location are still returned with NULL location columns. When either filter is
        ' set, the join is INNER, since the condition on U columns would drop those rows anyway.
        If IDPasillo = Nothing And IDLado = Nothing Then
            SQL.Append(" LEFT OUTER JOIN Ubicacion U(NOLOCK) ON HTC.IDBodega = U.IDBodega")
            SQL.Append(" AND HTC.IDUbicacion = U.IDUbicacion")
        Else
            SQL.Append(" INNER JOIN Ubicacion U(NOLOCK) ON HTC.IDBodega = U.IDBodega")
            SQL.Append(" AND HTC.IDUbicacion = U.IDUbicacion")
        End If

        ' Role, equipment, exit document and destination are optional (LEFT OUTER), but the entry
        ' document on the next line is joined INNER. Rows whose IDDocumentoIngreso has no
        ' DocumentoIngreso match are therefore excluded.
        SQL.Append(" LEFT OUTER JOIN Rol AS R WITH (NOLOCK) ON HTC.IDRol = R.IDRol LEFT OUTER JOIN")
        SQL.Append(" Equipo AS E WITH (NOLOCK) ON HTC.IDEquipo = E.IDEquipo INNER JOIN")
        SQL.Append(" DocumentoIngreso AS DI WITH (NOLOCK) ON HTC.IDDocumentoIngreso = DI.IDDocumentoIngreso LEFT OUTER JOIN")
        SQL.Append(" DocumentoSalida AS DS WITH (NOLOCK) ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida LEFT OUTER JOIN")
        '20111005 - INFCPO - No. 88
        SQL.Append(" Destino AS D WITH (NOLOCK) ON HTC.IDDestino = D.IDDestino")

        ' The always-true condition lets every later clause, including the fragment from
        ' _ArmaTipoTransaccion, start with AND no matter which filters are present.
        SQL.Append(" WHERE 1 = 1 ")

        ' The type fragment may include the latest-record subquery, which refers to the outer
        ' alias HTC.
        SQL.Append(_ArmaTipoTransaccion(OpcionConsulta))


        If Me.IDConjunto <> Nothing Then
            ' This is a prefix match: "AB" finds AB001 and AB17. Only quotes are escaped, so a %
            ' or _ typed in the value also acts as a LIKE wildcard.
            SQL.Append(" AND IDConjunto LIKE '")
            SQL.Append(Replace(Me.IDConjunto, "'", "''"))
            SQL.Append("%'")
        End If

        If Me.FechaHoraInicial <> Nothing Then
            SQL.Append(" AND FechaHora >= ")
            SQL.Append(General_Module.FormateaFechaHora(Me.FechaHoraInicial))
        End If

        If Me.FechaHoraFinal <> Nothing Then
            SQL.Append(" AND FechaHora <= ")
            SQL.Append(General_Module.FormateaFechaHora(Me.FechaHoraFinal))
        End If

        If Me.IDBodega <> Nothing Then
            SQL.Append(" AND HTC.IDBodega = ")
            SQL.Append(Me.IDBodega.ToString)
        End If

        If Me.IDCompania <> Nothing Then
            SQL.Append(" AND HTC.IDCompania = ")
            SQL.Append(Me.IDCompania.ToString)
        End If

        If Me.IDTipoContenedor <> Nothing Then
            SQL.Append(" AND HTC.IDTipoContenedor = ")
            SQL.Append(Me.IDTipoContenedor.ToString)
        End If

        If Me.IDContenedor <> Nothing Then
            ' The container is also matched by prefix, the same way as the unit.
            SQL.Append(" AND IDContenedor LIKE '")
            SQL.Append(Replace(Me.IDContenedor, "'", "''") & "%'")
        End If

        If Me.IDDocumentoIngreso <> Nothing Then
            SQL.Append(" AND HTC.IDDocumentoIngreso = '")
            SQL.Append(Replace(Me.IDDocumentoIngreso, "'", "''"))
            SQL.Append("'")
        End If

        If Me.IDDetalleIngreso <> Nothing Then
            SQL.Append(" AND HTC.IDDetalleIngreso = ")
            SQL.Append(Me.IDDetalleIngreso.ToString)
        End If

        If Me.IDProducto <> Nothing Then
            ' The product is a prefix match here, while the other queries in this file match
            ' IDProducto exactly.
            SQL.Append(" AND HTC.IDProducto LIKE '")
            SQL.Append(Replace(Me.IDProducto, "'", "''"))
            SQL.Append("%'")
        End If

        If Me.IDPasillo <> Nothing Then
            ' This condition on U.IDPasillo depends on the INNER location join chosen above
            ' whenever IDPasillo is set.
            SQL.Append(" AND U.IDPasillo = '")
            SQL.Append(Replace(Me.IDPasillo, "'", "''"))
            SQL.Append("'")
        End If

        If Me.IDLado <> Nothing Then
            SQL.Append(" AND U.IDLado = ")
            SQL.Append(Me.IDLado.ToString)
        End If

        If Me.IDUbicacion <> Nothing Then
            SQL.Append(" AND HTC.IDUbicacion = ")
            SQL.Append(Me.IDUbicacion.ToString)
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            SQL.Append(" AND HTC.IDEstadoCalidad = '")
            SQL.Append(Replace(Me.IDEstadoCalidad, "'", "''"))
            SQL.Append("'")
        End If

        If Me.LoteInterno <> Nothing Then
            ' The internal lot is matched by prefix, whereas LoteProveedor and LoteFabricante
            ' below need an exact match.
            SQL.Append(" AND HTC.LoteInterno LIKE '")
            SQL.Append(Replace(Me.LoteInterno, "'", "''"))
            SQL.Append("%'")
        End If

        If Me.IDOrigen <> Nothing Then
            ' The origin is read from the joined entry document (DI), not from the history row
            ' itself.
            SQL.Append(" AND DI.IDOrigen = '")
            SQL.Append(Replace(Me.IDOrigen, "'", "''"))
            SQL.Append("'")
        End If

        '20111005 - INFCPO - No. 88
        If Me.IDDestino <> Nothing Then
            SQL.Append(" AND HTC.IDDestino = '")
            SQL.Append(Replace(Me.IDDestino, "'", "''"))
            SQL.Append("'")
        End If

        If Me.LoteProveedor <> Nothing Then
            SQL.Append(" AND HTC.LoteProveedor = '")
            SQL.Append(Replace(Me.LoteProveedor, "'", "''"))
            SQL.Append("'")
        End If

        If Me.LoteFabricante <> Nothing Then
            SQL.Append(" AND HTC.LoteFabricante = '")
            SQL.Append(Replace(Me.LoteFabricante, "'", "''"))
            SQL.Append("'")
        End If

        'Para obtener el Orden de los Campos de la Grilla
        SQL.Append(_ArmaOrden())


        Return SQL.ToString
    End Function

    'Agrega consulta para obtener el detalle en el que se despacho el documento de ingreso
    'RQF: C2 - Resumen de actividades mensuales.
    Private Function _SurtidoParaDetalleIngreso() As String

        ' For one entry document, and optionally one of its lines, sums the quantity of type 7
        ' history rows for each exit detail. Type 7 is the code that _ArmaTipoTransaccion uses for
        ' the Salida options. Each row carries its destination, shipment and plates.
        Dim SQL As String

        SQL = " SELECT HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDDocumentoSalida, HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, DocS.IDDestino, "
        SQL = SQL & " D.Nombre AS NombreDestino, DetS.IDEmbarque, DetS.IDDetalleEmbarque, DetE.Placas, SUM(HTC.Cantidad) AS Cantidad"
        SQL = SQL & " FROM HistTransConjunto AS HTC INNER JOIN"
        ' Exit details are identified by a three-part key (document, detail, sub-detail), so all
        ' three parts are needed to avoid matching the wrong sub-detail.
        SQL = SQL & " DetalleSalida AS DetS ON HTC.IDDocumentoSalida = DetS.IDDocumentoSalida AND HTC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        SQL = SQL & " HTC.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
        SQL = SQL & " DocumentoSalida AS DocS ON DetS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        ' These joins are INNER, so exit details with no shipment line or destination do not
        ' appear, and their quantity is not summed.
        SQL = SQL & " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque INNER JOIN"
        SQL = SQL & " Destino AS D ON DocS.IDDestino = D.IDDestino"
        SQL = SQL & " WHERE 1 = 1"

        If Me.IDBodega <> Nothing Then
            SQL = SQL & " AND HTC.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDCompania <> Nothing Then
            SQL = SQL & " AND HTC.IDcompania = " & Me.IDCompania.ToString
        End If

        SQL = SQL & " AND HTC.IDTipoTransaccion = 7"

        ' The entry document is always required and has no Nothing check, unlike the optional
        ' detail line that follows.
        SQL = SQL & " AND HTC.IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"

        If Me.IDDetalleIngreso <> Nothing Then
            SQL = SQL & " AND HTC.IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        End If

        ' The group keys repeat every non-aggregated column, so the rows are split per exit
        ' sub-detail and shipment line.
        SQL = SQL & " GROUP BY HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso,"
        SQL = SQL & " HTC.IDDocumentoSalida, HTC.IDDetalleSalida, HTC.IDSubDetalleSalida,"
        SQL = SQL & " DocS.IDDestino, D.Nombre, DetS.IDembarque,DetS.IDDetalleEmbarque,DetE.Placas"

        SQL = SQL & " ORDER BY HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso"

        Return SQL

    End Function

    ''' <summary>
    ''' Lists the history rows of one user and one transaction type in a warehouse and company, with
    ''' an optional date range and the grid's sort order. All four of these filters are added
    ''' without checks, so all four must be set.
    ''' </summary>
    Private Function _PorUsuarioTipoTransaccion(ByVal cadOuter As String) As String

        Dim SQL As String

        SQL = "SELECT HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, HTC.IDCompania, "
        SQL = SQL & " HTC.IDTipoContenedor, HTC.IDContenedor, HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, HTC.IDDocumentoSalida, "
        SQL = SQL & " HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, HTC.IDUbicacion, "
        SQL = SQL & " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, "
        SQL = SQL & " HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, "
        SQL = SQL & " HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, HTC.Nota1, HTC.Nota2"
        SQL = SQL & " FROM HistTransConjunto AS HTC INNER JOIN"
        SQL = SQL & " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        SQL = SQL & " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto LEFT OUTER JOIN"
        ' The location join is LEFT OUTER, so rows without a location are kept and their U columns
        ' come back NULL.
        SQL = SQL & " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion"

        SQL = SQL & " WHERE HTC.IDBodega = " & Me.IDBodega.ToString
        SQL = SQL & " AND HTC.IDCompania = " & Me.IDCompania.ToString
        SQL = SQL & " AND HTC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        SQL = SQL & " AND HTC.IDTipoTransaccion = " & Me.IDTipoTransaccion.ToString

        If Me.FechaHoraInicial <> Nothing Then
            SQL = SQL & " AND HTC.FechaHora >= " & General_Module.FormateaFechaHora(Me.FechaHoraInicial)
        End If

        If Me.FechaHoraFinal <> Nothing Then
            SQL = SQL & " AND HTC.FechaHora <= " & General_Module.FormateaFechaHora(Me.FechaHoraFinal)
        End If

        'Para que se respete el Orden de los Campos de la Grilla
        SQL = SQL & _ArmaOrden()

        Return SQL

    End Function

    ''' <summary>
    ''' Uses the grid's sort only when both values pass their checks. CampoOrdena must be one or
    ''' more comma-separated names, each made of letters, digits, underscores or dots and not
    ''' starting with a digit. TipoOrdena must be ASC or DESC, in any case. For example, "FechaHora,
    ''' IDProducto" with "desc" passes, but "FechaHora DESC" fails the first check because of the
    ''' inner space.
    ''' </summary>
    Private Function _ArmaOrden() As String

        If Me.CampoOrdena = Nothing OrElse Me.TipoOrdena = Nothing _
            OrElse Not Regex.IsMatch(Me.CampoOrdena, "^\s*[A-Za-z_][A-Za-z0-9_\.]*(\s*,\s*[A-Za-z_][A-Za-z0-9_\.]*)*\s*$") _
            OrElse Not Regex.IsMatch(Me.TipoOrdena, "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase) Then
            ' If either value is missing or fails its check, the default sort by unit and then
            ' time is used.
            Return " ORDER BY IDConjunto, FechaHora"
        End If

        ' The values are inserted as given, spaces and case included. In SQL the direction applies
        ' only to the last listed column, so any earlier columns sort ascending.
        Return " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena

    End Function

#End Region

End Class
