' Loads one Conjunto record into this object's properties and builds a filtered Conjunto search.
' _SeleccionaProceso picks a selection call by query option, then copies the first returned row's
' columns into properties, turning database nulls into Nothing. _SeleccionaBuscaGeneral assembles
' SQL from whichever filter properties are set and runs it through the TipoDB object. Both methods
' report through the shared _Err and _ErrorStr fields, so callers must check _Err before trusting
' the properties or the returned DataSet.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.HttpContext

Partial Public Class Conjunto_Class
    Inherits LORSANIX.ConjuntoGenerica_Class

    Implements IDisposable

    ''' <summary>
    ''' Fills the object's properties from the first row the chosen selection returns, or marks an
    ''' error when no row comes back; extra rows are ignored.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As Conjunto_Class.OpcionConsulta)
        Dim Tbl As DataTable
        Dim ds As DataSet
        Dim strTipoTarea As String

        ' SeleccionaProductoUbicacion and every option without its own case both go to
        ' _Selecciona, which receives the option and so can vary its query by it.
        Select Case OpcionConsulta
            Case Conjunto_Class.OpcionConsulta.SeleccionaLlave
                ds = _SeleccionaLlave()
            Case Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea
                ds = _SeleccionaTipoTarea(OpcionConsulta)
            Case Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacion
                ds = _Selecciona(OpcionConsulta)
            Case Conjunto_Class.OpcionConsulta.SeleccionaContenedorEnPatio
                ds = _SeleccionaPorContenedorEnPatio()
            Case Conjunto_Class.OpcionConsulta.SeleccionaPreingreso
                ds = _SeleccionaPreingreso()
            Case Else
                ds = _Selecciona(OpcionConsulta)
        End Select
        ' The DataSet is read only when the selection call left _Err false; otherwise the error it
        ' reported stands and no property is touched.
        If Not _Err Then
            Tbl = ds.Tables(0)
            If Tbl.Rows.Count > 0 Then
                ' IDConjunto, IDBodega, the company, document and detail IDs, the product, and
                ' Cantidad are assigned without a null check, so the selected rows are expected to
                ' carry values in those columns.
                IDConjunto = Tbl.Rows(0).Item("IDConjunto")
                IDBodega = Tbl.Rows(0).Item("IDBodega")
                _NombreBodega = Tbl.Rows(0).Item("NombreBodega")
                IDCompania = Tbl.Rows(0).Item("IDCompania")
                _NombreCompania = Tbl.Rows(0).Item("NombreCompania")
                ' IIf evaluates both branches, which is harmless here because Item on a null
                ' column returns DBNull rather than throwing. Nothing then converts to the target
                ' property's default, so a numeric property receives 0 and a string property
                ' receives Nothing.
                IDTipoContenedor = IIf(Tbl.Rows(0).IsNull("IDTipoContenedor"), Nothing, Tbl.Rows(0).Item("IDTipoContenedor"))
                _NombreTipoContenedor = IIf(Tbl.Rows(0).IsNull("NombreTipoContenedor"), Nothing, Tbl.Rows(0).Item("NombreTipoContenedor"))
                IDContenedor = IIf(Tbl.Rows(0).IsNull("IDContenedor"), Nothing, Tbl.Rows(0).Item("IDContenedor"))
                IDDocumentoIngreso = Tbl.Rows(0).Item("IDDocumentoIngreso")
                IDDetalleIngreso = Tbl.Rows(0).Item("IDDetalleIngreso")
                IDEstadoCalidad = IIf(Tbl.Rows(0).IsNull("IDEstadoCalidad"), Nothing, Tbl.Rows(0).Item("IDEstadoCalidad"))
                _NombreEstadoCalidad = IIf(Tbl.Rows(0).IsNull("NombreEstadoCalidad"), Nothing, Tbl.Rows(0).Item("NombreEstadoCalidad"))
                IDProducto = Tbl.Rows(0).Item("IDProducto")
                _NombreProducto = Tbl.Rows(0).Item("NombreProducto")
                IDUnidadMedida = IIf(Tbl.Rows(0).IsNull("IDUnidadMedida"), Nothing, Tbl.Rows(0).Item("IDUnidadMedida"))
                _NombreUnidadMedida = IIf(Tbl.Rows(0).IsNull("NombreUnidadMedida"), Nothing, Tbl.Rows(0).Item("NombreUnidadMedida"))
                IDUbicacion = IIf(Tbl.Rows(0).IsNull("IDUbicacion"), Nothing, Tbl.Rows(0).Item("IDUbicacion"))
                _IDNave = IIf(Tbl.Rows(0).IsNull("IDNave"), Nothing, Tbl.Rows(0).Item("IDNave"))
                _IDArea = IIf(Tbl.Rows(0).IsNull("IDArea"), Nothing, Tbl.Rows(0).Item("IDArea"))
                _IDSector = IIf(Tbl.Rows(0).IsNull("IDSector"), Nothing, Tbl.Rows(0).Item("IDSector"))
                _IDPasillo = IIf(Tbl.Rows(0).IsNull("IDPasillo"), Nothing, Tbl.Rows(0).Item("IDPasillo"))
                _IDLado = IIf(Tbl.Rows(0).IsNull("IDLado"), Nothing, Tbl.Rows(0).Item("IDLado"))
                _PosX = IIf(Tbl.Rows(0).IsNull("PosX"), Nothing, Tbl.Rows(0).Item("PosX"))
                _PosY = IIf(Tbl.Rows(0).IsNull("PosY"), Nothing, Tbl.Rows(0).Item("PosY"))
                _NombreUbicacion = IIf(Tbl.Rows(0).IsNull("NombreUbicacion"), Nothing, Tbl.Rows(0).Item("NombreUbicacion"))
                _Capacidad = IIf(Tbl.Rows(0).IsNull("Capacidad"), Nothing, Tbl.Rows(0).Item("Capacidad"))
                IDDestino = IIf(Tbl.Rows(0).IsNull("IDDestino"), Nothing, Tbl.Rows(0).Item("IDDestino"))
                _NombreDestino = IIf(Tbl.Rows(0).IsNull("NombreDestino"), Nothing, Tbl.Rows(0).Item("NombreDestino"))
                ConjuntoOrigen = IIf(Tbl.Rows(0).IsNull("ConjuntoOrigen"), Nothing, Tbl.Rows(0).Item("ConjuntoOrigen"))
                EtiquetaMaestra = IIf(Tbl.Rows(0).IsNull("EtiquetaMaestra"), Nothing, Tbl.Rows(0).Item("EtiquetaMaestra"))
                Posicion = IIf(Tbl.Rows(0).IsNull("Posicion"), Nothing, Tbl.Rows(0).Item("Posicion"))
                LoteInterno = IIf(Tbl.Rows(0).IsNull("LoteInterno"), Nothing, Tbl.Rows(0).Item("LoteInterno"))
                LoteFabricante = IIf(Tbl.Rows(0).IsNull("LoteFabricante"), Nothing, Tbl.Rows(0).Item("LoteFabricante"))
                LoteProveedor = IIf(Tbl.Rows(0).IsNull("LoteProveedor"), Nothing, Tbl.Rows(0).Item("LoteProveedor"))
                FacturaOriginal = IIf(Tbl.Rows(0).IsNull("FacturaOriginal"), Nothing, Tbl.Rows(0).Item("FacturaOriginal"))
                IDRecepcionTransporte = IIf(Tbl.Rows(0).IsNull("IDRecepcionTransporte"), Nothing, Tbl.Rows(0).Item("IDRecepcionTransporte"))
                CajaXConjunto = IIf(Tbl.Rows(0).IsNull("CajaXConjunto"), Nothing, Tbl.Rows(0).Item("CajaXConjunto"))
                UnidadXCaja = IIf(Tbl.Rows(0).IsNull("UnidadXCaja"), Nothing, Tbl.Rows(0).Item("UnidadXCaja"))
                Cantidad = Tbl.Rows(0).Item("Cantidad")
                IDOrigen = IIf(Tbl.Rows(0).IsNull("IDOrigen"), Nothing, Tbl.Rows(0).Item("IDOrigen"))
                FechaReanalisis = IIf(Tbl.Rows(0).IsNull("FechaReanalisis"), Nothing, Tbl.Rows(0).Item("FechaReanalisis"))
                FechaCaducidad = IIf(Tbl.Rows(0).IsNull("FechaCaducidad"), Nothing, Tbl.Rows(0).Item("FechaCaducidad"))
                Observacion = IIf(Tbl.Rows(0).IsNull("Observacion"), Nothing, Tbl.Rows(0).Item("Observacion"))
                Nota1 = IIf(Tbl.Rows(0).IsNull("Nota1"), Nothing, Tbl.Rows(0).Item("Nota1"))
                Nota2 = IIf(Tbl.Rows(0).IsNull("Nota2"), Nothing, Tbl.Rows(0).Item("Nota2"))
                Pesar = IIf(Tbl.Rows(0).IsNull("Pesar"), Nothing, Tbl.Rows(0).Item("Pesar"))
                FechaFabricacion = IIf(Tbl.Rows(0).IsNull("FechaFabricacion"), Nothing, Tbl.Rows(0).Item("FechaFabricacion"))
                IDArmadoOrigen = IIf(Tbl.Rows(0).IsNull("IDArmadoOrigen"), Nothing, Tbl.Rows(0).Item("IDArmadoOrigen"))
                _VolumenContenedor = IIf(Tbl.Rows(0).IsNull("VolumenContenedor"), Nothing, Tbl.Rows(0).Item("VolumenContenedor"))
                Precio = IIf(Tbl.Rows(0).IsNull("Precio"), Nothing, Tbl.Rows(0).Item("Precio"))
                ' Peso and Contador are read only when the selection's query returned those
                ' columns. When a query leaves them out they fall back to 0, so either value is 0
                ' both when the column is missing and when it is null in a numeric property.
                If Tbl.Columns.Contains("Peso") Then
                    Peso = IIf(Tbl.Rows(0).IsNull("Peso"), Nothing, Tbl.Rows(0).Item("Peso"))
                Else
                    Peso = 0
                End If
                If Tbl.Columns.Contains("Contador") Then
                    Contador = IIf(Tbl.Rows(0).IsNull("Contador"), Nothing, Tbl.Rows(0).Item("Contador"))
                Else
                    Contador = 0
                End If
                FechaFabricacion = IIf(Tbl.Rows(0).IsNull("FechaFabricacion"), Nothing, Tbl.Rows(0).Item("FechaFabricacion"))
            Else
                ' An empty result counts as an error. Only the key and task-type options write
                ' their own message; for any other option _ErrorStr keeps whatever the selection
                ' call left in it.
                _Err = True
                Select Case OpcionConsulta
                    Case Conjunto_Class.OpcionConsulta.SeleccionaLlave
                        _ErrorStr = "Falta información en la entidad Conjunto para el IDConjunto " & IDConjunto
                    Case Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea
                        ' Looks up the task type's display name through EntidadC_Class.readIndex,
                        ' so the message can name the task type instead of showing only its ID.
                        strTipoTarea = EntidadC_Class.readIndex(IDTipoTarea, EntidadC_Class.Entidad.TipoTarea)
                        _ErrorStr = "Falta información en la entidad Conjunto para el IDConjunto " & IDConjunto & " o no se encuentra el conjunto en un tipo de tarea " & strTipoTarea
                End Select
            End If
        End If
        ' The DataSet and table are released after their values have been copied into properties.
        ' Tbl remains Nothing when _Err was set, which is why it is checked before Dispose.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Tbl IsNot Nothing Then
            Tbl.Dispose()
            Tbl = Nothing
        End If
        strTipoTarea = Nothing
    End Sub

    ''' <summary>
    ''' Builds and runs a search over Conjunto in which every filter property left unset is skipped.
    ''' When bSeguridad is true, results are limited to warehouses the current user may access.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral(ByVal bSeguridad As Boolean) As DataSet
        ' TipoDB returns an Object, so the SeleccionaDB, Err and ErrorStr calls below are bound
        ' late and resolved at runtime.
        Dim ObjectDB As Object = TipoDB("strConnSQL")
        CadenaOuter()
        Dim strSQL As String = "SELECT IDConjunto, C.IDBodega, B.Nombre as NombreBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso,"
        strSQL += " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida,"
        strSQL += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        strSQL += " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        strSQL += " C.UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion"
        ' Producto and Bodega are inner-joined through the WHERE conditions, so a conjunto whose
        ' product or warehouse row is missing is dropped. The outer joins keep conjuntos with no
        ' location or destination and return the U and D columns as null for them.
        strSQL += " FROM Producto P(NOLOCK),Bodega B(NOLOCK), Conjunto C(NOLOCK) "
        strSQL += " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        strSQL += " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        strSQL += " WHERE C.IDCompania = P.IDCompania"
        strSQL += " AND C.IDProducto = P.IDProducto"
        strSQL += " AND C.IDBodega = B.IDBodega"
        Dim ds As DataSet
        ' In security mode the company filter is always added, even when IDCompania is unset. The
        ' warehouse must also appear in UsuarioBodegaCompania for this company and IDUsuario.
        If bSeguridad Then
            strSQL += " AND C.IDCompania = " & IDCompania.ToString
            strSQL += " AND C.IDBodega  IN (SELECT IDBodega FROM UsuarioBodegaCompania"
            strSQL += " WHERE IDCompania = " & IDCompania.ToString
            ' Single quotes are doubled so a quote inside the user ID stays within the SQL string
            ' literal.
            strSQL += " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "')"
            ' In VB a comparison with Nothing uses the type's default value. A numeric ID of 0, or
            ' a string that is empty or Nothing, therefore counts as unset and adds no filter.
            If IDBodega <> Nothing Then strSQL += " AND C.IDBodega = " & IDBodega.ToString
        Else
            If IDCompania <> Nothing Then strSQL += " AND C.IDCompania = " & IDCompania.ToString
            If IDBodega <> Nothing Then strSQL += " AND C.IDBodega = " & IDBodega.ToString
        End If
        ' Text IDs and lots match as prefixes, so IDConjunto "A12" becomes LIKE 'A12%' and finds
        ' both "A12" and "A120".
        If IDConjunto <> Nothing Then strSQL += " AND IDConjunto LIKE '" & Replace(IDConjunto, "'", "''") & "%'"
        If IDTipoContenedor <> Nothing Then strSQL += " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        If IDContenedor <> Nothing Then strSQL += " AND IDContenedor LIKE '" & Replace(IDContenedor, "'", "''") & "%'"
        ' The document and quality-state filters require an exact match instead of a prefix match.
        If IDDocumentoIngreso <> Nothing Then strSQL += " AND IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        If IDDetalleIngreso <> Nothing Then strSQL += " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        If IDProducto <> Nothing Then strSQL += " AND C.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "%'"
        If IDUbicacion <> Nothing Then strSQL += " AND C.IDUbicacion = " & IDUbicacion.ToString
        If IDEstadoCalidad <> Nothing Then strSQL += " AND C.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        If LoteInterno <> Nothing Then strSQL += " AND LoteInterno LIKE '" & Replace(LoteInterno, "'", "''") & "%'"
        If LoteProveedor <> Nothing Then strSQL += " AND C.LoteProveedor LIKE '" & Replace(LoteProveedor, "'", "''") & "%'"
        If LoteFabricante <> Nothing Then strSQL += " AND C.LoteFabricante LIKE '" & Replace(LoteFabricante, "'", "''") & "%'"
        If ConjuntoOrigen <> Nothing Then strSQL += " AND C.ConjuntoOrigen LIKE '" & Replace(ConjuntoOrigen, "'", "''") & "%'"
        ' The sort falls back to IDConjunto unless both the sort field and the sort direction are
        ' set.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY IDConjunto"
        Else
            strSQL += _ClausulaOrden(CStr(CampoOrdena), CStr(TipoOrdena))
        End If
        ' An open transaction takes precedence over a shared connection, and with neither set
        ' SeleccionaDB is called with only the SQL and table name.
        If _EsTransaccion Then
            ds = ObjectDB.SeleccionaDB(strSQL, "Conjunto", Comando)
        ElseIf _ConConexion Then
            ds = ObjectDB.SeleccionaDB(strSQL, "Conjunto", Conexion)
        Else
            ds = ObjectDB.SeleccionaDB(strSQL, "Conjunto")
        End If
        ' The DB object's error state is copied into this object and the DataSet is returned
        ' either way, so callers must check _Err before reading it.
        _Err = ObjectDB.Err
        _ErrorStr = ObjectDB.ErrorStr
        Return ds
    End Function

End Class
