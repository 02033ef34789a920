' Loads one DocumentoSalida row into this object's properties, builds the SQL strings used for the
' general search and for record counts, and assigns a shipment to the document's pending detail
' lines. The two _SeleccionaProceso overloads run a query through _SeleccionaLlave or _Selecciona
' and copy the first returned row into the public properties and the underscore name fields. Six
' of the count builders share one pattern: a COUNT(*) AS nRegistros over DocumentoSalida filtered
' by the current IDBodega and IDCompania, optionally by IDOrigen and IDDestino, plus a subquery on
' DetalleSalida. _CreaCuentaCondicion picks one builder by TipoCuenta. Every method reports
' failure through the shared _Err and _ErrorStr pair rather than by return value, so callers check
' those after each call.
Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class

    '===============================================================================
    ' Definición de variables miembro de la clase
    '===============================================================================

    '===============================================================================
    ' Definición de métodos miembro de la clase
    '===============================================================================

    ' Selecciona información usando llave de tabla
    Private Sub _SeleccionaProceso()
        ' Fills this object's properties from the row matched by the key. Nothing is returned, so
        ' a missing row is reported only through _Err and _ErrorStr.
        Dim DS As DataSet
        Dim DT As DataTable

        ' _SeleccionaLlave sets _Err itself; when it is set, the table is never read and only the
        ' cleanup below runs.
        DS = _SeleccionaLlave()

        If Not _Err Then
            DT = DS.Tables(0)
            ' Only the first row is used; any further rows are ignored.
            If DT.Rows.Count > 0 Then
                ' Columns from the inner-joined tables, the three dates and IDTipoBackOrder are
                ' read without a null check, unlike the optional columns below, which map DBNull
                ' to Nothing.
                IDDocumentoSalida = DT.Rows(0).Item("IDDocumentoSalida")
                IDBodega = DT.Rows(0).Item("IDBodega")
                _NombreBodega = DT.Rows(0).Item("NombreBodega")
                IDCompania = DT.Rows(0).Item("IDCompania")
                _NombreCompania = DT.Rows(0).Item("NombreCompania")
                IDTipoSalida = DT.Rows(0).Item("IDTipoSalida")
                _NombreTipoSalida = DT.Rows(0).Item("NombreTipoSalida")
                IDDestino = DT.Rows(0).Item("IDDestino")
                _NombreDestino = DT.Rows(0).Item("NombreDestino")
                ' Optional columns go through IIf so that DBNull becomes Nothing. That is the
                ' value the search and count builders test with "<> Nothing" to decide whether to
                ' add a filter.
                IDOrigen = IIf(DT.Rows(0).IsNull("IDOrigen"), Nothing, DT.Rows(0).Item("IDOrigen"))
                _NombreOrigen = IIf(DT.Rows(0).IsNull("NombreOrigen"), Nothing, DT.Rows(0).Item("NombreOrigen"))
                IDProducto = IIf(DT.Rows(0).IsNull("IDProducto"), Nothing, DT.Rows(0).Item("IDProducto"))
                _NombreProducto = IIf(DT.Rows(0).IsNull("NombreProducto"), Nothing, DT.Rows(0).Item("NombreProducto"))
                IDPrioridad = IIf(DT.Rows(0).IsNull("IDPrioridad"), Nothing, DT.Rows(0).Item("IDPrioridad"))
                _NombrePrioridad = IIf(DT.Rows(0).IsNull("NombrePrioridad"), Nothing, DT.Rows(0).Item("NombrePrioridad"))
                IDTipoBackOrder = DT.Rows(0).Item("IDTipoBackOrder")
                _NombreTipoBackOrder = DT.Rows(0).Item("NombreTipoBackOrder")
                DocumentoReferencia = IIf(DT.Rows(0).IsNull("DocumentoReferencia"), Nothing, DT.Rows(0).Item("DocumentoReferencia"))
                DocumentoAlternativo = IIf(DT.Rows(0).IsNull("DocumentoAlternativo"), Nothing, DT.Rows(0).Item("DocumentoAlternativo"))
                FechaDocumento = DT.Rows(0).Item("FechaDocumento")
                FechaInicio = DT.Rows(0).Item("FechaInicio")
                FechaFin = DT.Rows(0).Item("FechaFin")
                Cantidad = IIf(DT.Rows(0).IsNull("Cantidad"), Nothing, DT.Rows(0).Item("Cantidad"))
                FechaCaducidad = IIf(DT.Rows(0).IsNull("FechaCaducidad"), Nothing, DT.Rows(0).Item("FechaCaducidad"))
                Observacion = IIf(DT.Rows(0).IsNull("Observacion"), Nothing, DT.Rows(0).Item("Observacion"))
                Nota1 = IIf(DT.Rows(0).IsNull("Nota1"), Nothing, DT.Rows(0).Item("Nota1"))
                Nota2 = IIf(DT.Rows(0).IsNull("Nota2"), Nothing, DT.Rows(0).Item("Nota2"))
                ' IDClienteDestino is converted to text before assignment. Only this key-based
                ' overload loads the two client-destination fields.
                IDClienteDestino = IIf(DT.Rows(0).IsNull("IDClienteDestino"), Nothing, DT.Rows(0).Item("IDClienteDestino").ToString)
                NombreClienteDestino = IIf(DT.Rows(0).IsNull("NombreClienteDestino"), Nothing, DT.Rows(0).Item("NombreClienteDestino"))
            Else
                ' An empty result counts as an error. The message uses IDDocumentoSalida, which
                ' still holds the caller's value because no row overwrote it.
                _Err = True
                _ErrorStr = "Falta información en la entidad DocumentoSalida " & _
                            "para el IDDocumentoSalida " & IDDocumentoSalida
            End If
        End If

        ' Cleanup runs on both the success and the error paths.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ' Selecciona información
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)
        ' Loads the row the same way as the key-based overload, but the row comes from _Selecciona
        ' with a TipoConsulta option. IDClienteDestino and NombreClienteDestino are not touched,
        ' so they keep whatever they held before the call.
        Dim DS As DataSet
        Dim DT As DataTable

        DS = _Selecciona(OpcionConsulta)

        If Not _Err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                IDDocumentoSalida = DT.Rows(0).Item("IDDocumentoSalida")
                IDBodega = DT.Rows(0).Item("IDBodega")
                _NombreBodega = DT.Rows(0).Item("NombreBodega")
                IDCompania = DT.Rows(0).Item("IDCompania")
                _NombreCompania = DT.Rows(0).Item("NombreCompania")
                IDTipoSalida = DT.Rows(0).Item("IDTipoSalida")
                _NombreTipoSalida = DT.Rows(0).Item("NombreTipoSalida")
                IDDestino = DT.Rows(0).Item("IDDestino")
                _NombreDestino = DT.Rows(0).Item("NombreDestino")
                IDOrigen = IIf(DT.Rows(0).IsNull("IDOrigen"), Nothing, DT.Rows(0).Item("IDOrigen"))
                _NombreOrigen = IIf(DT.Rows(0).IsNull("NombreOrigen"), Nothing, DT.Rows(0).Item("NombreOrigen"))
                IDProducto = IIf(DT.Rows(0).IsNull("IDProducto"), Nothing, DT.Rows(0).Item("IDProducto"))
                _NombreProducto = IIf(DT.Rows(0).IsNull("NombreProducto"), Nothing, DT.Rows(0).Item("NombreProducto"))
                IDPrioridad = IIf(DT.Rows(0).IsNull("IDPrioridad"), Nothing, DT.Rows(0).Item("IDPrioridad"))
                _NombrePrioridad = IIf(DT.Rows(0).IsNull("NombrePrioridad"), Nothing, DT.Rows(0).Item("NombrePrioridad"))
                IDTipoBackOrder = DT.Rows(0).Item("IDTipoBackOrder")
                _NombreTipoBackOrder = DT.Rows(0).Item("NombreTipoBackOrder")

                DocumentoReferencia = IIf(DT.Rows(0).IsNull("DocumentoReferencia"), Nothing, DT.Rows(0).Item("DocumentoReferencia"))
                DocumentoAlternativo = IIf(DT.Rows(0).IsNull("DocumentoAlternativo"), Nothing, DT.Rows(0).Item("DocumentoAlternativo"))
                FechaDocumento = DT.Rows(0).Item("FechaDocumento")
                FechaInicio = DT.Rows(0).Item("FechaInicio")
                FechaFin = DT.Rows(0).Item("FechaFin")
                Cantidad = IIf(DT.Rows(0).IsNull("Cantidad"), Nothing, DT.Rows(0).Item("Cantidad"))
                FechaCaducidad = IIf(DT.Rows(0).IsNull("FechaCaducidad"), Nothing, DT.Rows(0).Item("FechaCaducidad"))
                Observacion = IIf(DT.Rows(0).IsNull("Observacion"), Nothing, DT.Rows(0).Item("Observacion"))
                Nota1 = IIf(DT.Rows(0).IsNull("Nota1"), Nothing, DT.Rows(0).Item("Nota1"))
                Nota2 = IIf(DT.Rows(0).IsNull("Nota2"), Nothing, DT.Rows(0).Item("Nota2"))
            Else
                ' For example, an option that matches no document leaves every property as it was
                ' and sets _Err with this message.
                _Err = True
                _ErrorStr = "Falta información en la entidad DocumentoSalida " & _
                            "para el IDDocumentoSalida " & IDDocumentoSalida
            End If
        End If

        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ' Realiza la selección de datos para el proceso de búsqueda general
    Private Function _SeleccionaBuscaGeneral() As DataSet


        ' objCmd is typed Object, so SeleccionaDB, Err and ErrorStr are resolved at run time
        ' against whatever TipoDB returns for the "strConnSQL" key.
        Dim objCmd As Object
        Dim DS As DataSet
        Dim strSQL As String

        objCmd = TipoDB("strConnSQL")


        ' The inner joins drop any document whose Bodega, Compania, TipoSalida, Destino or
        ' TipoBackOrder has no match. Origen, Producto and Prioridad are left-joined, so those
        ' references may be null. Producto matches on both company and product id. "WHERE 1 = 1"
        ' lets each optional filter be appended with a leading AND.
        strSQL = "SELECT DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, " & _
                " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, " & _
                " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, " & _
                " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, " & _
                " DS.Nota1, DS.Nota2" & _
                " FROM DocumentoSalida AS DS INNER JOIN" & _
                " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN" & _
                " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN" & _
                " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN" & _
                " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN" & _
                " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN" & _
                " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN" & _
                " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN" & _
                " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder" & _
                " WHERE 1 = 1"


        ' Filters on the document id only when it is set; with IDDocumentoSalida Nothing, every
        ' document is returned. Single quotes are doubled so that the id stays inside the string
        ' literal.
        If IDDocumentoSalida <> Nothing Then
            strSQL = strSQL & " AND IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

        End If

        ' Orders by IDDocumentoSalida unless both CampoOrdena and TipoOrdena are set. Otherwise
        ' any TipoOrdena other than "DESC" (ignoring case and outer spaces) gives ASC: " desc "
        ' becomes DESC, and "down" becomes ASC.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDDocumentoSalida"

        Else
            ' The sort column goes through _IdentificadorOrden before it is placed into ORDER BY.
            strSQL = strSQL & " ORDER BY " & _IdentificadorOrden(CampoOrdena) & " " & _
                     IIf(UCase(Trim(TipoOrdena)) = "DESC", "DESC", "ASC")
        End If


        ' Ejecuta la instrucción SQL
        If _EsTransaccion Then
            ' Three branches choose where the query runs. With _EsTransaccion it runs on the
            ' transaction's Comando; otherwise with _ConConexion it runs on the shared Conexion;
            ' otherwise the data layer uses its own connection. _EsTransaccion wins when both
            ' flags are set.
            DS = objCmd.SeleccionaDB(strSQL, "DocumentoSalida", Comando)

        ElseIf _ConConexion Then
            DS = objCmd.SeleccionaDB(strSQL, "DocumentoSalida", Conexion)

        Else
            DS = objCmd.SeleccionaDB(strSQL, "DocumentoSalida")
        End If

        ' Obtiene condición de error
        _Err = objCmd.Err
        _ErrorStr = objCmd.ErrorStr

        ' The DataSet is returned even when _Err is set, so the caller must check _Err before
        ' reading its tables.
        Return (DS)

    End Function


    ' Convierte el argumento del proceso Selecciona en un valor texto que
    ' corresponde al nombre del campo en una instrucción SQL
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        ' Maps a selector from 0 to 6 to a column name; for example, 2 gives "IDTipoSalida". Any
        ' other value matches no Case, so strValor stays Nothing and Nothing is returned.
        Dim strValor As String

        Select Case Seleccion
            Case 0
                strValor = "IDDocumentoSalida"

            Case 1
                strValor = "DocumentoReferencia"

            Case 2
                strValor = "IDTipoSalida"

            Case 3
                strValor = "TipoSalida"

            Case 4
                strValor = "IDDestino"

            Case 5
                strValor = "Destino"

            Case 6
                strValor = "IDZona"

        End Select

        Return (strValor)

    End Function

    ' Procedimiento que asigna un embarque a los detalles del documento de salida
    Private Sub _AsignaEmbarque(ByVal IDEmbarque As String, _
                                ByVal IDDetalleEmbarque As Long, _
                                ByVal TransaccionDB As Object)

        ' A DetalleSalida_Class is set up with this document's id, the shipment keys and the
        ' company. Its pending detail rows are then read and updated one by one with the
        ' AsignaEmbarque modification.
        Dim DetS As New DetalleSalida_Class
        Dim DSDet As DataSet
        Dim DTDet As DataTable
        Dim drDet As DataRow
        Dim i As Integer
        Dim cuenta As Integer
        Dim HayArrastre As Boolean

        ' HayArrastre drives the loop. It starts True and turns False at the first failed
        ' Modifica, which stops the loop so that the remaining rows are not updated.
        HayArrastre = True

        ' Using the caller's command makes the select and every update run on that same command
        ' and its transaction.
        DetS.Comando = TransaccionDB.cmd

        DetS.IDDocumentoSalida = IDDocumentoSalida
        DetS.IDEmbarque = IDEmbarque
        DetS.IDDetalleEmbarque = IDDetalleEmbarque
        DetS.IDCompania = IDCompania

        ' Obtiene los detalles del embarque a modificar
        DSDet = DetS.Selecciona(DetalleSalida_Class.TipoConsulta.PorEmbarcar)

        If Not DetS.Err Then

            DTDet = DSDet.Tables(0)

            ' Having no pending rows is treated as an error, not a no-op.
            If DTDet.Rows.Count > 0 Then

                i = 0
                cuenta = DTDet.Rows.Count
                ' For example, with 3 rows where the second Modifica fails: rows 0 and 1 are
                ' attempted, the loop exits before row 2, and _Err and _ErrorStr hold the failure
                ' from row 1.
                Do While i < cuenta And HayArrastre
                    drDet = DTDet.Rows(i)
                    ' Only the two detail keys change from row to row; the document, shipment,
                    ' shipment-detail and company values set before the loop stay the same for
                    ' every update.
                    DetS.IDDetalleSalida = drDet.Item("IDDetalleSalida")

                    DetS.IDSubDetalleSalida = drDet.Item("IDSubDetalleSalida")

                    DetS.Modifica(DetalleSalida_Class.TipoModificacion.AsignaEmbarque)

                    If DetS.Err Then
                        HayArrastre = False
                        _Err = DetS.Err
                        _ErrorStr = DetS.ErrorStr
                    Else
                        ' Success clears _Err and _ErrorStr, so they reflect only the last row
                        ' attempted. Because the loop stops at the first failure, ending with _Err
                        ' False means every row succeeded.
                        HayArrastre = True
                        _Err = False
                        _ErrorStr = Nothing
                    End If

                    i = i + 1
                Loop
            Else
                _Err = True
                _ErrorStr = "No existen documentos de salida para embarcar"
            End If

        Else
            ' A failed select is passed through as is.
            _Err = DetS.Err
            _ErrorStr = DetS.ErrorStr
        End If

        If Not DSDet Is Nothing Then
            DSDet.Dispose()
            DSDet = Nothing
        End If

        If Not DTDet Is Nothing Then
            DTDet.Dispose()
            DTDet = Nothing
        End If

    End Sub

    ' Crea la cadena que es utilizada para obtener el contador de registros
    ' de una condición de búsqueda por llave
    Private Function _CreaCadenaCuentaPorLlave() As String
        ' Counts documents with exactly this IDDocumentoSalida, without any bodega or company
        ' filter; a non-zero count means the key exists.
        Dim strCadena As String

        ' Cadena que cuenta los registros
        strCadena = "SELECT COUNT(*) AS nRegistros" & _
                    " FROM DocumentoSalida" & _
                    " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

        Return (strCadena)

    End Function

    ' Crea la cadena que es utilizada para obtener el contador de registros
    ' para TOTALDOCTOS
    Private Function _CreaCadenaCuentaTotalDoctos() As String
        ' Counts every document for the current IDBodega and IDCompania, narrowed by IDOrigen and
        ' IDDestino when they are set. The two numeric ids are written unquoted through ToString.
        ' For example, IDBodega 3 and IDCompania 1 with no origin or destination give "WHERE
        ' IDBodega = 3 AND IDCompania = 1".
        Dim strCadena As String

        ' Cadena que cuenta los registros
        strCadena = "SELECT COUNT(*) AS nRegistros"
        strCadena = strCadena & " FROM DocumentoSalida"

        '------ La consulta de enlace
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString

        If IDOrigen <> Nothing Then
            strCadena = strCadena & " AND IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            strCadena = strCadena & " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        Return (strCadena)

    End Function

    ' Crea la cadena que es utilizada para obtener el contador de registros
    ' para DOCTOSASIGNADOS   
    Private Function _CreaCadenaCuentaDoctosAsignados() As String
        ' Uses the same base filter as the total count, plus NOT IN over DetalleSalida. A document
        ' is excluded if any of its non-cancelled lines is still short, meaning CantidadAsignada
        ' is null or below CantidadRequerida. For example, lines requiring 10 and 5 with 10 and 3
        ' assigned leave the second line short by 2, so that document is excluded.
        Dim strCadena As String


        ' Cadena que cuenta los registros
        strCadena = "SELECT COUNT(*) AS nRegistros"
        strCadena = strCadena & " FROM DocumentoSalida "


        '------ La consulta de enlace
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString

        If IDOrigen <> Nothing Then
            strCadena = strCadena & " AND IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            strCadena = strCadena & " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        strCadena = strCadena & " AND IDDocumentoSalida NOT IN (SELECT IDDocumentoSalida"
        strCadena = strCadena & " FROM DetalleSalida"
        strCadena = strCadena & " WHERE (CantidadAsignada IS NULL OR (CantidadRequerida > CantidadAsignada))"
        strCadena = strCadena & " AND IDMotivoCancelacion IS NULL)"

        Return (strCadena)

    End Function

    ' Crea la cadena que es utilizada para obtener el contador de registros
    ' para DOCTOSFALASIGNACION     
    Private Function _CreaCadenaCuentaDoctosFalAsignacion() As String
        ' Counts the opposite set of the assigned count: documents with at least one non-cancelled
        ' line still short. Unlike the other filtered counts, it also narrows to IDDocumentoSalida
        ' when that is set, so it can answer the question for a single document.
        Dim strCadena As String

        ' Cadena que cuenta los registros
        strCadena = "SELECT COUNT(*) AS nRegistros"
        strCadena = strCadena & " FROM DocumentoSalida "


        '------ La consulta de enlace
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString

        If IDOrigen <> Nothing Then
            strCadena = strCadena & " AND IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            strCadena = strCadena & " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        If IDDocumentoSalida <> Nothing Then
            strCadena = strCadena & " AND IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        End If

        strCadena = strCadena & " AND IDDocumentosalida IN (SELECT IDDocumentoSalida"
        strCadena = strCadena & " FROM DetalleSalida"
        strCadena = strCadena & " WHERE (CantidadAsignada IS NULL OR (CantidadRequerida > CantidadAsignada))"
        strCadena = strCadena & " AND IDMotivoCancelacion IS NULL)"


        Return (strCadena)

    End Function


    ' Crea la cadena que es utilizada para obtener el contador de registros
    ' para DOCTOSPROCESO         
    Private Function _CreaCadenaCuentaDoctosProcesoNoEmb() As String
        ' Counts documents that have at least one non-cancelled detail line with both IDEmbarque
        ' and IDDetalleEmbarque null.
        Dim strCadena As String

        ' Cadena que cuenta los registros
        strCadena = " SELECT COUNT(*) AS nRegistros "
        strCadena = strCadena & " FROM DocumentoSalida "

        '------ La consulta de enlace
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString

        If IDOrigen <> Nothing Then
            strCadena = strCadena & " AND IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            strCadena = strCadena & " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        strCadena = strCadena & " AND IDDocumentoSalida IN (SELECT IDDocumentoSalida"
        strCadena = strCadena & " FROM DetalleSalida"
        strCadena = strCadena & " WHERE IDEmbarque IS NULL"
        strCadena = strCadena & " AND IDDetalleEmbarque IS NULL"
        strCadena = strCadena & " AND IDMotivoCancelacion IS NULL)"

        Return (strCadena)

    End Function

    ''' <summary>
    ''' Counts documents that have a detail line joined on both shipment keys to a DetalleEmbarque
    ''' whose IDEstadoEmbarque is below 7. The state test sits in the inner join's ON clause.
    ''' </summary>
    Private Function _CreaCadenaCuentaDoctosProcesoEmb() As String
        Dim strCadena As String

        ' Cadena que cuenta los registros
        strCadena = " SELECT COUNT(*) AS nRegistros "
        strCadena = strCadena & " FROM DocumentoSalida "

        '------ La consulta de enlace
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString

        If IDOrigen <> Nothing Then
            strCadena = strCadena & " AND IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            strCadena = strCadena & " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        strCadena = strCadena & " AND IDDocumentoSalida IN (SELECT DetS.IDDocumentoSalida"
        strCadena = strCadena & " FROM DetalleSalida AS DetS INNER JOIN"
        strCadena = strCadena & " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque"
        strCadena = strCadena & " AND DetE.IDEstadoEmbarque < 7)"

        Return (strCadena)

    End Function

    ''' <summary>
    ''' Uses the same join as the previous count but requires IDEstadoEmbarque equal to 7. A
    ''' document with lines in both states is therefore counted by both queries.
    ''' </summary>
    Private Function _CreaCadenaCuentaDoctosFacturados() As String
        Dim strCadena As String

        ' Cadena que cuenta los registros
        strCadena = " SELECT COUNT(*) AS nRegistros "
        strCadena = strCadena & " FROM DocumentoSalida "

        '------ La consulta de enlace
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString

        If IDOrigen <> Nothing Then
            strCadena = strCadena & " AND IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            strCadena = strCadena & " AND IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        strCadena = strCadena & " AND IDDocumentoSalida IN (SELECT DetS.IDDocumentoSalida"
        strCadena = strCadena & " FROM DetalleSalida AS DetS INNER JOIN"
        strCadena = strCadena & " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque"
        strCadena = strCadena & " WHERE DetE.IDEstadoEmbarque = 7)"

        Return (strCadena)

    End Function


    ''' <summary>
    ''' Checks one IDDocumentoSalida for detail lines carrying both shipment keys whose IDEmbarque
    ''' has some DetalleEmbarque row with state below 7. The state is matched on IDEmbarque alone.
    ''' The NOLOCK hints let these reads see uncommitted changes from other transactions.
    ''' </summary>
    Private Function _CreaCadenaCuentaDocumentoSalidaEnEmbarque() As String
        Dim strCadena As String

        ' Cadena que cuenta los registros
        strCadena = " SELECT COUNT(*) AS nRegistros "
        strCadena = strCadena & " FROM DocumentoSalida(NOLOCK) "

        '------ La consulta de enlace
        strCadena = strCadena & " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        strCadena = strCadena & " AND IDDocumentoSalida IN (SELECT DISTINCT IDDocumentoSalida"
        strCadena = strCadena & " FROM DetalleSalida(NOLOCK)"
        strCadena = strCadena & " WHERE IDEmbarque IS NOT NULL"
        strCadena = strCadena & " AND IDDetalleEmbarque IS NOT NULL"
        strCadena = strCadena & " AND IDEmbarque IN(SELECT IDEmbarque FROM DetalleEmbarque(NOLOCK)WHERE IDEstadoEmbarque < 7))"

        Return (strCadena)

    End Function


    ' Crea la condición de búsqueda que se integra a las cadenas SQL
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As TipoCuenta) As String

        ' Dispatches on TipoCuenta to the matching builder; an option with no Case leaves
        ' strCadena Nothing. Each builder reads the object's current properties, so those must be
        ' set before this is called.
        Dim strCadena As String

        Select Case OpcionCuenta
            Case TipoCuenta.PorLlave
                strCadena = _CreaCadenaCuentaPorLlave()

            Case TipoCuenta.TotalDoctos
                strCadena = _CreaCadenaCuentaTotalDoctos()

            Case TipoCuenta.DoctosAsignados
                strCadena = _CreaCadenaCuentaDoctosAsignados()

            Case TipoCuenta.DoctosFalAsignacion
                strCadena = _CreaCadenaCuentaDoctosFalAsignacion()

            Case TipoCuenta.DoctosProcesoNoEmb
                strCadena = _CreaCadenaCuentaDoctosProcesoNoEmb()

            Case TipoCuenta.DoctosProcesoEmb
                strCadena = _CreaCadenaCuentaDoctosProcesoEmb()

            Case TipoCuenta.DoctosFacturados
                strCadena = _CreaCadenaCuentaDoctosFacturados()

            Case TipoCuenta.DocumentoSalidaEnEmbarque
                strCadena = _CreaCadenaCuentaDocumentoSalidaEnEmbarque()

        End Select

        Return (strCadena)

    End Function

End Class
