' Builds the SQL text for the incoming-document totals queries, grouped by document, detail line,
' origin, destination, product, or origin or destination together with product.
' _ControlaCreaCadenaTotalDoctos is the entry point. It takes the header-based query from
' _CreaCadenaTotalDoctos. For destination groupings, or when an IDDestino filter is set, it
' appends UNION ALL and the distribution-based query from _CreaCadenaTotalDoctosDI, then adds
' ORDER BY. Each builder joins a projection, the aggregate columns, the joins, a WHERE clause
' built from this instance's filter properties and a GROUP BY. The two halves must return the same
' columns in the same order.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient

Partial Public Class DocumentoIngreso_Class
    Inherits EntidadGenerica_Class

#Region "Variables - Clase"

#End Region


#Region "Métodos - privados"

    ''' <summary>
    ''' Returns the SELECT keyword and the first twelve columns for the header-based query, taking
    ''' the destination from DI. Columns outside the chosen grouping are emitted as NULL under the
    ''' same alias, so every option produces an identical column list; the UNION ALL with the DI
    ''' version depends on that. Each plain and SF option pair shares one projection. Every branch
    ''' ends with a comma because the caller appends the aggregate columns directly after it.
    ''' </summary>
    Private Function _CreaProyeccionDoctos(ByVal OpcionConsulta As DocumentoIngreso_Class.OpcionConsulta) As String

        ' The variable starts as Nothing; VB string concatenation treats that as empty, so the
        ' first += in each branch needs no initialisation.
        Dim cad As String

        Select Case OpcionConsulta


            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto

                cad += "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle

                cad += "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                cad += " DetI.FacturaOriginal, DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto, NULL CantidadDisponible,"
                cad += " DetI.LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigen, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestino, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                cad += " NULL NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                cad += " NULL NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            ' Only the product grouping computes CantidadDisponible, as inventory minus assigned
            ' with each null taken as zero; for example, Inventario 50 and Asignado null gives 50.
            ' It reads alias I, which the caller joins to InventarioBodega for
            ' SeleccionaTotalDoctosAgrupadoProducto.
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                cad += " NULL NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto,"
                cad += " ISNULL(I.Inventario,0) - ISNULL(I.Asignado,0) CantidadDisponible,"
                cad += " NULL LoteProveedor,"

        End Select

        _CreaProyeccionDoctos = cad

    End Function

    ''' <summary>
    ''' Builds the complete header-based query, summing DetalleIngreso quantities, and returns it
    ''' without ORDER BY. Missing quantities count as zero through ISNULL. Peso and Volumen multiply
    ''' the product's unit value by CantidadAduana on each row before summing; for example, unit
    ''' weight 2.5 with 4 units adds 10. FechaRecibo is the latest FechaHoraMax among the matched
    ''' transaction rows. The GROUP BY comes from _CreaAgrupadoDoctos.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctos(ByVal OpcionConsulta As DocumentoIngreso_Class.OpcionConsulta, ByVal cadOuter As String) As String

        Dim cad As String = _CreaProyeccionDoctos(OpcionConsulta)

        cad += " SUM(ISNULL(DetI.CantidadImportada, 0)) AS CantidadImportada, SUM(ISNULL(DetI.CantidadPedida, 0)) "
        cad += " AS CantidadPedida, SUM(ISNULL(DetI.CantidadRecibida, 0)) AS CantidadRecibida, SUM(ISNULL(DetI.CantidadAduana, 0)) AS CantidadAduana, SUM(ISNULL(P.Peso, 0) "
        cad += " * ISNULL(DetI.CantidadAduana, 0)) AS Peso, SUM(ISNULL(P.Volumen, 0) * ISNULL(DetI.CantidadAduana, 0)) AS Volumen, MAX(TDetI.FechaHoraMax) AS FechaRecibo, "
        cad += " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin"

        cad += " FROM DocumentoIngreso AS DI INNER JOIN"

        cad += " Origen AS O ON DI.IDOrigen = O.IDOrigen"

        ' Destination groupings use an INNER JOIN, so documents without a matching destination
        ' drop out of those totals. The other options use a LEFT OUTER JOIN, which keeps such
        ' documents and leaves NombreDestino null.
        If OpcionConsulta = DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestino _
            Or OpcionConsulta = DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto Then
            cad += " INNER JOIN Destino AS D ON DI.IDDestino = D.IDDestino"

        Else
            cad += " LEFT OUTER JOIN Destino AS D ON DI.IDDestino = D.IDDestino"
        End If

        cad += " INNER JOIN DetalleIngreso AS DetI ON DI.IDDocumentoIngreso = DetI.IDDocumentoIngreso INNER JOIN"

        cad += " Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto "


        ' CDate(Nothing) is the default date value and marks an unset date. With neither date set,
        ' the query joins the view. If either date is set, it joins the table-valued function,
        ' passing both formatted dates, so an unset one is passed as the default date.
        If FechaInicial = CDate(Nothing) And FechaFinal = CDate(Nothing) Then

            ' When _TipoConsulta is 0, transactions are LEFT OUTER joined. Any other value INNER
            ' joins them and also requires DetI.CantidadRecibida > 0 in the join condition, so
            ' unreceived lines are removed at this step.
            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND "
                cad += " DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                cad += " INNER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If

        Else

            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalle("
                ' The formatted date text is concatenated directly into the SQL as the function's
                ' arguments, so FormateaFecha must return a valid SQL date literal.
                cad += FormateaFecha(FechaInicial) & "," & LORSANIX.General_Module.FormateaFecha(FechaFinal) & ") AS TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND "
                cad += " DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                cad += " INNER JOIN fTransDetalleIngresoAgrupadoDetalle("
                cad += FormateaFecha(FechaInicial) & "," & LORSANIX.General_Module.FormateaFecha(FechaFinal) & ") AS TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If

        End If

        ' TipoProducto and LineaVenta are inner joins, so products without them are excluded.
        ' Division, group and family are left outer joins here, so a missing value in those does
        ' not remove rows; the DI query treats them differently.
        cad += " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"

        cad += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"

        cad += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"

        cad += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"

        cad += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"

        ' The inventory row is matched on the document's warehouse, company and product. It is
        ' joined only for this one option, because only its projection and filter refer to alias
        ' I.
        If OpcionConsulta = DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto Then

            cad += " LEFT OUTER JOIN InventarioBodega AS I ON DI.IDBodega = I.IDBodega AND DetI.IDCompania = I.IDCompania AND DetI.IDProducto = I.IDProducto"

        End If

        ' The WHERE clause opens with the transaction-type condition, so every optional filter
        ' below can begin with AND.
        cad += " WHERE TDetI.IDTipoTransaccion = 1"

        cad += " AND P.IDTipoProducto = TP.IDTipoProducto"

        If OpcionConsulta = DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto Then

            cad += " AND I.IDEstadoCalidad = 'A'"

        End If

        ' A numeric warehouse or company of 0 means no filter, and the value goes into the SQL
        ' unquoted.
        If Me.IDBodega <> 0 Then
            cad += " AND DI.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDCompania <> 0 Then
            cad += " AND DI.IDCompania = " & Me.IDCompania.ToString
        End If

        ' For strings, <> Nothing is false for both Nothing and "", so an empty ID leaves the
        ' filter off. Single quotes are doubled before the value is wrapped in quotes; for
        ' example, O'Neil becomes 'O''Neil'.
        If Me.IDOrigen <> Nothing Then
            cad += " AND DI.IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        End If

        If Me.IDDestino <> Nothing Then
            cad += " AND DI.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
        End If

        If Me.IDProducto <> Nothing Then
            cad += " AND DetI.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        ' The date range is half-open: it keeps FechaHoraMin >= start and < end. A transaction
        ' stamped exactly at FechaFinal is excluded, so an end value at midnight leaves that whole
        ' day out.
        If Me.FechaInicial <> CDate(Nothing) Then
            cad += " AND TDetI.FechaHoraMin >= " & FormateaFecha(Me.FechaInicial)
        End If

        If Me.FechaFinal <> CDate(Nothing) Then
            cad += " AND TDetI.FechaHoraMin < " & FormateaFecha(Me.FechaFinal)
        End If

        ' The product classification IDs are compared with Nothing, which is their type's default
        ' value, so that default leaves each filter off. Set values are inserted unquoted.
        If Me.IDTipoProducto <> Nothing Then
            cad += " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        If Me.IDDivisionProducto <> Nothing Then
            cad += " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        If Me.IDGrupoProducto <> Nothing Then
            cad += " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        If Me.IDFamiliaProducto <> Nothing Then
            cad += " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        If Me.IDLineaVenta <> Nothing Then
            cad += " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        ' The GROUP BY must come after every WHERE condition, so it is appended last.
        cad += _CreaAgrupadoDoctos(OpcionConsulta)

        _CreaCadenaTotalDoctos = cad

    End Function

    ''' <summary>
    ''' Returns the GROUP BY for the distribution-based query, matching the non-null columns of
    ''' _CreaProyeccionDoctosDI. Destination keys come from DDI rather than the header. The plain
    ''' options also group by the three document dates, giving one row per key and date combination.
    ''' The SF options group only on the keys. The product options group on the availability
    ''' expression itself so it can be selected without an aggregate.
    ''' </summary>
    Private Function _CreaAgrupadoDoctosDI(ByVal OpcionConsulta As OpcionConsulta) As String

        Dim cad As String

        Select Case OpcionConsulta

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto

                ' DDI.IDDestino is the destination of the distribution line, not the header
                ' destination used by the other query.
                cad += " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DDI.IDDestino, D.Nombre,"
                cad += " FechaDocumento, FechaInicio, FechaFin"


            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle

                cad += " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DDI.IDDestino, D.Nombre,"
                cad += " DetI.FacturaOriginal, DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre, FechaDocumento, FechaInicio, FechaFin,DetI.LoteProveedor"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigen

                cad += " GROUP BY DI.IDOrigen, O.Nombre, FechaDocumento, FechaInicio, FechaFin"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto

                cad += " GROUP BY DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre,"
                cad += " FechaDocumento, FechaInicio, FechaFin"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestino

                cad += " GROUP BY DDI.IDDestino, D.Nombre, FechaDocumento, FechaInicio, FechaFin"


            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto

                cad += " GROUP BY DDI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre,"
                cad += " FechaDocumento, FechaInicio, FechaFin"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto

                cad += " GROUP BY DetI.IDProducto, P.Nombre, ISNULL(I.Inventario,0) - ISNULL(I.Asignado,0),"
                cad += " FechaDocumento, FechaInicio, FechaFin"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto

                cad += " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DDI.IDDestino, D.Nombre"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle

                cad += " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DDI.IDDestino, D.Nombre,"
                cad += " DetI.FacturaOriginal, DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen

                cad += " GROUP BY DI.IDOrigen, O.Nombre"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto

                cad += " GROUP BY DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre"


            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino

                cad += " GROUP BY DDI.IDDestino, D.Nombre"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto

                cad += " GROUP BY DDI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto

                cad += " GROUP BY DetI.IDProducto, P.Nombre, ISNULL(I.Inventario,0) - ISNULL(I.Asignado,0)"

        End Select

        _CreaAgrupadoDoctosDI = cad

    End Function

    ''' <summary>
    ''' Returns the same twelve columns, with the same aliases and order, as _CreaProyeccionDoctos,
    ''' because both results are stacked by UNION ALL. The one difference is that destination
    ''' columns read DDI.IDDestino. As in the other projection, each branch ends with a comma for
    ''' the aggregates that follow.
    ''' </summary>
    Private Function _CreaProyeccionDoctosDI(ByVal OpcionConsulta As DocumentoIngreso_Class.OpcionConsulta) As String

        Dim cad As String

        Select Case OpcionConsulta


            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto

                cad += "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre NombreOrigen, DDI.IDDestino, D.Nombre NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle

                cad += "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre NombreOrigen, DDI.IDDestino, D.Nombre NombreDestino,"
                cad += " DetI.FacturaOriginal, DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto, NULL CantidadDisponible,"
                cad += " DetI.LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigen, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, DI.IDOrigen,"
                cad += " O.Nombre NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestino, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                cad += " NULL NombreOrigen, DDI.IDDestino, D.Nombre NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                cad += " NULL NombreOrigen, DDI.IDDestino, D.Nombre NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto, NULL CantidadDisponible,"
                cad += " NULL LoteProveedor,"


            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto, DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto

                cad += "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                cad += " NULL NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                cad += " NULL FacturaOriginal, NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto,"
                cad += " ISNULL(I.Inventario,0) - ISNULL(I.Asignado,0) CantidadDisponible,"
                cad += " NULL LoteProveedor,"

        End Select

        _CreaProyeccionDoctosDI = cad

    End Function

    ''' <summary>
    ''' Builds the distribution-based query, which sums DistribucionIngreso quantities per
    ''' destination instead of detail quantities. The CantidadImportada column is filled from
    ''' DDI.CantidadPedida, so it equals CantidadPedida in this half. Peso and Volumen follow the
    ''' same unit-times-CantidadAduana rule as the header query. The Destino join is inner, so only
    ''' distributions with a known destination contribute.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctosDI(ByVal OpcionConsulta As DocumentoIngreso_Class.OpcionConsulta, ByVal cadOuter As String) As String

        Dim cad As String = _CreaProyeccionDoctosDI(OpcionConsulta)

        cad += "  SUM(ISNULL(DDI.CantidadPedida, 0)) "
        cad += " AS CantidadImportada, SUM(ISNULL(DDI.CantidadPedida, 0)) AS CantidadPedida, SUM(ISNULL(DDI.CantidadRecibida, 0)) AS CantidadRecibida, "

        cad += " SUM(ISNULL(DDI.CantidadAduana, 0)) AS CantidadAduana, SUM(ISNULL(P.Peso, 0) * ISNULL(DDI.CantidadAduana, 0)) AS Peso, SUM(ISNULL(P.Volumen, 0) "
        cad += " * ISNULL(DDI.CantidadAduana, 0)) AS Volumen, MAX(TDetI.FechaHoraMax) AS FechaRecibo, DI.FechaDocumento, DI.FechaInicio, DI.FechaFin"

        cad += " FROM DocumentoIngreso AS DI INNER JOIN"

        cad += " DetalleIngreso AS DetI ON DI.IDDocumentoIngreso = DetI.IDDocumentoIngreso INNER JOIN"

        cad += " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"

        ' A distribution line matches on document, detail line and also the header's warehouse.
        ' Distributions recorded under a different warehouse from their document are not counted.
        cad += " DistribucionIngreso AS DDI ON DetI.IDDocumentoIngreso = DDI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = DDI.IDDetalleIngreso AND "

        cad += " DI.IDBodega = DDI.IDBodega INNER JOIN"

        cad += " Destino AS D ON DDI.IDDestino = D.IDDestino INNER JOIN"

        cad += " Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto"

        ' The date rule is the same as in the header query, using the DI variants of the view and
        ' function. The extra match on DDI.IDDestino attributes transactions to each destination
        ' separately rather than to the whole detail line.
        If FechaInicial = CDate(Nothing) And FechaFinal = CDate(Nothing) Then

            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalleDI AS TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                cad += " AND DDI.IDDestino = TDetI.IDDestino"
            Else
                cad += " INNER JOIN vTransDetalleIngresoAgrupadoDetalleDI AS TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                cad += " AND DDI.IDDestino = TDetI.IDDestino"
            End If

        Else

            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalleDI("
                cad += FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                cad += " AND DDI.IDDestino = TDetI.IDDestino"
            Else
                cad += " INNER JOIN fTransDetalleIngresoAgrupadoDetalleDI("
                cad += FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                cad += " AND DDI.IDDestino = TDetI.IDDestino"
            End If

        End If

        ' Every product classification join here is inner, so products lacking a division, group
        ' or family are excluded from this half. The header query keeps those products.
        cad += " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto INNER JOIN"

        cad += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto INNER JOIN"

        cad += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto INNER JOIN"

        cad += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"

        cad += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta "

        If OpcionConsulta = DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto Then

            ' The inventory join is inner in this half, so a product with no inventory row for the
            ' document's warehouse is dropped rather than shown with zero availability.
            cad += " INNER JOIN InventarioBodega AS I ON DI.IDBodega = I.IDBodega "
            cad += " AND DetI.IDCompania = I.IDCompania AND DetI.IDProducto = I.IDProducto"

        End If

        cad += " WHERE TDetI.IDTipoTransaccion = 1"

        If OpcionConsulta = DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto Then

            cad += " AND I.IDEstadoCalidad = 'A'"

        End If

        If Me.IDBodega <> 0 Then
            cad += " AND DI.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDCompania <> 0 Then
            cad += " AND DI.IDCompania = " & Me.IDCompania.ToString
        End If

        If Me.IDOrigen <> Nothing Then
            cad += " AND DI.IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        End If

        If Me.IDDestino <> Nothing Then
            ' Here the destination filter applies to the distribution's destination, DDI, rather
            ' than the header's destination, DI.
            cad += " AND DDI.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
        End If

        If Me.IDProducto <> Nothing Then
            cad += " AND DetI.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        If Me.FechaInicial <> CDate(Nothing) Then
            cad += " AND TDetI.FechaHoraMin >= " & FormateaFecha(Me.FechaInicial)
        End If

        If Me.FechaFinal <> CDate(Nothing) Then
            cad += " AND TDetI.FechaHoraMin < " & FormateaFecha(Me.FechaFinal)
        End If

        If Me.IDTipoProducto <> Nothing Then
            cad += " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        If Me.IDDivisionProducto <> Nothing Then
            cad += " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        If Me.IDGrupoProducto <> Nothing Then
            cad += " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        If Me.IDFamiliaProducto <> Nothing Then
            cad += " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        If Me.IDLineaVenta <> Nothing Then
            cad += " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If


        cad += _CreaAgrupadoDoctosDI(OpcionConsulta)

        _CreaCadenaTotalDoctosDI = cad

    End Function


    ''' <summary>
    ''' Entry point: returns the final SQL text. For example, SeleccionaTotalDoctosAgrupadoDestino
    ''' yields the header query, UNION ALL, then the distribution query.
    ''' SeleccionaTotalDoctosAgrupadoOrigen with no IDDestino yields only the header query. Only the
    ''' two plain destination options force the union; any other option gets it only when IDDestino
    ''' is set. UNION ALL keeps duplicate rows, so a line matched by both halves appears twice. The
    ''' ORDER BY is applied to the combined result.
    ''' </summary>
    Private Function _ControlaCreaCadenaTotalDoctos(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String

        Dim cad As String = _CreaCadenaTotalDoctos(OpcionConsulta, cadOuter)

        If OpcionConsulta = DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestino _
            Or OpcionConsulta = DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto Then

            cad += " UNION ALL "
            cad += _CreaCadenaTotalDoctosDI(OpcionConsulta, cadOuter)

        Else
            If Me.IDDestino <> Nothing Then
                cad += " UNION ALL "
                cad += _CreaCadenaTotalDoctosDI(OpcionConsulta, cadOuter)
            End If
        End If

        ' The default order, DI.IDDocumentoIngreso, is used when either sort property is empty.
        ' Otherwise the trimmed field is accepted only if it passes _EsIdentificadorOrden and the
        ' uppercased direction is ASC or DESC. For example, " NombreOrigen " with "desc" gives
        ' ORDER BY NombreOrigen DESC, while "Nombre Origen" fails because of the space and falls
        ' back to the default.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cad += " ORDER BY DI.IDDocumentoIngreso"

        Else
            Dim campo As String = Trim(Me.CampoOrdena)
            Dim direccion As String = UCase(Trim(Me.TipoOrdena))

            If _EsIdentificadorOrden(campo) And (direccion = "ASC" Or direccion = "DESC") Then
                cad += " ORDER BY " & campo & " " & direccion
            Else
                cad += " ORDER BY DI.IDDocumentoIngreso"
            End If
        End If

        Return cad

    End Function

    ''' <summary>
    ''' Returns True only for a non-empty string made entirely of letters, digits, underscores and
    ''' dots. For example, "DI.FechaDocumento" passes, while "Peso DESC" fails on the space.
    ''' Char.IsLetterOrDigit also accepts non-ASCII letters such as accented ones.
    ''' </summary>
    Private Shared Function _EsIdentificadorOrden(ByVal valor As String) As Boolean

        If String.IsNullOrEmpty(valor) Then Return False

        For Each c As Char In valor
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c) Then Return False
        Next

        Return True

    End Function


#End Region

End Class
