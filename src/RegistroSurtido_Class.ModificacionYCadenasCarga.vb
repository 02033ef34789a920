' Builds SQL text for the RegistroSurtido picking-record table from this instance's property
' values, and runs the UPDATE statements. GeneraCadenaModificacion picks an UPDATE by modification
' type, and _Modifica runs it, keeping the affected-row count and error state. _Selecciona and the
' _CreaCadena functions build SELECT text for picking records, master labels, docks and shipment
' lines. String values go into literals through _TextoSQL, and a caller's ORDER BY is used only
' when _OrdenValido accepts it. Many filters are added only when a property is nonzero or not
' Nothing, so a zero or empty value means no filter.
Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class

#Region "Funcion Privada: _Modifica"
    ''' <summary>
    ''' Every statement starts as "UPDATE RegistroSurtido SET " and each case appends its SET and
    ''' WHERE clauses. Cases that call a _CreaCadenaMod helper replace this prefix entirely with the
    ''' helper's text. A TipoMod matched by no case returns the bare prefix. The result is untyped,
    ''' so _Modifica converts it with CStr.
    ''' </summary>
    Private Function GeneraCadenaModificacion(ByVal TipoMod As TipoModificacion)
        Dim CadSql As String                        'Cadena para SQL statement

        CadSql = "UPDATE RegistroSurtido SET "
        Select Case TipoMod
            Case TipoModificacion.UbicaEnAnden
                ' A state given by the caller (8: left in staging by the consolidated picking) is
                ' written as is. Otherwise the new state depends on the exit type and shipment line:
                ' Empaque 'SI' gives 2, otherwise CargaCamion 'SI' gives 5, otherwise 7.
                If Me.IDEstadoRegistroSurtido <> 0 Then
                    CadSql &= " IDEstadoRegistroSurtido=" & Me.IDEstadoRegistroSurtido.ToString() & ","
                Else
                    ' NULL never matches WHEN 'SI', so it falls to ELSE. Example: Empaque 'SI'
                    ' gives 2 whatever CargaCamion holds; Empaque NULL with CargaCamion 'SI' gives
                    ' 5; neither 'SI' gives 7.
                    CadSql &= " IDEstadoRegistroSurtido=" _
                        & "CASE CS.Empaque " _
                        & "when 'SI' THEN 2 ELSE " _
                        & "CASE DE.CargaCamion WHEN 'SI' THEN 5 ELSE 7 END END,"
                End If
                'Dic 3
                CadSql &= " IDUsuario = NULL,"      'Libera al Usuario
                CadSql &= " IDEquipo = NULL,"      'Libera al Equipo
                ' No comma follows IDBodega. Each optional assignment below brings its own leading
                ' comma, so the SET list stays valid whether zero, one or both of them are added.
                CadSql &= " IDBodega = " & Me.IDBodega.ToString() 'Dic 3
                If Me.IDUbicacionActual <> 0 Then 'Dic 3
                    CadSql &= ", IDUbicacionActual = " & Me.IDUbicacionActual.ToString() 'Dic 3
                End If
                'Si se va a cargar en el camion queda en el anden si no se queda nulo
                If Me.IDAnden <> 0 Then 'Dic 3
                    CadSql &= " ,IDAnden = " & Me.IDAnden.ToString()
                End If

                '--- Cadena Condicionante del UPDATE ---
                CadSql &= " FROM RegistroSurtido RS"
                ' UPDATE with FROM and joins is SQL Server syntax. The joins supply CS.Empaque and
                ' DE.CargaCamion for the CASE above. A record lacking a matching exit document,
                ' exit line, shipment line or picking configuration for its exit type is left
                ' unchanged.
                CadSql &= " 	INNER JOIN DocumentoSalida DoS ON DoS.IDCompania=RS.IDCompania AND DoS.IDBodega=RS.IDBodega AND Dos.IDDocumentoSalida=RS.IDDocumentoSalida"
                CadSql &= " 	INNER JOIN DetalleSalida DS ON DS.IDDocumentoSalida=RS.IDDocumentoSalida AND DS.IDDetalleSalida=RS.IDDetalleSalida "
                CadSql &= " 		AND DS.IDSubDetalleSalida=RS.IDSubDetalleSalida"
                CadSql &= " 	INNER JOIN DetalleEmbarque DE ON DE.IDEmbarque=DS.IDEmbarque AND DE.IDDetalleEmbarque=DS.IDDetalleEmbarque"
                CadSql &= " 	INNER JOIN ConfiguracionSurtido CS ON CS.IDCompania=RS.IDCompania AND CS.IDBodega=RS.IDBodega AND CS.IDTipoSalida=DoS.IDTipoSalida"
                ' Only state-1 records held by this user on this equipment match. The SET list
                ' nulls both of those columns, so running the statement a second time updates
                ' nothing.
                CadSql &= " WHERE RS.IDUsuario = '" & _TextoSQL(Me.IDUsuario) & "'"
                CadSql &= " AND RS.IDEquipo = " & Me.IDEquipo.ToString()
                CadSql &= " AND RS.IDEstadoRegistroSurtido = 1"


                'A.- Incluye en la bitácora
                Bitacora_Class.EscribeBitacora(Me.IDBodega, Me.IDTipoProcesoBitacora, Me.IDUsuario, Me.IDEquipo, General_Module.BuscaEliminaCadena("'", CadSql), "RegistroSurtido_Class.Modifica._Modifica.GeneraCadenaModificacion.TipoModificacion.UbicaEnAnden", "Embarque: " & IDEmbarque & " DetalleEmbarque: " & Me.IDDetalleEmbarque & " Etiqueta Maestra: " & Me.EtiquetaMaestra & " Actualiza los registros de surtido de un usuario con un equipo en el area de anden", Nothing)
            Case TipoModificacion.ApartaParaCarga1
                'Sep 2007
                CadSql = CadSql.Replace("RegistroSurtido", "RegistroSurtido with(rowlock)")
                ' Assigning the state to itself changes no values. The statement only row-locks
                ' the label's records that are in state 5 with no user, and the count _Modifica
                ' stores in _nRegistros shows how many matched.
                CadSql &= " IDEstadoRegistroSurtido = IDEstadoRegistroSurtido"
                CadSql &= " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
                CadSql &= " AND IDEstadoRegistroSurtido = 5"
                CadSql &= " AND IDUsuario IS NULL"
            Case TipoModificacion.ApartaParaCarga2
                'Sep 2007
                CadSql = CadSql.Replace("RegistroSurtido", "RegistroSurtido with(rowlock)")
                ' Uses the same WHERE as ApartaParaCarga1 but claims the records for this user in
                ' state 6. A record already claimed is in state 6 with a user, so a second claim
                ' matches none of it.
                CadSql &= " IDUsuario = '" & _TextoSQL(Me.IDUsuario) & "' ,"
                CadSql &= " IDEstadoRegistroSurtido = 6"
                CadSql &= " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
                CadSql &= " AND IDEstadoRegistroSurtido = 5"
                CadSql &= " AND IDUsuario IS NULL"
            Case TipoModificacion.CantidadCargada
                ' 2007.11.30: Evita condiciones de concurrencia
                CadSql = CadSql.Replace("RegistroSurtido", "RegistroSurtido with(rowlock)")
                ' Adds to the stored quantity rather than replacing it: stored 3 plus an instance
                ' value of 2 gives 5. Invariant culture writes 2.5 with a period whatever the
                ' server locale.
                CadSql &= " CantidadCargada = " & General_Module.FtoCampoCantidad("CantidadCargada") & " + " & Me.CantidadCargada.ToString(System.Globalization.CultureInfo.InvariantCulture)
                CadSql &= " WHERE IDDocumentoSalida = '" & _TextoSQL(Me.IDDocumentoSalida) & "'"
                CadSql &= "   AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
                CadSql &= "   AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
                ' The row is identified by document, line, subline and picking timestamp. The
                ' timestamp text comes from FormateaFechaHora and must equal the stored value for
                ' the row to match.
                CadSql &= "   AND FechaHoraSurtido = " & General_Module.FormateaFechaHora(Me.FechaHoraSurtido)
            Case TipoModificacion.EstadoRegistroSurtido
                ' 2007.11.30: Evita condiciones de concurrencia
                CadSql = CadSql.Replace("RegistroSurtido", "RegistroSurtido with(rowlock)")
                ' Sets the state of the one record with the same four-part key used by
                ' CantidadCargada.
                CadSql &= " IDEstadoRegistroSurtido = " & Me.IDEstadoRegistroSurtido.ToString
                CadSql &= " WHERE IDDocumentoSalida = '" & _TextoSQL(Me.IDDocumentoSalida) & "'"
                CadSql &= "   AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
                CadSql &= "   AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
                CadSql &= "   AND FechaHoraSurtido = " & General_Module.FormateaFechaHora(Me.FechaHoraSurtido)
            Case TipoModificacion.LiberaDeCarga
                'Sep 2007
                CadSql &= " IDEstadoRegistroSurtido = 5, IDUsuario = NULL"
                CadSql &= " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
                CadSql &= " AND IDEstadoRegistroSurtido = 6"
                CadSql &= " AND IDUsuario = '" & _TextoSQL(Me.IDUsuario) & "'"
            Case TipoModificacion.RegistraFaltante
                ' Overwrites CantidadFaltante instead of adding to it, using the same four-part
                ' key and invariant decimal format.
                CadSql &= " CantidadFaltante = " & Me.CantidadFaltante.ToString(System.Globalization.CultureInfo.InvariantCulture)
                CadSql &= " WHERE IDDocumentoSalida = '" & _TextoSQL(Me.IDDocumentoSalida) & "'"
                CadSql &= "   AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
                CadSql &= "   AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
                CadSql &= "   AND FechaHoraSurtido = " & General_Module.FormateaFechaHora(Me.FechaHoraSurtido)
            Case TipoModificacion.ApartaParaProcesarUbicarenAnden
                ' These helper cases discard the UPDATE prefix and any rowlock hint, returning the
                ' helper's complete statement.
                CadSql = _CreaCadenaModApartaParaProcesarUbicarenAnden()
            Case TipoModificacion.AsignaPaqueteProcesarUbicarEnAnden
                CadSql = _CreaCadenaModAsignaPaqueteProcesarUbicarEnAnden()
            Case TipoModificacion.DesApartaParaProcesarUbicarenAnden
                CadSql = _CreaCadenaModDesApartaParaProcesarUbicarenAnden()
            Case TipoModificacion.LiberaDeProcesoParaUbicarEnAnden
                CadSql = _CreaCadenaModLiberaDeProcesoParaUbicarEnAnden()
            Case TipoModificacion.AsignaSubPaqueteUnico
                CadSql = _CreaCadenaModAsignaSubPaqueteUnico()
            Case TipoModificacion.AsignaSubPaqueteProcesarUbicarEnAnden
                CadSql = _CreaCadenaModAsignaSubPaqueteProcesarUbicarEnAnden()
            Case TipoModificacion.UbicaEnAndenRegistrosConCarga
                CadSql = _CreaCadenaModUbicaEnAndenRegistrosConCarga()
            Case TipoModificacion.UbicaEnAndenRegistrosSinCarga
                CadSql = _CreaCadenaModUbicaEnAndenRegistrosSinCarga()
                'Sustituye las Ubicaciones de los conjuntos surtidos para poder sustituir Sep 18/2012
            Case TipoModificacion.SustituyeConjuntoSurtido
                CadSql = _CreaCadenaModSustituyeConjuntoSurtido()
            Case TipoModificacion.EstadoRegistroSurtidoXEtiqueta
                ' Acts on every record carrying the master label, releasing user and equipment and
                ' setting the given state.
                CadSql &= " IDUsuario = NULL,"      'Libera al Usuario
                CadSql &= " IDEquipo = NULL,"      'Libera al Equipo
                CadSql &= " IDEstadoRegistroSurtido = " & Me.IDEstadoRegistroSurtido.ToString
                ' Peso is written only when nonzero, so passing zero leaves the stored weight as
                ' it was.
                If Peso <> 0 Then 'Oct 25
                    CadSql &= " ,Peso = " & Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If
                CadSql &= " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
                ' Company and warehouse narrow the update only when nonzero. With both zero, every
                ' record with this label is changed.
                If Me.IDCompania <> 0 Then  'Oct 8
                    CadSql &= " AND IDCompania=" & IDCompania.ToString
                End If
                If Me.IDBodega <> 0 Then  'Oct 8
                    CadSql &= " AND IDBodega=" & IDBodega.ToString
                End If

        End Select

        Return CadSql

    End Function
    ''' <summary>
    ''' Gets the database object from TipoDB("strConnSQL") and calls it late-bound. It then copies
    ''' nRegistros, Err and ErrorStr back, so callers must read those fields after each call.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        ' Modifica el registro de la base de datos que corresponde a esta instancia
        Dim BD As Object                            'Objeto conexión a Base de Datos
        Dim CadSql As String                        'Cadena para SQL statement

        BD = TipoDB("strConnSQL")
        CadSql = CStr(GeneraCadenaModificacion(TipoMod))

        ' Passing Me.Comando runs the statement on the caller's transaction command, so it commits
        ' or rolls back with the caller's other statements.
        If _EsTransaccion Then
            BD.EjecutaDB(CadSql, Me.Comando)
        Else
            BD.EjecutaDB(CadSql)
        End If
        Me._nRegistros = BD.nRegistros
        Me._Err = BD.Err
        Me._ErrorStr = BD.ErrorStr

    End Sub
#End Region

#Region "Funcion Privada: _TextoSQL"
    ''' <summary>
    ''' Example: a'b becomes a''b, so the value stays one literal inside the surrounding quotes.
    ''' Nothing is returned unchanged.
    ''' </summary>
    Private Function _TextoSQL(ByVal Valor As String) As String
        'Duplica los apostrofes para usar el valor dentro de una literal SQL
        If Valor Is Nothing Then
            Return Nothing
        End If
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Campo must be one or more comma-separated identifiers, each with at most one prefix.
    ''' "RS.IDProducto, FechaHoraSurtido" passes; "IDProducto DESC" and "1" fail. Tipo must be ASC
    ''' or DESC in any letter case, with optional surrounding spaces.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        'El campo de orden debe ser una lista de nombres de columna y el tipo ASC o DESC
        Dim Campo As String = CStr(Me.CampoOrdena)
        Dim Tipo As String = CStr(Me.TipoOrdena)
        If Campo Is Nothing OrElse Tipo Is Nothing Then
            Return False
        End If
        If Not System.Text.RegularExpressions.Regex.IsMatch(Campo, "^\s*[A-Za-z_]\w*(\.[A-Za-z_]\w*)?(\s*,\s*[A-Za-z_]\w*(\.[A-Za-z_]\w*)?)*\s*$") Then
            Return False
        End If
        Return System.Text.RegularExpressions.Regex.IsMatch(Tipo, "^\s*(ASC|DESC)\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function
#End Region

#Region "Funcion Privada: _Selecciona"
    ''' <summary>
    ''' Reads every record with no WHERE clause into a DataSet table named RegistroSurtido. Only
    ''' _Err and _ErrorStr are updated here, not _nRegistros.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim BD As Object
        Dim ds As DataSet
        Dim CadSql As String                        'Cadena para SQL statement

        BD = TipoDB("strConnSQL")
        CadSql = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        CadSql &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
        CadSql &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
        CadSql &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
        CadSql &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
        CadSql &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
        CadSql &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
        CadSql &= " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete"
        CadSql &= " FROM RegistroSurtido"

        ' In VB, = Nothing on a string is true for both Nothing and "". The regex check runs only
        ' when both values are present. Any failure falls back to the key order, so only validated
        ' text is appended below.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            CadSql &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,FechaHoraSurtido"
        Else
            CadSql &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        If _EsTransaccion Then
            ds = BD.SeleccionaDB(CadSql, "RegistroSurtido", Me.Comando)
        Else
            ds = BD.SeleccionaDB(CadSql, "RegistroSurtido")
        End If

        Me._Err = BD.Err
        Me._ErrorStr = BD.ErrorStr

        Return ds

    End Function
