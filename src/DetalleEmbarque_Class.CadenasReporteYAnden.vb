' Builds SQL SELECT strings over DetalleEmbarque rows, with one private function per query shape,
' each returning the finished text. Each builder first calls CadenaOuter, then joins the lookup
' tables and appends filters taken from the instance's properties (IDBodega, IDAnden, IDCompania,
' IDUsuario, Placas, and the search and sort settings), so those properties must be set before the
' call. Free text goes inside quotes with single quotes doubled. Numeric search text passes
' through _ValorNumerico. Sort order comes from _ClausulaOrden, which falls back to shipment key
' order when the requested sort is missing or not accepted.
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Math
Imports System.Text.RegularExpressions

Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

#Region "CreaCadenaConsulta"

    'Genera la cadena SELECT del reporte de embarques
    Private Function _CreaCadenaConsultaReporteEmbarque() As String

        Dim Strsql As String

        Call CadenaOuter()

        ' The report sums CantidadAsignada, so every other selected column must also appear in the
        ' GROUP BY built below; a column added here without being added there makes the query
        ' fail.
        Strsql = " SELECT DE.IDEmbarque, DE.IDDetalleEmbarque,"
        Strsql += " E.IDBodega, B.Nombre as NombreBodega,"
        Strsql += " E.IDCompania, C.Nombre as NombreCompania,"
        Strsql += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        Strsql += " DE.IDAnden,A.Nombre as NombreAnden,"
        Strsql += " DE.IDEstadoSurtido, ES.Nombre as NombreEstadoSurtido,"
        Strsql += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Strsql += " DE.IDAnden, A.Nombre NombreAnden, DE.Placas, DE.Peso, DE.Volumen,"
        Strsql += " SUM(DetSal.CantidadAsignada) as CantidadAsignada, DE.Observacion, DE.LiberaTareasSecuencias"
        ' DetalleEmbarque is last in the comma list so the LEFT JOINs that follow bind to it;
        ' their ON conditions may only refer to DE and the tables joined after it.
        Strsql += " FROM EstadoEmbarque EE,"
        Strsql += "Embarque E,Bodega B, Compania C,"
        Strsql += " DetalleEmbarque DE "
        ' Attaches the output lines so CantidadAsignada can be summed. Shipment lines with no
        ' output lines are kept, with a null sum.
        Strsql += " LEFT JOIN DetalleSalida DetSal ON DetSal.IDEmbarque = DE.IDEmbarque AND DetSal.IDDetalleEmbarque = DE.IDDetalleEmbarque "
        ' These lookups are outer joins, so a line whose surtido, carga or anden key has no match
        ' is still returned, with a null name.
        Strsql += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Strsql += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Strsql += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        ' These WHERE equalities act as inner joins: a line without a matching status, shipment,
        ' warehouse or company row is dropped.
        Strsql += " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque "
        Strsql += " AND DE.IDEmbarque = E.IDEmbarque"
        Strsql += " AND E.IDBodega = B.IDBodega"
        Strsql += " AND E.IDCompania = C.IDCompania"


        ' A value of zero means no filter on that key, so the report can span every warehouse,
        ' company or status.
        If IDBodega <> 0 Then Strsql += " AND E.IDBodega = " & IDBodega.ToString
        If Me.IDCompania <> 0 Then Strsql += " AND E.IDCompania = " & IDCompania.ToString


        If IDEstadoEmbarque <> 0 Then Strsql += " AND DE.IDEstadoEmbarque = " & IDEstadoEmbarque.ToString


        ' Because VB string comparison treats Nothing like an empty string, either value skips the
        ' search condition entirely.
        If Me.ValorBusca <> Nothing Then
            ' CampoBusca is matched exactly and case-sensitively; a field name not listed here
            ' adds no condition, and the search value is ignored.
            Select Case Me.CampoBusca
                Case "IDEmbarque"
                    ' Text fields use a prefix LIKE with single quotes doubled, so a search for
                    ' O'B becomes LIKE 'O''B%'.
                    Strsql += " AND DE.IDEmbarque LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
                Case "IDDetalleEmbarque"
                    ' Numeric fields are normalised by _ValorNumerico. Text that is not a number
                    ' raises an exception there, so it never becomes part of the SQL.
                    Strsql += " AND DE.IDDetalleEmbarque= " & _ValorNumerico(Me.ValorBusca)
                Case "IDAnden"
                    Strsql += " AND DE.IDAnden= " & _ValorNumerico(Me.ValorBusca)
                Case "Placas"
                    Strsql += " AND DE.Placas LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
                Case "Peso"
                    Strsql += " AND DE.Peso= " & _ValorNumerico(Me.ValorBusca)
                Case "Volumen"
                    Strsql += " AND DE.Volumen= " & _ValorNumerico(Me.ValorBusca)

            End Select
        End If

        ' GROUP BY must come after every WHERE condition, including the optional search ones, and
        ' before the ORDER BY.
        Strsql += " GROUP BY DE.IDEmbarque, DE.IDDetalleEmbarque, E.IDBodega, B.Nombre,"
        Strsql += " E.IDCompania, C.Nombre, DE.IDEstadoEmbarque, EE.Nombre,"
        Strsql += " DE.IDEstadoSurtido, ES.Nombre, DE.IDEstadoCarga, EC.Nombre,"
        Strsql += " DE.IDAnden, A.Nombre, DE.Placas, DE.Peso, DE.Volumen, DE.Observacion, DE.LiberaTareasSecuencias"

        Strsql += _ClausulaOrden()

        Return Strsql

    End Function

    ''' <summary>
    ''' Selects the lines of one warehouse and dock whose IDEstadoEmbarque is 3. Unlike the report,
    ''' IDBodega and IDAnden are always applied, so a zero value matches only rows stored with zero.
    ''' </summary>
    Private Function _CreaCadenaConsultaLiberadoEnAnden() As String

        Dim Strsql As String

        Call CadenaOuter()

        Strsql = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Strsql += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Strsql += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Strsql += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Strsql += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Strsql += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Strsql += " DE.IDAnden, A.Nombre as NombreAnden,"
        Strsql += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Strsql += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Strsql += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Strsql += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Strsql += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Strsql += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Strsql += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Strsql += " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Strsql += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        ' DetalleEmbarque is again last in the comma list, so each LEFT JOIN attaches to DE and a
        ' missing lookup row leaves nulls instead of removing the line.
        Strsql += " FROM Embarque E, EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        Strsql += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTIpoTransporte "
        Strsql += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Strsql += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Strsql += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Strsql += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Strsql += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Strsql += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Strsql += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Strsql += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Strsql += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Strsql += " WHERE DE.IDEmbarque = E.IDEmbarque"
        Strsql += " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        ' TipoAgrupacion is joined through WHERE, so lines with no matching grouping type are
        ' excluded from the result.
        Strsql += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"

        Strsql += " AND DE.IDEstadoEmbarque = 3 "
        Strsql += " AND DE.IDBodega = " & IDBodega.ToString
        Strsql += " AND DE.IDAnden =  " & IDAnden.ToString

        Strsql += _ClausulaOrden()

        Return Strsql

    End Function

    ''' <summary>
    ''' Returns the lines at the given warehouse and dock that match one of two state pairs:
    ''' shipment state 3 with surtido 1, or shipment state 4 with surtido 5.
    ''' </summary>
    Private Function _CreaCadenaConsultaPorSurtirEnAnden() As String

        Dim Strsql As String

        Call CadenaOuter()

        Strsql = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Strsql += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Strsql += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Strsql += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Strsql += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Strsql += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Strsql += " DE.IDAnden, A.Nombre as NombreAnden,"
        Strsql += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Strsql += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Strsql += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Strsql += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Strsql += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Strsql += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Strsql += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Strsql += " DE.CargaPiso,DE.CargaCamion,"
        Strsql += " DE.AplicaSurtidoConsolidado,DE.CierraEmbarqueAutomatico,"
        Strsql += " DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Strsql += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        Strsql += " FROM Embarque E, EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        Strsql += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Strsql += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Strsql += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Strsql += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Strsql += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Strsql += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Strsql += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Strsql += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Strsql += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Strsql += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Strsql += " WHERE DE.IDEmbarque = E.IDEmbarque"
        Strsql += " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Strsql += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        Strsql += " AND DE.IDBodega = " + IDBodega.ToString
        Strsql += " AND DE.IDAnden = " + IDAnden.ToString
        ' The outer parentheses keep the OR inside the AND chain; without them, any row with state
        ' 4 and surtido 5 would match regardless of warehouse or dock.
        Strsql += " AND ((DE.IDEstadoEmbarque = 3 and DE.IDEstadoSurtido = 1)"
        Strsql += " OR (DE.IDEstadoEmbarque = 4 and DE.IDEstadoSurtido = 5))"
        ' No ORDER BY is appended, so the database decides the row order.
        Return Strsql

    End Function

    ''' <summary>
    ''' Returns lines at one warehouse and dock with shipment state 2, 3, 4 or 6. Only companies
    ''' linked to IDUsuario for that warehouse are included, and the plate filter is optional.
    ''' </summary>
    Private Function _CreaCadenaConsultaActivo() As String

        Dim Strsql As String

        Call CadenaOuter()

        Strsql = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Strsql += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Strsql += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Strsql += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Strsql += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Strsql += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Strsql += " DE.IDAnden, A.Nombre as NombreAnden,"
        Strsql += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Strsql += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Strsql += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Strsql += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Strsql += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Strsql += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Strsql += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Strsql += " DE.CargaPiso,DE.CargaCamion,"
        Strsql += " DE.AplicaSurtidoConsolidado,DE.CierraEmbarqueAutomatico,"
        Strsql += " DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Strsql += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        Strsql += " FROM Embarque E, EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        Strsql += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Strsql += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Strsql += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Strsql += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Strsql += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Strsql += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Strsql += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Strsql += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Strsql += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Strsql += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Strsql += " WHERE DE.IDEmbarque = E.IDEmbarque"
        Strsql += " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Strsql += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        Strsql += " AND (DE.IDBodega = " + IDBodega.ToString
        Strsql += " AND DE.IDAnden = " + IDAnden.ToString & ")"
        ' If the user has no UsuarioBodegaCompania row for this warehouse, the subquery is empty
        ' and no lines are returned.
        Strsql += " AND E.IDCompania IN (SELECT IDCompania FROM UsuarioBodegaCompania"
        Strsql += " WHERE IDBodega = " + IDBodega.ToString
        ' IDUsuario is inserted inside quotes with single quotes doubled, the same way as the
        ' other text values.
        Strsql += " AND IDUsuario = '" + Replace(IDUsuario, "'", "''") & "')"

        ' Placas is an exact match here, not the prefix LIKE used by the report search; a Nothing
        ' or empty value skips the condition.
        If Placas <> Nothing Then
            Strsql += " AND DE.Placas = '" + Replace(Placas, "'", "''") & "'"
        End If

        Strsql += " AND DE.IDEstadoEmbarque IN (2,3,4,6)"

        Return Strsql

    End Function

    ''' <summary>
    ''' Returns lines at a warehouse and dock whose state is below 7, newest first. The first row
    ''' holds the IDEmbarque that sorts last.
    ''' </summary>
    Private Function _CreaCadenaConsultaMasRecienteEnAnden() As String

        Dim Strsql As String

        Call CadenaOuter()

        Strsql = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Strsql += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Strsql += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Strsql += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Strsql += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Strsql += " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Strsql += " DE.IDAnden, A.Nombre as NombreAnden,"
        Strsql += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Strsql += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Strsql += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Strsql += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Strsql += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Strsql += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Strsql += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Strsql += " DE.CargaPiso,DE.CargaCamion,"
        Strsql += " DE.AplicaSurtidoConsolidado,DE.CierraEmbarqueAutomatico,"
        Strsql += " DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Strsql += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        Strsql += " FROM Embarque E, EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        Strsql += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Strsql += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Strsql += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Strsql += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Strsql += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Strsql += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Strsql += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Strsql += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Strsql += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Strsql += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        ' Embarque is joined only on the shipment key, so there is no company or user restriction.
        Strsql += " WHERE DE.IDEmbarque = E.IDEmbarque"
        Strsql += " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Strsql += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        Strsql += " AND DE.IDBodega = " + IDBodega.ToString
        Strsql += " AND DE.IDAnden = " + IDAnden.ToString
        Strsql += " AND DE.IDEstadoEmbarque<7"
        ' The sort is fixed and does not use _ClausulaOrden, so CampoOrdena and TipoOrdena have no
        ' effect on this query.
        Strsql += " ORDER BY DE.IDEmbarque DESC"

        Return Strsql

    End Function

    ''' <summary>
    ''' Returns lines for one warehouse and company, with state 3, 4 or 5, that have a
    ''' DetalleTareaSurtido row in the listed task states for a product configured in
    ''' ConfiguracionSurtidoPC for that warehouse.
    ''' </summary>
    Private Function _CreaCadenaConsultaPorSurtirDoctoSalida() As String

        Dim Strsql As String
        ' Reads the first value of the strDB app setting to pick the SQL dialect.
        ' NameValueCollection.GetValues returns Nothing for a missing key, so without that setting
        ' this line throws.
        Dim Base As String = CStr(ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))

        Call CadenaOuter()


        Strsql = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Strsql += " E.IDTipoEmbarque,TE.Nombre as NombreTipoEmbarque,"
        Strsql += " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        Strsql += " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Strsql += " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Strsql += " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Strsql += " DE.IDRecepcionTransporte,E.IDBodega,B.Nombre as NombreBodega,"
        Strsql += " DE.IDAnden, A.Nombre as NombreAnden,"
        Strsql += " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Strsql += " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Strsql += " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Strsql += " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Strsql += " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Strsql += " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Strsql += " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Strsql += " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Strsql += " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        ' Embarque is inner-joined explicitly after DE, so the following LEFT JOINs attach to that
        ' join; TipoEmbarque is matched through WHERE.
        Strsql += " FROM TipoEmbarque TE,EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        Strsql += " INNER JOIN Embarque E ON E.IDEmbarque = DE.IDEmbarque "
        Strsql += " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Strsql += " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Strsql += " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Strsql += " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Strsql += " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Strsql += " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Strsql += " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Strsql += " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Strsql += " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Strsql += " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Strsql += " WHERE E.IDTipoEmbarque = TE.IDTipoEmbarque "
        Strsql += " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Strsql += " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        Strsql += " AND E.IDBodega = " + IDBodega.ToString
        Strsql += " AND E.IDCompania = " & Me.IDCompania.ToString
        Strsql += " AND DE.IDEstadoEmbarque IN (3,4,5)"

        ' The task check needs a two-column key match. A dialect with no multi-column IN has to
        ' combine the columns into one value on both sides. A Base value other than these three
        ' adds no task condition at all.
        Select Case Base
            Case "SQL"
                ' SQL Server compares concatenated keys. STR right-aligns the number in 10
                ' characters, so IDEmbarque 'A' with detail 2 gives 'A' followed by nine spaces
                ' and '2'. Both sides use the same expression, so equal pairs produce equal
                ' strings.
                Strsql += " AND (DE.IDEmbarque + STR(DE.IDDetalleEmbarque)) IN ("
                Strsql += " SELECT IDEmbarque + STR(IDDetalleEmbarque)"
                Strsql += " FROM DetalleTareaSurtido"
                Strsql += " WHERE IDEstadoTarea IN (1,2,3,4,5,6,12,13) "
                Strsql += " AND STR(IDCompania) + IDProducto IN "
                Strsql += " (SELECT STR(IDCompania) + IDProducto FROM ConfiguracionSurtidoPC"
                Strsql += " WHERE IDBodega = " + IDBodega.ToString + " ))"
            Case "ORA"
                ' Oracle supports row-value IN, so the two key pairs are compared directly and
                ' need no conversion.
                Strsql += " AND (DE.IDEmbarque, DE.IDDetalleEmbarque) IN ("
                Strsql += " SELECT IDEmbarque,IDDetalleEmbarque"
                Strsql += " FROM DetalleTareaSurtido"
                Strsql += " WHERE IDEstadoTarea IN (1,2,3,4,5,6,12,13) "
                Strsql += " AND (IDCompania,IDProducto) IN "
                Strsql += " (SELECT IDCompania,IDProducto FROM ConfiguracionSurtidoPC"
                Strsql += " WHERE IDBodega = " + IDBodega.ToString + " ))"
            Case "DB2"
                ' DB2 builds the combined key with CONCAT and CHAR instead of + and STR, with the
                ' same pairing on both sides.
                Strsql += " AND (DE.IDEmbarque CONCAT CHAR(DE.IDDetalleEmbarque)) IN ("
                Strsql += " SELECT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                Strsql += " FROM DetalleTareaSurtido"
                Strsql += " WHERE IDEstadoTarea IN (1,2,3,4,5,6,12,13) "
                Strsql += " AND CHAR(IDCompania) CONCAT IDProducto IN "
                Strsql += " (SELECT CHAR(IDCompania) CONCAT IDProducto FROM ConfiguracionSurtidoPC"
                Strsql += " WHERE IDBodega = " + IDBodega.ToString + " ))"
        End Select
        ' The sort clause goes last, after the dialect-specific subquery has been closed.
        Strsql += _ClausulaOrden()

        Return Strsql

    End Function

    ''' <summary>
    ''' Parses with the invariant culture and NumberStyles.Number, which allows surrounding spaces,
    ''' a sign, thousands separators and a decimal point. For example, "1,234.50" becomes "1234.50",
    ''' because decimal keeps its scale. The output contains only digits, an optional minus sign and
    ''' a point, so it can be inserted into SQL without quotes. Text that is not a number throws
    ''' FormatException, and a value too large for Decimal throws OverflowException.
    ''' </summary>
    Private Function _ValorNumerico(ByVal Valor As String) As String
        Return Decimal.Parse(Valor, NumberStyles.Number, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    Private Function _ClausulaOrden() As String
        ' If either setting is Nothing or empty, the default key order is used. Or does not
        ' short-circuit, but both sides are just comparisons.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Return " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        End If
        ' The direction is normalised before checking, so " desc " becomes DESC.
        Dim Tipo As String = Me.TipoOrdena.Trim().ToUpperInvariant()
        ' The direction must be ASC or DESC, and CampoOrdena must be a comma-separated list of
        ' names that may contain dots. "DE.Peso, DE.Volumen" passes. "Peso DESC" fails because of
        ' the inner space and falls back to the default order.
        If (Tipo <> "ASC" AndAlso Tipo <> "DESC") OrElse _
           Not Regex.IsMatch(Me.CampoOrdena, "^\s*[A-Za-z_][\w.]*(\s*,\s*[A-Za-z_][\w.]*)*\s*$") Then
            Return " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        End If
        ' The direction follows only the last listed column. With "DE.Peso, DE.Volumen" and DESC,
        ' Peso still sorts ascending and only Volumen sorts descending.
        Return " ORDER BY " & Me.CampoOrdena & " " & Tipo
    End Function


#End Region

End Class
