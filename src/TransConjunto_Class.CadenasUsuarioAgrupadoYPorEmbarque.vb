' Builds the SQL text for the per-user activity totals and the per-shipment listings of this
' class; none of these methods runs a query, each returns a string. Every query reads both the
' current TransConjunto table and the HistTransConjunto table and joins their results with UNION
' ALL, so one result covers both tables. The filters come from instance properties (IDBodega,
' IDCompania, IDUsuario, FechaHoraInicial, FechaHoraFinal, IDEmbarque, IDDetalleEmbarque), so
' these must be set before the builders are called. _CreaCondicion picks a builder from the
' OpcionConsulta value. _ClausulaOrden adds the closing ORDER BY from CampoOrdena and TipoOrdena,
' and it only accepts columns from a list each caller supplies.
Imports System.Web
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Partial Public Class TransConjunto_Class

    Inherits ConjuntoGenerica_Class

    ''' <summary>
    ''' Counts each user's rows that have the internal-movement transaction types. The current and
    ''' historical tables are counted separately, and an outer query adds the two counts together.
    ''' </summary>
    Private Function _UsuarioAgrupadoPorMovtoInterno() As String

        ' The outer SELECT sums the Unidades column of the derived table Trans. A user who appears
        ' in both tables therefore ends up as one row.
        _UsuarioAgrupadoPorMovtoInterno = "SELECT IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, SUM(Unidades) AS Unidades FROM ("

        _UsuarioAgrupadoPorMovtoInterno &= " SELECT  TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, COUNT(*) AS Unidades"
        _UsuarioAgrupadoPorMovtoInterno &= " FROM TransConjunto AS TC INNER JOIN Usuario AS U ON TC.IDUsuario = U.IDUsuario"
        ' Warehouse and company filters are always applied. Their values go into the text through
        ' ToString with no quotes around them.
        _UsuarioAgrupadoPorMovtoInterno &= " WHERE TC.IDBodega = " & Me.IDBodega.ToString
        _UsuarioAgrupadoPorMovtoInterno &= " AND TC.IDCompania = " & Me.IDCompania.ToString
        ' The user filter is optional. In VB a String compared with Nothing is also equal when it
        ' is empty, so an empty IDUsuario skips the filter too. Replace doubles every single
        ' quote, so a value ab'c is written as 'ab''c'.
        If Me.IDUsuario <> Nothing Then
            _UsuarioAgrupadoPorMovtoInterno &= " AND TC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        End If
        ' This list of transaction types must match the list in the historical half. Otherwise the
        ' two tables would be counted under different rules.
        _UsuarioAgrupadoPorMovtoInterno &= " AND TC.IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        ' Each date bound is optional and inclusive. The text from FormateaFechaHora is inserted
        ' exactly as returned, and no quotes are added here.
        If Me.FechaHoraInicial <> Nothing Then
            _UsuarioAgrupadoPorMovtoInterno &= " AND TC.FechaHora >= " & FormateaFechaHora(Me.FechaHoraInicial)
        End If
        If Me.FechaHoraFinal <> Nothing Then
            _UsuarioAgrupadoPorMovtoInterno &= " AND TC.FechaHora <= " & FormateaFechaHora(Me.FechaHoraFinal)
        End If
        ' Grouping by the name columns as well as IDUsuario lets the names be selected. Each user
        ' produces one row per table.
        _UsuarioAgrupadoPorMovtoInterno &= " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno"

        ' UNION ALL keeps duplicate rows. Suppose a user has 3 current rows and 3 historical rows.
        ' Both halves then give the identical row (same user, same names, 3). Plain UNION would
        ' merge them and report 3, while UNION ALL lets the outer SUM report 6.
        _UsuarioAgrupadoPorMovtoInterno &= " UNION ALL "

        _UsuarioAgrupadoPorMovtoInterno &= " SELECT HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, COUNT(*) AS Unidades"
        _UsuarioAgrupadoPorMovtoInterno &= " FROM HistTransConjunto AS HTC INNER JOIN Usuario AS U ON HTC.IDUsuario = U.IDUsuario"
        _UsuarioAgrupadoPorMovtoInterno &= " WHERE HTC.IDBodega = " & Me.IDBodega.ToString
        _UsuarioAgrupadoPorMovtoInterno &= " AND HTC.IDCompania = " & Me.IDCompania.ToString
        If Me.IDUsuario <> Nothing Then
            _UsuarioAgrupadoPorMovtoInterno &= " AND HTC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        End If
        ' Same type list as the current-table half above.
        _UsuarioAgrupadoPorMovtoInterno &= " AND HTC.IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        If Me.FechaHoraInicial <> Nothing Then
            _UsuarioAgrupadoPorMovtoInterno &= " AND HTC.FechaHora >= " & FormateaFechaHora(Me.FechaHoraInicial)
        End If
        If Me.FechaHoraFinal <> Nothing Then
            _UsuarioAgrupadoPorMovtoInterno &= " AND HTC.FechaHora <= " & FormateaFechaHora(Me.FechaHoraFinal)
        End If
        _UsuarioAgrupadoPorMovtoInterno &= " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno"
        _UsuarioAgrupadoPorMovtoInterno &= " ) AS Trans "
        ' The outer grouping adds the per-table counts into one total per user.
        _UsuarioAgrupadoPorMovtoInterno &= " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno"
        ' With no valid sort request the result is ordered by Trans.IDUsuario. Otherwise only the
        ' five output columns listed here can be used for sorting.
        _UsuarioAgrupadoPorMovtoInterno &= _ClausulaOrden("Trans.IDUsuario", "IDUsuario", "Nombre", "ApellidoPaterno", "ApellidoMaterno", "Unidades")


    End Function

    ''' <summary>
    ''' Same structure as the internal-movement count, but it counts only transaction types 5, 6 and
    ''' 7 in both tables.
    ''' </summary>
    Private Function _UsuarioAgrupadoPorSalida() As String

        _UsuarioAgrupadoPorSalida = "SELECT IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, SUM(Unidades) AS Unidades FROM ("

        _UsuarioAgrupadoPorSalida &= " SELECT TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, COUNT(*) AS Unidades"
        _UsuarioAgrupadoPorSalida &= " FROM TransConjunto AS TC INNER JOIN Usuario AS U ON TC.IDUsuario = U.IDUsuario"
        _UsuarioAgrupadoPorSalida &= " WHERE TC.IDBodega = " & Me.IDBodega.ToString
        _UsuarioAgrupadoPorSalida &= " AND TC.IDCompania = " & Me.IDCompania.ToString
        If Me.IDUsuario <> Nothing Then
            _UsuarioAgrupadoPorSalida &= " AND TC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        End If
        ' Must stay equal to the type list in the historical half.
        _UsuarioAgrupadoPorSalida &= " AND TC.IDTipoTransaccion IN (5,6,7)"
        If Me.FechaHoraInicial <> Nothing Then
            _UsuarioAgrupadoPorSalida &= " AND TC.FechaHora >= " & FormateaFechaHora(Me.FechaHoraInicial)
        End If
        If Me.FechaHoraFinal <> Nothing Then
            _UsuarioAgrupadoPorSalida &= " AND TC.FechaHora <= " & FormateaFechaHora(Me.FechaHoraFinal)
        End If
        _UsuarioAgrupadoPorSalida &= " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno"

        _UsuarioAgrupadoPorSalida &= " UNION ALL "

        _UsuarioAgrupadoPorSalida &= " SELECT  HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, COUNT(*) AS Unidades"
        _UsuarioAgrupadoPorSalida &= " FROM HistTransConjunto AS HTC INNER JOIN Usuario AS U ON HTC.IDUsuario = U.IDUsuario"
        _UsuarioAgrupadoPorSalida &= " WHERE HTC.IDBodega = " & Me.IDBodega.ToString
        _UsuarioAgrupadoPorSalida &= " AND HTC.IDCompania = " & Me.IDCompania.ToString
        If Me.IDUsuario <> Nothing Then
            _UsuarioAgrupadoPorSalida &= " AND HTC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        End If
        _UsuarioAgrupadoPorSalida &= " AND HTC.IDTipoTransaccion IN (5,6,7)"
        If Me.FechaHoraInicial <> Nothing Then
            _UsuarioAgrupadoPorSalida &= " AND HTC.FechaHora >= " & FormateaFechaHora(Me.FechaHoraInicial)
        End If
        If Me.FechaHoraFinal <> Nothing Then
            _UsuarioAgrupadoPorSalida &= " AND HTC.FechaHora <= " & FormateaFechaHora(Me.FechaHoraFinal)
        End If
        ' The inner grouping gives one row per user from the historical table, and the outer SUM
        ' adds this row to the current-table row.
        _UsuarioAgrupadoPorSalida &= " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno"
        _UsuarioAgrupadoPorSalida &= " ) AS Trans "
        _UsuarioAgrupadoPorSalida &= " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno"
        _UsuarioAgrupadoPorSalida &= _ClausulaOrden("Trans.IDUsuario", "IDUsuario", "Nombre", "ApellidoPaterno", "ApellidoMaterno", "Unidades")

    End Function

    ''' <summary>
    ''' Counts each user's rows from three transaction-type lists together. The result is one
    ''' combined total per user, taken from both tables.
    ''' </summary>
    Private Function _UsuarioAgrupadoIMS() As String

        _UsuarioAgrupadoIMS = "SELECT  IDUsuario, Nombre, ApellidoPaterno, ApellidoMaterno, SUM(Unidades) AS Unidades FROM ("

        _UsuarioAgrupadoIMS &= " SELECT  TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, COUNT(*) AS Unidades"
        _UsuarioAgrupadoIMS &= " FROM TransConjunto AS TC INNER JOIN Usuario AS U ON TC.IDUsuario = U.IDUsuario"
        _UsuarioAgrupadoIMS &= " WHERE TC.IDBodega = " & Me.IDBodega.ToString
        _UsuarioAgrupadoIMS &= " AND TC.IDCompania = " & Me.IDCompania.ToString
        If Me.IDUsuario <> Nothing Then
            _UsuarioAgrupadoIMS &= " AND TC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        End If
        ' The outer parentheses are required. AND binds tighter than OR, so without them the
        ' second and third lists would match rows from any warehouse, company or user. Type 21
        ' appears in two lists, but this is a row filter, so such a row is still counted once.
        _UsuarioAgrupadoIMS &= " AND (TC.IDTipoTransaccion IN (1,2,3,4,21,41)"
        _UsuarioAgrupadoIMS &= " OR TC.IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        _UsuarioAgrupadoIMS &= " OR TC.IDTipoTransaccion IN (5,6,7))"
        If Me.FechaHoraInicial <> Nothing Then
            _UsuarioAgrupadoIMS &= " AND TC.FechaHora >= " & FormateaFechaHora(Me.FechaHoraInicial)
        End If
        If Me.FechaHoraFinal <> Nothing Then
            _UsuarioAgrupadoIMS &= " AND TC.FechaHora <= " & FormateaFechaHora(Me.FechaHoraFinal)
        End If
        _UsuarioAgrupadoIMS &= " GROUP BY TC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno"

        _UsuarioAgrupadoIMS &= " UNION ALL "

        _UsuarioAgrupadoIMS &= " SELECT  HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno, COUNT(*) AS Unidades"
        _UsuarioAgrupadoIMS &= " FROM HistTransConjunto AS HTC INNER JOIN Usuario AS U ON HTC.IDUsuario = U.IDUsuario"
        _UsuarioAgrupadoIMS &= " WHERE HTC.IDBodega = " & Me.IDBodega.ToString
        _UsuarioAgrupadoIMS &= " AND HTC.IDCompania = " & Me.IDCompania.ToString
        If Me.IDUsuario <> Nothing Then
            _UsuarioAgrupadoIMS &= " AND HTC.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        End If
        ' Same grouped type condition as the current-table half. It is parenthesised for the same
        ' reason.
        _UsuarioAgrupadoIMS &= " AND (HTC.IDTipoTransaccion IN (1,2,3,4,21,41)"
        _UsuarioAgrupadoIMS &= " OR HTC.IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        _UsuarioAgrupadoIMS &= " OR HTC.IDTipoTransaccion IN (5,6,7))"
        If Me.FechaHoraInicial <> Nothing Then
            _UsuarioAgrupadoIMS &= " AND HTC.FechaHora >= " & FormateaFechaHora(Me.FechaHoraInicial)
        End If
        If Me.FechaHoraFinal <> Nothing Then
            _UsuarioAgrupadoIMS &= " AND HTC.FechaHora <= " & FormateaFechaHora(Me.FechaHoraFinal)
        End If
        _UsuarioAgrupadoIMS &= " GROUP BY HTC.IDUsuario, U.Nombre, U.ApellidoPaterno, U.ApellidoMaterno"
        _UsuarioAgrupadoIMS &= " ) AS Trans "
        _UsuarioAgrupadoIMS &= " GROUP BY Trans.IDUsuario, Trans.Nombre, Trans.ApellidoPaterno, Trans.ApellidoMaterno"
        ' Default order is Trans.IDUsuario, and only the listed output columns may be requested.
        _UsuarioAgrupadoIMS &= _ClausulaOrden("Trans.IDUsuario", "IDUsuario", "Nombre", "ApellidoPaterno", "ApellidoMaterno", "Unidades")

    End Function

    ''' <summary>
    ''' Selects current-table rows of transaction type 5 that belong to one shipment detail. It
    ''' reaches DetalleEmbarque through the sales-order line in DetalleSalida. The column list is
    ''' matched by position against _ConjuntosHistoricoPorEmbarque when the two are joined with
    ''' UNION ALL.
    ''' </summary>
    Private Function _ConjuntosVigentePorEmbarque(OpcionConsulta As TransConjunto_Class.OpcionConsulta, cadOuter As String) As String

        _ConjuntosVigentePorEmbarque = "SELECT  TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, TC.IDBodega, TC.IDCompania, TC.IDTipoContenedor, TC.IDContenedor, TC.IDDocumentoIngreso, "
        _ConjuntosVigentePorEmbarque &= " TC.IDDetalleIngreso, TC.IDDocumentoMovimientoInterno, DI.IDTipoIngreso, TC.IDDocumentoSalida, TC.IDDetalleSalida, TC.IDSubDetalleSalida, DS.IDTipoSalida, "
        _ConjuntosVigentePorEmbarque &= " TC.IDEstadoCalidad, TC.IDProducto, P.Nombre AS NombreProducto, TC.IDUnidadMedida, TC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, "
        _ConjuntosVigentePorEmbarque &= " TC.IDRol, TC.IDEquipo, TC.IDDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, TC.LoteInterno, TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, "
        _ConjuntosVigentePorEmbarque &= " TC.UnidadXCaja, TC.Cantidad, TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, TC.Nota1, TC.Nota2, DetS.DocumentoAlternativo"
        ' The INNER JOINs drop any row with no match in Producto, DocumentoIngreso,
        ' DocumentoSalida or DetalleSalida. The LEFT OUTER JOIN to Ubicacion keeps rows that have
        ' no location, and their U columns come back NULL.
        _ConjuntosVigentePorEmbarque &= " FROM TransConjunto AS TC INNER JOIN"
        _ConjuntosVigentePorEmbarque &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN"
        _ConjuntosVigentePorEmbarque &= " DocumentoIngreso AS DI ON TC.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        _ConjuntosVigentePorEmbarque &= " DocumentoSalida AS DS ON TC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        _ConjuntosVigentePorEmbarque &= " DetalleSalida AS DetS ON TC.IDDocumentoSalida = DetS.IDDocumentoSalida AND TC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        _ConjuntosVigentePorEmbarque &= " TC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        ' The DetalleSalida line must have both an IDEmbarque and an IDDetalleEmbarque that match
        ' a DetalleEmbarque row.
        _ConjuntosVigentePorEmbarque &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion INNER JOIN DetalleEmbarque DE on DE.IDEmbarque = Dets.IDEmbarque AND DE.IDDetalleEmbarque = DetS.IDDetalleEmbarque"
        _ConjuntosVigentePorEmbarque &= " WHERE TC.IDTipoTransaccion IN (5)"
        ' Shipment and shipment detail are both always filtered. IDEmbarque is quoted with its
        ' quotes doubled, and IDDetalleEmbarque is inserted through ToString with no quotes. No
        ' ORDER BY is added here because _ConjuntosPorEmbarque adds one after the union.
        _ConjuntosVigentePorEmbarque &= " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        _ConjuntosVigentePorEmbarque &= " AND DE.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString


    End Function

    ''' <summary>
    ''' Historical counterpart of _ConjuntosVigentePorEmbarque. Its SELECT list must keep the same
    ''' number, order and kinds of columns, because UNION ALL pairs the columns by position.
    ''' </summary>
    Private Function _ConjuntosHistoricoPorEmbarque(OpcionConsulta As TransConjunto_Class.OpcionConsulta, cadOuter As String) As String

        _ConjuntosHistoricoPorEmbarque = "SELECT HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, HTC.IDBodega, HTC.IDCompania, HTC.IDTipoContenedor, HTC.IDContenedor, "
        _ConjuntosHistoricoPorEmbarque &= " HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, DI.IDTipoIngreso, HTC.IDDocumentoSalida, HTC.IDDetalleSalida, "
        _ConjuntosHistoricoPorEmbarque &= " HTC.IDSubDetalleSalida, DS.IDTipoSalida, HTC.IDEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, HTC.IDUbicacion, U.IDSector, "
        _ConjuntosHistoricoPorEmbarque &= " U.IDPasillo, U.IDLado, U.PosX, U.PosY, HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, "
        _ConjuntosHistoricoPorEmbarque &= " HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, "
        _ConjuntosHistoricoPorEmbarque &= " HTC.Nota1, HTC.Nota2, DetS.DocumentoAlternativo"
        _ConjuntosHistoricoPorEmbarque &= " FROM HistTransConjunto AS HTC INNER JOIN"
        _ConjuntosHistoricoPorEmbarque &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        _ConjuntosHistoricoPorEmbarque &= " DocumentoIngreso AS DI ON HTC.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        _ConjuntosHistoricoPorEmbarque &= " DocumentoSalida AS DS ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        _ConjuntosHistoricoPorEmbarque &= " DetalleSalida AS DetS ON HTC.IDDocumentoSalida = DetS.IDDocumentoSalida AND HTC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        _ConjuntosHistoricoPorEmbarque &= " HTC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        _ConjuntosHistoricoPorEmbarque &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion INNER JOIN"
        ' Same join path to DetalleEmbarque as the current-table query, with the equality written
        ' in the other direction.
        _ConjuntosHistoricoPorEmbarque &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        _ConjuntosHistoricoPorEmbarque &= " WHERE HTC.IDTipoTransaccion IN (5)"
        _ConjuntosHistoricoPorEmbarque &= " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        ' Same shipment filters as the current-table half, with the identical quoting.
        _ConjuntosHistoricoPorEmbarque &= " AND DE.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString

    End Function

    ''' <summary>
    ''' Joins the current and historical shipment rows into one result. The ORDER BY goes after the
    ''' second SELECT, so it sorts the whole union. That is why the sort names below are the output
    ''' column names, such as NombreProducto, rather than table-qualified names.
    ''' </summary>
    Private Function _ConjuntosPorEmbarque(OpcionConsulta As TransConjunto_Class.OpcionConsulta, cadOuter As String) As String

        _ConjuntosPorEmbarque = _ConjuntosVigentePorEmbarque(OpcionConsulta, cadOuter)
        _ConjuntosPorEmbarque &= " UNION ALL "
        _ConjuntosPorEmbarque &= _ConjuntosHistoricoPorEmbarque(OpcionConsulta, cadOuter)
        ' The default "IDConjunto, FechaHora" is used as written only as the fallback. A requested
        ' sort column must be one of the listed names.
        _ConjuntosPorEmbarque &= _ClausulaOrden("IDConjunto, FechaHora",
            "IDConjunto", "FechaHora", "IDUsuario", "IDTipoTransaccion", "IDBodega", "IDCompania", "IDTipoContenedor", "IDContenedor",
            "IDDocumentoIngreso", "IDDetalleIngreso", "IDDocumentoMovimientoInterno", "IDTipoIngreso", "IDDocumentoSalida", "IDDetalleSalida",
            "IDSubDetalleSalida", "IDTipoSalida", "IDEstadoCalidad", "IDProducto", "NombreProducto", "IDUnidadMedida", "IDUbicacion", "IDSector",
            "IDPasillo", "IDLado", "PosX", "PosY", "IDRol", "IDEquipo", "IDDestino", "ConjuntoOrigen", "EtiquetaMaestra", "Posicion", "LoteInterno",
            "LoteFabricante", "LoteProveedor", "CajaXConjunto", "UnidadXCaja", "Cantidad", "FechaReanalisis", "FechaCaducidad", "Observacion",
            "Nota1", "Nota2", "DocumentoAlternativo")

    End Function

    ''' <summary>
    ''' Builds two branches over the current table for one shipment detail. Rows whose IDConjunto
    ''' equals IDContenedor are totalled per set with their product. Rows inside a different
    ''' container are totalled per container, with the product replaced by a fixed label.
    ''' </summary>
    Private Function _ContenedoresVigentePorEmbarque(OpcionConsulta As TransConjunto_Class.OpcionConsulta, cadOuter As String) As String

        ' This first branch gives the column names for the whole union. The container identifiers
        ' from the second branch therefore also appear under IDConjunto.
        _ContenedoresVigentePorEmbarque &= "SELECT  TC.IDConjunto, TC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo, TC.IDProducto, P.Nombre AS NombreProducto, TC.IDUbicacion, "
        _ContenedoresVigentePorEmbarque &= " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, TC.IDDestino, D.Nombre AS NombreDestino, SUM(TC.Cantidad) AS Cantidad"
        _ContenedoresVigentePorEmbarque &= " FROM TransConjunto AS TC INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " DocumentoSalida AS DS ON TC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " DetalleSalida AS DetS ON TC.IDDocumentoSalida = DetS.IDDocumentoSalida AND TC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        _ContenedoresVigentePorEmbarque &= " TC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        _ContenedoresVigentePorEmbarque &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        _ContenedoresVigentePorEmbarque &= " WHERE TC.IDTipoTransaccion IN (5)"
        ' A row whose IDContenedor is NULL satisfies neither = nor <>, so it appears in neither
        ' branch. Every other row falls in exactly one branch.
        _ContenedoresVigentePorEmbarque &= " AND TC.IDConjunto = TC.IDContenedor"   ' hay productos sin contenedor
        _ContenedoresVigentePorEmbarque &= " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        _ContenedoresVigentePorEmbarque &= " AND DE.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
        ' Sums Cantidad per set, document, product, location and destination. A set spread over
        ' two locations therefore yields two rows.
        _ContenedoresVigentePorEmbarque &= " GROUP BY IDConjunto, TC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo,"
        _ContenedoresVigentePorEmbarque &= " TC.IDProducto, P.Nombre, TC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
        _ContenedoresVigentePorEmbarque &= " TC.IDDestino, D.Nombre"

        _ContenedoresVigentePorEmbarque &= " UNION ALL "

        ' Example: sets A (Cantidad 4) and B (Cantidad 6) are both stored with IDContenedor C,
        ' which differs from A and B. They collapse into one row with C under IDConjunto, a NULL
        ' product, 'Multiproducto' and Cantidad 10.
        _ContenedoresVigentePorEmbarque &= " SELECT TC.IDContenedor, TC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo, NULL AS IDProducto, 'Multiproducto' AS NombreProducto, TC.IDUbicacion,"
        _ContenedoresVigentePorEmbarque &= " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, TC.IDDestino, D.Nombre AS NombreDestino, SUM(TC.Cantidad) AS Cantidad"
        _ContenedoresVigentePorEmbarque &= " FROM TransConjunto AS TC INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " DocumentoSalida AS DS ON TC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " DetalleSalida AS DetS ON TC.IDDocumentoSalida = DetS.IDDocumentoSalida AND TC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        _ContenedoresVigentePorEmbarque &= " TC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        _ContenedoresVigentePorEmbarque &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion INNER JOIN"
        _ContenedoresVigentePorEmbarque &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        _ContenedoresVigentePorEmbarque &= " WHERE TC.IDTipoTransaccion IN (5)"
        _ContenedoresVigentePorEmbarque &= " AND TC.IDConjunto <> TC.IDContenedor"   ' hay productos sin contenedor
        _ContenedoresVigentePorEmbarque &= " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        _ContenedoresVigentePorEmbarque &= " AND DE.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
        ' Product columns are left out of the grouping so that quantities of different products in
        ' one container are added together.
        _ContenedoresVigentePorEmbarque &= " GROUP BY IDContenedor, TC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo,"
        _ContenedoresVigentePorEmbarque &= " TC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,TC.IDDestino, D.Nombre"

    End Function

    ''' <summary>
    ''' Historical counterpart of _ContenedoresVigentePorEmbarque, with the same two branches and
    ''' the same column order. The union with the current-table text depends on that order.
    ''' </summary>
    Private Function _ContenedoresHistoricoPorEmbarque(OpcionConsulta As TransConjunto_Class.OpcionConsulta, cadOuter As String) As String

        _ContenedoresHistoricoPorEmbarque &= " SELECT HTC.IDConjunto, HTC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUbicacion, "
        _ContenedoresHistoricoPorEmbarque &= " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, HTC.IDDestino, D.Nombre AS NombreDestino, SUM(HTC.Cantidad) AS Cantidad"
        _ContenedoresHistoricoPorEmbarque &= " FROM HistTransConjunto AS HTC INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " DocumentoSalida AS DS ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " DetalleSalida AS DetS ON HTC.IDDocumentoSalida = DetS.IDDocumentoSalida AND HTC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        _ContenedoresHistoricoPorEmbarque &= " HTC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        _ContenedoresHistoricoPorEmbarque &= " WHERE HTC.IDTipoTransaccion IN (5)"
        ' Same split as in the current-table query. Equal identifiers give a per-set row, and
        ' different identifiers give a per-container row.
        _ContenedoresHistoricoPorEmbarque &= " AND HTC.IDConjunto = HTC.IDContenedor"   ' hay productos sin contenedor
        _ContenedoresHistoricoPorEmbarque &= " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        _ContenedoresHistoricoPorEmbarque &= " AND DE.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
        _ContenedoresHistoricoPorEmbarque &= " GROUP BY IDConjunto, HTC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo,"
        _ContenedoresHistoricoPorEmbarque &= " HTC.IDProducto, P.Nombre, HTC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
        _ContenedoresHistoricoPorEmbarque &= " HTC.IDDestino, D.Nombre"

        _ContenedoresHistoricoPorEmbarque &= " UNION ALL "

        ' Container branch over the historical table. It uses the same NULL product and
        ' 'Multiproducto' label, so it lines up with the current-table branch.
        _ContenedoresHistoricoPorEmbarque &= "SELECT HTC.IDContenedor, HTC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo, NULL AS IDProducto, 'Multiproducto' AS NombreProducto, "
        _ContenedoresHistoricoPorEmbarque &= " HTC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, HTC.IDDestino, D.Nombre AS NombreDestino, SUM(HTC.Cantidad) AS Cantidad"
        _ContenedoresHistoricoPorEmbarque &= " FROM HistTransConjunto AS HTC INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " DocumentoSalida AS DS ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " DetalleSalida AS DetS ON HTC.IDDocumentoSalida = DetS.IDDocumentoSalida AND HTC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        _ContenedoresHistoricoPorEmbarque &= " HTC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion INNER JOIN"
        _ContenedoresHistoricoPorEmbarque &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        _ContenedoresHistoricoPorEmbarque &= " WHERE HTC.IDTipoTransaccion IN (5)"
        _ContenedoresHistoricoPorEmbarque &= " AND HTC.IDConjunto <> HTC.IDContenedor"   ' hay productos sin contenedor
        _ContenedoresHistoricoPorEmbarque &= " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        _ContenedoresHistoricoPorEmbarque &= " AND DE.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
        ' Grouping leaves out the product, as in the current-table container branch, so mixed
        ' products are added into one Cantidad.
        _ContenedoresHistoricoPorEmbarque &= " GROUP BY IDContenedor, HTC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo,"
        _ContenedoresHistoricoPorEmbarque &= " HTC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,HTC.IDDestino, D.Nombre"

    End Function

    ''' <summary>
    ''' Chains four SELECTs: two branches from each table. One ORDER BY then sorts all of them. The
    ''' default IDConjunto also sorts the container rows, because their container identifier sits in
    ''' that column.
    ''' </summary>
    Private Function _ContenedoresPorEmbarque(OpcionConsulta As TransConjunto_Class.OpcionConsulta, cadOuter As String) As String

        _ContenedoresPorEmbarque = _ContenedoresVigentePorEmbarque(OpcionConsulta, cadOuter)
        _ContenedoresPorEmbarque &= " UNION ALL "
        _ContenedoresPorEmbarque &= _ContenedoresHistoricoPorEmbarque(OpcionConsulta, cadOuter)
        _ContenedoresPorEmbarque &= _ClausulaOrden("IDConjunto",
            "IDConjunto", "IDDocumentoSalida", "DocumentoReferencia", "DocumentoAlternativo", "IDProducto", "NombreProducto", "IDUbicacion",
            "IDSector", "IDPasillo", "IDLado", "PosX", "PosY", "IDDestino", "NombreDestino", "Cantidad")

    End Function

    ''' <summary>
    ''' Returns the closing ORDER BY text. It uses CampoOrdena and TipoOrdena only when both are
    ''' set, the direction is ASC or DESC, and the field matches a name in columnas. In every other
    ''' case it falls back to ordenPorOmision. Example: CampoOrdena "Trans.nombre" and TipoOrdena "
    ''' desc " give " ORDER BY Nombre DESC".
    ''' </summary>
    Private Function _ClausulaOrden(ordenPorOmision As String, ParamArray columnas() As String) As String

        ' Or evaluates both sides. An unset or empty value in either property gives the default
        ' order.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Return " ORDER BY " & ordenPorOmision
        End If
        Dim campo As String = Me.CampoOrdena.Trim()
        ' Only the text after the last dot is compared, so a table-qualified name such as
        ' "TC.Cantidad" matches "Cantidad".
        If campo.Contains(".") Then
            campo = campo.Substring(campo.LastIndexOf("."c) + 1)
        End If
        Dim tipo As String = Me.TipoOrdena.Trim().ToUpperInvariant()
        ' The direction is trimmed and upper-cased first, so " asc " is accepted. Any other word
        ' falls back to the default instead of being inserted.
        If tipo <> "ASC" AndAlso tipo <> "DESC" Then
            Return " ORDER BY " & ordenPorOmision
        End If
        ' The comparison ignores case, and the returned text uses the spelling from columnas, not
        ' the caller's text. If columnas is empty or has no match, the default order is used.
        For Each columna As String In columnas
            If String.Equals(columna, campo, StringComparison.OrdinalIgnoreCase) Then
                Return " ORDER BY " & columna & " " & tipo
            End If
        Next
        Return " ORDER BY " & ordenPorOmision

    End Function

    ''' <summary>
    ''' Picks the query text for the requested OpcionConsulta. If the value matches no Case, the
    ''' function returns Nothing.
    ''' </summary>
    Private Function _CreaCondicion(OpcionConsulta As TransConjunto_Class.OpcionConsulta, cadOuter As String) As String

        Select Case OpcionConsulta
            ' For the two plain movement options, this method adds the ORDER BY itself after the
            ' builder's text.
            Case TransConjunto_Class.OpcionConsulta.MovimientoTransaccion
                _CreaCondicion = _MovimientoTransaccion()
                _CreaCondicion &= " ORDER BY TC.IDUsuario, TC.IDProducto, TC.IDTipoTransaccion"

            Case TransConjunto_Class.OpcionConsulta.MovimientoDetalleTransaccion
                _CreaCondicion = _MovimientoDetalleTransaccion()
                _CreaCondicion &= " ORDER BY TC.FechaHora, TC.IDConjunto, TC.IDUsuario, TC.IDProducto, TC.IDTipoTransaccion"

            ' The movement option with history appends the historical query after UNION ALL. It
            ' then adds one ORDER BY for the combined text.
            Case TransConjunto_Class.OpcionConsulta.MovimientoTransaccionHistorico
                _CreaCondicion = _MovimientoTransaccion()
                _CreaCondicion &= " UNION ALL "
                _CreaCondicion &= _MovimientoHistorico()
                _CreaCondicion &= " ORDER BY TC.IDUsuario, TC.IDProducto, TC.IDTipoTransaccion"

            Case TransConjunto_Class.OpcionConsulta.MovimientoDetalleTransaccionHistorico
                _CreaCondicion = _MovimientoDetalleTransaccion()
                _CreaCondicion &= " UNION ALL "
                _CreaCondicion &= _MovimientoDetalleHistorico()
                _CreaCondicion &= " ORDER BY TC.FechaHora, TC.IDConjunto, TC.IDUsuario, TC.IDProducto, TC.IDTipoTransaccion"

            ' Joins six parts with UNION ALL. The result starts as Nothing, and Nothing
            ' concatenated with a string gives just the string, so &= works here. No ORDER BY is
            ' added for this option.
            Case TransConjunto_Class.OpcionConsulta.Kardex
                _CreaCondicion &= _KardexIngresoTransaccion()
                _CreaCondicion &= " UNION ALL "
                _CreaCondicion &= _KardexIngresoHistorico()
                _CreaCondicion &= " UNION ALL "
                _CreaCondicion &= _KardexAjusteTransaccion()
                _CreaCondicion &= " UNION ALL "
                _CreaCondicion &= _KardexAjusteHistorico()
                _CreaCondicion &= " UNION ALL "
                _CreaCondicion &= _KardexSalidaTransaccion()
                _CreaCondicion &= " UNION ALL "
                _CreaCondicion &= _KardexSalidaHistorico()

            ' Any ordering for these options has to come from the builders themselves, because
            ' nothing is added here.
            Case TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuario
                _CreaCondicion = _TipoTransaccionAgrupadoUsuario()


            Case TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorIngreso
                _CreaCondicion = _TipoTransaccionAgrupadoUsuarioPorIngreso()


            Case TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorMovtoInterno
                _CreaCondicion = _TipoTransaccionAgrupadoUsuarioPorMovtoInterno()

            Case TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioPorSalida
                _CreaCondicion = _TipoTransaccionAgrupadoUsuarioPorSalida()

            Case TransConjunto_Class.OpcionConsulta.TipoTransaccionAgrupadoUsuarioIMS
                _CreaCondicion = _TipoTransaccionAgrupadoUsuarioIMS()

            ' Only these two options and the two shipment options receive cadOuter.
            Case TransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccion
                _CreaCondicion = _PorUsuarioTipoTransaccion(cadOuter)

            Case TransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccionTH
                _CreaCondicion = _PorUsuarioTipoTransaccionTH(cadOuter)

            ' The user-total builders each add their own ORDER BY through _ClausulaOrden.
            Case TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorIngreso
                _CreaCondicion = _UsuarioAgrupadoPorIngreso()

            Case TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorMovtoInterno
                _CreaCondicion = _UsuarioAgrupadoPorMovtoInterno()

            Case TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoPorSalida
                _CreaCondicion = _UsuarioAgrupadoPorSalida()

            Case TransConjunto_Class.OpcionConsulta.UsuarioAgrupadoIMS
                _CreaCondicion = _UsuarioAgrupadoIMS()

            ' The shipment builders read IDEmbarque and IDDetalleEmbarque from the instance, so
            ' both must be set before this option is used.
            Case TransConjunto_Class.OpcionConsulta.ConjuntosPorEmbarque
                _CreaCondicion = _ConjuntosPorEmbarque(OpcionConsulta, cadOuter)

            Case TransConjunto_Class.OpcionConsulta.ContenedoresPorEmbarque
                _CreaCondicion = _ContenedoresPorEmbarque(OpcionConsulta, cadOuter)


        End Select


    End Function

End Class