#End Region
#Region "Funcion Privada: _CreaCadenaPorCargarCargandoCargadaUnaEtiquetaMaestra"
    ''' <summary>
    ''' Produces one row per company, product, user, equipment, destination, state and document for
    ''' one master label. Example: two matching records with CantidadSurtida 4 and 6 and
    ''' CantidadCargada NULL and 2 give one row of 10 and 2. The outer joins keep records with no
    ''' user or equipment, but a record with no matching product or state row is dropped.
    ''' </summary>
    Private Function _CreaCadenaPorCargarCargandoCargadaUnaEtiquetaMaestra(ByVal cadOuter As String) As String
        Dim CadSql As String                                'Cadena para SQL statement

        CadSql = " SELECT RS.IDCompania, RS.IDProducto, P.Nombre AS NombreProducto, RS.IDUsuario, U.Nombre AS NombreUsuario, RS.IDEquipo, E.Nombre AS NombreEquipo, "
        CadSql &= " RS.IDUbicacionDestino, SUM(RS.CantidadSurtida) AS CantidadSurtida, SUM(ISNULL(RS.CantidadCargada, 0)) AS CantidadCargada, RS.IDEstadoRegistroSurtido, "
        CadSql &= " ERS.Nombre AS NombreEstadoRegistroSurtido, RS.IDDocumentoSalida"
        CadSql &= " FROM RegistroSurtido AS RS INNER JOIN"
        CadSql &= " Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto LEFT OUTER JOIN"
        CadSql &= " Usuario AS U ON RS.IDUsuario = U.IDUsuario LEFT OUTER JOIN"
        CadSql &= " Equipo AS E ON RS.IDEquipo = E.IDEquipo INNER JOIN"
        CadSql &= " EstadoRegistroSurtido AS ERS ON RS.IDEstadoRegistroSurtido = ERS.IDEstadoRegistroSurtido"

        CadSql &= " WHERE RS.EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"

        ' A state of zero lists every state of the label.
        If Me.IDEstadoRegistroSurtido <> 0 Then
            CadSql &= " AND RS.IDEstadoRegistroSurtido = " & Me.IDEstadoRegistroSurtido.ToString
        End If

        CadSql &= " GROUP BY RS.IDCompania, RS.IDProducto, P.Nombre,"
        CadSql &= " RS.IDUsuario, U.Nombre, RS.IDEquipo, E.Nombre, RS.IDUbicacionDestino,"
        CadSql &= " RS.IDEstadoRegistroSurtido, ERS.Nombre,RS.IDDocumentoSalida"

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            CadSql &= " ORDER BY RS.IDCompania,RS.IDProducto"
        Else
            CadSql &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return CadSql

    End Function
