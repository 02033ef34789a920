' Builds and runs SQL against the DetalleEmbarque table using the values held in this object's
' properties: a full-row UPDATE, a narrower UPDATE picked by a TipoModificacion option, and a
' SELECT that joins lookup tables to add display names. Each method gets a data object from
' TipoDB("strConnSQL"). It runs the text on the shared Comando when _EsTransaccion is set, and
' standalone otherwise. It then copies oData.Err and oData.ErrorStr into _Err and _ErrorStr, so
' callers must check those after each call. IDEmbarque must be set before any call, and the
' updates also need IDDetalleEmbarque.
Imports LORSANIX.General_Module
Imports System.Text.RegularExpressions

Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Rewrites every column of the row matched by IDEmbarque and IDDetalleEmbarque. A numeric
    ''' property left at 0 is written as NULL, so IDAnden = 0 yields "IDAnden = NULL" and clears
    ''' that column. For string columns, VB's = treats Nothing and "" as equal, so an empty string
    ''' also becomes NULL.
    ''' </summary>
    Private Sub _Modifica()
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQLString As String
        strSQLString = "UPDATE DetalleEmbarque SET "
        strSQLString += " IDEstadoEmbarque = " & IIf(IDEstadoEmbarque = 0, "NULL", IDEstadoEmbarque.ToString) & ","
        strSQLString += " IDTipoAgrupacion = " & IIf(IDTipoAgrupacion = 0, "NULL", IDTipoAgrupacion.ToString) & ","
        strSQLString += " IDTipoTransporte = " & IIf(IDTipoTransporte = 0, "NULL", IDTipoTransporte.ToString) & ","
        strSQLString += " IDUnidadTransporte = " & IIf(IDUnidadTransporte = 0, "NULL", IDUnidadTransporte.ToString) & ","
        ' Text values are wrapped in single quotes with each embedded quote doubled, so a value
        ' like O'Brien becomes 'O''Brien'.
        strSQLString += " IDRecepcionTransporte = " & IIf(IDRecepcionTransporte = Nothing, "NULL", "'" & Replace(IDRecepcionTransporte, "'", "''") & "'") & ","
        strSQLString += " IDBodega = " & IIf(IDBodega = 0, "NULL", IDBodega.ToString) & ","
        strSQLString += " IDAnden = " & IIf(IDAnden = 0, "NULL", IDAnden.ToString) & ","
        strSQLString += " IDTipoSecuenciaCarga = " & IIf(IDTipoSecuenciaCarga = 0, "NULL", IDTipoSecuenciaCarga.ToString) & ","
        strSQLString += " IDUbicacion= " & IIf(IDUbicacion = 0, "NULL", IDUbicacion.ToString) & ","
        strSQLString += " IDEstadoSurtido= " & IIf(IDEstadoSurtido = 0, "NULL", IDEstadoSurtido.ToString) & ","
        strSQLString += " IDEstadoCarga= " & IIf(IDEstadoCarga = 0, "NULL", IDEstadoCarga.ToString) & ","
        strSQLString += " IDEstadoPresurtido= " & IIf(IDEstadoPresurtido = 0, "NULL", IDEstadoPresurtido.ToString) & ","
        strSQLString += " IDEstadoEmpaque= " & IIf(IDEstadoEmpaque = 0, "NULL", IDEstadoEmpaque.ToString) & ","
        strSQLString += " IDTipoCargaCamion= " & IIf(IDTipoCargaCamion = 0, "NULL", IDTipoCargaCamion.ToString) & ","
        strSQLString += " Placas = " & IIf(Placas = Nothing, "NULL", "'" & Replace(Placas, "'", "''") & "'") & ","
        strSQLString += " NumeroEconomico =  " & IIf(NumeroEconomico = Nothing, "NULL", "'" & Replace(NumeroEconomico, "'", "''") & "'") & ","
        ' InvariantCulture keeps a period as the decimal separator whatever the thread culture is,
        ' so 12.5 is emitted as 12.5 and not 12,5. A comma there would be read as a column
        ' separator and break the SET list.
        strSQLString += " Peso = " & IIf(Peso = 0, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQLString += " Volumen = " & IIf(Volumen = 0, "NULL", Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQLString += " CargaPiso = " & IIf(CargaPiso = Nothing, "NULL", "'" & Replace(CargaPiso, "'", "''") & "'") & ","
        strSQLString += " CargaCamion = " & IIf(CargaCamion = Nothing, "NULL", "'" & Replace(CargaCamion, "'", "''") & "'") & ","
        strSQLString += " AplicaSurtidoConsolidado = " & IIf(AplicaSurtidoConsolidado = Nothing, "NULL", "'" & Replace(AplicaSurtidoConsolidado, "'", "''") & "'") & ","
        strSQLString += " CierraEmbarqueAutomatico = " & IIf(CierraEmbarqueAutomatico = Nothing, "NULL", "'" & Replace(CierraEmbarqueAutomatico, "'", "''") & "'") & ","
        strSQLString += " FactorPeso = " & IIf(FactorPeso = 0, "NULL", FactorPeso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQLString += " FactorVolumen = " & IIf(FactorVolumen = 0, "NULL", FactorVolumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQLString += " MultipleAnden = " & IIf(MultipleAnden = Nothing, "NULL", "'" & Replace(MultipleAnden, "'", "''") & "'") & ","
        strSQLString += " Observacion = " & IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") & ","
        strSQLString += " Nota1 = " & IIf(Nota1 = Nothing, "NULL", "'" & Replace(Nota1, "'", "''") & "'") & ","
        strSQLString += " Nota2 = " & IIf(Nota2 = Nothing, "NULL", "'" & Replace(Nota2, "'", "''") & "'") & ","
        ' The last assignment carries no trailing comma because the WHERE clause follows directly.
        strSQLString += " LiberaTareasSecuencias = " & IIf(LiberaTareasSecuencias = Nothing, "NULL", "'" & Replace(LiberaTareasSecuencias, "'", "''") & "'")
        ' IDEmbarque is matched as quoted text, while IDDetalleEmbarque is inserted as a bare
        ' number.
        strSQLString += " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        strSQLString += "   AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        ' Passing Comando runs the statement on the command object the caller shares for a
        ' transaction. Without it, EjecutaDB gets only the text.
        If _EsTransaccion Then
            oData.EjecutaDB(strSQLString, Comando)
        Else
            oData.EjecutaDB(strSQLString)
        End If
        ' Failures are not thrown here; they surface only through _Err and _ErrorStr, which the
        ' caller must inspect.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
        oData = Nothing
    End Sub
    ''' <summary>
    ''' Returns the UPDATE text for one kind of partial change. Unlike the full _Modifica, values
    ''' are written as they are, with no 0-to-NULL mapping. For example, IDEstadoCarga = 0 produces
    ''' "IDEstadoCarga = 0", not NULL.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModificacion As TipoModificacion) As String
        Dim strSQLString As String = "UPDATE DetalleEmbarque SET "
        Select Case OpcionModificacion
            ' PorArmado sets volume, weight and shipment state together, with the same
            ' invariant-culture formatting as the full update.
            Case TipoModificacion.PorArmado
                strSQLString += " Volumen = " & Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                strSQLString += " Peso = " & Peso.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                strSQLString += " IDEstadoEmbarque = " & IDEstadoEmbarque.ToString
                strSQLString += " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                strSQLString += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
            Case TipoModificacion.EstadoEmbarque
                strSQLString += " IDEstadoEmbarque = " & IDEstadoEmbarque.ToString
                strSQLString += " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                strSQLString += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
            Case TipoModificacion.EstadoCarga
                strSQLString += " IDEstadoCarga = " & IDEstadoCarga.ToString
                strSQLString += " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                strSQLString += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        End Select
        Return strSQLString
    End Function
    ''' <summary>
    ''' Executes the text built by _CreaCadenaModificacion, using the same transaction choice and
    ''' error capture as the full update.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModificacion As TipoModificacion)
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQLString As String
        strSQLString = _CreaCadenaModificacion(OpcionModificacion)
        If _EsTransaccion Then
            oData.EjecutaDB(strSQLString, Comando)
        Else
            oData.EjecutaDB(strSQLString)
        End If
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
        oData = Nothing
    End Sub

    ''' <summary>
    ''' Returns every detail row of the current IDEmbarque, not a single detail, in a DataSet table
    ''' named "DetalleEmbarque", with a name column beside each foreign key.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQLString As String
        CadenaOuter()
        ' Armado is a constant '-->' column repeated on every row.
        strSQLString = " SELECT '-->' Armado,DE.IDEmbarque,DE.IDDetalleEmbarque,"
        strSQLString += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        strSQLString += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        strSQLString += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        strSQLString += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        strSQLString += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        strSQLString += " DE.IDAnden, A.Nombre as NombreAnden,"
        strSQLString += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        strSQLString += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        strSQLString += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        strSQLString += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        strSQLString += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        strSQLString += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        strSQLString += " DE.IDTipoCargaCamion, TCC.Nombre as NombreTipoCargaCamion,"
        strSQLString += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        strSQLString += " DE.CargaPiso,DE.CargaCamion,DE.AplicaSurtidoConsolidado,DE.CierraEmbarqueAutomatico,"
        strSQLString += " DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        strSQLString += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        ' EstadoEmbarque and TipoAgrupacion are joined through the WHERE conditions, which act as
        ' inner joins. Rows whose IDEstadoEmbarque or IDTipoAgrupacion is NULL or unmatched are
        ' therefore dropped. The LEFT JOINs attach to DE, the last table in the comma list, so
        ' their ON clauses refer only to DE.
        strSQLString += " FROM EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        ' A LEFT JOIN keeps the detail row when the reference is NULL or missing, and the name
        ' column comes back NULL.
        strSQLString += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        strSQLString += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        strSQLString += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        ' Anden and Ubicacion are keyed by warehouse plus their own id, so both DE.IDBodega and
        ' the child id must match.
        strSQLString += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        strSQLString += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        strSQLString += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        strSQLString += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        strSQLString += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        strSQLString += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        strSQLString += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDestadoEmpaque = DE.IDEstadoEmpaque "
        strSQLString += " LEFT JOIN TipoCargaCamion TCC ON TCC.IDTipoCargaCamion = DE.IDTipoCargaCamion "

        strSQLString += " WHERE DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        strSQLString += " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        strSQLString += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"

        ' The caller's sort column and direction are added to the query as given, and only when
        ' both are set and _EsOrdenValido accepts them. Otherwise the rows are ordered by embarque
        ' and then detail number.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _EsOrdenValido(CampoOrdena, TipoOrdena) Then
            strSQLString += " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            strSQLString += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Dim ods As DataSet
        ' The query runs inside the caller's transaction when one is active, so it can see
        ' uncommitted changes made on the same Comando.
        If _EsTransaccion Then
            ods = oData.SeleccionaDB(strSQLString, "DetalleEmbarque", Comando)
        Else
            ods = oData.SeleccionaDB(strSQLString, "DetalleEmbarque")
        End If
        ' The DataSet is returned whatever SeleccionaDB produced; success has to be judged from
        ' _Err.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
        oData = Nothing
        Return ods
    End Function

End Class
