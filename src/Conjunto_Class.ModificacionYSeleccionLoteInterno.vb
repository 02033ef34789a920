' Reads and writes rows of the Conjunto table by building SQL text from the instance's own
' property values and handing it to the object returned by TipoDB("strConnSQL"). _Modifica()
' rewrites every column of the row identified by IDConjunto, while _Modifica(TipoMod) runs a
' narrower UPDATE that _CreaCadenaModificacion chooses by modification kind.
' _SeleccionaLoteInterno and _Selecciona return the same joined column set and differ only in
' filters and ordering. Every method runs inside the current transaction when _EsTransaccion is
' set, and copies Db.Err and Db.ErrorStr onto the instance so callers can check the outcome
' afterwards.
Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class

    ''' <summary>
    ''' Rewrites every stored column of the row whose IDConjunto matches this instance, taking each
    ''' value from the current property values, so any property left unset is written back as its
    ''' current value or as NULL.
    ''' </summary>
    Private Sub _Modifica()
        Dim Db As Object = TipoDB("strConnSQL")

        Dim strComando As String = "UPDATE Conjunto"
        'Construye cadena de modificacion
        strComando = strComando & " SET IDBodega       = " & IDBodega.ToString & ","
        strComando = strComando & " IDCompania         = " & IDCompania.ToString & ","
        strComando = strComando & " IDTipoContenedor   = " & IDTipoContenedor.ToString & ","
        strComando = strComando & " IDContenedor       = '" & IDContenedor & "',"
        strComando = strComando & " IDDocumentoIngreso = '" & IDDocumentoIngreso & "',"
        strComando = strComando & " IDDetalleIngreso   = " & IDDetalleIngreso.ToString & ","
        strComando = strComando & " IDEstadoCalidad    = '" & IDEstadoCalidad & "',"
        strComando = strComando & " IDProducto         = '" & IDProducto & "',"
        ' Optional fields compared with Nothing are written as the SQL keyword NULL instead of a
        ' quoted value. IIf evaluates both branches, so the quoted text is built even when NULL is
        ' chosen.
        strComando = strComando + " IDUnidadMedida     = " & IIf(IDUnidadMedida = Nothing, "NULL", "'" & IDUnidadMedida & "'") + ","
        strComando = strComando + " IDUbicacion        = " & IIf(IDUbicacion = Nothing, "NULL", IDUbicacion.ToString) + ","
        strComando = strComando + " IDDestino          = " & IIf(IDDestino = Nothing, "NULL", "'" & IDDestino & "'") + ","
        strComando = strComando + " ConjuntoOrigen     = " & IIf(ConjuntoOrigen = Nothing, "NULL", "'" & ConjuntoOrigen & "'") + ","
        strComando = strComando + " EtiquetaMaestra    = " & IIf(EtiquetaMaestra = Nothing, "NULL", "'" & EtiquetaMaestra & "'") + ","
        strComando = strComando & " Posicion           = " & Posicion.ToString & ","
        ' Apostrophes are doubled here and in the lot, invoice, reception, observation and note
        ' fields, so a value such as O'Neil becomes 'O''Neil' and stays inside its quotes.
        strComando = strComando & " LoteInterno        = '" & Replace(LoteInterno, "'", "''") & "',"
        strComando = strComando + " LoteFabricante     = " & IIf(LoteFabricante = Nothing, "NULL", "'" & Replace(LoteFabricante, "'", "''") & "'") + ","
        strComando = strComando + " LoteProveedor      = " & IIf(LoteProveedor = Nothing, "NULL", "'" & Replace(LoteProveedor, "'", "''") & "'") + ","
        strComando = strComando + " FacturaOriginal    = " & IIf(FacturaOriginal = Nothing, "NULL", "'" & Replace(FacturaOriginal, "'", "''") & "'") + ","
        strComando = strComando + " IDRecepcionTransporte = " + IIf(IDRecepcionTransporte = Nothing, "NULL", "'" + Replace(IDRecepcionTransporte, "'", "''") + "'") + ","
        strComando = strComando & " CajaXConjunto      = " & CajaXConjunto.ToString & ","
        strComando = strComando & " UnidadXCaja        = " & UnidadXCaja.ToString & ","
        strComando = strComando & " Cantidad           = " & Cantidad.ToString & ","
        ' FormateaFecha is called even when the date is Nothing, because IIf evaluates both
        ' arguments before choosing one.
        strComando = strComando + " FechaReanalisis    = " & IIf(FechaReanalisis = Nothing, "NULL", FormateaFecha(FechaReanalisis)) + ","
        ' FechaCaducidad has no NULL branch and is always formatted as a date.
        strComando = strComando & " FechaCaducidad     = " & FormateaFecha(FechaCaducidad) & ","
        strComando = strComando + " Observacion        = " & IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") + ","
        strComando = strComando + " Nota1              = " & IIf(Nota1 = Nothing, "NULL", "'" & Replace(Nota1, "'", "''") & "'") + ","
        strComando = strComando + " Nota2              = " & IIf(Nota2 = Nothing, "NULL", "'" & Replace(Nota2, "'", "''") & "'") + ","
        strComando = strComando + " FechaFabricacion   = " & IIf(FechaFabricacion = Nothing, "NULL", FormateaFecha(FechaFabricacion)) + ","
        ' The last SET item has no trailing comma, so the WHERE clause can follow directly.
        strComando = strComando + " IDArmadoOrigen     = " + IIf(IDArmadoOrigen = Nothing, "NULL", IDArmadoOrigen.ToString) + ""
        strComando = strComando & " WHERE IDConjunto = '" & IDConjunto & "'"

        'Ejecuta transaccion
        If _EsTransaccion Then
            Db.EjecutaDB(strComando, Comando)
        Else
            Db.EjecutaDB(strComando)
        End If
        ' Errors are not raised here; callers must read _Err and _ErrorStr after the call.
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Db = Nothing
    End Sub

    ''' <summary>
    ''' Builds a partial UPDATE that touches only the columns belonging to the requested
    ''' modification kind, always limited to the row with this IDConjunto. If TipoMod matches no
    ''' case, only "UPDATE Conjunto SET " is returned, with no columns and no WHERE clause.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModificacion) As String
        Dim Comando As String = "UPDATE Conjunto SET "

        'Construye cadena de modificacion
        Select Case TipoMod
            Case Conjunto_Class.TipoModificacion.Ajusta
                ' Observacion is prepended with its own trailing comma only when it is set, so the
                ' Cantidad item that follows stays valid either way.
                Comando = Comando & IIf(Observacion = Nothing, "", " Observacion = '" & Replace(Observacion, "'", "''") & "', ")
                ' Cantidad acts as a delta, not a new total: with Cantidad = -5 the text becomes
                ' "Cantidad = Cantidad + -5", lowering the stored quantity by 5.
                Comando = Comando & " Cantidad = Cantidad + " & Cantidad.ToString
                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.Ubicacion
                ' IDUbicacion is written unquoted and has no NULL branch here, unlike the full
                ' update.
                Comando = Comando & " IDUbicacion = " & IDUbicacion.ToString
                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.EstadoCalidad
                Comando = Comando & " IDEstadoCalidad = '" & IDEstadoCalidad & "'"
                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.EtiquetaMaestra
                Comando = Comando & " EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.Contenedor
                Comando = Comando & " IDContenedor = '" & Replace(IDContenedor, "'", "''") & "'"
                ' The master label is changed together with the container only when
                ' EtiquetaMaestra is set; otherwise the stored label is kept.
                If EtiquetaMaestra <> Nothing Then
                    Comando = Comando & ", EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                End If

                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.Armado
                Comando = Comando & " CajaXConjunto = " & CajaXConjunto.ToString & ","
                Comando = Comando & " UnidadXCaja = " & UnidadXCaja.ToString
                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.Observacion
                Comando = Comando & " Observacion = '" & Replace(Observacion, "'", "''") & "'"
                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.ContenedorReabasto
                Comando = Comando & " IDContenedor = '" & Replace(IDContenedor, "'", "''") & "',"
                ' Moving to a restocking container also clears the location, so the row no longer
                ' points to any Ubicacion.
                Comando = Comando & " IDUbicacion = NULL"

                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.CamionRemision
                Comando = Comando & " IDDestino = '" & Replace(IDDestino, "'", "''") & "',"
                ' Destination and location are set in one statement, so the row never holds a new
                ' destination with its old location.
                Comando = Comando & " IDUbicacion = " & IDUbicacion.ToString

                Comando = Comando & " Where IDConjunto = '" & IDConjunto & "'"
            Case Conjunto_Class.TipoModificacion.FechaCaducidad
                ' Only the expiry date changes; the value goes through the same FormateaFecha used
                ' by the full update.
                Comando = Comando & " FechaCaducidad =" & FormateaFecha(FechaCaducidad)
                Comando = Comando & " WHERE IDConjunto = '" & IDConjunto & "'"

        End Select

        Return Comando
    End Function

    ''' <summary>
    ''' Runs the statement from _CreaCadenaModificacion for the given kind, using the same
    ''' transaction and error handling as the full _Modifica.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim Db As Object = TipoDB("strConnSQL")

        Dim Comando As String

        Comando = _CreaCadenaModificacion(TipoMod)

        If _EsTransaccion Then
            ' The local variable Comando hides the class member of the same name, so Me.Comando is
            ' needed to pass the transaction command.
            Db.EjecutaDB(Comando, Me.Comando)
        Else
            Db.EjecutaDB(Comando)
        End If

        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Db = Nothing
    End Sub

    ''' <summary>
    ''' Returns the rows matching the optional company, product, supplier lot and expiry filters,
    ''' sorted by internal lot, in a DataSet table named "Conjunto".
    ''' </summary>
    Private Function _SeleccionaLoteInterno() As DataSet
        Dim Db As Object = TipoDB("strConnSQL")
        ' CadenaOuter is called before the statement is built and before any query runs.
        CadenaOuter()
        Dim strComando As String
        strComando = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"

        strComando = strComando & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"

        strComando = strComando & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"

        strComando = strComando & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"

        strComando = strComando & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"

        strComando = strComando & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"

        strComando = strComando & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen, C.precio"

        ' Bodega, Compania, TipoContenedor, EstadoCalidad, Producto and UnidadMedida are joined
        ' through WHERE equalities, so a Conjunto row without a match in any of them is left out
        ' of the result.
        strComando = strComando & " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P,"
        strComando = strComando & " UnidadMedida UM, Conjunto C "
        ' Ubicacion and Destino are outer joins, so rows with no location or destination are still
        ' returned, with NULL in those columns. The location match needs both warehouse and
        ' location ID.
        strComando = strComando & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        strComando = strComando & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        strComando = strComando & " WHERE C.IDBodega = B.IDBodega "
        strComando = strComando & " AND C.IDCompania = Cia.IDCompania "
        strComando = strComando & " AND C.IDTipoContenedor = TC.IDTipoContenedor "
        strComando = strComando & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad "
        ' The product is matched on company as well as product ID, so the same product code under
        ' another company does not join.
        strComando = strComando & " AND C.IDCompania = P.IDCompania "
        strComando = strComando & " AND C.IDProducto = P.IDProducto "
        strComando = strComando & " AND C.IDUnidadMedida = UM.IDUnidadMedida "


        ' Each filter is appended only when its property is set; with none set, every joined row
        ' is returned.
        If IDCompania <> Nothing Then
            strComando = strComando & " AND C.IDCompania = " & IDCompania.ToString
        End If

        If IDProducto <> Nothing Then
            strComando = strComando & " AND C.IDProducto = '" & Replace(IDProducto.ToString, "'", "''") & "'"
        End If

        If LoteProveedor <> Nothing Then
            strComando = strComando & " AND C.LoteProveedor = '" & Replace(LoteProveedor.ToString, "'", "''") & "'"
        End If

        If FechaCaducidad <> Nothing Then
            strComando = strComando & " AND C.FechaCaducidad = " & FormateaFecha(FechaCaducidad)
        End If
        ' Sorting by LoteInterno ascending puts rows with the same internal lot next to each
        ' other.
        strComando = strComando + " ORDER BY LoteInterno ASC "

        Dim DS As DataSet
        ' The query uses the transaction command first, then an already open connection when
        ' _ConConexion is set, and the Db object's own connection only when neither applies.
        If _EsTransaccion Then
            DS = Db.SeleccionaDB(strComando, "Conjunto", Comando)
        ElseIf _ConConexion Then
            DS = Db.SeleccionaDB(strComando, "Conjunto", Conexion)
        Else
            DS = Db.SeleccionaDB(strComando, "Conjunto")
        End If

        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Db = Nothing

        Return DS
    End Function

    ''' <summary>
    ''' Returns the same joined columns as _SeleccionaLoteInterno, filtered only by company, with
    ''' caller-chosen ordering.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim Db As Object = TipoDB("strConnSQL")
        CadenaOuter()
        Dim strComando As String
        strComando = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"

        strComando = strComando & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"

        strComando = strComando & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"

        strComando = strComando & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"

        strComando = strComando & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"

        strComando = strComando & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"

        strComando = strComando & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen,C.precio"

        strComando = strComando & " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        strComando = strComando & " UnidadMedida UM, Conjunto C "
        strComando = strComando & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        strComando = strComando & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        strComando = strComando & " WHERE C.IDBodega = B.IDBodega "
        strComando = strComando & " AND C.IDCompania = Cia.IDCompania "
        strComando = strComando & " AND C.IDTipoContenedor = TC.IDTipoContenedor "
        strComando = strComando & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad "
        strComando = strComando & " AND C.IDCompania = P.IDCompania "
        strComando = strComando & " AND C.IDProducto = P.IDProducto "
        strComando = strComando & " AND C.IDUnidadMedida = UM.IDUnidadMedida "


        If IDCompania <> Nothing Then
            strComando = strComando & " AND C.IDCompania = " & IDCompania.ToString
        End If

        ' Both CampoOrdena and TipoOrdena must be set to apply a custom order; if either is
        ' missing, rows are ordered by IDConjunto.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strComando = strComando & " ORDER BY IDConjunto"
        Else
            ' CampoOrdena and TipoOrdena are inserted as given, so they must hold a valid column
            ' name and sort direction, for example "LoteInterno" and "DESC".
            strComando = strComando & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If


        Dim DS As DataSet
        If _EsTransaccion Then
            DS = Db.SeleccionaDB(strComando, "Conjunto", Comando)
        ElseIf _ConConexion Then
            DS = Db.SeleccionaDB(strComando, "Conjunto", Conexion)
        Else
            DS = Db.SeleccionaDB(strComando, "Conjunto")

        End If

        ' The result DataSet is returned even when the query failed, so callers must check _Err
        ' before using it.
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Db = Nothing

        Return DS
    End Function
End Class
