' Builds and runs the SQL that reads the transaction history of sets (conjuntos). _Selecciona asks
' _CreaCondicion for the query that matches a consultation option. For the two shipment options,
' that query is a current-data part joined by UNION ALL to a HistTransConjunto part. Both parts
' are filtered by the instance's IDEmbarque and IDDetalleEmbarque, and the result ends with an
' ORDER BY that _OrdenValido gates. _SeleccionaLlave and _SeleccionaPrimeraTransaccion fetch
' history rows by full key or by earliest time. Each runner takes db from TipoDB, hands it the
' class's Comando when _EsTransaccion is set, and copies db.Err and db.ErrorStr into _Err and
' _ErrorStr.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class HistTransConjunto_Class
    Inherits ConjuntoGenerica_Class

    ''' <summary>
    ''' Checks the caller's sort before it is pasted into ORDER BY. CampoOrdena must be one or more
    ''' comma-separated names made only of word characters, dots and square brackets. TipoOrdena,
    ''' once trimmed, must be ASC or DESC in any letter case. For example, "DS.DocumentoReferencia,
    ''' [Cantidad]" with "desc" passes. "Cantidad DESC" as the field fails, because a space is
    ''' allowed only around a comma.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim campo As String = CStr(CampoOrdena)
        Dim tipo As String = CStr(TipoOrdena)
        ' An unset field or direction makes the order invalid, so the callers fall back to their
        ' default sort.
        If campo Is Nothing OrElse tipo Is Nothing Then Return False
        If Not System.Text.RegularExpressions.Regex.IsMatch(campo.Trim(), "^[\w\.\[\]]+(\s*,\s*[\w\.\[\]]+)*$") Then Return False
        tipo = tipo.Trim()
        Return String.Equals(tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(tipo, "DESC", StringComparison.OrdinalIgnoreCase)
    End Function

#Region "Funciones Privadas"
    ''' <summary>
    ''' Returns the history half of the sets-per-shipment union, with no ORDER BY. It takes every
    ''' HistTransConjunto row of transaction type 5 or 8 whose output line (DetalleSalida) belongs
    ''' to the shipment line. Because it follows a UNION ALL, its columns must match the other half
    ''' in number and order, so a column added here must be added there too. The inner joins drop
    ''' rows with no matching Producto, DocumentoIngreso, DocumentoSalida or DetalleSalida. The LEFT
    ''' join keeps rows with no Ubicacion and gives them NULL sector and position values.
    ''' </summary>
    Private Function _ConjuntosHistoricoPorEmbarque(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        ' IDEmbarque is quoted with each apostrophe doubled, so A'1 becomes 'A''1'.
        ' IDDetalleEmbarque goes in unquoted as its ToString text.
        Return "SELECT  HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, HTC.IDBodega, HTC.IDCompania, HTC.IDTipoContenedor, HTC.IDContenedor, " & _
                    " HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, DI.IDTipoIngreso, HTC.IDDocumentoSalida, HTC.IDDetalleSalida, " & _
                   " HTC.IDSubDetalleSalida, DS.IDTipoSalida, HTC.IDEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, HTC.IDUbicacion, U.IDSector, " & _
                   " U.IDPasillo, U.IDLado, U.PosX, U.PosY, HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, " & _
                   " HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, " & _
                   " HTC.Nota1, HTC.Nota2, DetS.DocumentoAlternativo" & _
            " FROM HistTransConjunto AS HTC INNER JOIN" & _
                  " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN" & _
                  " DocumentoIngreso AS DI ON HTC.IDDocumentoIngreso = DI.IDDocumentoIngreso AND HTC.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN" & _
                  " DocumentoSalida AS DS ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN" & _
                  " DetalleSalida AS DetS ON HTC.IDDocumentoSalida = DetS.IDDocumentoSalida AND HTC.IDDetalleSalida = DetS.IDDetalleSalida AND " & _
                  " HTC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN" & _
                  " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion INNER JOIN" & _
                  " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque" & _
            " WHERE HTC.IDTipoTransaccion IN (5, 8)" & _
            " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'" & _
            " AND DE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
    End Function

    ''' <summary>
    ''' Puts the current and history queries together with UNION ALL, which keeps every row of both
    ''' parts and merges nothing between them. It then sorts the combined rows.
    ''' </summary>
    Private Function _ConjuntosPorEmbarque(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim cad As String = _ConjuntosVigentePorEmbarque(OpcionConsulta, cadOuter)
        cad &= " UNION ALL "
        cad &= _ConjuntosHistoricoPorEmbarque(OpcionConsulta, cadOuter)

        ' An ORDER BY placed after a UNION sorts the whole union. If the sort is unset or
        ' rejected, rows are ordered by IDConjunto and then FechaHora, so the rows of each set
        ' come together in time order.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _OrdenValido() Then
            cad &= " ORDER BY IDConjunto, FechaHora"
        Else
            ' For example, CampoOrdena "NombreProducto" with TipoOrdena "DESC" appends " ORDER BY
            ' NombreProducto DESC".
            cad &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return cad
    End Function

    ''' <summary>
    ''' Sums the current TransConjunto rows of the shipment line per container, using two UNION ALL
    ''' branches. Both branches produce the same 16 columns in the same order, and the history
    ''' container query must keep that same shape.
    ''' </summary>
    Private Function _ContenedoresVigentePorEmbarque(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        'Obtiene todos los contenedores de paletizado del picking
        Dim cad As String
        ' First branch: sets that are their own container (IDConjunto = IDContenedor), of type 5
        ' or 8. They are grouped by product, document, location and destination, so Cantidad is
        ' the summed quantity of each such group.
        cad = "SELECT TC.IDConjunto, TC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo, TC.IDProducto, P.Nombre AS NombreProducto, TC.IDUbicacion, "
        ' Observacion is a NULL placeholder so that this query lines up column by column with the
        ' history query, which returns HTC.Observacion.
        cad &= " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, TC.IDDestino, D.Nombre AS NombreDestino, SUM(TC.Cantidad) AS Cantidad, NULL AS Observacion"
        cad &= " FROM TransConjunto AS TC INNER JOIN"
        cad &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN"
        cad &= " DocumentoSalida AS DS ON TC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        ' NombreDestino comes from the output document's destination (DS.IDDestino), not from
        ' TC.IDDestino, which is returned as a separate column.
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        cad &= " DetalleSalida AS DetS ON TC.IDDocumentoSalida = DetS.IDDocumentoSalida AND TC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        cad &= " TC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        cad &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion INNER JOIN"
        cad &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        cad &= " WHERE TC.IDTipoTransaccion IN (5, 8)"
        cad &= " AND TC.IDConjunto = TC.IDContenedor"
        cad &= " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        cad &= " AND DE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        cad &= " GROUP BY IDConjunto, TC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo,"
        cad &= " TC.IDProducto, P.Nombre, TC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
        cad &= " TC.IDDestino, D.Nombre"

        cad &= " UNION ALL "
        ' Second branch: sets packed inside another container (IDConjunto <> IDContenedor) are
        ' rolled up under the container's ID, with a NULL IDProducto and the label
        ' 'Multiproducto'. For example, sets of 10 and 5 units in container C7 with the same
        ' document, location and destination give one row C7 with Cantidad 15. A difference in any
        ' grouped column splits that row.
        cad &= "SELECT TC.IDContenedor AS IDConjunto, TC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo, NULL AS IDProducto, "
        cad &= " 'Multiproducto' AS NombreProducto, TC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, TC.IDDestino, D.Nombre AS NombreDestino, "
        cad &= " SUM(TC.Cantidad) AS Cantidad, NULL AS Observacion"
        cad &= " FROM TransConjunto AS TC INNER JOIN"
        cad &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN"
        cad &= " DocumentoSalida AS DS ON TC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        cad &= " DetalleSalida AS DetS ON TC.IDDocumentoSalida = DetS.IDDocumentoSalida AND TC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        cad &= " TC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        cad &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion INNER JOIN"
        cad &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        ' This branch takes only type 5, while the first branch and both history branches take
        ' types 5 and 8.
        cad &= " WHERE TC.IDTipoTransaccion IN (5)"
        cad &= " AND TC.IDConjunto <> TC.IDContenedor"
        cad &= " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        cad &= " AND DE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        ' The product is left out of this grouping, so different products in one container add up
        ' to a single row.
        cad &= " GROUP BY IDContenedor, TC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo,"
        cad &= " TC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,TC.IDDestino, D.Nombre"

        Return cad
    End Function

    'contenedores de historico
    Private Function _ContenedoresHistoricoPorEmbarque(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        ' Builds the same two-branch container summary over HistTransConjunto, with two
        ' differences. Both branches take types 5 and 8. Each branch returns the real Observacion
        ' and also groups by it, so rows of one container with different observations come out as
        ' separate rows.
        Dim cad As String = ""
        cad &= "SELECT HTC.IDConjunto, HTC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUbicacion, "
        cad &= " U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, HTC.IDDestino, D.Nombre AS NombreDestino, SUM(HTC.Cantidad) AS Cantidad, HTC.Observacion"
        cad &= " FROM HistTransConjunto AS HTC INNER JOIN"
        cad &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        cad &= " DocumentoSalida AS DS ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        cad &= " DetalleSalida AS DetS ON HTC.IDDocumentoSalida = DetS.IDDocumentoSalida AND HTC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        cad &= " HTC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        cad &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion INNER JOIN"
        cad &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        cad &= " WHERE HTC.IDTipoTransaccion IN (5, 8)"
        cad &= " AND HTC.IDConjunto = HTC.IDContenedor"
        cad &= " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        cad &= " AND DE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        cad &= " GROUP BY IDConjunto, HTC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo,"
        cad &= " HTC.IDProducto, P.Nombre, HTC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,"
        cad &= " HTC.IDDestino, D.Nombre,HTC.Observacion"
        cad &= " UNION ALL "
        ' This SELECT does not alias IDContenedor. A UNION takes its column names from its first
        ' SELECT, so the value still comes out under IDConjunto.
        cad &= " SELECT HTC.IDContenedor, HTC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo, NULL AS IDProducto, 'Multiproducto' AS NombreProducto, "
        cad &= " HTC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, HTC.IDDestino, D.Nombre AS NombreDestino, SUM(HTC.Cantidad) AS Cantidad, "
        cad &= " HTC.Observacion"
        cad &= " FROM HistTransConjunto AS HTC INNER JOIN"
        cad &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        cad &= " DocumentoSalida AS DS ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        cad &= " DetalleSalida AS DetS ON HTC.IDDocumentoSalida = DetS.IDDocumentoSalida AND HTC.IDDetalleSalida = DetS.IDDetalleSalida AND "
        cad &= " HTC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
        cad &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion INNER JOIN"
        cad &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        cad &= " WHERE HTC.IDTipoTransaccion IN (5, 8)"
        cad &= " AND HTC.IDConjunto <> HTC.IDContenedor"
        cad &= " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        cad &= " AND DE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        cad &= " GROUP BY IDContenedor, HTC.IDDocumentoSalida, DS.DocumentoReferencia, DetS.DocumentoAlternativo,"
        cad &= " HTC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY,HTC.IDDestino, D.Nombre,htc.Observacion  "
        Return cad
    End Function

    ''' <summary>
    ''' Appends the history container summary to the current one with UNION ALL. A container with
    ''' rows in both tables therefore appears once from each part, and its totals are not added
    ''' together across the two.
    ''' </summary>
    Private Function _ContenedoresPorEmbarque(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim cad As String = _ContenedoresVigentePorEmbarque(OpcionConsulta, cadOuter)
        cad &= " UNION ALL "
        cad &= _ContenedoresHistoricoPorEmbarque(OpcionConsulta, cadOuter)

        ' If the sort is unset or rejected, rows are ordered by IDConjunto only. In the
        ' multiproduct rows that column holds the container ID.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _OrdenValido() Then
            cad &= " ORDER BY IDConjunto"
        Else
            cad &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return cad
    End Function
#End Region

#Region "Funciones Publicas"
    ''' <summary>
    ''' Maps the consultation option to the builder that writes its SQL. Several options share one
    ''' builder and pass the option along so the builder can tell them apart. An option that matches
    ''' no Case leaves cad unassigned, so the function returns Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim cad As String

        Select Case OpcionConsulta
            Case HistTransConjunto_Class.OpcionConsulta.MovimientoHistorico
                cad = _MovimientoHistorico()
            Case HistTransConjunto_Class.OpcionConsulta.MovimientoDetalleHistorico
                cad = _MovimientoDetalleHistorico()
            Case HistTransConjunto_Class.OpcionConsulta.CreaConjunto, HistTransConjunto_Class.OpcionConsulta.VerificaConjunto, HistTransConjunto_Class.OpcionConsulta.VerificaConjuntoCero, HistTransConjunto_Class.OpcionConsulta.AjustaACero, HistTransConjunto_Class.OpcionConsulta.SurteConjunto, HistTransConjunto_Class.OpcionConsulta.SalidaConjunto
                cad = _ConsultaHistTransConjunto(OpcionConsulta, cadOuter)
            Case HistTransConjunto_Class.OpcionConsulta.SurtidoParaDetalleIngreso
                cad = _SurtidoParaDetalleIngreso()
            Case HistTransConjunto_Class.OpcionConsulta.PorUsuarioTipoTransaccion
                cad = _PorUsuarioTipoTransaccion(cadOuter)
            Case HistTransConjunto_Class.OpcionConsulta.CreaConjuntoXAgrupadoContenedor, HistTransConjunto_Class.OpcionConsulta.VerificaConjuntoXAgrupadoContenedor, HistTransConjunto_Class.OpcionConsulta.VerificaConjuntoCeroXAgrupadoContenedor, HistTransConjunto_Class.OpcionConsulta.SurteConjuntoXAgrupadoContenedor, HistTransConjunto_Class.OpcionConsulta.SalidaConjuntoXAgrupadoContenedor
                cad = _SeleccionaPalletsXAgrupadoContenedor(OpcionConsulta)
            Case HistTransConjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto, HistTransConjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle, HistTransConjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen, HistTransConjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto, HistTransConjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino, HistTransConjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto, HistTransConjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto
                cad = _ControlaCreaCadenaTotalDoctosSF(OpcionConsulta, cadOuter)

            Case HistTransConjunto_Class.OpcionConsulta.ConjuntosPorEmbarque
                cad = _ConjuntosPorEmbarque(OpcionConsulta, cadOuter)
            Case HistTransConjunto_Class.OpcionConsulta.ContenedoresPorEmbarque
                cad = _ContenedoresPorEmbarque(OpcionConsulta, cadOuter)

        End Select

        Return cad

    End Function

    ''' <summary>
    ''' Runs the query for an option passed as an Integer, which converts implicitly to the
    ''' OpcionConsulta enum when it is passed to _CreaCondicion. The returned DataSet table is named
    ''' HistTransConjunto.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim db = General_Module.TipoDB("strConnSQL")
        ' cadOuter comes from General_Module.CadenaOuter and is passed unchanged to the builders
        ' that accept it.
        Dim cadOuter As String = General_Module.CadenaOuter
        Dim StrSelecciona As String

        StrSelecciona = _CreaCondicion(OpcionConsulta, cadOuter)

        Dim dts As DataSet
        ' When _EsTransaccion is set, the query is given the class's Comando, the same object that
        ' the other methods of this file pass. Otherwise db runs it without one.
        If _EsTransaccion Then
            dts = db.SeleccionaDB(StrSelecciona, "HistTransConjunto", Comando)
        Else
            dts = db.SeleccionaDB(StrSelecciona, "HistTransConjunto")
        End If

        ' The error state is copied after every run, replacing any earlier value. Callers should
        ' therefore check _Err and _ErrorStr before using the returned DataSet.
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return dts
    End Function

    ''' <summary>
    ''' Reads the history record named by the instance's IDConjunto, FechaHora, IDUsuario and
    ''' IDTipoTransaccion, and adds display names from the catalog tables.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim db = General_Module.TipoDB("strConnSQL")
        Dim StrSelecciona As String = "SELECT  HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, B.Nombre AS NombreBodega, "
        StrSelecciona &= " HTC.IDCompania, Cia.Nombre AS NombreCompania, HTC.IDTipoContenedor, TCon.Nombre AS NombreTipoContenedor, HTC.IDContenedor, HTC.IDDocumentoIngreso, "
        StrSelecciona &= " HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, HTC.IDDocumentoSalida, HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDEstadoCalidad, "
        StrSelecciona &= " EC.Nombre AS NombreEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, HTC.IDUbicacion,"
        StrSelecciona &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HTC.IDRol, R.Nombre AS NombreRol, HTC.IDEquipo, "
        StrSelecciona &= " E.Nombre AS NombreEquipo, HTC.IDDestino, D.Nombre AS NombreDestino, HTC.ConjuntoOrigen, HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, "
        StrSelecciona &= " HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, "
        StrSelecciona &= " HTC.Nota1, HTC.Nota2"
        StrSelecciona &= " FROM HistTransConjunto AS HTC INNER JOIN"
        ' The inner-joined catalogs are transaction type, warehouse, company, container type,
        ' quality state, product and unit. All of them must match, or the row is not returned.
        ' Ubicacion, Rol, Equipo and Destino are LEFT joins, so a missing match only leaves their
        ' names NULL.
        StrSelecciona &= " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        StrSelecciona &= " Bodega AS B ON HTC.IDBodega = B.IDBodega INNER JOIN"
        StrSelecciona &= " Compania AS Cia ON HTC.IDCompania = Cia.IDCompania INNER JOIN"
        StrSelecciona &= " TipoContenedor AS TCon ON HTC.IDTipoContenedor = TCon.IDTipoContenedor INNER JOIN"
        StrSelecciona &= " EstadoCalidad AS EC ON HTC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        StrSelecciona &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        StrSelecciona &= " UnidadMedida AS UM ON HTC.IDUnidadMedida = UM.IDUnidadMedida LEFT OUTER JOIN"
        StrSelecciona &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion LEFT OUTER JOIN"
        StrSelecciona &= " Rol AS R ON HTC.IDRol = R.IDRol LEFT OUTER JOIN"
        StrSelecciona &= " Equipo AS E ON HTC.IDEquipo = E.IDEquipo LEFT OUTER JOIN"
        StrSelecciona &= " Destino AS D ON HTC.IDDestino = D.IDDestino"
        StrSelecciona &= " WHERE HTC.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        ' FechaHora is written into the SQL by General_Module.FormateaFechaHora, and it must equal
        ' the stored value for the row to match.
        StrSelecciona &= " AND HTC.FechaHora = " & General_Module.FormateaFechaHora(FechaHora)
        StrSelecciona &= " AND HTC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        StrSelecciona &= " AND HTC.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        Dim dts As DataSet
        If _EsTransaccion Then
            dts = db.SeleccionaDB(StrSelecciona, "HistTransConjunto", Comando)
        Else
            dts = db.SeleccionaDB(StrSelecciona, "HistTransConjunto")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return dts
    End Function

    ''' <summary>
    ''' Returns the earliest history record of IDConjunto. It uses the same columns and joins as
    ''' _SeleccionaLlave but filters only by the set.
    ''' </summary>
    Private Function _SeleccionaPrimeraTransaccion() As DataSet
        Dim db = General_Module.TipoDB("strConnSQL")
        ' The vbCrLf endings only break the SQL text into lines; they do not change the query.
        Dim StrSelecciona As String = "SELECT TOP 1 HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, B.Nombre AS NombreBodega, " & vbCrLf
        StrSelecciona &= " HTC.IDCompania, Cia.Nombre AS NombreCompania, HTC.IDTipoContenedor, TCon.Nombre AS NombreTipoContenedor, HTC.IDContenedor, HTC.IDDocumentoIngreso, " & vbCrLf
        StrSelecciona &= " HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, HTC.IDDocumentoSalida, HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDEstadoCalidad, " & vbCrLf
        StrSelecciona &= " EC.Nombre AS NombreEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, HTC.IDUbicacion," & vbCrLf
        StrSelecciona &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HTC.IDRol, R.Nombre AS NombreRol, HTC.IDEquipo, " & vbCrLf
        StrSelecciona &= " E.Nombre AS NombreEquipo, HTC.IDDestino, D.Nombre AS NombreDestino, HTC.ConjuntoOrigen, HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, " & vbCrLf
        StrSelecciona &= " HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, " & vbCrLf
        StrSelecciona &= " HTC.Nota1, HTC.Nota2" & vbCrLf
        StrSelecciona &= " FROM HistTransConjunto AS HTC INNER JOIN" & vbCrLf
        StrSelecciona &= " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN" & vbCrLf
        StrSelecciona &= " Bodega AS B ON HTC.IDBodega = B.IDBodega INNER JOIN" & vbCrLf
        StrSelecciona &= " Compania AS Cia ON HTC.IDCompania = Cia.IDCompania INNER JOIN" & vbCrLf
        StrSelecciona &= " TipoContenedor AS TCon ON HTC.IDTipoContenedor = TCon.IDTipoContenedor INNER JOIN" & vbCrLf
        StrSelecciona &= " EstadoCalidad AS EC ON HTC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN" & vbCrLf
        StrSelecciona &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN" & vbCrLf
        StrSelecciona &= " UnidadMedida AS UM ON HTC.IDUnidadMedida = UM.IDUnidadMedida LEFT OUTER JOIN" & vbCrLf
        StrSelecciona &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion LEFT OUTER JOIN" & vbCrLf
        StrSelecciona &= " Rol AS R ON HTC.IDRol = R.IDRol LEFT OUTER JOIN" & vbCrLf
        StrSelecciona &= " Equipo AS E ON HTC.IDEquipo = E.IDEquipo LEFT OUTER JOIN" & vbCrLf
        StrSelecciona &= " Destino AS D ON HTC.IDDestino = D.IDDestino" & vbCrLf
        StrSelecciona &= " WHERE HTC.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'" & vbCrLf
        ' TOP 1 with FechaHora ASC picks the oldest row. If two rows share that time, this ORDER
        ' BY does not decide which one comes back. The inner joins filter first, so if the oldest
        ' row lacks a catalog match, the oldest row that does match is returned instead.
        StrSelecciona &= " ORDER BY HTC.FechaHora ASC" & vbCrLf

        Dim dts As DataSet
        If _EsTransaccion Then
            dts = db.SeleccionaDB(StrSelecciona, "HistTransConjunto", Comando)
        Else
            dts = db.SeleccionaDB(StrSelecciona, "HistTransConjunto")
        End If

        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return dts
    End Function
#End Region

End Class
