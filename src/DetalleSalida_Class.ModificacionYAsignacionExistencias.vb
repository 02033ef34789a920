' Builds and runs the SQL for DetalleSalida lines: deletes, targeted updates chosen by a
' TipoModificacion value, and several reads of one outbound document's lines. Every text value
' goes into the SQL as a quoted literal after TextoSQL doubles its single quotes, and decimal
' quantities are written with the invariant culture. _Elimina, _Modifica and _Selecciona get a
' database object from TipoDB("strConnSQL") and run the statement, using the shared Comando when
' _EsTransaccion is set. They then copy that object's Err and ErrorStr into _Err and _ErrorStr for
' the caller to check. The _CreaCadena functions only return query text, and all of them read the
' key properties, so those must be set before any call.
Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class

#Region "Metodos Proiedad"


    ''' <summary>
    ''' Doubles every single quote so the value stays inside its SQL string literal; for example,
    ''' ab'c becomes ab''c, which SQL Server reads back as ab'c.
    ''' </summary>
    Private Function TextoSQL(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Turns a comma-separated list of possibly qualified column names into bracketed identifiers.
    ''' Tracing "DS.IDProducto, Lote": splitting on commas gives "DS.IDProducto" and " Lote"; each
    ''' is trimmed and split on periods, and every part is bracketed, giving
    ''' "[DS].[IDProducto],[Lote]".
    ''' </summary>
    Private Function ColumnasOrdenSQL(ByVal campo As String) As String
        Dim columnas As New System.Collections.Generic.List(Of String)
        For Each columna As String In campo.Split(","c)
            Dim partes As New System.Collections.Generic.List(Of String)
            For Each parte As String In columna.Trim().Split("."c)
                ' A closing bracket inside a name is doubled, so the bracketed identifier cannot
                ' end early.
                partes.Add("[" & parte.Trim().Replace("]", "]]") & "]")
            Next
            columnas.Add(String.Join(".", partes.ToArray()))
        Next
        Return String.Join(",", columnas.ToArray())
    End Function

    ''' <summary>
    ''' Deletes with the statement GeneraCadenaEliminacion returns for the requested kind. Failures
    ''' are not raised; they surface only through _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)

        Dim COM As Object = TipoDB("strConnSQL")
        Dim cad As String

        cad = GeneraCadenaEliminacion(TipoEliminacion)
        ' Inside a transaction the statement must go through the shared Comando so it runs with
        ' the caller's other statements; otherwise the overload without a command is used.
        If _EsTransaccion Then
            COM.EjecutaDB(cad, Comando)
        Else
            COM.EjecutaDB(cad)
        End If

        _Err = COM.Err
        _ErrorStr = COM.ErrorStr

        COM = Nothing
    End Sub
    ''' <summary>
    ''' Stores in Nota1 the free stock for each line of the shipment detail given by IDEmbarque and
    ''' IDDetalleEmbarque. Free stock is Inventario minus Asignado, summed over InventarioBodega
    ''' rows with the same company, product and container type, quality A or Q, in the warehouse of
    ''' the line's document. For example, rows 10-4 and 5-0 give 11.
    ''' </summary>
    Private Function _CreaCadenaModInventarioActual() As String
        Dim str As New Text.StringBuilder
        str.Append(" UPDATE DetalleSalida")
        ' The outer ISNULL is the one that matters for no stock: with GROUP BY, no matching rows
        ' means no result row, so the subquery is NULL and becomes 0. The inner ISNULL covers a
        ' group whose differences are all NULL.
        str.Append(" SET Nota1 = ISNULL((SELECT ISNULL(SUM(Inventario-Asignado),0)")
        str.Append(" FROM InventarioBodega ")
        str.Append(" WHERE idcompania = DetalleSalida.idcompania")
        str.Append(" AND IDProducto = DetalleSalida.IDProducto")
        str.Append(" AND IDTipoContenedor = DetalleSalida.IDTipoContenedor")
        str.Append(" AND IDEstadoCalidad in ('A', 'Q')")
        ' The correlated subquery takes the warehouse from the line's own DocumentoSalida row.
        ' Every grouping column is fixed by an equality, so the grouped query returns at most one
        ' row.
        str.Append(" AND IDBodega = (SELECT IDBodega FROM documentosalida WHERE iddocumentosalida = DetalleSalida.IDDocumentoSalida)")
        str.Append(" GROUP BY idbodega,idcompania,idproducto,idtipocontenedor),0)")
        str.Append(" WHERE IDEmbarque = '")
        str.Append(TextoSQL(IDEmbarque))
        str.Append("'")
        str.Append(" AND iddetalleembarque = ")
        str.Append(IDDetalleEmbarque.ToString)

        Return str.ToString()
    End Function
    ''' <summary>
    ''' Returns an UPDATE for a single TipoModificacion. Cases written as FtoCampoCantidad(column) +
    ''' amount add the property's value to what is stored, so that property holds a delta, not a new
    ''' total. The plain CantidadRequerida, CantidadAsignada and CantidadXPresurtir cases overwrite
    ''' instead. Most cases target one line by document, detail and subdetail.
    ''' </summary>
    Private Function GeneraCadenaModificacion(ByVal TipoModificacion As TipoModificacion)

        Dim str1 As String = "UPDATE DetalleSalida SET "

        Select Case TipoModificacion

            ' Sets the assignment state and adds CantidadAsignada to the stored assigned quantity,
            ' both in one statement.
            Case TipoModificacion.AsignaExistencia
                str1 &= " IDEstadoAsignacion = " & IDEstadoAsignacion.ToString & ","
                ' The invariant culture keeps a period as the decimal separator; under a culture
                ' that uses a comma, 2.5 would otherwise be written as 2,5 and break the SQL.
                str1 &= " CantidadAsignada = " & FtoCampoCantidad("CantidadAsignada") & " + " & CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture)

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            Case TipoModificacion.CantidadRequerida
                str1 &= " CantidadRequerida = " & CantidadRequerida.ToString(System.Globalization.CultureInfo.InvariantCulture)

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            Case TipoModificacion.CantidadAsignada
                str1 &= " CantidadAsignada = " & CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture)

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            Case TipoModificacion.CantidadXPresurtir
                str1 &= " CantidadXPresurtir = " & CantidadXPresurtir.ToString(System.Globalization.CultureInfo.InvariantCulture)

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            ' Links one line to a shipment detail. The next case links every line of the document.
            Case TipoModificacion.AsignaEmbarque
                str1 &= " IDEmbarque = '" & TextoSQL(IDEmbarque) & "',"
                str1 &= " IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            Case TipoModificacion.AsignaEmbarqueTodoElDocumento

                str1 &= " IDEmbarque = '" & TextoSQL(IDEmbarque) & "',"
                str1 &= " IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"

            ' Unlinks only those lines of the document that point to the given shipment and
            ' shipment detail; links to other shipments are left alone.
            Case TipoModificacion.DesAsignaEmbarqueDocto

                str1 &= " IDEmbarque = NULL,"
                str1 &= " IDDetalleEmbarque = NULL"

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDEmbarque = '" & TextoSQL(IDEmbarque) & "'"
                str1 &= "   AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

            ' Unlinks one line, whatever shipment it is on.
            Case TipoModificacion.DesAsignaEmbarqueDetalle
                str1 &= " IDEmbarque = NULL,"
                str1 &= " IDDetalleEmbarque = NULL"

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            ' Sets the load sequence on every line of the shipment detail whose document goes to
            ' IDDestino. The destination is checked through DocumentoSalida, not DetalleSalida.
            Case TipoModificacion.SecuenciaCargaDestino
                str1 &= " SecuenciaCarga = " & SecuenciaCarga.ToString

                str1 &= " WHERE IDEmbarque = '" & TextoSQL(IDEmbarque) & "'"
                str1 &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                str1 &= " AND IDDocumentoSalida IN (SELECT IDDocumentoSalida"
                str1 &= " FROM DocumentoSalida"
                str1 &= " WHERE IDDestino = '" & TextoSQL(IDDestino) & "')"

            ' Narrower than the destination case: only the lines of one document within the
            ' shipment detail.
            Case TipoModificacion.SecuenciaCargaDocumento
                str1 &= " SecuenciaCarga = " & SecuenciaCarga.ToString

                str1 &= " WHERE IDEmbarque = '" & TextoSQL(IDEmbarque) & "'"
                str1 &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                str1 &= " AND IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"

            Case TipoModificacion.SecuenciaCargaPartida
                str1 &= " SecuenciaCarga = " & SecuenciaCarga.ToString

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= " AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= " AND IDSubDetalleSalida= " & IDSubDetalleSalida.ToString

            ' Puts every line of the shipment detail at sequence 1, whatever its SecuenciaCarga
            ' property holds.
            Case TipoModificacion.SecuenciaCargaConsolidado
                str1 &= " SecuenciaCarga = 1"

                str1 &= " WHERE IDEmbarque = '" & TextoSQL(IDEmbarque) & "'"
                str1 &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

            Case TipoModificacion.EstadoSurtido
                str1 &= " IDEstadoSurtido = " & IDEstadoSurtido.ToString

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= " AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= " AND IDSubDetalleSalida= " & IDSubDetalleSalida.ToString

            ' Updates the picking state and adds CantidadSurtida to the picked quantity in one
            ' statement.
            Case TipoModificacion.PorSurtido
                str1 &= " IDEstadoSurtido = " & IDEstadoSurtido.ToString & ","
                str1 &= " CantidadSurtida = " & FtoCampoCantidad("CantidadSurtida") & " + " & CantidadSurtida.ToString(System.Globalization.CultureInfo.InvariantCulture)

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= " AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= " AND IDSubDetalleSalida= " & IDSubDetalleSalida.ToString

            ' Uses the same addition as AsignaExistencia, so reducing the assignment needs a
            ' negative CantidadAsignada. For example, stored 8 with -3 gives 8 - 3. The line's
            ' shipment link is also cleared.
            Case TipoModificacion.DesAsignaExistencia
                str1 &= " IDEstadoAsignacion = " & IDEstadoAsignacion.ToString & ","
                str1 &= " CantidadAsignada = " & FtoCampoCantidad("CantidadAsignada") & " + " & CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                str1 &= " IDEmbarque = NULL, IDDetalleEmbarque = NULL"

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            Case TipoModificacion.PorCargaCamion
                str1 &= " CantidadCargada = " & FtoCampoCantidad("CantidadCargada") & " + " & CantidadCargada.ToString(System.Globalization.CultureInfo.InvariantCulture)

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            ' Adds to the required quantity and leaves every state column unchanged.
            Case TipoModificacion.AgregaRequerida

                str1 &= " CantidadRequerida = " & FtoCampoCantidad("CantidadRequerida") & " + " & CantidadRequerida.ToString(System.Globalization.CultureInfo.InvariantCulture)

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            ' Same addition as AsignaExistencia, but without touching IDEstadoAsignacion.
            Case TipoModificacion.AgregaAsignada

                str1 &= " CantidadAsignada = " & FtoCampoCantidad("CantidadAsignada") & " + " & CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture)

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            ' The detail and subdetail filters are added only when positive. With IDDetalleSalida
            ' 0 the whole document is cancelled; with a detail set and IDSubDetalleSalida 0, every
            ' subdetail of that detail is cancelled.
            Case TipoModificacion.MotivoCancelacion
                str1 &= " IDMotivoCancelacion = " & IDMotivoCancelacion.ToString

                str1 &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                If IDDetalleSalida.ToString > 0 Then
                    str1 &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
                End If
                If IDSubDetalleSalida.ToString > 0 Then
                    str1 &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString
                End If

            ' Stamps the alternative document only on lines of this document and shipment detail
            ' that have something picked or loaded. Lines where both quantities are zero or NULL
            ' keep their previous value.
            Case TipoModificacion.DocumentoAlternativo
                str1 &= " DocumentoAlternativo = '" & TextoSQL(DocumentoAlternativo) & "'"

                str1 &= " WHERE IDEmbarque = '" & TextoSQL(IDEmbarque) & "'"
                str1 &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                str1 &= " AND IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                str1 &= " AND ( (CantidadSurtida > 0 AND CantidadSurtida IS NOT NULL)"
                str1 &= " OR (CantidadCargada > 0 AND CantidadCargada IS NOT NULL) )"

                'Carga Remision a Camion
            Case TipoModificacion.CargaRemisionCamion

                ' Sets the loaded quantity equal to the picked quantity, with no addition.
                str1 &= " CantidadCargada = CantidadSurtida"

                str1 &= " WHERE IDEmbarque = '" & TextoSQL(IDEmbarque) & "'"
                str1 &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                str1 &= " AND IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"
                ' Lines match only if their DocumentoAlternativo already holds the same value,
                ' such as one written by the DocumentoAlternativo case.
                str1 &= " AND DocumentoAlternativo = '" & TextoSQL(DocumentoAlternativo) & "'"

            Case TipoModificacion.InventarioActual
                ' Replaces the "UPDATE DetalleSalida SET" prefix entirely, because the stock
                ' statement builds its own full text.
                str1 = _CreaCadenaModInventarioActual()
        End Select
        Return str1

    End Function
    ''' <summary>
    ''' Same run-and-record flow as _Elimina, with the statement from GeneraCadenaModificacion. The
    ''' outcome is read from _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim COM As Object = TipoDB("strConnSQL")
        Dim cad As String

        cad = GeneraCadenaModificacion(TipoMod)
        If _EsTransaccion Then
            COM.EjecutaDB(cad, Comando)
        Else
            COM.EjecutaDB(cad)
        End If

        _Err = COM.Err
        _ErrorStr = COM.ErrorStr

        COM = Nothing

    End Sub
    ''' <summary>
    ''' Reads every line of IDDocumentoSalida, with names looked up from the catalog tables.
    ''' Compania and Producto are inner joins, so a line without a matching company or product row
    ''' is left out. The other lookups are outer joins and return NULL names when no row matches.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim COM As Object = TipoDB("strConnSQL")
        Dim DSR As DataSet
        Dim cad As String

        CadenaOuter()

        cad = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,DS.IDCompania,"
        cad &= " C.Nombre NombreCompania,DS.IDProducto,Pr.Nombre NombreProducto,DS.IDTipoContenedor,"
        cad &= " TC.Nombre NombreTipoContenedor,Lote,IDTipoLote,DS.UnidadXCaja,CajaXConjunto,DS.IDMotivoCancelacion,"
        cad &= " MC.Nombre NombreMotivoCancelacion,DS.IDEstadoCalidad,ECal.Nombre NombreEstadoCalidad,"
        cad &= " DS.IDEstadoAsignacion,EA.Nombre NombreEstadoAsignacion,DS.IDEstadoSurtido,"
        cad &= " ES.Nombre NombreEstadoSurtido,DS.IDEstadoEmpaque,EE.Nombre NombreEstadoEmpaque,"
        cad &= " DS.IDEstadoCarga,EC.Nombre NombreEstadoCarga,DS.IDProcedencia,P.Nombre NombreProcedencia,"
        cad &= " IDEmbarque,IDDetalleEmbarque,DocumentoAlternativo,SecuenciaCarga,CantidadImportada,CantidadRequerida,CantidadAsignada,"
        cad &= " CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada,"
        cad &= " DS.EtiquetaMaestra, DS.Observacion, DS.Nota1, DS.Nota2,PR.Volumen,PR.Peso"
        cad &= " FROM DetalleSalida AS DS INNER JOIN"
        cad &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        cad &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        cad &= " TipoContenedor AS TC ON DS.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN"
        cad &= " MotivoCancelacion AS MC ON DS.IDMotivoCancelacion = MC.IDMotivoCancelacion LEFT OUTER JOIN"
        cad &= " EstadoCalidad AS ECal ON DS.IDEstadoCalidad = ECal.IDEstadoCalidad LEFT OUTER JOIN"
        cad &= " EstadoAsignacion AS EA ON DS.IDEstadoAsignacion = EA.IDEstadoAsignacion LEFT OUTER JOIN"
        cad &= " EstadoSurtido AS ES ON DS.IDEstadoSurtido = ES.IDEstadoSurtido LEFT OUTER JOIN"
        cad &= " EstadoEmpaque AS EE ON DS.IDEstadoEmpaque = EE.IDEstadoEmpaque LEFT OUTER JOIN"
        cad &= " EstadoCarga AS EC ON DS.IDEstadoCarga = EC.IDEstadoCarga LEFT OUTER JOIN"
        cad &= " Procedencia AS P ON DS.IDProcedencia = P.IDProcedencia"
        cad &= " WHERE IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'"

        ' Normalises the direction so that " desc" becomes "DESC" before it is checked.
        Dim direccionOrden As String = UCase(Trim(CStr(TipoOrdena)))
        ' The default key order is used when either the field or the direction is unset, or when
        ' the direction is anything other than ASC or DESC; "descending", for example, falls back
        ' to the default.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cad &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        ElseIf direccionOrden <> "ASC" And direccionOrden <> "DESC" Then
            cad &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            ' The direction is appended once, after the whole list, so in SQL it applies only to
            ' the last column. For example, "Lote,SecuenciaCarga" with "desc" gives ORDER BY
            ' [Lote],[SecuenciaCarga] DESC, and Lote stays ascending.
            cad &= " ORDER BY " & ColumnasOrdenSQL(CStr(CampoOrdena)) & " " & direccionOrden
        End If
        ' The transaction command takes priority over an open Conexion; with neither, the overload
        ' without one is used.
        If _EsTransaccion Then
            DSR = COM.SeleccionaDB(cad, "DetalleSalida", Comando)
        ElseIf _ConConexion Then
            DSR = COM.SeleccionaDB(cad, "DetalleSalida", Conexion)
        Else
            DSR = COM.SeleccionaDB(cad, "DetalleSalida")
        End If
        _Err = COM.Err
        _ErrorStr = COM.ErrorStr

        COM = Nothing

        Return DSR
    End Function
    ''' <summary>
    ''' Lists the lines of the document that can still receive stock. A line qualifies when it has
    ''' the quality state configured for the document's warehouse and company, is not cancelled, has
    ''' no shipment, its assignment state is not 2, and its assigned quantity is NULL or below the
    ''' required one. ProductoActivo is included for each line.
    ''' </summary>
    Private Function _CreaCadenaConsultaAsignaExistencia() As String
        Dim str As Text.StringBuilder
        str = New Text.StringBuilder
        str.Append(" SELECT DS.IDDocumentoSalida,DS.IDDetalleSalida,DS.IDSubDetalleSalida,")
        str.Append(" DS.IDCompania,DS.IDProducto,DS.IDTipoContenedor,DS.Lote,DS.IDTipoLote,DS.UnidadXCaja,DS.CajaXConjunto,")
        str.Append(" DS.IDMotivoCancelacion,DS.IDEstadoCalidad,DS.IDEstadoAsignacion,")
        str.Append(" DS.IDEstadoSurtido,DS.IDEstadoEmpaque,DS.IDEstadoCarga,")
        str.Append(" DS.IDProcedencia,DS.IDEmbarque,DS.IDDetalleEmbarque,DS.DocumentoAlternativo,")
        str.Append(" DS.SecuenciaCarga,DS.CantidadImportada,")
        str.Append(" DS.CantidadRequerida,DS.CantidadAsignada,DS.CantidadXPresurtir,")
        str.Append(" DS.CantidadPresurtida,DS.CantidadSurtida,DS.CantidadEmpacada,DS.CantidadCargada,")
        str.Append(" DS.Observacion,DS.Nota1,DS.Nota2,P.ProductoActivo")
        str.Append(" FROM DetalleSalida DS")
        'Se incluyo producto para el calculo de productos desactivos.
        str.Append("    INNER JOIN Producto P ON DS.IDCompania=P.IDCompania AND DS.IDProducto=P.IDProducto")
        str.Append(" inner join DocumentoSalida D on D.IDDocumentoSalida = DS.IDDocumentoSalida")
        str.Append(" WHERE DS.IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'")
        ' If no configuration row exists for the warehouse and company, the subquery is NULL, the
        ' equality is never true, and no line is returned.
        str.Append(" AND DS.IDEstadoCalidad = (select top 1 estadocalidadasignaexistencia from configuracionbodegacompania where idbodega = D.IDBodega and idcompania = DS.IDCompania)")
        str.Append(" AND DS.IDMotivoCancelacion is NULL")
        str.Append(" AND DS.IDEmbarque IS NULL")
        'Solo toma en cuenta las partidas cuya asignacion no esta completa
        str.Append(" AND (DS.IDEstadoAsignacion is null or DS.IDEstadoAsignacion <> 2)")
        ' A line with an assigned quantity but a NULL required quantity fails both tests and is
        ' excluded.
        str.Append(" AND ((DS.CantidadAsignada is null) or (DS.CantidadAsignada < DS.CantidadRequerida))")
        str.Append(" ORDER BY DS.IDDocumentoSalida,DS.IDDetalleSalida,DS.IDSubDetalleSalida")
        Return str.ToString

    End Function


    ''' <summary>
    ''' Lists uncancelled lines with no shipment whose assignment is missing or below the required
    ''' quantity. For example, required 10 and assigned 6 is listed. A NULL assignment is returned
    ''' as 0.
    ''' </summary>
    Private Function _CreaCadenaConsultaDetallesSinAsignaciondeExistencias() As String


        Dim sbCadena As New Text.StringBuilder

        sbCadena.Append("SELECT IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida,")
        sbCadena.Append(" DS.IDProducto, P.Nombre as NombreProducto,")
        sbCadena.Append(" CantidadImportada, CantidadRequerida,")
        sbCadena.Append(" ISNULL(CantidadAsignada,0) CantidadAsignada")
        sbCadena.Append(" FROM DetalleSalida DS INNER JOIN Producto P ON")
        sbCadena.Append(" DS.IDCompania = P.IDCompania")
        sbCadena.Append(" AND DS.IDProducto = P.IDProducto")
        sbCadena.Append(" WHERE DS.IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'")
        sbCadena.Append(" AND DS.IDMotivoCancelacion IS NULL")
        sbCadena.Append(" AND (DS.CantidadAsignada IS NULL ")
        sbCadena.Append(" OR DS.CantidadRequerida > " & FtoCampoCantidad("DS.CantidadAsignada") & ")")
        sbCadena.Append(" AND DS.IDEmbarque IS NULL")
        sbCadena.Append(" AND DS.IDDetalleEmbarque IS NULL")
        sbCadena.Append(" ORDER BY IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida")

        Return sbCadena.ToString

    End Function
    ''' <summary>
    ''' Lists the complement for fully assigned lines, which needs exact equality. A line with 12
    ''' assigned against 10 required fails this test.
    ''' </summary>
    Private Function _CreaCadenaConsultaDetallesConAsignaciondeExistencias() As String


        Dim sbCadena As New Text.StringBuilder

        sbCadena.Append("SELECT IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida,")
        sbCadena.Append(" DS.IDProducto, P.Nombre as NombreProducto,")
        sbCadena.Append(" CantidadImportada, CantidadRequerida,")
        sbCadena.Append(" ISNULL(CantidadAsignada,0) CantidadAsignada")
        sbCadena.Append(" FROM DetalleSalida DS INNER JOIN Producto P ON")
        sbCadena.Append(" DS.IDCompania = P.IDCompania")
        sbCadena.Append(" AND DS.IDProducto = P.IDProducto")
        sbCadena.Append(" WHERE DS.IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'")
        sbCadena.Append(" AND DS.IDMotivoCancelacion IS NULL")
        sbCadena.Append(" AND DS.CantidadAsignada IS NOT NULL")
        sbCadena.Append(" AND DS.CantidadAsignada = DS.CantidadRequerida")
        sbCadena.Append(" AND DS.IDEmbarque IS NULL")
        sbCadena.Append(" AND DS.IDDetalleEmbarque IS NULL")
        sbCadena.Append(" ORDER BY IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida")

        Return sbCadena.ToString

    End Function
    ''' <summary>
    ''' Lists every uncancelled line with no shipment, whatever its assignment; this covers lines
    ''' either of the two previous queries would show.
    ''' </summary>
    Private Function _CreaCadenaConsultaDetallesConSinAsignaciondeExistencias() As String

        Dim sbCadena As New Text.StringBuilder

        sbCadena.Append("SELECT IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida,")
        sbCadena.Append(" DS.IDProducto, P.Nombre as NombreProducto,")
        sbCadena.Append(" CantidadImportada, CantidadRequerida,")
        sbCadena.Append(" ISNULL(CantidadAsignada,0) as CantidadAsignada")
        sbCadena.Append(" FROM DetalleSalida DS INNER JOIN Producto P ON ")
        sbCadena.Append(" DS.IDCompania = P.IDCompania")
        sbCadena.Append(" AND DS.IDProducto = P.IDProducto")
        sbCadena.Append(" WHERE DS.IDDocumentoSalida = '" & TextoSQL(IDDocumentoSalida) & "'")
        sbCadena.Append(" AND DS.IDMotivoCancelacion IS NULL")
        sbCadena.Append(" AND DS.IDEmbarque IS NULL")
        sbCadena.Append(" AND DS.IDDetalleEmbarque IS NULL")
        sbCadena.Append(" ORDER BY IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida")

        Return sbCadena.ToString

    End Function


#End Region

End Class
