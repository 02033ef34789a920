' Reads the HistTransConjunto history table and loads a chosen row into this object's properties.
' _SeleccionaBusca and _SeleccionaBuscaGeneral build a SELECT that joins lookup tables, add
' filters taken from properties, and run it through the object returned by General_Module.TipoDB.
' Both copy that object's Err and ErrorStr into _Err and _ErrorStr, so callers check _Err rather
' than catching exceptions. When _EsTransaccion is set, Comando is passed along so the query runs
' inside the caller's command. _SeleccionaProceso runs one of three selection routines, then
' copies the first row it returns into the properties. _CreaCadenaCuentaPorLlave returns a count
' query over four identifying columns.
Partial Public Class HistTransConjunto_Class
    Inherits ConjuntoGenerica_Class

    ''' <summary>
    ''' Searches by a single column named in CampoBusca, using ValorBusca as a prefix. Any
    ''' CampoBusca other than the two handled values adds no filter, so the whole joined table is
    ''' returned.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        ' objDB is typed Object, so SeleccionaDB, Err and ErrorStr are resolved at run time.
        Dim objDB As Object = General_Module.TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, HTC.IDBodega, HTC.IDCompania, "
        strSQL &= " HTC.IDTipoContenedor, HTC.IDContenedor, HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, HTC.IDDocumentoSalida, "
        strSQL &= " HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, HTC.IDUbicacion, "
        strSQL &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, "
        strSQL &= " HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, "
        strSQL &= " HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, HTC.Nota1, HTC.Nota2"
        strSQL &= " FROM HistTransConjunto AS HTC INNER JOIN"
        strSQL &= " TipoTransaccion AS TT ON HTC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        ' The INNER JOINs drop history rows whose transaction type or company/product pair has no
        ' match.
        strSQL &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto LEFT OUTER JOIN"
        ' The LEFT JOIN keeps rows without a matching location; the U columns then come back null.
        strSQL &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion"
        ' The always-true condition lets every later filter start with " AND".
        strSQL &= " WHERE 1 = 1"

        Dim DS As DataSet

        Select Case CampoBusca
            Case "IDConjunto"
                ' Quotes are doubled and a trailing % makes this a prefix match: ValorBusca "A'B"
                ' yields LIKE 'A''B%'.
                strSQL = strSQL & " AND IDConjunto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDUsuario"
                strSQL = strSQL & " AND IDUsuario LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' There is no fallback here, unlike _SeleccionaBuscaGeneral; CampoOrdena and TipoOrdena
        ' are inserted as given and must both hold text for the ORDER BY to be valid.
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        ' Passing Comando ties the read to the command the object is already using.
        If _EsTransaccion Then
            DS = objDB.SeleccionaDB(strSQL, "HistTransConjunto", Comando)
        Else
            DS = objDB.SeleccionaDB(strSQL, "HistTransConjunto")
        End If

        ' DS is returned even when Err is set, so the caller must test _Err before using it.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Fills the properties from the first row returned by the routine chosen by OpcionConsulta. It
    ''' reads columns such as NombreBodega and NombreRol that _SeleccionaBusca does not select, so
    ''' it depends on the three called routines to supply them.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As OpcionConsulta)
        Dim DS As DataSet = Nothing
        Dim DT As DataTable = Nothing

        Select Case OpcionConsulta
            Case OpcionConsulta.PorLlave
                DS = _SeleccionaLlave()
            Case OpcionConsulta.CreaConjunto
                DS = _Selecciona(3)
            Case OpcionConsulta.SeleccionaPrimeraTransaccion
                DS = _SeleccionaPrimeraTransaccion()
        End Select

        ' _Err here is the value left by whichever routine just ran.
        If Not _Err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                ' Columns read without an IsNull check are treated as always present; only the
                ' IIf-wrapped ones allow DBNull.
                IDConjunto = DT.Rows(0)("IDConjunto")
                FechaHora = DT.Rows(0)("FechaHora")
                IDTipoTransaccion = DT.Rows(0)("IDTipoTransaccion")
                _NombreTipoTransaccion = DT.Rows(0)("NombreTipoTransaccion")
                IDUsuario = DT.Rows(0)("IDUsuario")
                IDBodega = DT.Rows(0)("IDBodega")
                _NombreBodega = DT.Rows(0)("NombreBodega")
                IDCompania = DT.Rows(0)("IDCompania")
                _NombreCompania = DT.Rows(0)("NombreCompania")
                IDTipoContenedor = DT.Rows(0)("IDTipoContenedor")
                _NombreTipoContenedor = DT.Rows(0)("NombreTipoContenedor")
                IDContenedor = DT.Rows(0)("IDContenedor")
                IDDocumentoIngreso = DT.Rows(0)("IDDocumentoIngreso")
                IDDetalleIngreso = DT.Rows(0)("IDDetalleIngreso")
                ' IIf evaluates both branches and returns Object; when the column is DBNull,
                ' Nothing is assigned and becomes the target's default value.
                IDDocumentoMovimientoInterno = IIf(DT.Rows(0).IsNull("IDDocumentoMovimientoInterno"), Nothing, DT.Rows(0)("IDDocumentoMovimientoInterno"))
                IDDocumentoSalida = IIf(DT.Rows(0).IsNull("IDDocumentoSalida"), Nothing, DT.Rows(0)("IDDocumentoSalida"))
                IDDetalleSalida = IIf(DT.Rows(0).IsNull("IDDetalleSalida"), Nothing, DT.Rows(0)("IDDetalleSalida"))
                IDSubdetalleSalida = IIf(DT.Rows(0).IsNull("IDSubdetalleSalida"), Nothing, DT.Rows(0)("IDSubdetalleSalida"))
                IDEstadoCalidad = DT.Rows(0)("IDEstadoCalidad")
                _NombreEstadoCalidad = DT.Rows(0)("NombreEstadoCalidad")
                IDProducto = DT.Rows(0)("IDProducto")
                _NombreProducto = DT.Rows(0)("NombreProducto")
                IDUnidadMedida = IIf(DT.Rows(0).IsNull("IDUnidadMedida"), Nothing, DT.Rows(0)("IDUnidadMedida"))
                _NombreUnidadMedida = DT.Rows(0)("NombreUnidadMedida")
                IDUbicacion = IIf(DT.Rows(0).IsNull("IDUbicacion"), Nothing, DT.Rows(0)("IDUbicacion"))
                ' Location details come from the joined location row and go straight to backing
                ' fields.
                _IDNave = IIf(DT.Rows(0).IsNull("IDNave"), Nothing, DT.Rows(0)("IDNave"))
                _IDArea = IIf(DT.Rows(0).IsNull("IDArea"), Nothing, DT.Rows(0)("IDArea"))
                _IDSector = IIf(DT.Rows(0).IsNull("IDSector"), Nothing, DT.Rows(0)("IDSector"))
                _IDPasillo = IIf(DT.Rows(0).IsNull("IDPasillo"), Nothing, DT.Rows(0)("IDPasillo"))
                _IDLado = IIf(DT.Rows(0).IsNull("IDLado"), Nothing, DT.Rows(0)("IDLado"))
                _PosX = IIf(DT.Rows(0).IsNull("PosX"), Nothing, DT.Rows(0)("PosX"))
                _PosY = IIf(DT.Rows(0).IsNull("PosY"), Nothing, DT.Rows(0)("PosY"))
                _Capacidad = IIf(DT.Rows(0).IsNull("Capacidad"), Nothing, DT.Rows(0)("Capacidad"))
                IDRol = IIf(DT.Rows(0).IsNull("IDRol"), Nothing, DT.Rows(0)("IDRol"))
                _NombreRol = IIf(DT.Rows(0).IsNull("NombreRol"), Nothing, DT.Rows(0)("NombreRol"))
                IDEquipo = IIf(DT.Rows(0).IsNull("IDEquipo"), Nothing, DT.Rows(0)("IDEquipo"))
                _NombreEquipo = IIf(DT.Rows(0).IsNull("NombreEquipo"), Nothing, DT.Rows(0)("NombreEquipo"))
                IDDestino = IIf(DT.Rows(0).IsNull("IDDestino"), Nothing, DT.Rows(0)("IDDestino"))
                _NombreDestino = IIf(DT.Rows(0).IsNull("NombreDestino"), Nothing, DT.Rows(0)("NombreDestino"))
                ConjuntoOrigen = IIf(DT.Rows(0).IsNull("ConjuntoOrigen"), Nothing, DT.Rows(0)("ConjuntoOrigen"))
                EtiquetaMaestra = IIf(DT.Rows(0).IsNull("EtiquetaMaestra"), Nothing, DT.Rows(0)("EtiquetaMaestra"))
                Posicion = DT.Rows(0)("Posicion")
                LoteInterno = DT.Rows(0)("LoteInterno")
                LoteFabricante = IIf(DT.Rows(0).IsNull("LoteFabricante"), Nothing, DT.Rows(0)("LoteFabricante"))
                LoteProveedor = IIf(DT.Rows(0).IsNull("LoteProveedor"), Nothing, DT.Rows(0)("LoteProveedor"))
                CajaXConjunto = DT.Rows(0)("CajaXConjunto")
                UnidadXCaja = DT.Rows(0)("UnidadXCaja")
                Cantidad = DT.Rows(0)("Cantidad")
                FechaReanalisis = IIf(DT.Rows(0).IsNull("FechaReanalisis"), Nothing, DT.Rows(0)("FechaReanalisis"))
                FechaCaducidad = DT.Rows(0)("FechaCaducidad")
                Observacion = IIf(DT.Rows(0).IsNull("Observacion"), Nothing, DT.Rows(0)("Observacion"))
                Nota1 = IIf(DT.Rows(0).IsNull("Nota1"), Nothing, DT.Rows(0)("Nota1"))
                Nota2 = IIf(DT.Rows(0).IsNull("Nota2"), Nothing, DT.Rows(0)("Nota2"))
            Else
                ' An empty result counts as an error. IDConjunto has not been overwritten yet, so
                ' the message shows the value that was set before the call.
                _Err = True
                _ErrorStr = "Falta información en la entidad HistTransConjunto para el IDConjunto " & IDConjunto
            End If
        End If

        ' Both objects are released here whether or not the load succeeded.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds a search from whatever filter properties are set. For string properties, comparing
    ''' with Nothing treats an empty string as unset. For numeric properties, 0 means no filter.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB As Object = General_Module.TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT HTC.IDConjunto, HTC.FechaHora, HTC.IDUsuario, HTC.IDTipoTransaccion, HTC.IDBodega, HTC.IDCompania, HTC.IDTipoContenedor, HTC.IDContenedor, "
        strSQL &= " HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDDocumentoMovimientoInterno, DI.IDTipoIngreso, HTC.IDDocumentoSalida, HTC.IDDetalleSalida, "
        strSQL &= " HTC.IDSubDetalleSalida, DS.IDTipoSalida, HTC.IDEstadoCalidad, HTC.IDProducto, P.Nombre AS NombreProducto, HTC.IDUnidadMedida, HTC.IDUbicacion, U.IDSector, "
        strSQL &= " U.IDPasillo, U.IDLado, U.PosX, U.PosY, HTC.IDRol, HTC.IDEquipo, HTC.IDDestino, HTC.ConjuntoOrigen, HTC.EtiquetaMaestra, HTC.Posicion, HTC.LoteInterno, "
        strSQL &= " HTC.LoteFabricante, HTC.LoteProveedor, HTC.CajaXConjunto, HTC.UnidadXCaja, HTC.Cantidad, HTC.FechaReanalisis, HTC.FechaCaducidad, HTC.Observacion, "
        strSQL &= " HTC.Nota1, HTC.Nota2"
        strSQL &= " FROM HistTransConjunto AS HTC INNER JOIN"
        strSQL &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto INNER JOIN"
        ' The INNER JOIN to DocumentoIngreso keeps only rows whose entry document exists. The LEFT
        ' JOIN to DocumentoSalida keeps rows with no exit document, whose IDTipoSalida is then
        ' null.
        strSQL &= " DocumentoIngreso AS DI ON HTC.IDDocumentoIngreso = DI.IDDocumentoIngreso LEFT OUTER JOIN"
        strSQL &= " DocumentoSalida AS DS ON HTC.IDDocumentoSalida = DS.IDDocumentoSalida LEFT OUTER JOIN"
        strSQL &= " Ubicacion AS U ON HTC.IDBodega = U.IDBodega AND HTC.IDUbicacion = U.IDUbicacion"
        strSQL &= " WHERE 1 = 1"

        ' Prefix match: IDConjunto "C01" matches "C010", "C01A" and so on.
        If IDConjunto <> Nothing Then
            strSQL = strSQL & " AND IDConjunto LIKE '" & Replace(IDConjunto, "'", "''") & "%'"
        End If
        If FechaHoraInicial <> Nothing Then
            ' Both date bounds are inclusive and use the text produced by
            ' General_Module.FormateaFechaHora.
            strSQL = strSQL & " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> Nothing Then
            strSQL = strSQL & " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
        End If

        Dim DS As DataSet

        ' Numeric identifiers are appended as plain numbers; a value of 0 skips the filter.
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND HTC.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND HTC.IDCompania = " & IDCompania.ToString()
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND HTC.IDTipoContenedor = " & IDTipoContenedor.ToString()
        End If
        ' IDContenedor, IDProducto and LoteInterno use prefix LIKE, while document, quality-state,
        ' origin and destination IDs need an exact match.
        If IDContenedor <> Nothing Then
            strSQL = strSQL & " AND IDContenedor LIKE '" & Replace(IDContenedor, "'", "''") & "%'"
        End If
        If IDDocumentoIngreso <> Nothing Then
            strSQL = strSQL & " AND HTC.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End If
        If IDDetalleIngreso <> 0 Then
            strSQL = strSQL & " AND HTC.IDDetalleIngreso = " & IDDetalleIngreso.ToString()
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND HTC.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "%'"
        End If
        If IDUbicacion <> 0 Then
            strSQL = strSQL & " AND HTC.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND HTC.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND HTC.LoteInterno LIKE '" & Replace(LoteInterno, "'", "''") & "%'"
        End If
        ' IDOrigen filters on the joined entry document, not on the history row itself.
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND HTC.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        ' If either ordering property is missing, both are ignored and rows come back ordered by
        ' IDConjunto, then FechaHora.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDConjunto, FechaHora"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            DS = objDB.SeleccionaDB(strSQL, "HistTransConjunto", Comando)
        Else
            DS = objDB.SeleccionaDB(strSQL, "HistTransConjunto")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Maps a selection index to a field name: 0 gives "IDConjunto", 1 gives "Bodega", 2 gives
    ''' "Compania"; any other index returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strCampo As String = Nothing

        Select Case Seleccion
            Case 0
                strCampo = "IDConjunto"
            Case 1
                strCampo = "Bodega"
            Case 2
                strCampo = "Compania"
        End Select

        Return strCampo
    End Function

    Private Function _CreaCadenaCuentaPorLlave() As String
        ' The count is nonzero only when a row has the same IDConjunto, IDUsuario and
        ' IDTipoTransaccion and a FechaHora equal to the formatted value. For example, a count of
        ' 1 means one such history row already exists.
        Return "SELECT Count(*) as nRegistros" & " FROM HistTransConjunto" & " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'" & " AND FechaHora = " & General_Module.FormateaFechaHora(FechaHora) & " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'" & " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString()
    End Function

End Class
