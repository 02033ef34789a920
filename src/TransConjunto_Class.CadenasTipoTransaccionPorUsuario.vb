' Builds SQL Server query text for per-user reports over transaction rows kept in two tables of
' the same shape, TransConjunto and HistTransConjunto. Every builder reads shared class state
' (IDBodega, IDCompania, IDUsuario, IDTipoTransaccion, FechaHoraInicial, FechaHoraFinal,
' CampoOrdena, TipoOrdena), so that state must be set before the call, and the text is returned
' without being run. The grouped builders count rows in each table separately, join the two counts
' with UNION ALL and add them in an outer query. The detail builders return the rows themselves.
' Each builder ends with the same ordering step, which uses the caller's sort only after
' _OrdenValido accepts it.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public Class TransConjunto_Class
    Inherits ConjuntoGenerica_Class

#Region "Métodos"

    ''' <summary>
    ''' Returns one row per user and transaction type with a count of matching rows from both
    ''' tables, limited to the type list 1,2,3,4,21,41. The bodega, company and optional user and
    ''' date filters are repeated in each half of the union, so a change to one half must be copied
    ''' to the other.
    ''' </summary>
    Private Function _TipoTransaccionAgrupadoUsuarioPorIngreso() As String
        Dim cad As String

        ' The outer query reads the derived table Trans and adds up the per-table counts, so
        ' Unidades is the combined total for each user and type.
        cad = "SELECT IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, IDTipoTransaccion," &
                " NombreTipoTransaccion, SUM(Unidades) AS Unidades FROM ("
        cad &= " SELECT TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " TC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, COUNT(*)  AS Unidades "
        cad &= " FROM TransConjunto AS TC INNER JOIN" &
                " Usuario AS U ON TC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion"
        ' Numeric IDs are appended as literals through ToString and are not quoted.
        cad &= " WHERE TC.IDBodega = " + IDBodega.ToString()
        cad &= " AND TC.IDCompania = " + IDCompania.ToString()
        ' In Visual Basic an empty string compares equal to Nothing, so both Nothing and "" leave
        ' out the user filter and return every user.
        If IDUsuario <> Nothing Then
            ' Single quotes are doubled before the value is wrapped in quotes, so a user ID of
            ' O'Neil becomes 'O''Neil' in the SQL text.
            cad &= " AND TC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If

        ' Type 21 is also in the list used by _TipoTransaccionAgrupadoUsuarioPorMovtoInterno, so
        ' its rows are counted in both of those reports.
        cad &= " AND TC.IDTipoTransaccion IN (1,2,3,4,21,41)"

        ' Each bound is added only when set, and both use >= and <=, so rows exactly at either
        ' bound are included. FormateaFechaHora's result is appended with no quotes added, so it
        ' has to supply the complete SQL literal.
        If FechaHoraInicial <> Nothing Then
            cad &= " AND TC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND TC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        ' The inner GROUP BY must list every selected column that is not aggregated, and it
        ' includes the name columns so they can be returned next to the count.
        cad &= " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, TC.IDTipoTransaccion, TT.Nombre"

        ' UNION ALL keeps duplicate rows. If both tables gave the same user and type a count of 3,
        ' plain UNION would merge them into one row of 3, and the outer sum would be 3 instead of
        ' 6.
        cad &= " UNION ALL "

        cad &= " SELECT  HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, HTC.IDTipoTransaccion," &
                " TT.Nombre AS NombreTipoTransaccion, COUNT(*) AS Unidades"
        cad &= " FROM HistTransConjunto AS HTC INNER JOIN" &
                " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion"
        cad &= " WHERE HTC.IDBodega = " + IDBodega.ToString()
        cad &= " AND HTC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND HTC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If
        cad &= " AND HTC.IDTipoTransaccion IN (1,2,3,4,21,41)"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND HTC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND HTC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre"

        ' SQL Server requires an alias on a derived table, and the outer query and the default
        ' ORDER BY both refer to it as Trans.
        cad &= " ) AS Trans "

        ' Merges the one or two rows for each user and type. For example, 3 matching rows in
        ' TransConjunto and 2 in HistTransConjunto give inner counts of 3 and 2, and the result is
        ' 5.
        cad &= " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno," &
                " Trans.IDTipoTransaccion, Trans.NombreTipoTransaccion"

        ' Or and OrElse have equal precedence and are read left to right, so this is (CampoOrdena
        ' empty Or TipoOrdena empty) OrElse Not valid. _OrdenValido runs only when both values are
        ' non-empty. In every other case the fixed default order is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            cad &= " ORDER BY Trans.IDUsuario, Trans.IDTipoTransaccion"
        Else
            ' Both values are appended as they are, so a CampoOrdena that _OrdenValido accepts
            ' must still name columns the outer query can sort on.
            cad &= " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cad
    End Function

    ''' <summary>
    ''' Uses the same two-table count and sum as _TipoTransaccionAgrupadoUsuarioPorIngreso. Only the
    ''' type list changes, to 8 through 15, 20 and 21.
    ''' </summary>
    Private Function _TipoTransaccionAgrupadoUsuarioPorMovtoInterno() As String
        Dim cad As String

        cad = "SELECT IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, IDTipoTransaccion," &
                " NombreTipoTransaccion, SUM(Unidades) AS Unidades FROM ("
        cad &= " SELECT TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " TC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, COUNT(*)  AS Unidades"
        cad &= " FROM TransConjunto AS TC INNER JOIN" &
                " Usuario AS U ON TC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion"
        cad &= " WHERE TC.IDBodega = " + IDBodega.ToString()
        cad &= " AND TC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND TC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If
        ' This list has to match the one in the HistTransConjunto half, or the two halves would
        ' count different types.
        cad &= " AND TC.IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND TC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND TC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, TC.IDTipoTransaccion, TT.Nombre"

        cad &= " UNION ALL "

        cad &= " SELECT HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, COUNT(*)  AS Unidades"
        cad &= " FROM HistTransConjunto AS HTC INNER JOIN" &
                " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion"
        cad &= " WHERE HTC.IDBodega = " + IDBodega.ToString()
        cad &= " AND HTC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND HTC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If
        cad &= " AND HTC.IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND HTC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND HTC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre"

        cad &= " ) AS Trans "

        cad &= " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno," &
                " Trans.IDTipoTransaccion, Trans.NombreTipoTransaccion"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            cad &= " ORDER BY Trans.IDUsuario, Trans.IDTipoTransaccion"
        Else
            cad &= " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cad
    End Function

    ''' <summary>
    ''' Uses the same two-table count and sum pattern, limited to types 5, 6 and 7.
    ''' </summary>
    Private Function _TipoTransaccionAgrupadoUsuarioPorSalida() As String
        Dim cad As String

        cad = "SELECT IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, IDTipoTransaccion," &
                " NombreTipoTransaccion, SUM(Unidades) AS Unidades FROM ("
        cad &= " SELECT TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " TC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, COUNT(*)  AS Unidades"
        cad &= " FROM TransConjunto AS TC INNER JOIN" &
                " Usuario AS U ON TC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion"
        cad &= " WHERE TC.IDBodega = " + IDBodega.ToString()
        cad &= " AND TC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND TC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If
        ' The HistTransConjunto half repeats this list, and the two must stay equal.
        cad &= " AND TC.IDTipoTransaccion IN (5,6,7)"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND TC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND TC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " TC.IDTipoTransaccion, TT.Nombre"

        cad &= " UNION ALL "

        cad &= " SELECT HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, COUNT(*) AS Unidades"
        cad &= " FROM HistTransConjunto AS HTC INNER JOIN" &
                " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion"
        cad &= " WHERE HTC.IDBodega = " + IDBodega.ToString()
        cad &= " AND HTC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND HTC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If
        cad &= " AND HTC.IDTipoTransaccion IN (5,6,7)"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND HTC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND HTC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre"

        cad &= " ) AS Trans "

        cad &= " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno," &
                " Trans.IDTipoTransaccion, Trans.NombreTipoTransaccion"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            cad &= " ORDER BY Trans.IDUsuario, Trans.IDTipoTransaccion"
        Else
            cad &= " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cad
    End Function

    ''' <summary>
    ''' Counts per user and type across the union of the three type lists used by the builders
    ''' above, giving one combined report for all of them.
    ''' </summary>
    Private Function _TipoTransaccionAgrupadoUsuarioIMS() As String
        Dim cad As String

        cad = "SELECT  IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, IDTipoTransaccion," &
                " NombreTipoTransaccion, SUM(Unidades) AS Unidades FROM ("
        cad &= " SELECT TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " TC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, COUNT(*) AS Unidades"
        cad &= " FROM TransConjunto AS TC INNER JOIN" &
                " Usuario AS U ON TC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion"
        cad &= " WHERE TC.IDBodega = " + IDBodega.ToString()
        cad &= " AND TC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND TC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If

        ' The outer parentheses keep the three ORed lists inside a single AND term. Without them,
        ' a row of a listed type could pass even when its bodega, company or user did not match. A
        ' type-21 row matches two lists but is still counted once, because it is a single row that
        ' passes the filter.
        cad &= " AND (TC.IDTipoTransaccion IN (1,2,3,4,21,41)"
        cad &= " OR TC.IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        cad &= " OR TC.IDTipoTransaccion IN (5,6,7))"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND TC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND TC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " TC.IDTipoTransaccion, TT.Nombre"

        cad &= " UNION ALL "

        cad &= " SELECT  HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, COUNT(*) AS Unidades"
        cad &= " FROM HistTransConjunto AS HTC INNER JOIN" &
                " Usuario AS U ON HTC.IDUsuario = U.IDUsuario INNER JOIN" &
                " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion"
        cad &= " WHERE HTC.IDBodega = " + IDBodega.ToString()
        cad &= " AND HTC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND HTC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If

        cad &= " AND (HTC.IDTipoTransaccion IN (1,2,3,4,21,41)"
        cad &= " OR HTC.IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        cad &= " OR HTC.IDTipoTransaccion IN (5,6,7))"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND HTC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND HTC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " HTC.IDTipoTransaccion, TT.Nombre"

        cad &= " ) AS Trans "

        cad &= " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno," &
                " Trans.IDTipoTransaccion, Trans.NombreTipoTransaccion"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            cad &= " ORDER BY Trans.IDUsuario, Trans.IDTipoTransaccion"
        Else
            cad &= " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cad
    End Function

    ''' <summary>
    ''' Returns the individual TransConjunto rows for one user and one transaction type, with the
    ''' type name, product name and location fields. Unlike the grouped builders, the user filter is
    ''' always added, so IDUsuario must be set before calling.
    ''' </summary>
    Private Function _PorUsuarioTipoTransaccion(ByVal cadOuter As String) As String
        Dim cad As String

        cad = "SELECT TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion," &
            " TT.Nombre AS NombreTipoTransaccion, TC.IDBodega, TC.IDCompania, TC.IDTipoContenedor, "
        cad &= " TC.IDContenedor, TC.IDDocumentoIngreso, TC.IDDetalleIngreso, TC.IDDocumentoMovimientoInterno," &
            " TC.IDDocumentoSalida, TC.IDDetalleSalida, "
        cad &= " TC.IDSubDetalleSalida, TC.IDEstadoCalidad, TC.IDProducto, P.Nombre AS NombreProducto," &
            " TC.IDUnidadMedida, TC.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, "
        cad &= " U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, TC.IDRol, TC.IDEquipo, TC.IDDestino," &
            " TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, TC.LoteInterno, "
        cad &= " TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad," &
            " TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, TC.Nota1, TC.Nota2"
        cad &= " FROM TransConjunto AS TC INNER JOIN"
        cad &= " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        ' The INNER JOIN on Producto matches on both company and product, so a row with no
        ' matching product is left out. The LEFT OUTER JOIN on Ubicacion keeps rows with no
        ' matching location and returns NULL in the U columns. Here U stands for Ubicacion, not
        ' Usuario.
        cad &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto LEFT OUTER JOIN"
        cad &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion"
        cad &= " WHERE TC.IDBodega = " + IDBodega.ToString()
        cad &= " AND TC.IDCompania = " + IDCompania.ToString()
        cad &= " AND TC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        ' IDTipoTransaccion is matched exactly, not against a list.
        cad &= " AND TC.IDTipoTransaccion = " + IDTipoTransaccion.ToString()
        If FechaHoraInicial <> Nothing Then
            cad &= " AND TC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND TC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            ' The default sort uses bare column names, which resolve to the TC columns in the
            ' select list.
            cad &= " ORDER BY IDConjunto, FechaHora"
        Else
            cad &= " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cad
    End Function

    ''' <summary>
    ''' Same selection as _PorUsuarioTipoTransaccion, with the matching HistTransConjunto rows added
    ''' through UNION ALL so that current and historical rows come back together.
    ''' </summary>
    Private Function _PorUsuarioTipoTransaccionTH(ByVal cadOuter As String) As String
        Dim cad As String

        cad = "SELECT  TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion," &
            " TT.Nombre AS NombreTipoTransaccion, TC.IDBodega, TC.IDCompania, TC.IDTipoContenedor, "
        cad &= " TC.IDContenedor, TC.IDDocumentoIngreso, TC.IDDetalleIngreso, TC.IDDocumentoMovimientoInterno," &
            " TC.IDDocumentoSalida, TC.IDDetalleSalida, "
        cad &= " TC.IDSubDetalleSalida, TC.IDEstadoCalidad, TC.IDProducto, P.Nombre AS NombreProducto," &
            " TC.IDUnidadMedida, TC.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, "
        cad &= " U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, TC.IDRol, TC.IDEquipo, TC.IDDestino," &
            " TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, TC.LoteInterno, "
        cad &= " TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad," &
            " TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, TC.Nota1, TC.Nota2"
        cad &= " FROM TransConjunto AS TC INNER JOIN"
        cad &= " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        cad &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto LEFT OUTER JOIN"
        cad &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion"
        cad &= " WHERE TC.IDBodega = " + IDBodega.ToString()
        cad &= " AND TC.IDCompania = " + IDCompania.ToString()
        cad &= " AND TC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        cad &= " AND TC.IDTipoTransaccion = " + IDTipoTransaccion.ToString()
        If FechaHoraInicial <> Nothing Then
            cad &= " AND TC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND TC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        ' The second SELECT must list its columns in the same count and order as the first,
        ' because UNION ALL pairs columns by position. A column added to one half has to be added
        ' to the other at the same place.
        cad = cad &
             " UNION ALL "
        cad = cad &
             "SELECT  HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion," &
                " TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, HTC.IDCompania, "
        cad = cad &
             " HTC.IDTipoContenedor, HTC.IDContenedor, HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso," &
                " HTC.IDDocumentoMovimientoInterno, HTC.IDDocumentoSalida, "
        cad = cad &
             " HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDEstadoCalidad, HTC.IDProducto," &
                " P.Nombre AS NombreProducto, HTC.IDUnidadMedida, HTC.IDUbicacion, "
        cad = cad &
             " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad," &
                " HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, "
        cad = cad &
             " HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, HTC.LoteFabricante, HTC.LoteProveedor," &
                " HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, "
        cad = cad &
             " HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, HTC.Nota1, HTC.Nota2"
        cad = cad &
             " FROM HistTransConjunto AS HTC INNER JOIN"
        cad = cad &
             " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        cad = cad &
             " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto LEFT OUTER JOIN"
        cad = cad &
             " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion"
        ' The HistTransConjunto half repeats the same bodega, company, user, type and date
        ' filters, so both halves cover the same scope.
        cad = cad &
             " WHERE HTC.IDBodega = " + IDBodega.ToString()
        cad = cad &
             " AND HTC.IDCompania = " + IDCompania.ToString()
        cad = cad &
             " AND HTC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        cad = cad &
             " AND HTC.IDTipoTransaccion = " + IDTipoTransaccion.ToString()
        If FechaHoraInicial <> Nothing Then
            cad = cad &
                 " AND HTC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad = cad &
                 " AND HTC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        ' An ORDER BY after a UNION sorts the combined result and refers to its output column
        ' names. That is why the default uses IDConjunto and FechaHora without a table prefix.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            cad &= " ORDER BY IDConjunto, FechaHora"
        Else
            cad &= " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cad
    End Function
    ''' <summary>
    ''' Returns one total per user for the type list 1,2,3,4,21,41, summed over both tables but
    ''' without splitting by type. This is the same pattern as
    ''' _TipoTransaccionAgrupadoUsuarioPorIngreso with the type columns removed.
    ''' </summary>
    Private Function _UsuarioAgrupadoPorIngreso() As String
        Dim cad As String

        cad = "SELECT IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, SUM(Unidades) AS Unidades FROM ("
        cad &= " SELECT  TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " COUNT(*) AS Unidades "
        cad &= " FROM TransConjunto AS TC INNER JOIN" &
                " Usuario AS U ON TC.IDUsuario = U.IDUsuario"
        cad &= " WHERE TC.IDBodega = " + IDBodega.ToString()
        cad &= " AND TC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND TC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If
        cad &= " AND TC.IDTipoTransaccion IN (1,2,3,4,21,41)"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND TC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND TC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno"

        cad &= " UNION ALL "

        cad &= " SELECT HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno," &
                " COUNT(*) AS Unidades"
        cad &= " FROM HistTransConjunto AS HTC INNER JOIN" &
                " Usuario AS U ON HTC.IDUsuario = U.IDUsuario"
        cad &= " WHERE HTC.IDBodega = " + IDBodega.ToString()
        cad &= " AND HTC.IDCompania = " + IDCompania.ToString()
        If IDUsuario <> Nothing Then
            cad &= " AND HTC.IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        End If
        cad &= " AND HTC.IDTipoTransaccion IN (1,2,3,4,21,41)"

        If FechaHoraInicial <> Nothing Then
            cad &= " AND HTC.FechaHora >= " + FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            cad &= " AND HTC.FechaHora <= " + FormateaFechaHora(FechaHoraFinal)
        End If

        cad &= " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno"

        cad &= " ) AS Trans "

        ' With the type columns removed, each user's counts from the two tables collapse into a
        ' single row. For example, 4 rows in one table and 1 in the other give Unidades 5.
        cad &= " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno"

        ' The default sort is by user ID only, since the result has no type column.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            cad &= " ORDER BY Trans.IDUsuario"
        Else
            cad &= " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If

        Return cad
    End Function

    ''' <summary>
    ''' Decides whether CampoOrdena and TipoOrdena may be placed in the ORDER BY text. When it
    ''' returns False, the caller falls back to its fixed default order and raises no error.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        ' Only the trimmed value is checked. The untrimmed TipoOrdena is what gets appended, and
        ' the extra spaces are harmless in SQL.
        Dim tipo As String = Trim(TipoOrdena)
        ' The direction must be ASC or DESC in any letter case, so "desc" and " Asc " pass but
        ' "DESCENDING" fails.
        If Not (String.Equals(tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse
                String.Equals(tipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        ' The field must be a comma-separated list of identifiers, each written plain or in square
        ' brackets and optionally qualified with dots. "Trans.Unidades, [Nombre]" passes.
        ' "Unidades DESC" fails because a space is allowed only around commas, and anything
        ' containing a semicolon, quote or parenthesis also fails. \w also matches non-ASCII
        ' letters and digits.
        Return Regex.IsMatch(CampoOrdena,
            "^\s*(\[\w+\]|\w+)(\.(\[\w+\]|\w+))*(\s*,\s*(\[\w+\]|\w+)(\.(\[\w+\]|\w+))*)*\s*$")
    End Function

#End Region

End Class