#End Region

#Region "Funcion Privada: _CreaCadenaPorUbicarEnAnden"
    ''' <summary>
    ''' Lists records in states 1, 2, 3, 4, 8, 9 and 10. &lt;&gt; Nothing means nonzero for the
    ''' numeric filters and non-empty for the strings. SecuenciaCarga is tested on the joined
    ''' DetalleSalida line, not on the picking record.
    ''' </summary>
    Private Function _CreaCadenaPorUbicarEnAnden() As String
        Dim CadSql As String                                'Cadena para SQL statement

        CadSql = "SELECT RS.IDDocumentoSalida, RS.IDDetalleSalida, RS.IDSubDetalleSalida, RS.FechaHoraSurtido, RS.IDCompania, RS.IDProducto, RS.IDUsuario, RS.IDEquipo, "
        CadSql &= " RS.IDEmbarque, RS.IDDetalleEmbarque, RS.IDBodega, RS.IDUbicacionActual, RS.CantidadSurtida, RS.IDEstadoRegistroSurtido, RS.EtiquetaMaestra, "
        CadSql &= " RS.EtiquetaEmpaque, RS.Peso, RS.Volumen, RS.IDEstadoCalidad, RS.IDTipoContenedor, RS.IDTipoLote, RS.Lote, RS.UnidadXCaja, RS.CajaXConjunto, "
        CadSql &= " RS.AsignaExistencias, RS.SurtidoInterno, RS.IDUbicacionDestino, RS.IDAnden, RS.CantidadCargada, RS.CantidadFaltante, RS.IDConjunto, RS.NumeroPaquete"
        CadSql &= " FROM RegistroSurtido AS RS INNER JOIN"
        CadSql &= " DetalleSalida AS DS ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDDetalleSalida = DS.IDDetalleSalida AND "
        CadSql &= " RS.IDSubDetalleSalida = DS.IDSubDetalleSalida"
        CadSql &= " WHERE RS.IDEstadoRegistroSurtido IN (1,2,3,4,8,9,10)"
        If Me.IDEmbarque <> Nothing Then
            CadSql &= " AND RS.IDEmbarque = '" & _TextoSQL(Me.IDEmbarque) & "'"
        End If
        If Me.IDDetalleEmbarque <> Nothing Then
            CadSql &= " AND RS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
        End If
        If Me.EtiquetaMaestra <> Nothing Then
            CadSql &= " AND RS.EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        End If
        If Me.SecuenciaCarga <> Nothing Then
            CadSql &= " AND DS.SecuenciaCarga = " & Me.SecuenciaCarga.ToString
        End If
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            CadSql &= " ORDER BY RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,RS.FechaHoraSurtido"
        Else
            CadSql &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return CadSql
    End Function
#End Region
#Region "Función Privada:  _CreaCadenaDetalleTarMtrasEsperaDeCarga"
    ''' <summary>
    ''' The first value of the strDB app setting selects the null-replacement function: ISNULL for
    ''' SQL Server, NVL for Oracle and VALUE for DB2.
    ''' </summary>
    Private Function _CreaCadenaDetalleTarMtrasEsperaDeCarga() As String
        Dim cSGBD As String                 '15 Dic 2011, Para discernir con los dialectos.
        Dim CadSql As String
        cSGBD = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        CadSql = "SELECT RS.EtiquetaMaestra,RS.IDProducto IDP,P.Nombre as Producto,RS.IDAnden AS Anden,"
        CadSql &= " SUM(RS.CantidadSurtida) as CantidadSurtida,"
        Select Case cSGBD
            Case "SQL" '15 Dic 2011
                CadSql &= " SUM(ISNULL(RS.CantidadCargada, 0)) as CantidadCargada"
            Case "ORA"
                CadSql &= " SUM(NVL(RS.CantidadCargada, 0))  as CantidadCargada "
            Case "DB2"
                CadSql &= " SUM(VALUE(RS.CantidadCargada, 0))  as CantidadCargada"
            Case Else
        End Select

        CadSql &= " FROM RegistroSurtido AS RS INNER JOIN Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto"
        CadSql &= " WHERE RS.IDCompania = " & Me.IDCompania.ToString
        CadSql &= " AND RS.IDBodega = " & Me.IDBodega.ToString
        If Me.EtiquetaMaestra <> Nothing Then
            CadSql &= " AND RS.EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        End If
        ' A label qualifies when any of its records in this company and warehouse is in state 5 or
        ' 6. All of its records are then summed. Example: a label with one record in 5 and one in
        ' 7 gets both quantities in its total.
        CadSql &= " AND RS.EtiquetaMaestra IN (SELECT DISTINCT EtiquetaMaestra"
        CadSql &= " FROM RegistroSurtido"
        CadSql &= " WHERE IDEstadoRegistroSurtido in (5,6)"
        CadSql &= " AND IDCompania = " & Me.IDCompania.ToString
        CadSql &= " AND IDBodega = " & Me.IDBodega.ToString & ")"
        CadSql &= " GROUP BY RS.EtiquetaMaestra,RS.IDProducto,P.Nombre,RS.IDAnden"
        CadSql &= " ORDER BY RS.EtiquetaMaestra,RS.IDProducto,RS.IDAnden"

        Return CadSql
    End Function
#End Region
#Region "Función Privada:  _CreaCadenaDetalleTarMtrasCargadas"
    ''' <summary>
    ''' Uses the same dialect selection and totals as _CreaCadenaDetalleTarMtrasEsperaDeCarga but
    ''' takes the opposite set of labels.
    ''' </summary>
    Private Function _CreaCadenaDetalleTarMtrasCargadas() As String

        Dim cSGBD As String                 '15 Dic 2011, Para discernir con los dialectos.
        Dim CadSql As String

        cSGBD = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        '15 Dic 2011, Cambios para adaptar la consulta al Dialecto que corresponda SQL, ORACLE o DB2
        CadSql = "SELECT RS.EtiquetaMaestra,RS.IDProducto IDP,P.Nombre as Producto,RS.IDAnden AS Anden,"
        CadSql &= " SUM(RS.CantidadSurtida) as CantidadSurtida,"

        Select Case cSGBD
            Case "SQL" '15 Dic 2011
                CadSql &= " SUM(ISNULL(RS.CantidadCargada, 0)) as CantidadCargada"
            Case "ORA"
                CadSql &= " SUM(NVL(RS.CantidadCargada, 0))  as CantidadCargada "
            Case "DB2"
                CadSql &= " SUM(VALUE(RS.CantidadCargada, 0))  as CantidadCargada"
            Case Else
        End Select

        CadSql &= " FROM RegistroSurtido AS RS INNER JOIN Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto"
        CadSql &= " WHERE RS.IDCompania = " & Me.IDCompania.ToString
        CadSql &= " AND RS.IDBodega = " & Me.IDBodega.ToString
        If Me.EtiquetaMaestra <> Nothing Then
            CadSql &= " AND RS.EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        End If
        CadSql &= " AND RS.EtiquetaMaestra IN (SELECT DISTINCT EtiquetaMaestra"
        CadSql &= " FROM RegistroSurtido"
        ' A label qualifies when it has a state-7 record and no record in 5 or 6. It therefore
        ' leaves the waiting list and enters this one only after its last record leaves states 5
        ' and 6.
        CadSql &= " WHERE IDEstadoRegistroSurtido = 7"
        CadSql &= " AND IDCompania = " & Me.IDCompania.ToString
        CadSql &= " AND IDBodega = " & Me.IDBodega.ToString
        CadSql &= " AND EtiquetaMaestra NOT IN (SELECT DISTINCT EtiquetaMaestra"
        CadSql &= " FROM RegistroSurtido"
        CadSql &= " WHERE IDEstadoRegistroSurtido in (5,6)"
        CadSql &= " AND IDCompania = " & Me.IDCompania.ToString
        CadSql &= " AND IDBodega = " & Me.IDBodega.ToString & "))"
        CadSql &= " GROUP BY RS.EtiquetaMaestra,RS.IDProducto,P.Nombre,RS.IDAnden"
        CadSql &= " ORDER BY RS.EtiquetaMaestra,RS.IDProducto,RS.IDAnden"

        Return CadSql
    End Function
#End Region
#Region "Función Privada:  _CreaCadenaDetalleAndenesEsperaDeCarga"
    ''' <summary>
    ''' GROUP BY without aggregates returns each dock once. Records with a NULL IDAnden, or a dock
    ''' missing its type or use row, are dropped by the inner joins.
    ''' </summary>
    Private Function _CreaCadenaDetalleAndenesEsperaDeCarga() As String
        Dim CadSql As String

        CadSql = "SELECT RS.IDAnden AS IDA, A.Nombre AS Anden, A.IDTipoAnden AS IDT, TA.Nombre AS TipoAnden,"
        CadSql &= " A.IDUsoAnden AS IDU, UA.Nombre AS UsoAnden"
        CadSql &= " FROM RegistroSurtido AS RS INNER JOIN"
        CadSql &= " Anden AS A ON RS.IDBodega = A.IDBodega AND RS.IDAnden = A.IDAnden INNER JOIN"
        CadSql &= " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadSql &= " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden"
        CadSql &= " WHERE RS.IDBodega = " & Me.IDBodega.ToString
        CadSql &= " AND RS.IDCompania = " & Me.IDCompania.ToString
        If Me.IDAnden <> Nothing Then
            CadSql &= " AND RS.IDAnden = " & Me.IDAnden.ToString
        End If
        CadSql &= " AND RS.IDEstadoRegistroSurtido IN (5,6) " 'Esperando para cargar y Cargando
        CadSql &= " GROUP BY RS.IDAnden, A.Nombre, A.IDTipoAnden, TA.Nombre, A.IDUsoAnden, UA.Nombre"
        CadSql &= " ORDER BY RS.IDAnden"

        Return CadSql
    End Function
#End Region
#Region "Función Privada:  _CreaCadenaDetalleAndenesCargadas"
    ''' <summary>
    ''' A dock appears when it holds a state-7 record whose label has no record in 5 or 6 in this
    ''' warehouse. A dock holding several labels can appear here and in the waiting list at once.
    ''' </summary>
    Private Function _CreaCadenaDetalleAndenesCargadas() As String
        Dim CadSql As String

        CadSql = "SELECT RS.IDAnden AS IDA, A.Nombre AS Anden, A.IDTipoAnden AS IDT, TA.Nombre AS TipoAnden,"
        CadSql &= " A.IDUsoAnden AS IDU, UA.Nombre AS UsoAnden"
        CadSql &= " FROM RegistroSurtido AS RS INNER JOIN"
        CadSql &= " Anden AS A ON RS.IDBodega = A.IDBodega AND RS.IDAnden = A.IDAnden INNER JOIN"
        CadSql &= " TipoAnden AS TA ON A.IDTipoAnden = TA.IDTipoAnden INNER JOIN"
        CadSql &= " UsoAnden AS UA ON A.IDUsoAnden = UA.IDUsoAnden"
        CadSql &= " WHERE RS.IDBodega = " & Me.IDBodega.ToString
        CadSql &= " AND RS.IDCompania = " & Me.IDCompania.ToString
        If Me.IDAnden <> Nothing Then
            CadSql &= " AND RS.IDAnden = " & Me.IDAnden.ToString
        End If
        CadSql &= " AND RS.IDEstadoRegistroSurtido = 7" 'Cargada
        CadSql &= " AND RS.EtiquetaMaestra  NOT IN (SELECT DISTINCT EtiquetaMaestra FROM RegistroSurtido "
        CadSql &= " WHERE IDBodega = " & Me.IDBodega.ToString
        CadSql &= " AND IDCompania = " & Me.IDCompania.ToString
        CadSql &= " AND IDEstadoRegistroSurtido IN (5,6)) " 'Esperando para cargar y Cargando
        CadSql &= " GROUP BY RS.IDAnden, A.Nombre, A.IDTipoAnden, TA.Nombre, A.IDUsoAnden, UA.Nombre"
        CadSql &= " ORDER BY RS.IDAnden"

        Return CadSql
    End Function
#End Region

#Region "Función Privada: _CreaCadenaeRegistroDeSurtido"
    ''' <summary>
    ''' Lists the records of one exit-document line, identified by document, line and subline, with
    ''' product and state names. All three keys are always applied, so zero values match only lines
    ''' numbered zero.
    ''' </summary>
    Private Function _CreaCadenaRegistroDeSurtido() As String
        Dim CadSql As String                                'Cadena para SQL statement

        CadSql = "SELECT  RS.IDDocumentoSalida, RS.IDDetalleSalida, RS.IDSubDetalleSalida, RS.FechaHoraSurtido, RS.IDProducto, P.Nombre AS NombreProducto, RS.IDUsuario, "
        CadSql &= " RS.IDEquipo, RS.CantidadSurtida, RS.IDEstadoRegistroSurtido, ERS.Nombre AS EstadoRegistroSurtido, RS.EtiquetaMaestra"
        CadSql &= " FROM RegistroSurtido AS RS INNER JOIN"
        CadSql &= " Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto INNER JOIN"
        CadSql &= " EstadoRegistroSurtido AS ERS ON RS.IDEstadoRegistroSurtido = ERS.IDEstadoRegistroSurtido"
        CadSql &= " WHERE RS.IDDocumentoSalida = '" & _TextoSQL(Me.IDDocumentoSalida) & "'"
        CadSql &= " AND RS.IDDetalleSalida = " & Me.IDDetalleSalida.ToString
        CadSql &= " AND RS.IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            CadSql &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,FechaHoraSurtido"
        Else
            CadSql &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return CadSql
    End Function
