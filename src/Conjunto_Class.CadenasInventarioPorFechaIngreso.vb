' Builds SQL Server query text for two inventory reports from filter properties already set on the
' instance, and returns it as a string without running it. The first report gives stock per
' warehouse and product, split into six age buckets by the latest receipt transaction before
' FechaInicio. _CreaCadenaSeleccionaInventarioPorFechaIngreso reads the strDB setting and passes
' the work to the builder for that database. The second report lists pallets grouped by container.
' In both, a filter is left out when its property is 0 or Nothing, numbers go in via ToString, and
' string values go in with single quotes doubled.
Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements IDisposable

    ' ************************************************************ 
    '       FUNCION QUE CREA CADENA SQL PARA SELECCIONAR 
    '       EL INVENTARIO POR RANGO DE FECHA INGRESO
    ' ************************************************************
    Private Function _CreaCadenaSeleccionaInventarioPorFechaIngresoSQL() As String
        ' DESCRIPCION: Esta funcion crea la cadena SQL para seleccionar el inventario
        '              en el rango de fecha
        '
        Dim strSQLString As String

        ' The outer query pivots the result. Each of the six inner branches yields rows with its
        ' sum in one Cantidad column and 0 in the other five, so summing per warehouse and product
        ' gives one row per pair with all six buckets side by side.
        strSQLString = " SELECT TT.IDBodega, TT.NombreBodega, TT.IDProducto, TT.NombreProducto, "
        strSQLString &= " SUM(Cantidad1) as Cantidad1,SUM(Cantidad2) as Cantidad2,SUM(Cantidad3) as Cantidad3,"
        strSQLString &= " SUM(Cantidad4) as Cantidad4,SUM(Cantidad5) as Cantidad5,SUM(Cantidad6) as Cantidad6"
        strSQLString &= " FROM ("

        ' Bucket 1 holds stock whose latest receipt falls between FechaInicio and 15 days before
        ' it. The five branches that follow repeat this branch's joins and filters exactly,
        ' changing only the date window and the column that carries the sum, so a filter added
        ' here must be added to all six.
        strSQLString &= " SELECT C.IDBodega,B.Nombre AS NombreBodega ,P.IDProducto,P.Nombre AS NombreProducto,"
        strSQLString &= " SUM(C.Cantidad)AS Cantidad1,0 AS Cantidad2,0 AS Cantidad3,0 AS Cantidad4,0 AS Cantidad5,0 AS Cantidad6"
        strSQLString &= " FROM Producto P, Conjunto C,Bodega B"
        strSQLString &= " WHERE C.IDBodega = B.IDBodega"
        strSQLString &= " AND   C.IDcompania = P.IDcompania"
        strSQLString &= " AND   C.IDProducto = P.IDProducto"
        ' The company is always applied here, unlike the container query, which skips it when
        ' IDCompania is 0.
        strSQLString &= " AND   P.IDCompania = " & IDCompania.ToString
        ' Drops any Conjunto that has a ConjuntoTarea row with task type 1, 8 or 9, however many
        ' such rows exist.
        strSQLString &= " AND IDconjunto not in (SELECT IDConjunto"
        strSQLString &= " FROM ConjuntoTarea "
        strSQLString &= " WHERE IDTipoTarea in (1,8,9))"

        ' Matches a Conjunto to its receipt detail through a single concatenated key. STR pads the
        ' detail number to a fixed width, so detail 7 of document A1 becomes A1 followed by the
        ' right-justified 7. Both sides build the key the same way, so they must keep the same
        ' expression to go on matching.
        strSQLString &= " AND C.IDDocumentoIngreso + STR(C.IDDetalleIngreso) IN "
        strSQLString &= " (SELECT IDDocumentoIngreso + STR(IDDetalleIngreso)"
        strSQLString &= " FROM TransDetalleIngreso TDI"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDCompania = " & IDCompania.ToString
        ' Window for bucket 1: at or before FechaInicio and later than 15 days before it. A
        ' receipt exactly 15 days before therefore falls in bucket 2, and one after FechaInicio
        ' falls in no bucket.
        strSQLString &= " AND FechaHora <= " & FormateaFecha(Me.FechaInicio)
        strSQLString &= " AND FechaHora > DATEADD(day,-15," & FormateaFecha(Me.FechaInicio) & ")"
        ' Only the latest type-1 transaction of each document and detail decides the bucket. This
        ' MAX is taken over all dates and companies, so a detail whose latest type-1 transaction
        ' lies after FechaInicio matches no window and is not counted.
        strSQLString &= " AND FechaHora = (SELECT MAX(FechaHora)"
        strSQLString &= " FROM TransDetalleIngreso"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDDocumentoIngreso = TDI.IDDocumentoIngreso"
        strSQLString &= " AND IDDetalleIngreso = TDI.IDDetalleIngreso))"

        ' Limits rows to the warehouses linked to IDUsuario for this company in
        ' UsuarioBodegaCompania. A user with no linked warehouse gets no rows.
        strSQLString &= " AND C.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania WHERE IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "')"

        ' A zero IDBodega means all of the user's warehouses.
        If Me.IDBodega <> 0 Then
            strSQLString &= " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        ' IDProducto is used as a LIKE pattern with nothing appended. Without % or _ it acts as an
        ' equality test, and wildcards in it widen the match. VB treats Nothing and an empty
        ' string alike here, so both skip the filter.
        If Me.IDProducto <> Nothing Then
            strSQLString &= " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' Filtra por tipo de producto
        If Me.IDTipoProducto <> 0 Then
            strSQLString &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        ' Filtra por grupo producto
        If Me.IDGrupoProducto <> 0 Then
            strSQLString &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        ' Filtra por línea de venta
        If Me.IDLineaVenta <> 0 Then
            strSQLString &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ' Filtra por división de producto
        If Me.IDDivisionProducto <> 0 Then
            strSQLString &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        ' Filtra por familia de producto
        If Me.IDFamiliaProducto <> 0 Then
            strSQLString &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        ' Grouping inside each branch gives at most one row per warehouse and product per bucket
        ' before the union.
        strSQLString &= " GROUP BY C.IDBodega,B.Nombre,P.IDProducto,P.Nombre"

        ' UNION ALL keeps every branch row as it is, so the outer SUM adds up all six buckets
        ' without any row being merged away.
        strSQLString &= " UNION ALL"
        ' 15 días
        strSQLString &= " (SELECT  C.IDBodega,B.Nombre AS NombreBodega ,P.IDProducto,P.Nombre AS NombreProducto,"
        ' Bucket 2: only Cantidad2 carries the sum in this branch.
        strSQLString &= " 0 AS Cantidad1, SUM(C.Cantidad) AS Cantidad2,0 AS Cantidad3,0 AS Cantidad4,0 AS Cantidad5,0 AS Cantidad6"
        strSQLString &= " FROM Producto P, Conjunto C,Bodega B"
        strSQLString &= " WHERE C.IDBodega = B.IDBodega"
        strSQLString &= " AND    C.IDcompania = P.IDcompania"
        strSQLString &= " AND   C.IDProducto = P.IDProducto"
        strSQLString &= " AND   P.IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDconjunto not in (SELECT IDConjunto"
        strSQLString &= " FROM ConjuntoTarea "
        strSQLString &= " WHERE IDTipoTarea in (1,8,9))"

        strSQLString &= " AND C.IDDocumentoIngreso + STR(C.IDDetalleIngreso) IN "
        strSQLString &= " (SELECT IDDocumentoIngreso + STR(IDDetalleIngreso)"
        strSQLString &= " FROM TransDetalleIngreso TDI"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDCompania = " & IDCompania.ToString
        ' Window for bucket 2: 15 days or more before FechaInicio, and less than 30. For example,
        ' a receipt 20 days before passes both tests and is counted here.
        strSQLString &= " AND FechaHora <= DATEADD(day,-15," & FormateaFecha(Me.FechaInicio) & ")"
        strSQLString &= " AND FechaHora > DATEADD(day,-30," & FormateaFecha(Me.FechaInicio) & ")"
        strSQLString &= " AND FechaHora = (SELECT MAX(FechaHora)"
        strSQLString &= " FROM TransDetalleIngreso"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDDocumentoIngreso = TDI.IDDocumentoIngreso"
        strSQLString &= " AND IDDetalleIngreso = TDI.IDDetalleIngreso))"

        strSQLString &= " AND C.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania WHERE IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDUSuario = '" & Replace(IDUsuario, "'", "''") & "')"

        If Me.IDBodega <> 0 Then
            strSQLString &= " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDProducto <> Nothing Then
            strSQLString &= " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' Filtra por tipo de producto
        If Me.IDTipoProducto <> 0 Then
            strSQLString &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        ' Filtra por grupo producto
        If Me.IDGrupoProducto <> 0 Then
            strSQLString &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        ' Filtra por línea de venta
        If Me.IDLineaVenta <> 0 Then
            strSQLString &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ' Filtra por división de producto
        If Me.IDDivisionProducto <> 0 Then
            strSQLString &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        ' Filtra por familia de producto
        If Me.IDFamiliaProducto <> 0 Then
            strSQLString &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        ' The closing parenthesis ends this branch, which is wrapped in parentheses like the four
        ' that follow it.
        strSQLString &= " GROUP BY C.IDBodega,B.Nombre,P.IDProducto,P.Nombre)"

        ' 30 días
        strSQLString &= " UNION ALL"
        strSQLString &= " (SELECT  C.IDBodega,B.Nombre AS NombreBodega ,P.IDProducto,P.Nombre AS NombreProducto,"
        ' Bucket 3: only the third column carries the sum.
        strSQLString &= " 0 AS Cantidad1 ,0 AS Cantidad2,SUM(C.Cantidad) AS cantidad3,0 AS Cantidad4,0 AS Cantidad5,0 AS Cantidad6"
        strSQLString &= " FROM Producto P, Conjunto C,Bodega B"
        strSQLString &= " WHERE C.IDBodega = B.IDBodega"
        strSQLString &= " AND    C.IDcompania = P.IDcompania"
        strSQLString &= " AND   C.IDProducto = P.IDProducto"
        strSQLString &= " AND   P.IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDconjunto not in (SELECT IDConjunto"
        strSQLString &= " FROM ConjuntoTarea "
        strSQLString &= " WHERE IDTipoTarea in (1,8,9))"

        strSQLString &= " AND C.IDDocumentoIngreso + STR(C.IDDetalleIngreso) IN "
        strSQLString &= " (SELECT IDDocumentoIngreso + STR(IDDetalleIngreso)"
        strSQLString &= " FROM TransDetalleIngreso TDI"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDCompania = " & IDCompania.ToString
        ' Window for bucket 3: 30 days or more before FechaInicio, and less than 90.
        strSQLString &= " AND FechaHora <= DATEADD(day,-30," & FormateaFecha(Me.FechaInicio) & ")"
        strSQLString &= " AND FechaHora > DATEADD(day,-90," & FormateaFecha(Me.FechaInicio) & ")"
        strSQLString &= " AND FechaHora = (SELECT MAX(FechaHora)"
        strSQLString &= " FROM TransDetalleIngreso"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDDocumentoIngreso = TDI.IDDocumentoIngreso"
        strSQLString &= " AND IDDetalleIngreso = TDI.IDDetalleIngreso))"

        strSQLString &= " AND C.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania WHERE IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDUSuario = '" & Replace(IDUsuario, "'", "''") & "')"

        If Me.IDBodega <> 0 Then
            strSQLString &= " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDProducto <> Nothing Then
            strSQLString &= " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' Filtra por tipo de producto
        If Me.IDTipoProducto <> 0 Then
            strSQLString &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        ' Filtra por grupo producto
        If Me.IDGrupoProducto <> 0 Then
            strSQLString &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        ' Filtra por línea de venta
        If Me.IDLineaVenta <> 0 Then
            strSQLString &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ' Filtra por división de producto
        If Me.IDDivisionProducto <> 0 Then
            strSQLString &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        ' Filtra por familia de producto
        If Me.IDFamiliaProducto <> 0 Then
            strSQLString &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        strSQLString &= " GROUP BY C.IDBodega,B.Nombre,P.IDProducto,P.Nombre)"

        ' 90 días
        strSQLString &= " UNION ALL"
        strSQLString &= " (SELECT  C.IDBodega,B.Nombre AS NombreBodega ,P.IDProducto,P.Nombre AS NombreProducto,"
        ' Bucket 4: only Cantidad4 carries the sum.
        strSQLString &= " 0 AS Cantidad1 ,0 AS Cantidad2,0 AS Cantidad3,SUM(C.Cantidad) AS Cantidad4,0 AS Cantidad5,0 AS Cantidad6"
        strSQLString &= " FROM Producto P, Conjunto C,Bodega B"
        strSQLString &= " WHERE C.IDBodega = B.IDBodega"
        strSQLString &= " AND    C.IDcompania = P.IDcompania"
        strSQLString &= " AND   C.IDProducto = P.IDProducto"
        strSQLString &= " AND   P.IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDconjunto not in (SELECT IDConjunto"
        strSQLString &= " FROM ConjuntoTarea "
        strSQLString &= " WHERE IDTipoTarea in (1,8,9))"

        strSQLString &= " AND C.IDDocumentoIngreso + STR(C.IDDetalleIngreso) IN "
        strSQLString &= " (SELECT IDDocumentoIngreso + STR(IDDetalleIngreso)"
        strSQLString &= " FROM TransDetalleIngreso TDI"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDCompania = " & IDCompania.ToString
        ' Window for bucket 4: 90 days or more before FechaInicio, and less than 180.
        strSQLString &= " AND FechaHora <= DATEADD(day,-90," & FormateaFecha(Me.FechaInicio) & ")"
        strSQLString &= " AND FechaHora > DATEADD(day,-180," & FormateaFecha(Me.FechaInicio) & ") "
        strSQLString &= " AND FechaHora = (SELECT MAX(FechaHora)"
        strSQLString &= " FROM TransDetalleIngreso"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDDocumentoIngreso = TDI.IDDocumentoIngreso"
        strSQLString &= " AND IDDetalleIngreso = TDI.IDDetalleIngreso))"

        strSQLString &= " AND C.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania WHERE IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDUSuario = '" & Replace(IDUsuario, "'", "''") & "')"

        If Me.IDBodega <> 0 Then
            strSQLString &= " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDProducto <> Nothing Then
            strSQLString &= " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' Filtra por tipo de producto
        If Me.IDTipoProducto <> 0 Then
            strSQLString &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        ' Filtra por grupo producto
        If Me.IDGrupoProducto <> 0 Then
            strSQLString &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        ' Filtra por línea de venta
        If Me.IDLineaVenta <> 0 Then
            strSQLString &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ' Filtra por división de producto
        If Me.IDDivisionProducto <> 0 Then
            strSQLString &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        ' Filtra por familia de producto
        If Me.IDFamiliaProducto <> 0 Then
            strSQLString &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        strSQLString &= " GROUP BY C.IDBodega,B.Nombre,P.IDProducto,P.Nombre)"

        ' 180 días
        strSQLString &= " UNION ALL"
        strSQLString &= " (SELECT  C.IDBodega,B.Nombre AS NombreBodega ,P.IDProducto,P.Nombre AS NombreProducto,"
        ' Bucket 5: only Cantidad5 carries the sum.
        strSQLString &= " 0 AS Cantidad1 ,0 AS Cantidad2,0 AS Cantidad3,0 AS Cantidad4, SUM(C.Cantidad) AS Cantidad5,0 AS Cantidad6"
        strSQLString &= " FROM Producto P, Conjunto C,Bodega B"
        strSQLString &= " WHERE C.IDBodega = B.IDBodega"
        strSQLString &= " AND   C.IDcompania = P.IDcompania"
        strSQLString &= " AND   C.IDProducto = P.IDProducto"
        strSQLString &= " AND   P.IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDconjunto not in (SELECT IDConjunto"
        strSQLString &= " FROM ConjuntoTarea "
        strSQLString &= " WHERE IDTipoTarea in (1,8,9))"

        strSQLString &= " AND C.IDDocumentoIngreso + STR(C.IDDetalleIngreso) IN "
        strSQLString &= " (SELECT IDDocumentoIngreso + STR(IDDetalleIngreso)"
        strSQLString &= " FROM TransDetalleIngreso TDI"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDCompania = " & IDCompania.ToString
        ' Window for bucket 5: 180 days or more before FechaInicio, and less than 360.
        strSQLString &= " AND FechaHora <= DATEADD(day,-180," & FormateaFecha(Me.FechaInicio) & ")"
        strSQLString &= " AND FechaHora > DATEADD(day,-360," & FormateaFecha(Me.FechaInicio) & ") "
        strSQLString &= " AND FechaHora = (SELECT MAX(FechaHora)"
        strSQLString &= " FROM TransDetalleIngreso"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDDocumentoIngreso = TDI.IDDocumentoIngreso"
        strSQLString &= " AND IDDetalleIngreso = TDI.IDDetalleIngreso))"

        strSQLString &= " AND C.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania WHERE IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDUSuario = '" & Replace(IDUsuario, "'", "''") & "')"

        If Me.IDBodega <> 0 Then
            strSQLString &= " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDProducto <> Nothing Then
            strSQLString &= " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' Filtra por tipo de producto
        If Me.IDTipoProducto <> 0 Then
            strSQLString &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        ' Filtra por grupo producto
        If Me.IDGrupoProducto <> 0 Then
            strSQLString &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        ' Filtra por línea de venta
        If Me.IDLineaVenta <> 0 Then
            strSQLString &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ' Filtra por división de producto
        If Me.IDDivisionProducto <> 0 Then
            strSQLString &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        ' Filtra por familia de producto
        If Me.IDFamiliaProducto <> 0 Then
            strSQLString &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        strSQLString &= " GROUP BY C.IDBodega,B.Nombre,P.IDProducto,P.Nombre)"

        ' más de 360 días
        strSQLString &= " UNION ALL"
        strSQLString &= " (SELECT  C.IDBodega,B.Nombre AS NombreBodega ,P.IDProducto,P.Nombre AS NombreProducto,"
        ' Bucket 6: only Cantidad6 carries the sum.
        strSQLString &= " 0 AS Cantidad1 ,0 AS Cantidad2,0 AS Cantidad3,0 AS Cantidad4,0 AS Cantidad5, SUM(C.Cantidad) AS Cantidad6"
        strSQLString &= " FROM Producto P, Conjunto C,Bodega B"
        strSQLString &= " WHERE C.IDBodega = B.IDBodega"
        strSQLString &= " AND    C.IDcompania = P.IDcompania"
        strSQLString &= " AND   C.IDProducto = P.IDProducto"
        strSQLString &= " AND   P.IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDconjunto not in (SELECT IDConjunto"
        strSQLString &= " FROM ConjuntoTarea "
        strSQLString &= " WHERE IDTipoTarea in (1,8,9))"

        strSQLString &= " AND C.IDDocumentoIngreso + STR(C.IDDetalleIngreso) IN "
        strSQLString &= " (SELECT IDDocumentoIngreso + STR(IDDetalleIngreso)"
        strSQLString &= " FROM TransDetalleIngreso TDI"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDCompania = " & IDCompania.ToString
        ' The last bucket has no lower bound, so every receipt 360 days or more before FechaInicio
        ' is counted here.
        strSQLString &= " AND FechaHora <= DATEADD(day,-360," & FormateaFecha(Me.FechaInicio) & ") "
        strSQLString &= " AND FechaHora = (SELECT MAX(FechaHora)"
        strSQLString &= " FROM TransDetalleIngreso"
        strSQLString &= " WHERE IDTipoTransaccion = 1"
        strSQLString &= " AND IDDocumentoIngreso = TDI.IDDocumentoIngreso"
        strSQLString &= " AND IDDetalleIngreso = TDI.IDDetalleIngreso))"

        strSQLString &= " AND C.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania WHERE IDCompania = " & IDCompania.ToString
        strSQLString &= " AND IDUSuario = '" & Replace(IDUsuario, "'", "''") & "')"

        If Me.IDBodega <> 0 Then
            strSQLString &= " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDProducto <> Nothing Then
            strSQLString &= " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' Filtra por tipo de producto
        If Me.IDTipoProducto <> 0 Then
            strSQLString &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        ' Filtra por grupo producto
        If Me.IDGrupoProducto <> 0 Then
            strSQLString &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        ' Filtra por línea de venta
        If Me.IDLineaVenta <> 0 Then
            strSQLString &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ' Filtra por división de producto
        If Me.IDDivisionProducto <> 0 Then
            strSQLString &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        ' Filtra por familia de producto
        If Me.IDFamiliaProducto <> 0 Then
            strSQLString &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        ' The two closing parentheses end the last branch and the derived table TT that the outer
        ' query reads.
        strSQLString &= " GROUP BY C.IDBodega,B.Nombre,P.IDProducto,P.Nombre)) AS TT"
        ' Groups by the names as well as the IDs, so the names can be selected without aggregating
        ' them. The IDs decide the grouping, because each ID carries one name through its join.
        strSQLString &= " GROUP BY TT.IDBodega, TT.NombreBodega, TT.IDProducto, TT.NombreProducto"

        Return strSQLString

    End Function

    ' ************************************************************ 
    '       FUNCION QUE CREA CADENA SQL PARA SELECCIONAR 
    '       EL INVENTARIO POR RANGO DE FECHA INGRESO
    ' ************************************************************
    Private Function _CreaCadenaSeleccionaInventarioPorFechaIngresoORA() As String
        ' DESCRIPCION: Esta funcion crea la cadena SQL para seleccionar el inventario
        '              en el rango de fecha
        '
        Dim strSQLString As String

        Return strSQLString

    End Function

    ' ************************************************************ 
    '       FUNCION QUE CREA CADENA SQL PARA SELECCIONAR 
    '       EL INVENTARIO POR RANGO DE FECHA INGRESO
    ' ************************************************************
    Private Function _CreaCadenaSeleccionaInventarioPorFechaIngresoDB2() As String
        ' DESCRIPCION: Esta funcion crea la cadena SQL para seleccionar el inventario
        '              en el rango de fecha
        '

        Dim strSQLString As String

        Return strSQLString

    End Function

    ' ************************************************************ 
    '       FUNCION QUE CREA CADENA SQL PARA SELECCIONAR EL 
    '       INVENTARIO POR RANGO DE FECHA INGRESO
    ' ************************************************************
    Private Function _CreaCadenaSeleccionaInventarioPorFechaIngreso() As String
        ' DESCRIPCION: Esta funcion crea la cadena SQL para seleccionar el inventario
        '              en el rango de fecha
        '
        Dim strSQLString As String
        Dim strDB As String

        ' Toma tipo de DB desde archivo de configuración
        strDB = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        ' Reads the first value stored under the strDB key in appSettings. The key must be
        ' present, because GetValues returns Nothing for a missing key and GetValue would then
        ' fail. The comparisons below are exact and case-sensitive.
        If strDB = "SQL" Then
            strSQLString = _CreaCadenaSeleccionaInventarioPorFechaIngresoSQL()
        ElseIf strDB = "ORA" Then
            strSQLString = _CreaCadenaSeleccionaInventarioPorFechaIngresoORA()
        ElseIf strDB = "DB2" Then
            strSQLString = _CreaCadenaSeleccionaInventarioPorFechaIngresoDB2()
        End If

        Return strSQLString

    End Function

    ' ************************************************************ 
    '       FUNCION QUE CREA CADENA SQL PARA AGRUPAR LOS PALLETS
    '       POR CONTENEDOR
    ' ************************************************************
    Private Function _CreaCadenaSeleccionaPalletsXAgrupadoContenedor() As String
        ' DESCRIPCION: Esta funcion crea la cadena SQL para seleccionar los
        '              pallets guardados en Conjunto, agrupados por contenedor
        '

        Dim strSQLString As String

        ' Collapses all Conjunto rows of one container into a single row. Cantidad is summed, and
        ' the other columns are taken with MAX, which skips NULLs.
        strSQLString = "SELECT IDContenedor, MAX(IDDocumentoIngreso) AS IDDocumentoIngreso,"
        strSQLString &= " MAX(IDDetalleIngreso) AS IDDetalleIngreso, MAX(IDProducto) AS IDProducto,"
        strSQLString &= " MAX(Nombre) AS NombreProducto, SUM(Cantidad) AS Cantidad, MAX(IDUbicacion) AS IDUbicacion,"
        strSQLString &= " MAX(IDSector) AS IDSector, MAX(IDPasillo) AS IDPasillo, MAX(IDLado) AS IDLado,"
        strSQLString &= " MAX(PosX) AS PosX, MAX(PosY) AS PosY, MAX(Posicion)AS Posicion,Observacion"
        strSQLString &= " FROM"
        strSQLString &= "  (SELECT Conjunto.IDContenedor,"
        ' A row that is the container itself (IDConjunto equals IDContenedor) shows its own
        ' document, detail, product and name. Any other row in the container shows Consolidado,
        ' NULL, MultiProducto or NULL instead. After MAX, the detail and name come from the
        ' container's own row, while the document and product are whichever string sorts higher
        ' against the placeholder.
        strSQLString &= "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDDocumentoIngreso ELSE 'Consolidado' END AS IDDocumentoIngreso,"
        strSQLString &= "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDDetalleIngreso ELSE NULL END AS IDDetalleIngreso,"
        strSQLString &= "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDProducto ELSE 'MultiProducto' END AS IDProducto,"
        strSQLString &= "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Producto.Nombre ELSE NULL END AS Nombre,"
        strSQLString &= "      Conjunto.Cantidad, Conjunto.IDUbicacion, IDSector, IDPasillo, IDLado, PosX, PosY, Conjunto.Posicion,Conjunto.Observacion"
        strSQLString &= "   FROM"
        ' The derived table Contenedor chooses which containers qualify. All the optional filters
        ' below apply only inside it, and the outer join then brings back every Conjunto row of
        ' each chosen container. For example, filtering by product X still returns a container
        ' that holds X and Y, with both quantities summed.
        strSQLString &= "      Conjunto INNER JOIN (SELECT DISTINCT Conjunto.IDContenedor,"
        strSQLString &= "      Ubicacion.IDSector IDSector, Ubicacion.IDPasillo IDPasillo, Ubicacion.IDLado IDLado,"
        ' Posicion and Observacion are taken from the outer Conjunto, not from this DISTINCT. A
        ' container yields one row here per distinct location.
        strSQLString &= "      Ubicacion.PosX PosX, Ubicacion.PosY PosY"
        strSQLString &= "      FROM"
        ' The inner joins keep only Conjunto rows whose receipt document and detail both exist.
        strSQLString &= "         Conjunto INNER JOIN DocumentoIngreso"
        strSQLString &= "            ON Conjunto.IDDocumentoIngreso = DocumentoIngreso.IDDocumentoIngreso"
        strSQLString &= "                  INNER JOIN DetalleIngreso"
        strSQLString &= "            ON Conjunto.IDDocumentoIngreso = DetalleIngreso.IDDocumentoIngreso"
        strSQLString &= "            AND Conjunto.IDDetalleIngreso = DetalleIngreso.IDDetalleIngreso"
        ' The LEFT JOIN keeps Conjunto rows that have no location, with their sector, aisle, side
        ' and position columns set to NULL.
        strSQLString &= "                  LEFT JOIN Ubicacion"
        strSQLString &= "            ON Conjunto.IDBodega = Ubicacion.IDBodega"
        strSQLString &= "            AND Conjunto.IDUbicacion = Ubicacion.IDUbicacion"
        ' WHERE 1=1 lets every optional filter below begin with AND, whichever of them are
        ' present.
        strSQLString &= "      WHERE 1=1"
        ' Filtra por bodega
        If Me.IDBodega <> 0 Then
            strSQLString &= " AND Conjunto.IDBodega = " & Me.IDBodega.ToString
        End If

        ' Filtra por compañía
        If Me.IDCompania <> 0 Then
            strSQLString &= " AND Conjunto.IDCompania = " & Me.IDCompania.ToString
        End If

        ' Filtra por conjunto
        If Me.IDConjunto <> Nothing Then
            ' String filters are skipped when the property is Nothing or an empty string, since VB
            ' compares the two as equal.
            strSQLString &= " AND Conjunto.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        End If

        ' Filtra por contenedor
        If Me.IDContenedor <> Nothing Then
            strSQLString &= " AND Conjunto.IDContenedor = '" & Replace(Me.IDContenedor, "'", "''") & "'"
        End If

        ' Filtra por producto
        If Me.IDProducto <> Nothing Then
            strSQLString &= " AND Conjunto.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' Filtra por estado de calidad
        If Me.IDEstadoCalidad <> Nothing Then
            strSQLString &= " AND Conjunto.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        End If

        ' Filtra por Ubicacion(inventario en Sala de Ventas)
        If Me.IDUbicacion <> 0 Then
            strSQLString &= " AND Conjunto.IDUbicacion = " & Me.IDUbicacion.ToString
        End If

        ' Filtra por documento de ingreso
        If Me.IDDocumentoIngreso <> Nothing Then
            ' This tests the same value as Conjunto.IDDocumentoIngreso, because the join sets them
            ' equal.
            strSQLString &= " AND DocumentoIngreso.IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
        End If

        ' Filtra por origen
        If Me.IDOrigen <> Nothing Then
            strSQLString &= " AND DocumentoIngreso.IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        End If

        ' Filtra por destino
        If Me.IDDestino <> Nothing Then
            strSQLString &= " AND Conjunto.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
        End If

        ' Filtra por lote del proveedor
        If Me.LoteProveedor <> Nothing Then
            ' Prefix match: % is appended to the value. Any % or _ inside the value still acts as
            ' a wildcard, because only quotes are escaped.
            strSQLString &= " AND Conjunto.LoteProveedor LIKE '" & Replace(Me.LoteProveedor, "'", "''") & "%'"
        End If

        ' Filtra por lote del fabricante
        If Me.LoteFabricante <> Nothing Then
            strSQLString &= " AND Conjunto.LoteFabricante LIKE '" & Replace(Me.LoteFabricante, "'", "''") & "%'"
        End If

        ' Filtra por pasillo
        If Me.IDPasillo <> Nothing Then
            ' This filters on the left-joined Ubicacion, so once it is set, containers whose rows
            ' have no location drop out.
            strSQLString &= " AND Ubicacion.IDPasillo = '" & Replace(Me.IDPasillo, "'", "''") & "'"
        End If

        ' Closes the derived table and joins it back to Conjunto on the container ID, which makes
        ' every row of a qualifying container part of the result.
        strSQLString &= "         ) Contenedor"
        strSQLString &= "         ON Conjunto.IDContenedor = Contenedor.IDContenedor"
        ' The inner join to Producto on company and product drops any Conjunto row whose product
        ' has no match for that company.
        strSQLString &= "            INNER JOIN Producto"
        strSQLString &= "       ON Conjunto.IDCompania = Producto.IDCompania"
        strSQLString &= "       AND Conjunto.IDProducto = Producto.IDProducto) AS Conjuntos"
        ' Grouping also by Observacion means a container whose rows carry different observations
        ' yields one output row per distinct observation.
        strSQLString &= " GROUP BY IDContenedor,Observacion"
        ' If either the sort field or the direction is Nothing or empty, the result falls back to
        ' ordering by container ID. Or evaluates both tests, which is harmless here.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQLString &= " ORDER BY IDContenedor"
        Else
            ' The sort field is wrapped in brackets with any ] doubled, so it is read as one
            ' quoted identifier. It must therefore name a column of the outer result, such as
            ' Cantidad.
            strSQLString &= " ORDER BY [" & Replace(Me.CampoOrdena.Trim(), "]", "]]") & "]"
            ' Only DESC, in any letter case and ignoring surrounding spaces, sorts descending. Any
            ' other non-empty value sorts ascending.
            If String.Equals(Me.TipoOrdena.Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then
                strSQLString &= " DESC"
            Else
                strSQLString &= " ASC"
            End If
        End If

        Return strSQLString

    End Function

End Class
