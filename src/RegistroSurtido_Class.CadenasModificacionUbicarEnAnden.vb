' Builds SQL UPDATE statements for RegistroSurtido rows by concatenating the entity's property
' values into text, doubling single quotes in string values. _Modifica is the only routine that
' runs its statement: it sends the text through the object from TipoDB, either on the shared
' Comando when _EsTransaccion is set or on its own, and then copies the row count and error state
' back onto the entity. The other functions only return SQL for a caller to run. Their WHERE
' clauses filter on IDEstadoRegistroSurtido values: 8 rows are reserved as 10 for a user, packages
' are numbered on 10 rows and sub-packages on 9 rows, 9 rows move to 5 or 7, and rows can be reset
' to 8.
Imports LORSANIX.General_Module
Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class

    Private Sub _Modifica()
        ' TipoDB returns an Object, so EjecutaDB, nRegistros, Err and ErrorStr are bound late and
        ' resolved at run time.
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "UPDATE RegistroSurtido SET "
        strSQL = strSQL + " IDCompania = " + IDCompania.ToString + ","
        ' Doubling quotes keeps text inside its SQL literal, so O'Neil is written as 'O''Neil'.
        strSQL = strSQL + " IDProducto = " + "'" + Replace(IDProducto, "'", "''") + "'" + ","
        ' In VB, comparing to Nothing matches the type's default value. A 0 number or an empty or
        ' Nothing string is written as NULL, so a real zero can't be stored through this method;
        ' IDEquipo = 0 becomes IDEquipo = NULL.
        strSQL = strSQL + " IDUsuario = " + IIf(IDUsuario = Nothing, "NULL", "'" + Replace(IDUsuario, "'", "''") + "'") + ","
        strSQL = strSQL + " IDEquipo = " + IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) + ","
        strSQL = strSQL + " IDEmbarque = " + IIf(IDEmbarque = Nothing, "NULL", "'" + Replace(IDEmbarque, "'", "''") + "'") + ","
        strSQL = strSQL + " IDDetalleEmbarque = " + IIf(IDDetalleEmbarque = Nothing, "NULL", IDDetalleEmbarque.ToString) + ","
        strSQL = strSQL + " IDBodega = " + IIf(IDBodega = Nothing, "NULL", IDBodega.ToString) + ","
        strSQL = strSQL + " IDUbicacionActual = " + IIf(IDUbicacionActual = Nothing, "NULL", IDUbicacionActual.ToString) + ","
        ' The invariant culture keeps a '.' decimal separator, so 12.5 stays 12.5 rather than
        ' 12,5, which would break the comma-separated SET list.
        strSQL = strSQL + " CantidadSurtida = " + IIf(CantidadSurtida = Nothing, "NULL", CantidadSurtida.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + " IDEstadoRegistroSurtido = " + IIf(IDEstadoRegistroSurtido = Nothing, "NULL", IDEstadoRegistroSurtido.ToString) + ","
        strSQL = strSQL + " EtiquetaMaestra = " + IIf(EtiquetaMaestra = Nothing, "NULL", "'" + Replace(EtiquetaMaestra, "'", "''") + "'") + ","
        strSQL = strSQL + " EtiquetaEmpaque = "
        ' Unlike IIf, which evaluates both branches, this If builds the quoted text only when
        ' EtiquetaEmpaque has a value.
        If EtiquetaEmpaque = Nothing Then strSQL = strSQL + "NULL," Else strSQL = strSQL + "'" + Replace(EtiquetaEmpaque.ToString, "'", "''") + "',"
        strSQL = strSQL + " Peso = " + IIf(Peso = Nothing, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + " IDEstadoCalidad = " + IIf(IDEstadoCalidad = Nothing, "NULL", "'" + Replace(IDEstadoCalidad, "'", "''") + "'") + ","
        strSQL = strSQL + " IDTipoContenedor = " + IIf(IDTipoContenedor = Nothing, "NULL", IDTipoContenedor.ToString) + ","
        strSQL = strSQL + " IDTipoLote = " + IIf(IDTipoLote = Nothing, "NULL", "'" + Replace(IDTipoLote, "'", "''") + "'") + ","
        strSQL = strSQL + " Lote = " + IIf(Lote = Nothing, "NULL", "'" + Replace(Lote, "'", "''") + "'") + ","
        strSQL = strSQL + " UnidadXCaja = " + IIf(UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + " CajaXConjunto = " + IIf(CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) + ","
        strSQL = strSQL + " AsignaExistencias = " + IIf(AsignaExistencias = Nothing, "NULL", "'" + Replace(AsignaExistencias, "'", "''") + "'") + ","
        strSQL = strSQL + " SurtidoInterno = " + IIf(SurtidoInterno = Nothing, "NULL", "'" + Replace(SurtidoInterno, "'", "''") + "'") + ","
        strSQL = strSQL + " IDUbicacionDestino = " + IIf(IDUbicacionDestino = Nothing, "NULL", IDUbicacionDestino.ToString) + ","
        strSQL = strSQL + " IDAnden = " + IIf(IDAnden = Nothing, "NULL", IDAnden.ToString) + ","
        strSQL = strSQL + " CantidadCargada = " + IIf(CantidadCargada = Nothing, "NULL", CantidadCargada.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + " CantidadFaltante = " + IIf(CantidadFaltante = Nothing, "NULL", CantidadFaltante.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL = strSQL + " IDConjunto = " + IIf(IDConjunto = Nothing, "NULL", "'" + Replace(IDConjunto, "'", "''") + "'") + ","
        ' This is the last SET item, so it has no trailing comma before WHERE.
        strSQL = strSQL + " NumeroPaquete = " + IIf(NumeroPaquete = Nothing, "NULL", NumeroPaquete.ToString)
        ' The row is matched on all four of IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida
        ' and FechaHoraSurtido. If any of them differs from the stored row, nothing is updated,
        ' and _nRegistros reports 0.
        strSQL = strSQL + " WHERE IDDocumentoSalida = '" + Replace(IDDocumentoSalida, "'", "''") + "'"
        strSQL = strSQL + "   AND IDDetalleSalida = " + IDDetalleSalida.ToString
        strSQL = strSQL + "   AND IDSubDetalleSalida = " + IDSubDetalleSalida.ToString
        strSQL = strSQL + "   AND FechaHoraSurtido = " + FormateaFechaHora(FechaHoraSurtido)
        ' In transaction mode the statement is passed with Comando so it runs inside the caller's
        ' ongoing command rather than on its own.
        If _EsTransaccion Then
            Obj.EjecutaDB(strSQL, Comando)
        Else
            Obj.EjecutaDB(strSQL)
        End If
        ' These copies must follow EjecutaDB, because callers read the outcome from the entity's
        ' fields, not from the call.
        _nRegistros = Obj.nRegistros
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Sub

    ''' <summary>
    ''' Reserves rows for the current user by changing state 8 to 10 and stamping IDUsuario, limited
    ''' to one bodega, location, company and product.
    ''' </summary>
    Private Function _CreaCadenaModApartaParaProcesarUbicarenAnden() As String
        Dim strSQL As String
        strSQL = "UPDATE RegistroSurtido"
        strSQL = strSQL + " SET IDEstadoRegistroSurtido = " + "10,"
        strSQL = strSQL + " IDUsuario = " + "'" + Replace(IDUsuario, "'", "''") + "'"
        strSQL = strSQL + " WHERE IDEstadoRegistroSurtido = " + "8"
        strSQL = strSQL + " AND IDBodega = " + IDBodega.ToString
        strSQL = strSQL + " AND IDUbicacionActual = " + IDUbicacionActual.ToString
        strSQL = strSQL + " AND IDCompania = " + IDCompania.ToString
        strSQL = strSQL + " AND IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        ' When IDDocumentoSalida is Nothing or empty, no document filter is added, so state 8 rows
        ' of every document at that location are reserved.
        If IDDocumentoSalida <> Nothing Then
            strSQL = strSQL + " AND IDDocumentoSalida = '" + Replace(IDDocumentoSalida, "'", "''") + "'"
        End If
        Return strSQL
    End Function

    ''' <summary>
    ''' Sets NumeroPaquete on the user's state 10 rows whose product, quality and packing attributes
    ''' equal the entity's.
    ''' </summary>
    Private Function _CreaCadenaModAsignaPaqueteProcesarUbicarEnAnden() As String
        Dim strSQL As String
        strSQL = "UPDATE RegistroSurtido SET NumeroPaquete = " + NumeroPaquete.ToString
        strSQL = strSQL + " WHERE IDEstadoRegistroSurtido = " + "10"
        strSQL = strSQL + " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        strSQL = strSQL + " AND IDBodega = " + IDBodega.ToString
        strSQL = strSQL + " AND IDUbicacionActual = " + IDUbicacionActual.ToString
        strSQL = strSQL + " AND IDCompania = " + IDCompania.ToString
        strSQL = strSQL + " AND IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        strSQL = strSQL + " AND IDEstadoCalidad = '" + Replace(IDEstadoCalidad, "'", "''") + "'"
        ' The correlated subquery returns the row's own IDConjunto only when that CONJUNTO entry
        ' has UnidadXCaja equal to UnidadXCajaConjunto. Otherwise it yields NULL, the equality
        ' fails, and the row is left out.
        strSQL = strSQL + " AND IDConjunto = (SELECT IDConjunto FROM CONJUNTO "
        strSQL = strSQL + " WHERE IDConjunto = RegistroSurtido.IDconjunto"
        strSQL = strSQL + " AND UnidadXCaja = " + UnidadXCajaConjunto.ToString + ")"
        ' SQL's "= NULL" never matches, so a default-valued attribute is tested with IS NULL
        ' instead. A CajaXConjunto of 0 therefore matches only rows whose column is NULL, not rows
        ' storing 0.
        If IDTipoContenedor <> Nothing Then
            strSQL = strSQL + " AND IDTipoContenedor = " + IDTipoContenedor.ToString
        Else
            strSQL = strSQL + " AND IDTipoContenedor IS NULL"
        End If
        If IDTipoLote <> Nothing Then
            strSQL = strSQL + " AND IDTipoLote = '" + Replace(IDTipoLote, "'", "''") + "'"
        Else
            strSQL = strSQL + " AND IDTipoLote IS NULL"
        End If
        If Lote <> Nothing Then
            strSQL = strSQL + " AND Lote = '" + Replace(Lote, "'", "''") + "'"
        Else
            strSQL = strSQL + " AND Lote IS NULL"
        End If
        If UnidadXCaja <> Nothing Then
            strSQL = strSQL + " AND UnidadXCaja = " + UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            strSQL = strSQL + " AND UnidadXCaja IS NULL"
        End If
        If CajaXConjunto <> Nothing Then
            strSQL = strSQL + " AND CajaXConjunto = " + CajaXConjunto.ToString
        Else
            strSQL = strSQL + " AND CajaXConjunto IS NULL"
        End If
        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the user's rows at one bodega and location to state 8 and clears the user and both
    ''' package numbers. The state matched is whatever IDEstadoRegistroSurtido currently holds, so
    ''' the caller chooses which state is released.
    ''' </summary>
    Private Function _CreaCadenaModDesApartaParaProcesarUbicarenAnden() As String
        Return "UPDATE RegistroSurtido" _
             + " SET IDEstadoRegistroSurtido = " + "8," _
             + " IDUsuario = NULL," _
             + " NumeroPaquete = NULL," _
             + " NumeroSubPaquete = NULL" _
             + " WHERE IDEstadoRegistroSurtido = " + IDEstadoRegistroSurtido.ToString _
             + " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'" _
             + " AND IDBodega = " + IDBodega.ToString _
             + " AND IDUbicacionActual = " + IDUbicacionActual.ToString
    End Function

    'Crea cadena para modificar elementos seleccionados en fecha/hora de surtido
    Private Function _CreaCadenaModLiberaDeProcesoParaUbicarEnAnden() As String
        ' Performs the same reset as the release above, but for the single row identified by the
        ' key that _Modifica uses.
        Return "UPDATE RegistroSurtido" _
             + " SET IDEstadoRegistroSurtido = " + "8," _
             + " IDUsuario = NULL," _
             + " NumeroPaquete = NULL," _
             + " NumeroSubPaquete = NULL" _
             + " WHERE IDDocumentoSalida = '" + Replace(IDDocumentoSalida, "'", "''") + "'" _
             + "   AND IDDetalleSalida = " + IDDetalleSalida.ToString _
             + "   AND IDSubDetalleSalida = " + IDSubDetalleSalida.ToString _
             + "   AND FechaHoraSurtido = " + FormateaFechaHora(FechaHoraSurtido)
    End Function

    'Crea cadena para llenar subpaquetes con paquete único
    Private Function _CreaCadenaModAsignaSubPaqueteUnico() As String
        ' Every state 9 row of the user gets sub-package 1, with no bodega, product or dock
        ' filter.
        Return "UPDATE RegistroSurtido" _
             + " SET NumeroSubpaquete = 1" _
             + " WHERE IDEstadoRegistroSurtido = " + "9 " _
             + "   AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
    End Function

    ''' <summary>
    ''' Mirrors the package assignment, but acts on state 9 rows, filters by IDAnden instead of
    ''' IDUbicacionActual, and writes NumeroSubPaquete.
    ''' </summary>
    Private Function _CreaCadenaModAsignaSubPaqueteProcesarUbicarEnAnden() As String
        Dim strSQL As String
        strSQL = "UPDATE RegistroSurtido SET NumeroSubPaquete = " + NumeroSubpaquete.ToString
        strSQL = strSQL + " WHERE IDEstadoRegistroSurtido = " + "9"
        strSQL = strSQL + " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'"
        strSQL = strSQL + " AND IDBodega = " + IDBodega.ToString
        strSQL = strSQL + " AND IDAnden = " + IDAnden.ToString
        strSQL = strSQL + " AND IDCompania = " + IDCompania.ToString
        strSQL = strSQL + " AND IDProducto = '" + Replace(IDProducto, "'", "''") + "'"
        strSQL = strSQL + " AND IDEstadoCalidad = '" + Replace(IDEstadoCalidad, "'", "''") + "'"
        strSQL = strSQL + " AND IDConjunto = (SELECT IDConjunto FROM CONJUNTO "
        strSQL = strSQL + " WHERE IDConjunto = RegistroSurtido.IDconjunto"
        strSQL = strSQL + " AND UnidadXCaja = " + UnidadXCajaConjunto.ToString + ")"
        If IDTipoContenedor <> Nothing Then
            strSQL = strSQL + " AND IDTipoContenedor = " + IDTipoContenedor.ToString
        Else
            strSQL = strSQL + " AND IDTipoContenedor IS NULL"
        End If
        If IDTipoLote <> Nothing Then
            strSQL = strSQL + " AND IDTipoLote = '" + Replace(IDTipoLote, "'", "''") + "'"
        Else
            strSQL = strSQL + " AND IDTipoLote IS NULL"
        End If
        If Lote <> Nothing Then
            strSQL = strSQL + " AND Lote = '" + Replace(Lote, "'", "''") + "'"
        Else
            strSQL = strSQL + " AND Lote IS NULL"
        End If
        If UnidadXCaja <> Nothing Then
            strSQL = strSQL + " AND UnidadXCaja = " + UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            strSQL = strSQL + " AND UnidadXCaja IS NULL"
        End If
        If CajaXConjunto <> Nothing Then
            strSQL = strSQL + " AND CajaXConjunto = " + CajaXConjunto.ToString
        Else
            strSQL = strSQL + " AND CajaXConjunto IS NULL"
        End If
        Return strSQL
    End Function

    ''' <summary>
    ''' Finishes one sub-package of the user's state 9 rows by moving them to 5 and writing
    ''' EtiquetaMaestra. It clears the user and package numbers, so these rows no longer match any
    ''' user-filtered statement here.
    ''' </summary>
    Private Function _CreaCadenaModUbicaEnAndenRegistrosConCarga() As String
        Return "UPDATE RegistroSurtido" _
      + " SET NumeroSubpaquete = NULL," _
      + " NumeroPaquete = NULL," _
      + " IDUsuario = NULL," _
      + " IDEstadoRegistroSurtido = 5," _
      + " EtiquetaMaestra = '" + Replace(EtiquetaMaestra, "'", "''") + "'" _
      + " WHERE IDEstadoRegistroSurtido = 9 " _
      + " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'" _
      + " AND NumeroSubPaquete = " + NumeroSubpaquete.ToString _
      + " AND IDEmbarque + str(IDDetalleEmbarque) IN (SELECT IDEmbarque + str(IDDetalleEmbarque)" _
      + " FROM DetalleEmbarque" _
      + " WHERE CargaCamion = 'SI')"
    End Function

    ''' <summary>
    ''' Same as the previous statement, but for shipment lines with CargaCamion 'NO', moving them to
    ''' 7. Rows whose CargaCamion is neither 'SI' nor 'NO' stay in state 9 under both statements.
    ''' </summary>
    Private Function _CreaCadenaModUbicaEnAndenRegistrosSinCarga() As String
        Return "UPDATE RegistroSurtido" _
      + " SET NumeroSubpaquete = NULL," _
      + " NumeroPaquete = NULL," _
      + " IDUsuario = NULL," _
      + " IDEstadoRegistroSurtido = 7," _
      + " EtiquetaMaestra = '" + Replace(EtiquetaMaestra, "'", "''") + "'" _
      + " WHERE IDEstadoRegistroSurtido = 9 " _
      + " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") + "'" _
      + " AND NumeroSubPaquete = " + NumeroSubpaquete.ToString _
      + " AND IDEmbarque + str(IDDetalleEmbarque) IN (SELECT IDEmbarque + str(IDDetalleEmbarque)" _
      + " FROM DetalleEmbarque" _
      + " WHERE CargaCamion = 'NO')"
    End Function

    ''' <summary>
    ''' Renames the set on every row that uses IDConjuntoAnterior, across all documents and states,
    ''' since no other filter is applied.
    ''' </summary>
    Private Function _CreaCadenaModSustituyeConjuntoSurtido() As String
        Return "UPDATE RegistroSurtido" _
             + " SET IDConjunto = '" + Replace(IDConjunto, "'", "''") + "'" _
             + " WHERE IDConjunto IS NOT NULL" _
             + " AND IDConjunto = '" + Replace(IDConjuntoAnterior, "'", "''") + "'"
    End Function
End Class
