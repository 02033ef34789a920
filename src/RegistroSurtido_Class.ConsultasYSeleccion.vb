' Builds and runs the SQL SELECT statements that read the RegistroSurtido table, taking every
' filter value from the properties currently set on the instance. _CreaCadenaConsulta maps a
' TipoConsulta option to query text: some options are built inline here, and the rest are handed
' to other _CreaCadena… builders. _Selecciona pairs that builder with the database object returned
' by TipoDB, while _SeleccionaLlave and _SeleccionaBusca each build their own fixed query. All
' three pass Comando when _EsTransaccion is set, so the read runs inside the open transaction, and
' they copy Err and ErrorStr onto the instance. Callers must therefore set the filter properties
' before selecting and check _Err afterwards.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class

#Region " Variables Locales "
#End Region

#Region " Propiedades "

#End Region
#Region " Consultas "

    ''' <summary>
    ''' Builds the query by assigning to and appending onto the function name itself; an option
    ''' matched by no Case leaves the result at Nothing. cadOuter is only passed on for
    ''' PorCargarCargandoCargadaUnaEtiquetaMaestra. Text values are escaped with Replace(x, "'",
    ''' "''"), so O'Neil becomes 'O''Neil' inside the literal, while numeric properties are appended
    ''' unquoted through ToString.
    ''' </summary>
    Public Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta, _
                                        ByVal cadOuter As String) As String

        Select Case OpcionConsulta

            Case TipoConsulta.DocumentosSalidaDeEtiquetasMaestras

                ' DISTINCT collapses the many picking rows of one document into a single
                ' document/destination/label row.
                _CreaCadenaConsulta = "SELECT DISTINCT RS.IDDocumentoSalida, D.IDDestino, D.Nombre NombreDestino,EtiquetaMaestra"
                ' The NOLOCK hints read without taking shared locks, so these reads may see rows
                ' from transactions that have not committed yet.
                _CreaCadenaConsulta &= " FROM RegistroSurtido RS(NOLOCK)"
                _CreaCadenaConsulta &= "   INNER JOIN DocumentoSalida DS(NOLOCK) ON DS.IDCompania=RS.IDCompania AND DS.IDBodega=RS.IDBodega AND DS.IDDocumentoSalida=RS.IDDocumentoSalida"
                _CreaCadenaConsulta &= "   INNER JOIN Destino D(NOLOCK) ON DS.IDDestino=D.IDDestino"
                ' EtiquetaMaestra is placed inside IN ( ) with no quotes or escaping, so for this
                ' option it must already hold a comma-separated list of SQL literals, unlike every
                ' other option, which quotes it as one value.
                _CreaCadenaConsulta &= " WHERE RS.EtiquetaMaestra IN (" & EtiquetaMaestra & ")"
                _CreaCadenaConsulta &= " AND RS.IDEstadoRegistroSurtido = 2"

            Case TipoConsulta.CierreDeEmbarque

                ' Unlike the other full-row column lists, this one also returns NumeroSubPaquete;
                ' its rows come out in picking-time order, then by document line.
                _CreaCadenaConsulta = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
                _CreaCadenaConsulta &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
                _CreaCadenaConsulta &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
                _CreaCadenaConsulta &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
                _CreaCadenaConsulta &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
                _CreaCadenaConsulta &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
                _CreaCadenaConsulta &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
                _CreaCadenaConsulta &= " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete,NumeroSubPaquete"
                _CreaCadenaConsulta &= " FROM RegistroSurtido"
                _CreaCadenaConsulta &= " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                ' Only rows that have a current location or a dock assigned are returned, together
                ' with state 7 below.
                _CreaCadenaConsulta &= " AND (IDUbicacionActual IS NOT NULL OR IDAnden IS NOT NULL)"
                _CreaCadenaConsulta &= " AND IDEstadoRegistroSurtido = 7"
                _CreaCadenaConsulta &= " ORDER BY FechaHoraSurtido,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"

            Case TipoConsulta.ValidaEtiquetaMaestra

                ' No state filter is applied, so any row carrying the label, in any state, makes
                ' the result non-empty.
                _CreaCadenaConsulta = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
                _CreaCadenaConsulta &= " IDEmbarque,IDDetalleEmbarque"
                _CreaCadenaConsulta &= " FROM RegistroSurtido(NOLOCK)"
                _CreaCadenaConsulta &= " WHERE EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"

            Case TipoConsulta.ValidaEtiquetaMaestraReuso

                ' GROUP BY over exactly the selected columns works as a DISTINCT, giving one row
                ' per shipment, detail, state, load sequence and user found for the label.
                _CreaCadenaConsulta = "SELECT RS.IDEmbarque,RS.IDDetalleEmbarque,RS.IDEstadoRegistroSurtido,DS.SecuenciaCarga,RS.IDUsuario"
                _CreaCadenaConsulta &= " FROM RegistroSurtido AS RS INNER JOIN"
                _CreaCadenaConsulta &= " DetalleSalida AS DS ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDDetalleSalida = DS.IDDetalleSalida AND "
                _CreaCadenaConsulta &= " RS.IDSubDetalleSalida = DS.IDSubDetalleSalida"
                _CreaCadenaConsulta &= " WHERE RS.EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                _CreaCadenaConsulta &= " GROUP BY RS.IDEmbarque,RS.IDDetalleEmbarque,RS.IDEstadoRegistroSurtido,DS.SecuenciaCarga,RS.IDUsuario"
                _CreaCadenaConsulta &= " ORDER BY RS.IDEmbarque,RS.IDDetalleEmbarque,RS.IDEstadoRegistroSurtido,DS.SecuenciaCarga,RS.IDUsuario"

            Case TipoConsulta.PorCargarConEtiqueta

                _CreaCadenaConsulta = "SELECT RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida"
                _CreaCadenaConsulta &= " FROM RegistroSurtido AS RS WITH (NOLOCK) INNER JOIN"
                _CreaCadenaConsulta &= " DetalleSalida AS DS WITH (NOLOCK) ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDDetalleSalida = DS.IDDetalleSalida AND "
                _CreaCadenaConsulta &= " RS.IDSubDetalleSalida = DS.IDSubDetalleSalida"
                ' The two opening parentheses let the optional user branch join the state-5 test
                ' with OR before the closing parenthesis is added. With IDUsuario = "U1" the text
                ' becomes WHERE ((state = 5 AND user IS NULL) OR (state = 6 AND user = 'U1'));
                ' without a user it becomes WHERE ((state = 5 AND user IS NULL) ).
                _CreaCadenaConsulta &= " WHERE ((RS.IDEstadoRegistroSurtido = 5"
                _CreaCadenaConsulta &= " AND RS.IDUsuario IS NULL) "
                ' With Option Strict Off, comparing to Nothing tests against the type's default
                ' value, so an empty string, or zero for a number, also skips the filter.
                If IDUsuario <> Nothing Then
                    _CreaCadenaConsulta &= " OR (RS.IDEstadoRegistroSurtido=6" & " AND RS.IDUsuario='" & Replace(IDUsuario.ToString, "'", "''") & "')"
                End If
                _CreaCadenaConsulta &= ")"
                _CreaCadenaConsulta &= " AND RS.EtiquetaMaestra IS NOT NULL "

                ' Each of the following filters is added only when its property differs from its
                ' default, so a zero warehouse, dock or load sequence means "any".
                If IDBodega <> 0 Then
                    _CreaCadenaConsulta &= " AND RS.IDBodega = " & IDBodega.ToString
                End If

                If IDAnden <> 0 Then
                    _CreaCadenaConsulta &= " AND RS.IDAnden = " & IDAnden.ToString
                End If

                If EtiquetaMaestra <> Nothing Then
                    _CreaCadenaConsulta &= " AND RS.EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                End If

                If IDEmbarque <> Nothing Then
                    _CreaCadenaConsulta &= " AND RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                End If

                If IDDetalleEmbarque <> Nothing Then
                    _CreaCadenaConsulta &= " AND RS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                End If

                If SecuenciaCarga <> 0 Then
                    ' SecuenciaCarga is the only filter taken from the joined DetalleSalida row
                    ' rather than from RegistroSurtido.
                    _CreaCadenaConsulta = _CreaCadenaConsulta & " AND DS.SecuenciaCarga = " & SecuenciaCarga.ToString
                End If

            Case TipoConsulta.EnProcesoOCargadaConEtiqueta

                ' Every filter in this option is optional; with none set it returns every row that
                ' has a master label, in any state.
                _CreaCadenaConsulta = "SELECT RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida"
                _CreaCadenaConsulta &= " FROM RegistroSurtido AS RS WITH (NOLOCK) INNER JOIN"
                _CreaCadenaConsulta &= " DetalleSalida AS DS WITH (NOLOCK) ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDDetalleSalida = DS.IDDetalleSalida AND "
                _CreaCadenaConsulta &= " RS.IDSubDetalleSalida = DS.IDSubDetalleSalida"
                _CreaCadenaConsulta &= " WHERE RS.EtiquetaMaestra IS NOT NULL "

                ' A zero IDEstadoRegistroSurtido means any state, unlike PorCargarConEtiqueta,
                ' whose state tests are fixed.
                If IDEstadoRegistroSurtido <> 0 Then
                    _CreaCadenaConsulta &= " AND RS.IDEstadoRegistroSurtido = " & IDEstadoRegistroSurtido.ToString
                End If

                If IDBodega <> 0 Then
                    _CreaCadenaConsulta &= " AND RS.IDBodega = " & IDBodega.ToString
                End If

                If IDAnden <> 0 Then
                    _CreaCadenaConsulta &= " AND RS.IDAnden = " & IDAnden.ToString
                End If

                If IDEmbarque <> Nothing Then
                    _CreaCadenaConsulta &= " AND RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                End If

                If IDDetalleEmbarque <> Nothing Then
                    _CreaCadenaConsulta &= " AND RS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                End If

                If EtiquetaMaestra <> Nothing Then
                    _CreaCadenaConsulta &= " AND RS.EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                End If

                If SecuenciaCarga <> 0 Then
                    _CreaCadenaConsulta = _CreaCadenaConsulta & " AND DS.SecuenciaCarga = " & SecuenciaCarga.ToString
                End If

                ' Here the user is a plain AND filter, whereas PorCargarConEtiqueta uses it only
                ' inside the state-6 OR branch.
                If IDUsuario <> Nothing Then
                    _CreaCadenaConsulta &= " AND RS.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                End If

            Case TipoConsulta.EnProcesoUltimoEnSurtir

                ' Needs IDUsuario and EtiquetaMaestra set; the rows are limited to state 6 for
                ' that user and label.
                _CreaCadenaConsulta = "SELECT RS.IDCompania,RS.IDProducto,P.Nombre"
                _CreaCadenaConsulta &= " FROM RegistroSurtido AS RS WITH (NOLOCK) INNER JOIN"
                _CreaCadenaConsulta &= " Producto AS P WITH (NOLOCK) ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto"
                _CreaCadenaConsulta &= " WHERE RS.IDEstadoRegistroSurtido = 6"
                _CreaCadenaConsulta &= " AND RS.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND RS.EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                ' Descending FechaHoraSurtido puts the most recently picked product in the first
                ' row.
                _CreaCadenaConsulta &= " Order By RS.FechaHoraSurtido DESC "

            Case TipoConsulta.TotalProductoEtiqueta

                ' Returns a single row holding the quantity still pending: total picked minus the
                ' sums of the loaded and missing columns as formatted by FtoCampoCantidad. If the
                ' matching rows sum to 15 picked and the two formatted sums come to 4 and 1, the
                ' result is 15 - (4 + 1) = 10. With no matching rows SQL SUM yields NULL, so the
                ' column comes back NULL rather than 0.
                _CreaCadenaConsulta = "SELECT SUM(CantidadSurtida) - (SUM(" & _
                                        FtoCampoCantidad("CantidadCargada") & ") + SUM(" & _
                                        FtoCampoCantidad("CantidadFaltante") & "))  as CantidadSurtida"
                _CreaCadenaConsulta &= " FROM RegistroSurtido(NOLOCK)"
                _CreaCadenaConsulta &= " WHERE IDCompania = " & IDCompania.ToString
                _CreaCadenaConsulta &= " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND IDEstadoRegistroSurtido = 6"
                _CreaCadenaConsulta &= " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"

            Case TipoConsulta.DetalleProductoEtiqueta

                ' Uses the same label, company, product, state-6 and user filters as
                ' TotalProductoEtiqueta, but returns the individual rows instead of their net sum.
                _CreaCadenaConsulta = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
                _CreaCadenaConsulta &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
                _CreaCadenaConsulta &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
                _CreaCadenaConsulta &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
                _CreaCadenaConsulta &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
                _CreaCadenaConsulta &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
                _CreaCadenaConsulta &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
                _CreaCadenaConsulta &= " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete"
                _CreaCadenaConsulta &= " FROM RegistroSurtido(NOLOCK)"
                _CreaCadenaConsulta &= " WHERE EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND IDCompania = " & IDCompania.ToString
                _CreaCadenaConsulta &= " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND IDEstadoRegistroSurtido = 6"
                _CreaCadenaConsulta &= " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"

            ' Returns every row of the shipment detail in any state other than 7; rows whose state
            ' is NULL are excluded as well, because <> is never true against NULL in SQL.
            Case TipoConsulta.SinCargarParaEmbarque

                _CreaCadenaConsulta = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
                _CreaCadenaConsulta &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
                _CreaCadenaConsulta &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
                _CreaCadenaConsulta &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
                _CreaCadenaConsulta &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
                _CreaCadenaConsulta &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
                _CreaCadenaConsulta &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
                _CreaCadenaConsulta &= " CantidadCargada,CantidadFaltante,IDConjunto,NumeroPaquete"
                _CreaCadenaConsulta &= " FROM RegistroSurtido(NOLOCK)"
                _CreaCadenaConsulta &= " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                _CreaCadenaConsulta &= " AND IDEstadoRegistroSurtido <> 7"

            ' Groups the label's rows for one product by output document line and keeps a line
            ' only while its missing quantity is below its picked quantity. For example, picked 10
            ' with missing 4 is kept, missing 10 is dropped, and a line with every missing value
            ' NULL is kept through the IS NULL test.
            Case TipoConsulta.DocumentosParaMermaCarga

                _CreaCadenaConsulta = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
                _CreaCadenaConsulta &= " SUM(CantidadFaltante) as CantidadFaltante, "
                _CreaCadenaConsulta &= " SUM(CantidadSurtida) as CantidadSurtida"
                _CreaCadenaConsulta &= " FROM RegistroSurtido"
                _CreaCadenaConsulta &= " WHERE EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND IDCompania = " & IDCompania.ToString
                _CreaCadenaConsulta &= " AND IDProducto= '" & Replace(IDProducto, "'", "''") & "'"
                _CreaCadenaConsulta &= " GROUP BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
                _CreaCadenaConsulta &= " HAVING (SUM(CantidadFaltante) IS NULL "
                _CreaCadenaConsulta &= " OR SUM(CantidadFaltante) < SUM(CantidadSurtida))"

            Case TipoConsulta.DetallesParaMermaCarga

                ' Its three key filters take the document, line and sub-line values that
                ' DocumentosParaMermaCarga returns, narrowing one such group down to its
                ' individual picking rows and their times.
                _CreaCadenaConsulta = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
                _CreaCadenaConsulta &= " FechaHoraSurtido,CantidadSurtida"
                _CreaCadenaConsulta &= " FROM RegistroSurtido"
                _CreaCadenaConsulta &= " WHERE EtiquetaMaestra = '" & Replace(EtiquetaMaestra, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND IDDetalleSalida = " & IDDetalleSalida.ToString
                _CreaCadenaConsulta &= " AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString

            Case TipoConsulta.PorCargarCargandoCargadaEtiquetaMaestra

                ' Joins each row to its output line, document, destination and state name; the
                ' GROUP BY then reduces the result to one row per label, state, destination and
                ' load sequence for the given shipment detail.
                _CreaCadenaConsulta = " SELECT RS.EtiquetaMaestra, RS.IDEstadoRegistroSurtido, ERS.Nombre AS NombreEstadoRegistroSurtido, DocS.IDDestino, D.Nombre AS NombreDestino, "
                _CreaCadenaConsulta &= " DetS.SecuenciaCarga"
                _CreaCadenaConsulta &= " FROM RegistroSurtido AS RS INNER JOIN"
                _CreaCadenaConsulta &= " DetalleSalida AS DetS ON RS.IDDocumentoSalida = DetS.IDDocumentoSalida AND RS.IDDetalleSalida = DetS.IDDetalleSalida AND "
                _CreaCadenaConsulta &= " RS.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
                _CreaCadenaConsulta &= " DocumentoSalida AS DocS ON DetS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
                _CreaCadenaConsulta &= " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
                _CreaCadenaConsulta &= " EstadoRegistroSurtido AS ERS ON RS.IDEstadoRegistroSurtido = ERS.IDEstadoRegistroSurtido"
                _CreaCadenaConsulta &= " WHERE RS.EtiquetaMaestra IS NOT NULL"
                _CreaCadenaConsulta &= " AND RS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                _CreaCadenaConsulta &= " AND RS.IDDetalleEmbarque =" & IDDetalleEmbarque.ToString
                _CreaCadenaConsulta &= " GROUP BY RS.EtiquetaMaestra,RS.IDEstadoRegistroSurtido,ERS.Nombre,DocS.IDDestino,D.Nombre,DetS.SecuenciaCarga"

                ' The default order by label is used unless both CampoOrdena and TipoOrdena are
                ' set; setting only one of them falls back to the default.
                If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
                    _CreaCadenaConsulta &= " ORDER BY RS.EtiquetaMaestra"
                Else
                    ' CampoOrdena and TipoOrdena are appended as raw SQL, so they must hold a
                    ' valid column expression and a direction such as ASC or DESC.
                    _CreaCadenaConsulta = _CreaCadenaConsulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
                End If

            Case TipoConsulta.PorCargarCargandoCargadaUnaEtiquetaMaestra
                ' This is the only option that consumes cadOuter; every builder below works from
                ' the instance properties alone.
                _CreaCadenaConsulta = _CreaCadenaPorCargarCargandoCargadaUnaEtiquetaMaestra(cadOuter)

            Case TipoConsulta.PorUbicarEnAnden
                _CreaCadenaConsulta = _CreaCadenaPorUbicarEnAnden()

            Case TipoConsulta.DetalleTarMtrasEsperaDeCarga
                _CreaCadenaConsulta = _CreaCadenaDetalleTarMtrasEsperaDeCarga()

            Case TipoConsulta.DetalleTarMtrasCargadas
                _CreaCadenaConsulta = _CreaCadenaDetalleTarMtrasCargadas()

            Case TipoConsulta.DetalleAndenesEsperaDeCarga
                _CreaCadenaConsulta = _CreaCadenaDetalleAndenesEsperaDeCarga()

            Case TipoConsulta.DetalleAndenesCargadas
                _CreaCadenaConsulta = _CreaCadenaDetalleAndenesCargadas()

            Case TipoConsulta.RegistroDeSurtido
                _CreaCadenaConsulta = _CreaCadenaRegistroDeSurtido()

            Case TipoConsulta.TodoDeDetalleEmbarque
                _CreaCadenaConsulta = _CreaCadenaTodoDeDetalleEmbarque()

            Case TipoConsulta.EnUbicacionParaUbicarEnAnden
                _CreaCadenaConsulta = _CreaCadenaEnUbicacionParaUbicarEnAnden()

            Case TipoConsulta.DatosProductoPorProcesarUbicarAnden
                _CreaCadenaConsulta = _CreaCadenaDatosProductoPorProcesarUbicarAnden()

            Case TipoConsulta.RegistrosDePaquetePorUbicar
                _CreaCadenaConsulta = _CreaCadenaRegistrosDePaquetePorUbicar()

            Case TipoConsulta.AndenesEnDondeUbicar
                _CreaCadenaConsulta = _CreaCadenaAndenesEnDondeUbicar()

            Case TipoConsulta.ProductosPorUbicar
                _CreaCadenaConsulta = _CreaCadenaProductosPorUbicar()

            Case TipoConsulta.AgrupaSubPaquetesEntrega
                _CreaCadenaConsulta = _CreaCadenaAgrupaSubPaquetesEntrega()

            Case TipoConsulta.ConjuntosDeSubpaqueteParaUbicar
                _CreaCadenaConsulta = _CreaCadenaConjuntosDeSubpaqueteParaUbicar()

            Case TipoConsulta.EmbarquesDeSubpaqueteParaUbicar
                _CreaCadenaConsulta = _CreaCadenaEmbarquesDeSubpaqueteParaUbicar()

            Case TipoConsulta.SecuenciasDeCargaParaEtiqueta
                _CreaCadenaConsulta = _CreaCadenaSecuenciasDeCargaParaEtiqueta()

            Case TipoConsulta.DetalleSubPaqueteAUbicar
                _CreaCadenaConsulta = _CreaCadenaDetalleSubPaqueteAUbicar()

            Case TipoConsulta.DetalleProductoEtiquetaSinApartar
                _CreaCadenaConsulta = _CreaCadenaDetalleProductoEtiquetaSinApartar()

            Case TipoConsulta.TotalProductoEtiquetaPorCargar
                _CreaCadenaConsulta = CreaCadenaTotalProductoEtiquetaPorCargar()

            Case TipoConsulta.EtiquetasConRegistrosPorCargar
                _CreaCadenaConsulta = CreaCadenaEtiquetasConRegistrosPorCargar()

            Case TipoConsulta.ProductosPorCargarParaEtiqueta
                _CreaCadenaConsulta = CreaCadenaProductosPorCargarParaEtiqueta()

            Case TipoConsulta.DetalleProductoPorCargarParaEtiqueta
                _CreaCadenaConsulta = CreaCadenaDetalleProductoPorCargarParaEtiqueta()

            Case TipoConsulta.DatosGralesEtiqueta

                _CreaCadenaConsulta = CreaCadenaDatosGralesEtiqueta()

            Case TipoConsulta.DatosCamionRemision

                _CreaCadenaConsulta = CreaCadenaDatosCamionRemision()

            Case TipoConsulta.DatosEmbarqueRemision

                _CreaCadenaConsulta = CreaCadenaDatosEmbarqueRemision()

            Case TipoConsulta.DatosPorGenerarEtiquetaDeEmpaque
                _CreaCadenaConsulta = _CreaCadenaDatosPorGenerarEtiquetaDeEmpaque()

            Case TipoConsulta.CuentaEnEmpaque
                _CreaCadenaConsulta = _CreaCadenaCuentaEnEmpaque()

        End Select

    End Function
    ''' <summary>
    ''' Runs the query for OpcionConsulta and returns the DataSet, with its table named
    ''' RegistroSurtido.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        ' TipoDB returns a plain Object, so SeleccionaDB, Err and ErrorStr are resolved by late
        ' binding, which Option Strict Off allows.
        Dim _DB As Object = TipoDB("strConnSQL")
        ' CadenaOuter is evaluated on every call, even though only one option uses the text it
        ' returns.
        Dim _Cadena As String = CadenaOuter()

        Dim _CadenaConsulta = _CreaCadenaConsulta(OpcionConsulta, _Cadena)
        Dim _Resultado As DataSet

        ' Passing Comando makes the select run on the command that carries the caller's open
        ' transaction; without it the read would not be part of that transaction.
        If _EsTransaccion Then
            ' * Si se maneja TRANSACCIONES entonces
            _Resultado = _DB.SeleccionaDB(_CadenaConsulta, _
                                    "RegistroSurtido", Comando)
        Else
            ' * Si NO se maneja TRANSACCIONES entonces
            _Resultado = _DB.SeleccionaDB(_CadenaConsulta, _
                                    "RegistroSurtido")
        End If
        ' --- Valores de retorno
        _Err = _DB.Err
        ' The result is returned whatever the outcome, so callers detect a failed select through
        ' _Err and _ErrorStr rather than through an exception from this method.
        _ErrorStr = _DB.ErrorStr
        Return _Resultado
    End Function

    ''' <summary>
    ''' Reads the rows matching the full key: document, line, sub-line and picking time. One output
    ''' line can have several picking rows, and only the timestamp tells them apart.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim _DB As Object = TipoDB("strConnSQL")

        Dim _CadenaConsulta As String = _
                "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        _CadenaConsulta &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
        _CadenaConsulta &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
        _CadenaConsulta &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
        _CadenaConsulta &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
        _CadenaConsulta &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
        _CadenaConsulta &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
        _CadenaConsulta &= " CantidadCargada,CantidadFaltante,IDConjunto,NumeroPaquete"
        _CadenaConsulta &= " FROM RegistroSurtido(NOLOCK)"
        _CadenaConsulta &= " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        _CadenaConsulta &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
        _CadenaConsulta &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString
        ' FormateaFechaHora's result is appended with no quotes added here, so it must return a
        ' complete SQL date/time literal, and the match is exact to whatever precision that
        ' literal carries.
        _CadenaConsulta &= "   AND FechaHoraSurtido = " & FormateaFechaHora(FechaHoraSurtido)

        Dim _Resultado As DataSet

        If _EsTransaccion Then
            ' * Si se maneja TRANSACCIONES entonces
            _Resultado = _DB.SeleccionaDB(_CadenaConsulta, _
                                    "RegistroSurtido", Comando)
        Else
            ' * Si NO se maneja TRANSACCIONES entonces
            _Resultado = _DB.SeleccionaDB(_CadenaConsulta, _
                                    "RegistroSurtido")
        End If
        ' --- Valores de retorno
        _Err = _DB.Err
        _ErrorStr = _DB.ErrorStr
        Return _Resultado
    End Function

    ''' <summary>
    ''' Has no WHERE clause, so it returns every RegistroSurtido row; with a large table the whole
    ''' table is loaded into the DataSet.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim _DB As Object = TipoDB("strConnSQL")

        Dim _CadenaConsulta As String = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        _CadenaConsulta &= " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
        _CadenaConsulta &= " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
        _CadenaConsulta &= " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
        _CadenaConsulta &= " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
        _CadenaConsulta &= " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
        _CadenaConsulta &= " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
        _CadenaConsulta &= " CantidadCargada,CantidadFaltante,IDConjunto,NumeroPaquete"
        _CadenaConsulta &= " FROM RegistroSurtido"

        ' Follows the same rule as PorCargarCargandoCargadaEtiquetaMaestra: both sort properties
        ' must be set, otherwise the rows are ordered by the full key.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            _CadenaConsulta &= " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,FechaHoraSurtido"
        Else
            _CadenaConsulta = _CadenaConsulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim _Resultado As DataSet

        If _EsTransaccion Then
            ' * Si se maneja TRANSACCIONES entonces
            _Resultado = _DB.SeleccionaDB(_CadenaConsulta, _
                                    "RegistroSurtido", Comando)
        Else
            ' * Si NO se maneja TRANSACCIONES entonces
            _Resultado = _DB.SeleccionaDB(_CadenaConsulta, _
                                    "RegistroSurtido")
        End If
        ' --- Valores de retorno
        _Err = _DB.Err
        ' As in _Selecciona, errors are reported only through _Err and _ErrorStr, and the DataSet
        ' is returned either way.
        _ErrorStr = _DB.ErrorStr
        Return _Resultado
    End Function

#End Region

End Class
