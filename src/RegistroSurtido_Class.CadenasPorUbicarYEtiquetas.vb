' Builds the SQL SELECT text that the RegistroSurtido entity runs to move picking records through
' dock placement, sub-package delivery, label loading and delivery-note printing. Every builder
' reads its filter values from the instance's own properties (user, warehouse, location, company,
' product, label, package and sub-package numbers, shipment keys), so those properties must be set
' before a string is requested. String values are inlined as quoted literals with single quotes
' doubled, and numeric ones through ToString. Most queries pin RegistroSurtido to one
' IDEstadoRegistroSurtido code. Two builders share _FormatoOrdena to turn CampoOrdena and
' TipoOrdena into an ORDER BY clause.
Imports System.Data.SqlClient
Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class


#Region "Cadenas SQL"

  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaEnUbicacionParaUbicarEnAnden()'
  '* Registros en el estado final de envio a anden
  '********************************************************************************************************************************
  Private Function _CreaCadenaEnUbicacionParaUbicarEnAnden() As String
    ' Returns state-8 records with their keys, pick time, company, product and quantity; each
    ' optional filter below is appended with AND, so the base WHERE must be written first.
    Dim Cadena As String

    Cadena = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
    Cadena = Cadena & " FechaHoraSurtido,IDCompania,IDProducto,"
    Cadena = Cadena & " CantidadSurtida"
    Cadena = Cadena & " FROM RegistroSurtido"
    Cadena = Cadena & " WHERE IDEstadoRegistroSurtido = 8"

    ' A zero IDUbicacionActual drops both the warehouse and the location conditions, so records
    ' are tied to IDBodega only through the company subquery at the end; with location 0 and no
    ' label or product, every state-8 record of a company the user holds in IDBodega qualifies,
    ' whatever warehouse it sits in.
    If Me.IDUbicacionActual <> CLng(0) Then
      Cadena = Cadena & " AND IDBodega = " & Me.IDBodega.ToString
      Cadena = Cadena & " AND iDUbicacionActual = " & Me.IDUbicacionActual.ToString
    End If

    ' VB compares a String with Nothing as with an empty string, so both an unset and an empty
    ' EtiquetaMaestra skip the label filter; doubling single quotes keeps the value inside its SQL
    ' literal.
    If Me.EtiquetaMaestra <> Nothing Then
      Cadena = Cadena & " AND EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'"
    End If

    ' The product filter needs both parts set: a product with company 0, or a company with no
    ' product, adds no condition at all.
    If Me.IDProducto <> Nothing And Me.IDCompania <> CLng(0) Then
      Cadena = Cadena & " AND  IDCompania = " & Me.IDCompania.ToString()
      Cadena = Cadena & " AND  IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
    End If

    ' Always applied: limits results to companies assigned to IDUsuario in IDBodega through
    ' UsuarioBodegaCompania, so a user with no rows there for that warehouse gets no records.
    Cadena = Cadena & " AND IDCompania in (Select IDCompania "
    Cadena = Cadena & " FROM UsuarioBodegaCompania"
    Cadena = Cadena & " WHERE IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    Cadena = Cadena & " AND IDBodega = " & Me.IDBodega.ToString() & ")"
    Return Cadena

  End Function

  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaDatosProductoPorProcesarUbicarAnden()'
  '* Registros por procesar de ubicar en andenes
  '********************************************************************************************************************************
  Private Function _CreaCadenaDatosProductoPorProcesarUbicarAnden()
    ' Returns the text by assigning it to the function name, which VB hands back like a Return
    ' statement; no As clause is declared, so callers receive it typed as Object.
    Dim Cadena As String

    Cadena = " SELECT  RS.IDBodega, RS.IDCompania, RS.IDProducto, RS.IDEstadoCalidad, RS.IDTipoContenedor, RS.IDTipoLote, RS.Lote, RS.UnidadXCaja, RS.CajaXConjunto, "
    Cadena = Cadena & " C.UnidadXCaja AS UnidadXCajaConjunto, RS.NumeroPaquete, SUM(RS.CantidadSurtida) AS CantidadSurtida, RS.IDDocumentoSalida, D.IDDestino, "
    Cadena = Cadena & " D.Nombre AS NombreDestino"
    Cadena = Cadena & " FROM RegistroSurtido AS RS WITH (NOLOCK) INNER JOIN"
    Cadena = Cadena & " Conjunto AS C WITH (NOLOCK) ON RS.IDConjunto = C.IDConjunto INNER JOIN"
    Cadena = Cadena & " DocumentoSalida AS DS WITH (NOLOCK) ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDCompania = DS.IDCompania AND "
    Cadena = Cadena & " RS.IDBodega = DS.IDBodega INNER JOIN"
    Cadena = Cadena & " Destino AS D WITH (NOLOCK) ON DS.IDDestino = D.IDDestino"
    ' Sums state-10 quantities for one user, warehouse, location, company and product, bringing
    ' the set's box size and the document's destination through the joins; the NOLOCK hints read
    ' the tables without waiting on shared locks.
    Cadena = Cadena & " WHERE RS.IDEstadoRegistroSurtido = 10"

    Cadena = Cadena & " AND RS.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    Cadena = Cadena & " AND RS.IDBodega = " & Me.IDBodega.ToString
    Cadena = Cadena & " AND RS.IDUbicacionActual = " & Me.IDUbicacionActual.ToString
    Cadena = Cadena & " AND RS.IDCompania = " & Me.IDCompania.ToString
    Cadena = Cadena & " AND RS.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
    ' A NumeroPaquete of 0 covers every package; any other value restricts to that package, unlike
    ' _CreaCadenaRegistrosDePaquetePorUbicar, where the package condition is always applied.
    If Me.NumeroPaquete <> 0 Then
      Cadena = Cadena & " AND RS.NumeroPaquete = " & Me.NumeroPaquete.ToString
    End If

    ' Each distinct combination of quality state, container, lot, packing, package, document and
    ' destination becomes its own row, so one product can return several rows; for example, 5 and
    ' 7 units of the same lot for two documents give rows of 5 and 7 rather than one of 12.
    Cadena = Cadena & " GROUP BY RS.IDBodega,RS.IDCompania,RS.IDProducto,RS.IDEstadoCalidad,RS.IDTipoContenedor,"
    Cadena = Cadena & " RS.IDTipoLote,RS.Lote,RS.UnidadXCaja,RS.CajaXConjunto, C.UnidadXCaja,NumeroPaquete,RS.IDDocumentoSalida,D.IDDestino,D.Nombre"

    ' The sort stops at the package number, so rows that differ only by document or destination
    ' have no defined order between them.
    Cadena = Cadena & " ORDER BY RS.IDBodega,RS.IDCompania,RS.IDProducto,RS.IDEstadoCalidad,RS.IDTipoContenedor,"
    Cadena = Cadena & " RS.IDTipoLote,RS.Lote,RS.UnidadXCaja,RS.CajaXConjunto, C.UnidadXCaja,NumeroPaquete"
    _CreaCadenaDatosProductoPorProcesarUbicarAnden = Cadena

  End Function


  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaRegistrosDePaquetePorUbicar()'
  '* Registros de embarques de un paquete que puden ser pre-ubicados
  '********************************************************************************************************************************
  Private Function _CreaCadenaRegistrosDePaquetePorUbicar() As String
    ' Uses the same user, warehouse, location, company and product filters as
    ' _CreaCadenaDatosProductoPorProcesarUbicarAnden, plus a package number that is always
    ' applied, so a NumeroPaquete of 0 matches only records whose package is 0.
    Dim Cadena As String

    Cadena = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
    Cadena = Cadena & " FechaHoraSurtido,CantidadSurtida"
    Cadena = Cadena & " FROM RegistroSurtido"
    Cadena = Cadena & " WHERE IDEstadoRegistroSurtido = 10"

    Cadena = Cadena & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    Cadena = Cadena & " AND IDBodega = " & Me.IDBodega.ToString
    Cadena = Cadena & " AND IDUbicacionActual = " & Me.IDUbicacionActual.ToString
    Cadena = Cadena & " AND IDCompania = " & Me.IDCompania.ToString
    Cadena = Cadena & " AND IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
    Cadena = Cadena & " AND NumeroPaquete = " & Me.NumeroPaquete.ToString

    ' IDDocumentoSalida is optional: Nothing or an empty string keeps the records of every
    ' document.
    If Me.IDDocumentoSalida <> Nothing Then
      Cadena = Cadena & " AND IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
    End If

    ' Oldest pick comes first, ordered by FechaHoraSurtido.
    Cadena = Cadena & " ORDER BY FechaHoraSurtido ASC"
    Return Cadena

  End Function

  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaAndenesEnDondeUbicar()'
  '* Registros de salida de un usuario que se pueden ubicar (en andenes)
  '********************************************************************************************************************************
  Private Function _CreaCadenaAndenesEnDondeUbicar() As String
    ' Cadena starts as Nothing, which the += string concatenation treats as empty, so the first
    ' piece becomes the start of the text.
    Dim Cadena As String
    Cadena += " SELECT A.Nombre AS NombreAnden, RS.IDAnden, RS.IDUbicacionDestino, DTS.EtiquetaMaestra"
    Cadena += " FROM RegistroSurtido AS RS INNER JOIN"
    Cadena += " Anden AS A ON RS.IDBodega = A.IDBodega AND RS.IDAnden = A.IDAnden INNER JOIN"
    Cadena += " DetalleSalida AS DS ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDDetalleSalida = DS.IDDetalleSalida AND "
    Cadena += " RS.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
    ' The master label returned comes from DetalleTareaSurtido, reached through the output
    ' detail's shipment, shipment detail and load sequence, not from RegistroSurtido's own
    ' EtiquetaMaestra column.
    Cadena += " DetalleTareaSurtido AS DTS ON DS.IDEmbarque = DTS.IDEmbarque AND DS.IDDetalleEmbarque = DTS.IDDetalleEmbarque AND "
    Cadena += " DS.SecuenciaCarga = DTS.SecuenciaCarga"
    Cadena += " WHERE RS.IDEstadoRegistroSurtido = 9"
    Cadena += " AND RS.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    ' Grouping yields one row per dock, destination location and master label among the user's
    ' state-9 records; no warehouse filter is applied in this query.
    Cadena += " GROUP BY A.Nombre,RS.IDAnden,RS.IDUbicacionDestino,DTS.EtiquetaMaestra"
    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaProductosPorUbicar()'
  '* Productos por ubicar de un usuario
  '********************************************************************************************************************************
  Private Function _CreaCadenaProductosPorUbicar() As String
    ' Lists each product (name, code, company) the user holds in state 9; the GROUP BY acts as a
    ' DISTINCT, since nothing is aggregated.
    Dim Cadena As String
    Cadena = " SELECT P.nombre,RS.IDProducto,RS.IDcompania"

    Cadena = Cadena & " FROM RegistroSurtido AS RS INNER JOIN Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto"
    Cadena = Cadena & " WHERE RS.IDEstadoRegistroSurtido = 9"
    Cadena = Cadena & " AND RS.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    Cadena = Cadena & " GROUP BY P.nombre,RS.IDProducto,RS.IDcompania"

    Return Cadena
  End Function


  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaAgrupaSubPaquetesEntrega()'
  '* Sub paquetes por entregar a anden
  '********************************************************************************************************************************
  Private Function _CreaCadenaAgrupaSubPaquetesEntrega()
    Dim Cadena As String
    ' Builds a display key from product, dock and product name; STR pads the dock number to a
    ' fixed width, hence the LTRIM/RTRIM, so product 'A1' at dock 3 named 'Caja' gives 'A1-3
    ' Caja'.
    Cadena = " SELECT  RS.IDProducto + '-' + LTRIM(RTRIM(STR(RS.IDAnden))) + ' ' + P.Nombre AS 'Producto-Anden', RS.IDCompania, RS.IDProducto, P.Nombre AS NombreProducto, "
    Cadena = Cadena & " RS.IDBodega, RS.IDAnden, A.Nombre AS NombreAnden, RS.IDUbicacionDestino, RS.IDEstadoCalidad, RS.IDTipoContenedor, RS.IDTipoLote, RS.Lote, "
    Cadena = Cadena & " RS.UnidadXCaja, RS.CajaXConjunto, RS.NumeroSubpaquete, DS.SecuenciaCarga, RS.IDEmbarque, RS.IDDetalleEmbarque, C.UnidadXCaja AS 'Pzas por caja', "
    ' Splits the summed quantity into whole boxes and loose pieces using the set's UnidadXCaja: 53
    ' units at 12 per box give FLOOR(53/12) = 4 boxes and 53 - 4*12 = 5 pieces, while
    ' CantidadAUbicar stays 53.
    Cadena = Cadena & " FLOOR(SUM(RS.CantidadSurtida) / C.UnidadXCaja) AS 'No. Cajas', SUM(RS.CantidadSurtida) - FLOOR(SUM(RS.CantidadSurtida) / C.UnidadXCaja) "
    Cadena = Cadena & " * C.UnidadXCaja AS Pzas, SUM(RS.CantidadSurtida) AS CantidadAUbicar"
    Cadena = Cadena & " FROM RegistroSurtido AS RS INNER JOIN"
    Cadena = Cadena & " Conjunto AS C ON RS.IDConjunto = C.IDConjunto INNER JOIN"
    Cadena = Cadena & " Anden AS A ON RS.IDBodega = A.IDBodega AND RS.IDAnden = A.IDAnden INNER JOIN"
    Cadena = Cadena & " Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto INNER JOIN"
    Cadena = Cadena & " DetalleSalida AS DS ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDDetalleSalida = DS.IDDetalleSalida AND "
    Cadena = Cadena & " RS.IDSubDetalleSalida = DS.IDSubDetalleSalida"
    Cadena = Cadena & " WHERE RS.IDEstadoRegistroSurtido = 9"
    Cadena = Cadena & " AND RS.IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    ' A NumeroSubpaquete of 0 lists every state-9 sub-package of the user; any other value
    ' restricts to that sub-package.
    If Me.NumeroSubpaquete <> 0 Then
      Cadena = Cadena & " AND RS.NumeroSubpaquete = " & Me.NumeroSubpaquete.ToString
    End If
    ' The grouping includes sub-package, load sequence and shipment keys, so each delivery unit
    ' per product and dock keeps its own row and its own box and piece split.
    Cadena = Cadena & " GROUP BY RS.IDCompania,RS.IDProducto,P.Nombre,"
    Cadena = Cadena & " RS.IDBodega,RS.IDAnden,A.Nombre,RS.IDUbicacionDestino,"
    Cadena = Cadena & " RS.IDEstadoCalidad,RS.IDTipoContenedor,"
    Cadena = Cadena & " RS.IDTipoLote,RS.Lote,RS.UnidadXCaja,RS.CajaXConjunto,C.UnidadXCaja,"
    Cadena = Cadena & " RS.NumeroSubpaquete,DS.SecuenciaCarga,RS.IDEmbarque,RS.IDDetalleEmbarque"
    ' Sorting by company, product, warehouse and dock keeps all rows of a product together.
    Cadena = Cadena & " ORDER BY RS.IDCompania,RS.IDProducto,RS.IDBodega,RS.IDAnden"
    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaConjuntosDeSubpaqueteParaUbicar()'
  '* Identifica los Conjuntos que tiene un Subpaquete
  '********************************************************************************************************************************
  Private Function _CreaCadenaConjuntosDeSubpaqueteParaUbicar()
    ' Totals the state-9 quantity per output detail and set for one sub-package of the user; the
    ' sub-package number is always applied, so 0 matches only sub-package 0.
    Dim Cadena As String

    Cadena = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDConjunto, SUM(CantidadSurtida) as CantidadSurtida"
    Cadena = Cadena & " FROM RegistroSurtido"
    Cadena = Cadena & " WHERE IDEstadoRegistroSurtido = 9"
    Cadena = Cadena & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    Cadena = Cadena & " AND NumeroSubpaquete = " & Me.NumeroSubpaquete.ToString
    Cadena = Cadena & " GROUP BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDConjunto"

    Return Cadena
  End Function


  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaEmbarquesDeSubpaqueteParaUbicar()'
  '* Identifica los embarques que contiene un sub-paquete
  '********************************************************************************************************************************
  Private Function _CreaCadenaEmbarquesDeSubpaqueteParaUbicar()
    ' Returns each shipment and shipment-detail pair found in the user's state-9 records of one
    ' sub-package, once per pair because of the GROUP BY.
    Dim Cadena As String
    Cadena = " SELECT IDEmbarque,IDDetalleEmbarque"
    Cadena = Cadena & " FROM RegistroSurtido"
    Cadena = Cadena & " WHERE IDEstadoRegistroSurtido = 9"
    Cadena = Cadena & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    Cadena = Cadena & " AND NumeroSubpaquete = " & Me.NumeroSubpaquete.ToString
    Cadena = Cadena & " GROUP BY IDEmbarque,IDDetalleEmbarque"
    Return Cadena
  End Function


  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaSecuenciasDeCargaParaEtiqueta()'
  '* SEcuencias de carga que tiene una etiqueta (se repite la misma etiqueta para diferente destino)
  '********************************************************************************************************************************
  Private Function _CreaCadenaSecuenciasDeCargaParaEtiqueta()
    ' Finds every shipment, shipment detail and load sequence under a master label at one
    ' warehouse and dock, with no state or user filter, reading through NOLOCK.
    Dim Cadena As String
    Cadena = " SELECT RS.IDEmbarque, RS.IDDetalleEmbarque,DS.SecuenciaCarga"
    Cadena = Cadena & " FROM RegistroSurtido AS RS WITH (NOLOCK) INNER JOIN"
    Cadena = Cadena & " DetalleSalida AS DS WITH (NOLOCK) ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDDetalleSalida = DS.IDDetalleSalida AND "
    Cadena = Cadena & " RS.IDSubDetalleSalida = DS.IDSubDetalleSalida"
    Cadena = Cadena & " WHERE RS.IDBodega = " & Me.IDBodega.ToString
    Cadena = Cadena & " AND   RS.IDAnden = " & Me.IDAnden.ToString
    Cadena = Cadena & " AND   RS.EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'"
    Cadena = Cadena & " GROUP BY  RS.IDEmbarque, RS.IDDetalleEmbarque,DS.SecuenciaCarga"
    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaDetalleSubPaqueteAUbicar()'
  '* Identifica los registros de Surtido que contiene un Subpaquete
  '********************************************************************************************************************************
  Private Function _CreaCadenaDetalleSubPaqueteAUbicar()
    ' Full state-9 rows for one sub-package of the user: the same selection as
    ' _CreaCadenaConjuntosDeSubpaqueteParaUbicar, but ungrouped and with NumeroSubPaquete among
    ' the columns.
    Dim Cadena As String

    Cadena = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
    Cadena = Cadena & " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
    Cadena = Cadena & " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"

    Cadena = Cadena & " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
    Cadena = Cadena & " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
    Cadena = Cadena & " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
    Cadena = Cadena & " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
    Cadena = Cadena & " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete,NumeroSubPaquete"
    Cadena = Cadena & " FROM RegistroSurtido"
    Cadena = Cadena & " WHERE IDEstadoRegistroSurtido = 9"
    Cadena = Cadena & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
    Cadena = Cadena & " AND NumeroSubpaquete = " & Me.NumeroSubpaquete.ToString
    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaDetalleProductoEtiquetaSinApartar()'
  '* Identifica los registros que existen en una etiqueta y que aun no han sido apartados
  '********************************************************************************************************************************
  Private Function _CreaCadenaDetalleProductoEtiquetaSinApartar()
    ' Uses the same column list as CreaCadenaDetalleProductoPorCargarParaEtiqueta, which does not
    ' include NumeroSubPaquete.
    Dim Cadena As String

    Cadena = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
    Cadena = Cadena & " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
    Cadena = Cadena & " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"

    Cadena = Cadena & " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
    Cadena = Cadena & " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
    Cadena = Cadena & " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
    Cadena = Cadena & " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
    Cadena = Cadena & " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete"
    Cadena = Cadena & " FROM RegistroSurtido"

    ' The master label condition is mandatory; company and product are added only when both are
    ' set, otherwise every product under the label qualifies.
    Cadena = Cadena & " WHERE EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'"
    If Me.IDCompania <> CLng(0) And Me.IDProducto <> Nothing Then
      Cadena = Cadena & " AND IDCompania = " & Me.IDCompania.ToString
      Cadena = Cadena & " AND IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
    End If
    Cadena = Cadena & " AND IDEstadoRegistroSurtido = 5"
    ' Only state-5 records that have no IDUsuario recorded yet qualify.
    Cadena = Cadena & " AND IDUsuario IS NULL"
    ' Keeps only records with quantity left, meaning CantidadSurtida is greater than loaded plus
    ' missing, with both fields passed through FtoCampoCantidad; for example 10 picked, 6 loaded
    ' and 4 missing leaves 0, and the record is excluded.
    Cadena = Cadena & " AND (CantidadSurtida - (" & FtoCampoCantidad("CantidadCargada") & " + " _
                    & FtoCampoCantidad("CantidadFaltante") & ")) > 0"

    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL 'CreaCadenaTotalProductoEtiquetaPorCargar()'
  '* Identifica los productos y cantidad por cargar en una etiqueta
  '********************************************************************************************************************************

  Private Function CreaCadenaTotalProductoEtiquetaPorCargar()
    Dim Cadena As String

    ' ISNULL turns missing quantities into 0 before subtracting, so 10 picked, 4 loaded and a null
    ' missing amount contribute 6; the SUM adds that remainder over every state-5 record of the
    ' product under the label.
    Cadena = "SELECT RS.IDProducto, P.Nombre AS NombreProducto, SUM(ISNULL(RS.CantidadSurtida, 0) - (ISNULL(RS.CantidadCargada, 0) + ISNULL(RS.CantidadFaltante, 0))) "
    Cadena = Cadena & " AS CantidadSurtida"
    Cadena = Cadena & " FROM RegistroSurtido AS RS INNER JOIN Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto"
    Cadena = Cadena & " WHERE RS.IDCompania = " & Me.IDCompania.ToString
    Cadena = Cadena & " AND RS.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"

    Cadena = Cadena & " AND RS.EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'"
    Cadena = Cadena & " AND RS.IDEstadoRegistroSurtido = 5"


    Cadena = Cadena & " GROUP BY RS.IDProducto, P.Nombre"
    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL 'CreaCadenaEtiquetasConRegistrosPorCargar()'
  '* Identifica los que conjuntos que tiene productos por cargar para un embarque determinado
  '********************************************************************************************************************************
  Private Function CreaCadenaEtiquetasConRegistrosPorCargar()
    Dim Cadena As String


    ' Lists the master labels of one shipment detail whose records are in state 5 or 6, with the
    ' state name, destination and load sequence; a label with records in both states returns one
    ' row per state.
    Cadena = " SELECT RS.EtiquetaMaestra, RS.IDEstadoRegistroSurtido, ERS.Nombre AS NombreEstadoRegistroSurtido, DocS.IDDestino, D.Nombre AS NombreDestino, "
    Cadena = Cadena & " DetS.SecuenciaCarga"
    Cadena = Cadena & " FROM RegistroSurtido AS RS INNER JOIN"
    Cadena = Cadena & " DetalleSalida AS DetS ON RS.IDDocumentoSalida = DetS.IDDocumentoSalida AND RS.IDDetalleSalida = DetS.IDDetalleSalida AND "
    Cadena = Cadena & " RS.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
    Cadena = Cadena & " DocumentoSalida AS DocS ON DetS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
    Cadena = Cadena & " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
    Cadena = Cadena & " EstadoRegistroSurtido AS ERS ON RS.IDEstadoRegistroSurtido = ERS.IDEstadoRegistroSurtido"
    ' Records with no master label are excluded, so a label with no value never appears in the
    ' list.
    Cadena = Cadena & " WHERE RS.EtiquetaMaestra IS NOT NULL "
    Cadena = Cadena & " AND RS.IDEstadoRegistroSurtido in (5,6) "
    Cadena = Cadena & " AND RS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
    Cadena = Cadena & " AND RS.IDDetalleEmbarque =" & Me.IDDetalleEmbarque.ToString
    Cadena = Cadena & " GROUP BY RS.EtiquetaMaestra,RS.IDEstadoRegistroSurtido,ERS.Nombre,DocS.IDDestino,D.Nombre,DetS.SecuenciaCarga"

    ' Because VB treats Nothing and an empty string alike, the default label order is used
    ' whenever either sort property is unset or empty; a custom order needs both.
    If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
      Cadena = Cadena & " ORDER BY RS.EtiquetaMaestra"
    Else
      Cadena = Cadena & " ORDER BY " & _FormatoOrdena()
    End If

    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL 'CreaCadenaProductosPorCargarParaEtiqueta()'
  '* Productos y cantidades por cargar en una etiqueta
  '********************************************************************************************************************************
  Private Function CreaCadenaProductosPorCargarParaEtiqueta()
    Dim Cadena As String

    ' Per product, totals the picked and loaded quantities of every state-5 record under the
    ' label, with a null loaded amount counted as 0; the picked sum has no ISNULL, so SUM simply
    ' skips nulls there.
    Cadena = " SELECT  RS.IDCompania, RS.IDProducto, P.Nombre AS NombreProducto, SUM(RS.CantidadSurtida) AS CantidadSurtida, SUM(ISNULL(RS.CantidadCargada, 0)) "
    Cadena = Cadena & " AS CantidadCargada"
    Cadena = Cadena & " FROM RegistroSurtido AS RS INNER JOIN Producto AS P ON RS.IDCompania = P.IDCompania AND RS.IDProducto = P.IDProducto"
    Cadena = Cadena & " WHERE RS.IDCompania = RS.IDCompania"
    Cadena = Cadena & " AND RS.EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'"
    Cadena = Cadena & " AND RS.IDEstadoRegistroSurtido = 5"


    Cadena = Cadena & " GROUP BY RS.IDCompania,RS.IDProducto,P.Nombre"
    ' Same rule as the label list: product order unless both CampoOrdena and TipoOrdena are set.
    If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
      Cadena = Cadena & " ORDER BY RS.IDProducto"
    Else
      Cadena = Cadena & " ORDER BY " & _FormatoOrdena()
    End If

    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Funcion '_FormatoOrdena()'
  '* Campo (delimitado) y direccion de ordenamiento
  '********************************************************************************************************************************
  Private Function _FormatoOrdena() As String
    ' Both sort properties must be non-Nothing here, which both callers check first. Each dotted
    ' part is trimmed, wrapped in brackets and has any ] doubled, so it is read as an identifier:
    ' 'RS.EtiquetaMaestra' becomes [RS].[EtiquetaMaestra].
    Dim Partes() As String = Me.CampoOrdena.Trim().Split("."c)
    For i As Integer = 0 To Partes.Length - 1
      Partes(i) = "[" & Partes(i).Trim().Replace("]", "]]") & "]"
    Next
    ' Only DESC in any letter case, after trimming, gives DESC; ' desc ' yields DESC, while 'down'
    ' or any other text yields ASC, so 'RS.EtiquetaMaestra' with 'desc' ends as
    ' '[RS].[EtiquetaMaestra] DESC'.
    Dim Direccion As String = If(String.Equals(Me.TipoOrdena.Trim(), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
    Return String.Join(".", Partes) & " " & Direccion
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL 'CreaCadenaDetalleProductoPorCargarParaEtiqueta()'
  '* Detalle de los productos por cargar
  '********************************************************************************************************************************
  Private Function CreaCadenaDetalleProductoPorCargarParaEtiqueta()
    Dim Cadena As String

    ' Returns all state-5 records of one company and product under the label, every condition
    ' mandatory, unlike _CreaCadenaDetalleProductoEtiquetaSinApartar, which also requires no user
    ' and quantity left.
    Cadena = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
    Cadena = Cadena & " FechaHoraSurtido,IDCompania,IDProducto,IDUsuario,IDEquipo,"
    Cadena = Cadena & " IDEmbarque,IDDetalleEmbarque,IDBodega,IDUbicacionActual,"
    Cadena = Cadena & " CantidadSurtida,IDEstadoRegistroSurtido,EtiquetaMaestra,"
    Cadena = Cadena & " EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad,"
    Cadena = Cadena & " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
    Cadena = Cadena & " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden,"
    Cadena = Cadena & " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete"
    Cadena = Cadena & " FROM RegistroSurtido"
    Cadena = Cadena & " WHERE EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'"
    Cadena = Cadena & " AND IDCompania = " & Me.IDCompania.ToString
    Cadena = Cadena & " AND IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
    Cadena = Cadena & " AND IDEstadoRegistroSurtido = 5"

    Return Cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL 'CreaCadenaDatosCamionRemision'
  '*  Datos que se necesitan para obtener el enbabezado de la remisión
  '********************************************************************************************************************************
  Private Function CreaCadenaDatosCamionRemision()
    Dim cadena As String

    ' One row per state-5 record under the label, with warehouse, company and dock names plus the
    ' output document's exit type, destination and back-order type; DocumentoSalida is matched on
    ' document, warehouse and company together, and rows come sorted by warehouse, company and
    ' dock.
    cadena = "SELECT RS.IDBodega, B.Nombre AS NombreBodega, RS.IDCompania, C.Nombre AS NombreCompania, RS.IDAnden, A.Nombre AS nombreAnden, RS.IDEmbarque, " & _
             " RS.IDConjunto, RS.IDDocumentoSalida, RS.IDDetalleEmbarque, RS.IDDetalleSalida, RS.IDSubDetalleSalida, RS.IDUbicacionDestino, DS.IDTipoSalida, DS.IDDestino, " & _
             " RS.IDProducto, RS.CantidadSurtida, RS.FechaHoraSurtido, RS.IDEstadoCalidad, RS.EtiquetaMaestra, DS.IDTipoBackOrder " & _
             " FROM RegistroSurtido AS RS INNER JOIN" & _
             " DocumentoSalida AS DS ON RS.IDDocumentoSalida = DS.IDDocumentoSalida AND RS.IDBodega = DS.IDBodega AND " & _
             " RS.IDCompania = DS.IDCompania INNER JOIN" & _
             " Bodega AS B ON RS.IDBodega = B.IDBodega INNER JOIN" & _
             " Compania AS C ON RS.IDCompania = C.IDCompania INNER JOIN" & _
             " Anden AS A ON RS.IDBodega = A.IDBodega AND RS.IDAnden = A.IDAnden" & _
             " WHERE " & _
             "        RS.EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'" & _
             "    AND RS.IDEstadoRegistrosurtido = 5 " & _
             " ORDER BY " & _
             "    RS.IDBodega, B.Nombre, RS.IDCompania, " & _
             "    C.Nombre, RS.IDAnden, A.Nombre"
    Return cadena
  End Function

  '********************************************************************************************************************************
  '* Cadena SQL 'CreaCadenaDatosEmbarqueRemision'
  '*  Datos que se necesitan para obtener los embarques de la remisión
  '********************************************************************************************************************************
  Private Function CreaCadenaDatosEmbarqueRemision()
    Dim Cadena As String

    ' Returns tasks whose state is neither 7 nor 8 that are linked, through the surtido task
    ' detail and its breakdown, to output documents picked for the shipment; the detail join also
    ' requires the detail's state to equal the task's. DISTINCT collapses repeats from the
    ' one-to-many joins, such as several RegistroSurtido records of one document.
    Cadena = "SELECT Distinct T.IDTarea, T.IDBodega, T.IDCompania, DTS.IDEstadoTarea, RE.IDDocumentoSalida, RE.IDEmbarque" & _
             " FROM Tarea AS T INNER JOIN" & _
             " DetalleTareaSurtido AS DTS ON T.IDTarea = DTS.IDTarea AND T.IDBodega = DTS.IDBodega AND T.IDCompania = DTS.IDCompania AND " & _
             " T.IDEstadoTarea = DTS.IDEstadoTarea INNER JOIN" & _
             " DesgloseDetalleTareaSurtido AS DDTS ON DDTS.IDTarea = DTS.IDTarea INNER JOIN" & _
             " RegistroSurtido AS RE ON DDTS.IDDocumentoSalida = RE.IDDocumentoSalida" & _
             " WHERE T.IdEstadoTarea  not in (8,7)" & _
             " and RE.IdEmbarque ='" & Replace(Me.IDEmbarque, "'", "''") & "'"
    Return Cadena
  End Function
  '********************************************************************************************************************************
  '* Cadena SQL 'CreaCadenaDatosGralesEtiqueta()'
  '* Datos Generales de una etiqueta
  '********************************************************************************************************************************
  Private Function CreaCadenaDatosGralesEtiqueta()
    Dim Cadena As String

    ' Warehouse, company and dock names for a label, with no state filter and no grouping, so one
    ' row comes back per RegistroSurtido record under the label, sorted by those keys.
    Cadena = "SELECT RS.IDBodega, B.Nombre AS NombreBodega, RS.IDCompania, C.Nombre AS NombreCompania, RS.IDAnden, A.Nombre AS nombreAnden" & _
             " FROM RegistroSurtido AS RS INNER JOIN" & _
             " Bodega AS B ON RS.IDBodega = B.IDBodega INNER JOIN" & _
             " Compania AS C ON RS.IDCompania = C.IDCompania INNER JOIN" & _
             " Anden AS A ON RS.IDBodega = A.IDBodega AND RS.IDAnden = A.IDAnden" & _
             " WHERE RS.EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'" & _
             " ORDER BY RS.IDBodega,B.Nombre,RS.IDCompania," & _
             " C.Nombre, RS.IDAnden, A.Nombre"

    Return Cadena
  End Function


  '********************************************************************************************************************************
  '* Cadena SQL '_CreaCadenaDatosPorGenerarEtiquetaDeEmpaque()'
  '* Datos de una etiqueta para generar la etiqueta de empaque
  '********************************************************************************************************************************
  Private Function _CreaCadenaDatosPorGenerarEtiquetaDeEmpaque()
    Dim Cadena As String

    ' One row per output document and packing label within the master label, with destination
    ' address, exit type, dock and shipment. PESOTEORICO sums quantity times product weight,
    ' counting a missing weight as 1 and an empty result as 0: 3 units of weight 2.5 plus 4 units
    ' with no weight give 11.5. PESOBASCULA is the packing label's stored weight or 0, and the
    ' label must exist in ETIQUETAEMPAQUE for any row to return. FECHAHORA is the latest type-66
    ' set transaction, and USUARIOSURTIO is the first user found on type 5 or 42 transactions of
    ' the label's sets.
    Cadena = "  SELECT RS.ETIQUETAMAESTRA,RS.IDDOCUMENTOSALIDA,D.IDDESTINO,D.NOMBRE NOMBREDESTINO,COUNT(*)NOPRODUCTOS,RS.ETIQUETAEMPAQUE," & vbCrLf & _
             "     DS.IDTIPOSALIDA,DE.IDANDEN,D.CALLENUMERO,D.COLONIAPOBLACION,D.DELEGACIONMUNICIPIO,D.ESTADOFEDERATIVO,D.CODIGOPOSTAL," & vbCrLf & _
             "     ISNULL(SUM(RS.CANTIDADSURTIDA*ISNULL(P.PESO,1)),0)PESOTEORICO,ISNULL(EE.PESO,0)PESOBASCULA,TS.NOMBRE NOMBRETIPOSALIDA," & vbCrLf & _
             "     D.TELEFONO1 TELEFONO,D.RFC,MAX(TC.FECHAHORA)FECHAHORA,BS.Nombre NOMBREBASCULA,DE.IDEMBARQUE,MAX(DetS.Observacion)OBSERVACION," & vbCrLf & _
             "     MAX(DetS.Nota1)NOTA1,MAX(DetS.Nota2)NOTA2,MAX(DetS.FacturaCliente)FACTURACLIENTE," & vbCrLf & _
             "     (SELECT TOP 1 IDUSUARIO FROM TRANSCONJUNTO(NOLOCK)WHERE IDTIPOTRANSACCION IN(5,42) AND IDCONJUNTO IN(SELECT RS.IDCONJUNTO FROM REGISTROSURTIDO RS(NOLOCK)WHERE ETIQUETAMAESTRA='" & Replace(Me.EtiquetaMaestra, "'", "''") & "'))USUARIOSURTIO" & vbCrLf & _
             " FROM REGISTROSURTIDO RS(NOLOCK)" & vbCrLf & _
             " " & vbTab & "INNER JOIN DOCUMENTOSALIDA DS(NOLOCK)ON DS.IDDOCUMENTOSALIDA=RS.IDDOCUMENTOSALIDA AND DS.IDCOMPANIA=RS.IDCOMPANIA AND DS.IDBODEGA=RS.IDBODEGA" & vbCrLf & _
             " " & vbTab & "INNER JOIN DETALLEEMBARQUE DE(NOLOCK)ON DE.IDEMBARQUE=RS.IDEMBARQUE AND DE.IDDETALLEEMBARQUE=RS.IDDETALLEEMBARQUE " & vbCrLf & _
             "     INNER JOIN DETALLESALIDA DetS(NOLOCK)ON DetS.IDDocumentoSalida=RS.IDDocumentoSalida AND DetS.IDDetalleSalida=RS.IDDetalleSalida AND DetS.IDSubDetalleSalida=RS.IDSubDetalleSalida" & vbCrLf & _
             " " & vbTab & "INNER JOIN DESTINO D(NOLOCK)ON D.IDDESTINO=DS.IDDESTINO" & vbCrLf & _
             "     INNER JOIN PRODUCTO P(NOLOCK)ON P.IDPRODUCTO=RS.IDPRODUCTO AND P.IDCOMPANIA=RS.IDCOMPANIA" & vbCrLf & _
             "     INNER JOIN TIPOSALIDA TS(NOLOCK) ON TS.IDTIPOSALIDA=DS.IDTIPOSALIDA" & vbCrLf & _
             "    " & vbTab & "INNER JOIN ETIQUETAEMPAQUE EE(NOLOCK) ON EE.ETIQUETAEMPAQUE=RS.ETIQUETAMAESTRA" & vbCrLf & _
             "     LEFT JOIN BASCULA BS(NOLOCK) ON BS.IDBASCULA=EE.IDBASCULA AND BS.IDBODEGA=RS.IDBODEGA" & vbCrLf & _
             "     LEFT JOIN TRANSCONJUNTO TC(NOLOCK) ON TC.IDDOCUMENTOSALIDA=DS.IDDOCUMENTOSALIDA" & vbCrLf & _
             "     AND TC.IDCONJUNTO=RS.IDCONJUNTO  AND  TC.IDTipoTransaccion=66 " & vbCrLf & _
             " WHERE RS.ETIQUETAMAESTRA='" & Replace(Me.EtiquetaMaestra, "'", "''") & "'" & vbCrLf & _
             " GROUP BY RS.ETIQUETAMAESTRA,RS.IDDOCUMENTOSALIDA,D.IDDESTINO,D.NOMBRE,RS.ETIQUETAEMPAQUE," & vbCrLf & _
             "     DS.IDTIPOSALIDA,DE.IDANDEN,D.CALLENUMERO,D.COLONIAPOBLACION,D.DELEGACIONMUNICIPIO,D.ESTADOFEDERATIVO,D.CODIGOPOSTAL," & vbCrLf & _
             "     ISNULL(EE.PESO,0), TS.NOMBRE,D.TELEFONO1,D.RFC,BS.Nombre,DE.IDEMBARQUE" & vbCrLf & _
             " ORDER BY RS.IDDOCUMENTOSALIDA ASC, RS.ETIQUETAEMPAQUE ASC, RS.ETIQUETAMAESTRA ASC" & vbCrLf

    Return Cadena
  End Function
#End Region

End Class
