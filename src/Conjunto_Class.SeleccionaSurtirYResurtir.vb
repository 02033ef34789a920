' Builds SQL text that finds stock units in the Conjunto table for a warehouse, company, product
' and quality state, narrowed by the entity's own fields and by the flags in CondicionesBusqueda.
' It also runs that text. _SeleccionaSurtir asks _CreaCondicionSurtir for the text of the chosen
' option and sends it through the object returned by TipoDB. It reports the outcome as 1, 0 or -1
' and hands back the first row by reference. The shared _EsTransaccion and _ConConexion state
' decides which channel carries the query, and a database error is copied into _Err and _ErrorStr.
' _ExistenConjuntosEnLoc uses the same run-and-report pattern for a single location.
Option Strict Off
Option Explicit On

Imports System.data
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Configuration.ConfigurationSettings
Imports WMIS
Imports LORSANIX.General_Module
Imports LORSANIX.ArchivoSalida_Module

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements System.IDisposable

#Region "Variables Locales"

#End Region

#Region "Funciones Privadas"

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal: O'Brien becomes
    ''' O''Brien. Only quoted text values pass through here; numeric fields are appended with
    ''' ToString.
    ''' </summary>
    Private Function _TextoSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the main stock search. Locations, products, quality states and container types are
    ''' all inner-joined, so a unit with no location, or with no matching row in any of those
    ''' tables, never appears. IDBodega, IDCompania, IDProducto and IDEstadoCalidad always become
    ''' filters, so they must be loaded on the entity before the call.
    ''' </summary>
    Private Function _ConsultaSurtirGeneral() As String
        Dim Cadena As String
        Dim TipoDB As String

        ' Takes the first value of the strDB application setting. Only the EnFila branch below
        ' reads it, to choose how the four-column comparison is written.
        TipoDB = (System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")).GetValue(0)

        Cadena = " SELECT C.IDConjunto,C.IDBodega,C.IDUbicacion,C.Posicion," _
                & " C.LoteInterno,C.LoteProveedor,C.LoteFabricante,C.UnidadXCaja," _
                & " C.CajaXConjunto,C.Cantidad,C.IDEstadoCalidad,EC.Nombre as NombreEstadoCalidad," _
                & " U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY," _
                & " P.Nombre as NombreProducto,U.IDUsoUbicacion,C.IDTipoContenedor," _
                & " TC.Nombre as NombreTipoContenedor,U.IDTipoUbicacion,C.FechaCaducidad, C.FechaFabricacion, U.NombreUbicacion" _
                & " FROM Conjunto C, Ubicacion U, Producto P,EstadoCalidad EC,TipoContenedor TC" _
                & " WHERE C.IDBodega = U.IDBodega" _
                & " AND C.IDUbicacion = U.IDUbicacion" _
                & " AND C.IDCompania = P.IDCompania" _
                & " AND C.IDProducto = P.IDProducto" _
                & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad" _
                & " AND C.IDTipoContenedor = TC.IDTipoContenedor" _
                & " AND C.IDBodega = " & IDBodega.ToString _
                & " AND C.IDCompania = " & IDCompania.ToString _
                & " AND C.IDProducto = '" & _TextoSQL(IDProducto) & "'" _
                & " AND C.IDEstadoCalidad = '" & _TextoSQL(IDEstadoCalidad) & "'"

        ' The lot filter needs both the column name and the lot value. The column name is inserted
        ' after "C." exactly as given, and only the value is quoted.
        If CondicionesBusqueda.IDTipoLote <> vbNullString And CondicionesBusqueda.Lote <> vbNullString Then
            Cadena = Cadena _
                     & " AND C." & CondicionesBusqueda.IDTipoLote & " = '" & _TextoSQL(CondicionesBusqueda.Lote) & "'"
        End If

        ' A container type of 0 means no container filter.
        If IDTipoContenedor <> 0 Then
            Cadena = Cadena & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString

        End If

        ' Both pack sizes must be non-zero for either one to filter. With only UnidadXCaja set,
        ' neither condition is added.
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            Cadena = Cadena _
                     & " AND C.UnidadXCaja = " & UnidadXCaja.ToString _
                     & " AND C.CajaXConjunto = " & CajaXConjunto.ToString
        End If

        ' A full unit is one whose units per box times boxes equals its quantity, and whose
        ' quantity also equals CantidadCompleta. For example, 10 per box by 4 boxes matches only a
        ' unit holding 40, and only when CantidadCompleta is 40.
        If CondicionesBusqueda.TarimaCompleta = "SI" Then
            Cadena = Cadena _
                     & " AND C.UnidadXCaja * C.CajaXConjunto = C.Cantidad" _
                     & " AND C.Cantidad = " & CondicionesBusqueda.CantidadCompleta.ToString
        End If

        ' Units listed in ConjuntoTarea are excluded. With ConsideraApartadas = "SI", only links
        ' whose task type is not 5 exclude a unit, so a unit linked only to type 5 tasks stays in
        ' the results. Any other value lets every link exclude the unit.
        If CondicionesBusqueda.ConsideraApartadas = "SI" Then
            Cadena = Cadena _
                     & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea <> 5)"
        Else
            Cadena = Cadena _
                     & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"
        End If

        ' LstUsosLocalidad is appended right after the column name, so it must carry its own
        ' operator and values, for example an IN list.
        If CondicionesBusqueda.LstUsosLocalidad <> vbNullString Then
            Cadena = Cadena _
                     & " AND U.IDUsoUbicacion " & CondicionesBusqueda.LstUsosLocalidad
        End If

        ' Keeps only units whose warehouse, location, company and product appear together in Fila.
        ' SQL and DB2 compare a single concatenated key built with STR or CHAR, while ORA compares
        ' the four columns as a tuple. Any other strDB value adds no condition.
        If CondicionesBusqueda.EnFila = "SI" Then
            Select Case TipoDB
                Case "SQL"
                    Cadena = Cadena _
                            & " AND (STR(C.IDBodega)+STR(C.IDUbicacion)+STR(C.IDCompania)+C.IDProducto)"
                    Cadena = Cadena _
                             & " IN (SELECT (STR(IDBodega)+STR(IDUbicacion)+STR(IDCompania)+IDProducto)"
                    Cadena = Cadena _
                             & " FROM Fila)"
                Case "ORA"
                    Cadena = Cadena _
                            & " AND (C.IDBodega ,C.IDUbicacion,C.IDCompania,C.IDProducto)"
                    Cadena = Cadena _
                             & " IN (SELECT IDBodega,IDUbicacion,IDCompania,IDProducto"
                    Cadena = Cadena _
                             & " FROM Fila)"
                Case "DB2"
                    Cadena = Cadena _
                            & " AND (CHAR(C.IDBodega) CONCAT CHAR(C.IDUbicacion) CONCAT CHAR(C.IDCompania) CONCAT C.IDProducto)"
                    Cadena = Cadena _
                             & " IN (SELECT CHAR(IDBodega)CONCAT CHAR(IDUbicacion) CONCAT CHAR(IDCompania)CONCAT IDProducto"
                    Cadena = Cadena _
                             & " FROM Fila)"
            End Select
        End If

        ' Keeps units that expire on or after the given date; FormateaFecha supplies the date
        ' literal for the query.
        If CondicionesBusqueda.IndicaCaducidad = "SI" Then
            Cadena = Cadena _
                     & " AND C.FechaCaducidad >=  " & FormateaFecha(CondicionesBusqueda.FechaCaducidad)
        End If

        ' "SI" keeps locations whose IDBloqueo is outside 1 and 2, or whose IDEstadoUbicacion is
        ' 3. "NO" keeps the complementary set when the values are non-null. Any other value adds
        ' no location-state condition.
        If CondicionesBusqueda.EnBloqueo = "SI" Then
            Cadena = Cadena _
                     & " AND (U.IDBloqueo NOT IN (1,2) OR U.IDEstadoUbicacion = 3)"
        ElseIf CondicionesBusqueda.EnBloqueo = "NO" Then
            Cadena = Cadena _
                     & " AND (U.IDBloqueo IN (1,2) AND U.IDEstadoUbicacion <> 3)"
        End If

        ' Zero means any location.
        If IDUbicacion <> 0 Then
            Cadena = Cadena _
                     & " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If

        ' An empty IDConjunto searches all units. A set one must match exactly here, not as a
        ' prefix.
        If IDConjunto <> vbNullString Then
            Cadena = Cadena _
                     & " AND C.IDConjunto = '" & _TextoSQL(IDConjunto) & "'"
        End If

        ' LstOrderBy is appended after ORDER BY exactly as given, so it must hold at least one
        ' valid column.
        Cadena = Cadena _
             & " ORDER BY " & CondicionesBusqueda.LstOrderBy

        _ConsultaSurtirGeneral = Cadena
    End Function

    ''' <summary>
    ''' Returns the IDConjunto of units of the product that carry no destination, are not linked to
    ''' a task of type 8 or 9, and are not in a location of this warehouse whose IDUsoUbicacion is
    ''' above 1. The quality-state filter is added only when IDEstadoCalidad is not Nothing.
    ''' </summary>
    Private Function _ConsultaProductoParaResurtir() As String
        Dim Cadena As String

        Cadena = " SELECT IDConjunto"
        Cadena = Cadena & " FROM  Conjunto"
        Cadena = Cadena & " WHERE IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND IDPRoducto =  '" & _TextoSQL(IDProducto) & "'"
        If Not IsNothing(IDEstadoCalidad) Then
            Cadena = Cadena & " AND IDEstadocalidad =  '" & _TextoSQL(IDEstadoCalidad.ToString) & "'"
        End If

        'Que Conjunto no existan en ConjuntoTarea:
        Cadena = Cadena & " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE idtipotarea IN (8,9))"
        Cadena = Cadena & " AND IDDESTINO IS NULL "

        'Que la ubicación no esté en uso
        Cadena = Cadena & " AND IDUBICACION NOT IN (SELECT IDUBICACION FROM UBICACION "
        ' A unit with a null IDUbicacion gives an unknown NOT IN result and is left out whenever
        ' the subquery returns rows.
        Cadena = Cadena & " WHERE IDUSOUBICACION > 1 AND IDBodega = " & IDBodega.ToString & ")"

        _ConsultaProductoParaResurtir = Cadena
    End Function

    ''' <summary>
    ''' Maps each search option to the method that builds its text. Several options share one
    ''' builder with a different argument; for example, EnArrastre and EnMovimiento both call
    ''' _ConsultaEnMovimiento, passing "Arrastre" or "EnMovimiento". An option not listed here falls
    ''' through and the function returns Nothing.
    ''' </summary>
    Private Function _CreaCondicionSurtir(ByVal OpnConsultaSurtir As OpcionConsultaSurtir) As String
        Select Case OpnConsultaSurtir
            Case OpcionConsultaSurtir.SurtirGeneral
                Return _ConsultaSurtirGeneral()

            Case OpcionConsultaSurtir.EnArrastre
                Return _ConsultaEnMovimiento("Arrastre")

            Case OpcionConsultaSurtir.EnMovimiento
                Return _ConsultaEnMovimiento("EnMovimiento")

            Case OpcionConsultaSurtir.EnPasilloSurtidoApartado
                Return _ConsultaEnPasilloSurtido("Apartado")

            Case OpcionConsultaSurtir.EnPasilloSurtidoSinApartar
                Return _ConsultaEnPasilloSurtido("SinApartar")

            Case OpcionConsultaSurtir.SurtirGeneralRestosApartadas
                Return _ConsultaSurtirGeneralRestosApartadas()

            Case OpcionConsultaSurtir.SurtirGeneralApartadas
                Return _ConsultaSurtirGeneralApartadas()

            Case OpcionConsultaSurtir.DisponiblesSurtido
                Return _ConsultaDisponiblesSurtido()

            Case OpcionConsultaSurtir.CierreEmbarque
                Return _ConsultaCierreEmbarque()

            Case OpcionConsultaSurtir.ArmadosEnPasilloSurt
                Return _ConsultaArmadosEnPasilloSurt()

            Case OpcionConsultaSurtir.ResurtirGeneral
                Return _ConsultaResurtirGeneral()

            Case OpcionConsultaSurtir.EnArrasteResurtir
                Return _ConsultaEnMovimientoResurtir("Arrastre")

            Case OpcionConsultaSurtir.EnMovimientoResurtir
                Return _ConsultaEnMovimientoResurtir("EnMovimiento")

            Case OpcionConsultaSurtir.EnPasilloSurtidoResurtir
                Return _ConsultaEnPasilloSurtidoResurtir()

            Case OpcionConsultaSurtir.ArmadosEnTarea
                Return _ConsultaArmadosEnTarea()

            Case OpcionConsultaSurtir.ConjuntosEnAlmacen
                Return _ConsultaConjuntosEnAlmacen()

            Case OpcionConsultaSurtir.ConjuntosEnAlmacenPasilloSurtido
                Return _ConsultaConjuntosEnAlmacenPasilloSurtido()

            Case OpcionConsultaSurtir.ConjuntosEnAlmacenResurtir
                Return _ConsultaConjuntosEnAlmacenResurtir()

            Case OpcionConsultaSurtir.PresentacionProductoExistencia
                Return _ConsultaPresentacionProductoExistencia()

            Case OpcionConsultaSurtir.ProductoParaResurtir
                Return _ConsultaProductoParaResurtir()

        End Select
    End Function

    ''' <summary>
    ''' Runs the text for the chosen option. It returns 1 with TablaDatos and its first row in
    ''' Registro. It returns 0 with TablaDatos set to the empty table and Registro left unchanged.
    ''' It returns -1 after copying the database error. Callers should check the return value before
    ''' reading Registro.
    ''' </summary>
    Private Function _SeleccionaSurtir(ByVal OpnConsultaSurtir As OpcionConsultaSurtir, ByRef TablaDatos As DataTable, ByRef Registro As DataRow) _
                                        As Integer

        Dim Cadena As String
        Dim CnnCad As Object
        Dim DSTabla As DataSet

        CnnCad = TipoDB("strConnSQL")

        Cadena = _CreaCondicionSurtir(OpnConsultaSurtir)

        ' The channel follows the class's usual order of precedence: the transaction's command,
        ' then the shared connection, then a call with neither.
        If _EsTransaccion Then
            DSTabla = CnnCad.SeleccionaDB(Cadena, "Conjunto", Comando)
        ElseIf _ConConexion Then
            DSTabla = CnnCad.SeleccionaDB(Cadena, "Conjunto", Conexion)
        Else
            DSTabla = CnnCad.SeleccionaDB(Cadena, "Conjunto")
        End If

        ' _Err and _ErrorStr are written only on failure, so a successful run leaves whatever
        ' values they already held.
        If Not (CnnCad.Err) Then
            TablaDatos = DSTabla.Tables(0)
            If TablaDatos.Rows.Count > 0 Then
                Registro = TablaDatos.Rows.Item(0)
                Return 1
            Else
                Return 0
            End If
        Else
            _Err = CnnCad.err
            _ErrorStr = CnnCad.ErrorStr
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Reports whether any unit is stored at IDBodega and IDUbicacion, returning 1, 0 or -1 the
    ''' same way _SeleccionaSurtir does. Company and product narrow the check only when they are
    ''' non-zero or non-empty. Only whether a row exists is reported; the row itself is not handed
    ''' back.
    ''' </summary>
    Private Function _ExistenConjuntosEnLoc() As Integer
        Dim Cadena As String
        Dim CnnCad As Object
        Dim DSTabla As DataSet
        Dim TablaDatos As DataTable
        Dim Registro As DataRow

        CnnCad = TipoDB("strConnSQL")

        Cadena = "SELECT IDConjunto FROM Conjunto"

        Cadena = Cadena _
                & " WHERE IDBodega = " & IDBodega.ToString _
                & " AND IDUbicacion = " & IDUbicacion.ToString

        If IDCompania <> 0 Then
            Cadena = Cadena _
                    & " AND IDCompania = " & IDCompania.ToString
        End If

        If IDProducto <> vbNullString Then
            Cadena = Cadena _
                     & " AND IDProducto = '" & _TextoSQL(IDProducto) & "'"
        End If

        If _EsTransaccion Then
            DSTabla = CnnCad.SeleccionaDB(Cadena, "Conjunto", Comando)
        ElseIf _ConConexion Then
            DSTabla = CnnCad.SeleccionaDB(Cadena, "Conjunto", Conexion)
        Else
            DSTabla = CnnCad.SeleccionaDB(Cadena, "Conjunto")
        End If

        If Not (CnnCad.Err) Then
            TablaDatos = DSTabla.Tables(0)
            If TablaDatos.Rows.Count > 0 Then
                Registro = TablaDatos.Rows.Item(0)
                Return 1
            Else
                Return 0
            End If
        Else
            _Err = CnnCad.err
            _ErrorStr = CnnCad.ErrorStr
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns units of the product with no destination that either have no location or sit in a
    ''' location of this warehouse whose IDUsoUbicacion is 1. Because only Conjunto is queried, the
    ''' lot column is used without a table alias.
    ''' </summary>
    Private Function _ConsultaConjuntosEnAlmacenResurtir() As String
        'Este método regresa la consulta para buscar conjuntos entre las areas de
        'resurtido y almacenaje. Es para resurtir

        Dim Cadena As String
        Dim TipoDB As String

        TipoDB = (System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")).GetValue(0)

        Cadena = " SELECT IDConjunto "
        Cadena = Cadena & " FROM Conjunto"
        Cadena = Cadena & " WHERE IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND IDProducto = '" & _TextoSQL(IDProducto) & "'"
        Cadena = Cadena & " AND IDEstadoCalidad = '" & _TextoSQL(IDEstadoCalidad) & "'"
        Cadena = Cadena & " AND IDEstadoCalidad = '" & _TextoSQL(IDEstadoCalidad) & "'"
        Cadena = Cadena & " AND IDDestino IS NULL"
        Cadena = Cadena & " AND (IDUbicacion IS NULL"
        Cadena = Cadena & " OR IDUbicacion IN (SELECT IDUbicacion FROM Ubicacion WHERE IDUsoUbicacion = 1"
        Cadena = Cadena & " AND IDBodega = " & IDBodega.ToString & "))"


        If IDTipoContenedor <> 0 Then
            Cadena = Cadena & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        If CondicionesBusqueda.IDTipoLote <> vbNullString And CondicionesBusqueda.Lote <> vbNullString Then
            Cadena = Cadena & " AND " & CondicionesBusqueda.IDTipoLote & " = '" & _TextoSQL(CondicionesBusqueda.Lote) & "'"
        End If

        ' Unlike the main search, each pack size filters on its own. UnidadXCaja = 12 with
        ' CajaXConjunto = 0 still adds the UnidadXCaja condition.
        If UnidadXCaja <> 0 Then
            Cadena = Cadena _
                     & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If

        If CajaXConjunto <> 0 Then
            Cadena = Cadena _
                     & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If

        'Que Conjunto no existan en ConjuntoTarea:
        Cadena = Cadena & " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea IN (8,9)"
        ' The task exclusion counts only links of type 8 or 9 recorded in the same warehouse, so
        ' links from other task types or warehouses do not hide a unit.
        Cadena = Cadena & " AND IDBodega = " & IDBodega.ToString & ")"

        ' #12:00:00 AM# is the default Date value, so an unset expiry adds no filter. A set date
        ' must match exactly, not act as a lower bound as it does in the main search.
        If FechaCaducidad <> #12:00:00 AM# Then
            Cadena = Cadena _
                     & " AND FechaCaducidad =  " & FormateaFecha(FechaCaducidad)
        End If

        _ConsultaConjuntosEnAlmacenResurtir = Cadena
    End Function

    ''' <summary>
    ''' Lists each distinct pack shape (units per box, boxes per unit) among the units linked to
    ''' task IDTarea, largest total first. For example, shapes 10x4 and 6x5 come out as 40 and then
    ''' 30.
    ''' </summary>
    Private Function _ConsultaArmadosEnTarea() As String
        Dim Cadena As String

        Cadena = "SELECT UnidadXCaja, CajaXConjunto" _
               & " FROM Conjunto" _
               & " WHERE IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea " _
               & " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "')" _
               & " GROUP BY UnidadXCaja, CajaXConjunto" _
               & " ORDER BY (UnidadXCaja * CajaXConjunto) DESC"

        Return Cadena
    End Function

    ''' <summary>
    ''' Works like the main search, with three more requirements on each unit. It must have a
    ''' PasilloSurtido row for the same warehouse, location, company and product with the requested
    ''' IDTipoReposicion. It must carry no destination. It must lie in a nave that PermisoNave
    ''' grants to CondicionesBusqueda.IDUsuario in this warehouse. Prioridad from PasilloSurtido
    ''' comes back with each row.
    ''' </summary>
    Private Function _ConsultaEnPasilloSurtidoResurtir() As String
        Dim Cadena As String
        Dim TipoDB As String
        Dim OpRedondear As String
        Dim MensajeError As String

        TipoDB = (System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")).GetValue(0)

        OpRedondear = CadenaOuter()

        Cadena = " SELECT  C.IDConjunto, C.IDBodega, C.IDUbicacion, C.Posicion, C.LoteInterno, C.LoteProveedor, C.LoteFabricante, C.UnidadXCaja, C.CajaXConjunto, C.Cantidad, "
        Cadena = Cadena & " C.IDEstadoCalidad, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, P.Nombre, U.IDUsoUbicacion, C.IDTipoContenedor, U.IDTipoUbicacion, "
        Cadena = Cadena & " C.FechaCaducidad, PS.Prioridad, U.NombreUbicacion"

        Cadena = Cadena & " FROM Conjunto AS C INNER JOIN"
        Cadena = Cadena & " Ubicacion AS U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion INNER JOIN"
        Cadena = Cadena & " Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto INNER JOIN"
        Cadena = Cadena & " PasilloSurtido AS PS ON C.IDBodega = PS.IDBodega AND C.IDUbicacion = PS.IDUbicacion AND C.IDCompania = PS.IDCompania AND "
        Cadena = Cadena & " C.IDProducto = PS.IDProducto"

        Cadena = Cadena & " WHERE C.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND C.IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND C.IDProducto = '" & _TextoSQL(IDProducto) & "'"
        Cadena = Cadena & " AND C.IDEstadoCalidad = '" & _TextoSQL(IDEstadoCalidad) & "'"
        Cadena = Cadena & " AND C.IDDestino IS NULL "
        Cadena = Cadena & " AND PS.IDTipoReposicion = " & CondicionesBusqueda.IDTipoReposicion.ToString

        'Verifica que la Nave sea permitida
        Cadena = Cadena & " AND U.IDNave IN (SELECT IDNave FROM PermisoNave "

        Cadena = Cadena & " WHERE IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND IDUsuario = '" & _TextoSQL(CondicionesBusqueda.IDUsuario) & "')"

        If CondicionesBusqueda.IDTipoLote <> vbNullString And CondicionesBusqueda.Lote <> vbNullString Then
            Cadena = Cadena & " AND C." & CondicionesBusqueda.IDTipoLote & " = '" & _TextoSQL(CondicionesBusqueda.Lote) & "'"
        End If

        If IDTipoContenedor <> 0 Then
            Cadena = Cadena & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString

        End If

        ' Each pack size filters on its own here, as in the replenishment builders.
        If UnidadXCaja <> 0 Then
            Cadena = Cadena & " AND C.UnidadXCaja = " & UnidadXCaja.ToString
        End If

        If CajaXConjunto <> 0 Then
            Cadena = Cadena & " AND C.CajaXConjunto = " & CajaXConjunto.ToString
        End If

        If FechaCaducidad <> #12:00:00 AM# Then
            Cadena = Cadena & " AND C.FechaCaducidad =  " & FormateaFecha(FechaCaducidad)
        End If

        ' PasilloSurtido is filtered only when the value is "SI" or "NO"; any other value keeps
        ' rows of both kinds.
        If CondicionesBusqueda.DisponibleSurtido = "SI" Then
            Cadena = Cadena & " AND PS.DisponibleSurtido = 'SI'"
        ElseIf CondicionesBusqueda.DisponibleSurtido = "NO" Then
            Cadena = Cadena & " AND PS.DisponibleSurtido = 'NO'"
        End If

        If CondicionesBusqueda.EnBloqueo = "SI" Then
            Cadena = Cadena & " AND (U.IDBloqueo NOT IN (1,2) OR U.IDEstadoUbicacion = 3)"

        ElseIf CondicionesBusqueda.EnBloqueo = "NO" Then
            Cadena = Cadena & " AND (U.IDBloqueo IN (1,2) AND U.IDEstadoUbicacion <> 3)"
        End If

        If IDUbicacion <> 0 Then
            Cadena = Cadena & " AND C.IDUbicacion = " & IDUbicacion.ToString
        End If

        ' Excludes units linked to a task of any type other than 5 in this warehouse. Unlike the
        ' main search, no ConsideraApartadas switch changes this.
        Cadena = Cadena & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea <> 5 "
        Cadena = Cadena & " AND IDBodega = " & IDBodega.ToString & ")"


        Cadena = Cadena _
             & " ORDER BY " & CondicionesBusqueda.LstOrderBy

        Return Cadena
    End Function

    ''' <summary>
    ''' Returns units of the product that are linked to a task in this warehouse, keeping them
    ''' rather than excluding them as the other builders do. A TipoTarea of "Arrastre" looks for
    ''' task types 2, 3 and 4; any other string looks for 6, 7, 10 and 11.
    ''' </summary>
    Private Function _ConsultaEnMovimientoResurtir(ByVal TipoTarea As String) As String
        'Devuelve la cadena SQL para saber si existen conjuntos en arrastre y en
        'movimiento en las areas de resurtido y almacenaje

        Dim Cadena As String
        Dim TipoDB As String

        TipoDB = (System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")).GetValue(0)

        Cadena = " SELECT IDConjunto"
        Cadena = Cadena & " FROM Conjunto"
        Cadena = Cadena & " WHERE IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND IDProducto = '" & _TextoSQL(IDProducto) & "'"

        'Hay que validar que esta existencia en movimiento sea vendible, cuando sea un pedido al cliente
        Cadena = Cadena & " AND IDEstadoCalidad = '" & _TextoSQL(IDEstadoCalidad) & "'"

        Cadena = Cadena & " AND IDDestino IS NULL "

        If IDTipoContenedor <> 0 Then
            Cadena = Cadena & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        If CondicionesBusqueda.IDTipoLote <> vbNullString And CondicionesBusqueda.Lote <> vbNullString Then
            Cadena = Cadena & " AND " & CondicionesBusqueda.IDTipoLote & " = '" & _TextoSQL(CondicionesBusqueda.Lote) & "'"
        End If

        If UnidadXCaja <> 0 Then
            Cadena = Cadena _
                     & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If

        If CajaXConjunto <> 0 Then
            Cadena = Cadena _
                     & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If

        ' The closing parenthesis of this subquery is added by whichever branch below runs, so
        ' both branches must end it.
        Cadena = Cadena & " AND IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea "

        'Si es Arrastre de o para
        If TipoTarea = "Arrastre" Then
            Cadena = Cadena & " WHERE IDTipoTarea IN (2,3,4) AND IDBodega = " & IDBodega.ToString & ")"
        Else
            Cadena = Cadena & " WHERE IDTipoTarea IN (6,7,10,11) AND IDBodega = " & IDBodega.ToString & ")"
        End If

        ' As in the other replenishment builders, a set expiry date must match exactly.
        If FechaCaducidad <> #12:00:00 AM# Then
            Cadena = Cadena _
                             & " AND FechaCaducidad =  " & FormateaFecha(FechaCaducidad)
        End If

        Return Cadena
    End Function


#End Region

End Class