#End Region
#Region "Función Privada: _CreaCadenaTodoDeDetalleEmbarque"
    ''' <summary>
    ''' Lists the records of one shipment line. Unlike _CreaCadenaPorUbicarEnAnden, both keys are
    ''' always applied even when empty or zero.
    ''' </summary>
    Private Function _CreaCadenaTodoDeDetalleEmbarque() As String
        Dim CadSql As String                                'Cadena para SQL statement

        CadSql = "SELECT  RS.IDDocumentoSalida, RS.IDDetalleSalida, RS.IDSubDetalleSalida, RS.FechaHoraSurtido, RS.IDProducto, P.Nombre AS NombreProducto, RS.IDUsuario, "
        CadSql &= " RS.IDEquipo, RS.CantidadSurtida, RS.IDEstadoRegistroSurtido, ERS.Nombre AS EstadoRegistroSurtido, RS.EtiquetaMaestra"
        CadSql &= " FROM RegistroSurtido AS RS INNER JOIN"
        CadSql &= " Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto INNER JOIN"
        CadSql &= " EstadoRegistroSurtido AS ERS ON RS.IDEstadoRegistroSurtido = ERS.IDEstadoRegistroSurtido"
        CadSql &= " WHERE RS.IDEmbarque = '" & _TextoSQL(Me.IDEmbarque) & "'"
        CadSql &= " AND RS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString()

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            CadSql &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,FechaHoraSurtido"
        Else
            CadSql &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return CadSql
    End Function
#End Region

End Class
