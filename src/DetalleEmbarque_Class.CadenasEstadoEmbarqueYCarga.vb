' Builds the SQL SELECT text for the shipment-detail queries and returns it without running it.
' Each builder joins DetalleEmbarque with Embarque and its lookup tables, and restricts rows to
' the instance's IDBodega and IDCompania. It then adds fixed state filters, and some builders add
' an optional search filter taken from CampoBusca and ValorBusca. Every builder ends with an ORDER
' BY clause. That clause uses the caller's CampoOrdena and TipoOrdena only when _OrdenaValido
' accepts them, and falls back to embarque and detail order otherwise. The filter properties must
' be set on the instance before a builder is called, because their values are written into the
' text.
Imports System.Configuration
Imports System.Text.RegularExpressions

Imports LORSANIX.General_Module

Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class


    ''' <summary>
    ''' Lists the shipment details in states 3, 4 or 5 that still have a DetalleTareaSurtido task in
    ''' one of the listed task states, with the name of every referenced catalogue entry. The
    ''' subquery is written in the dialect named by the strDB setting.
    ''' </summary>
    Private Function _CreaCadenaConsultaPorSurtirListaSurtido() As String
        Dim Cadena As String
        ' Takes the first value of the strDB application setting. That value selects the SQL, ORA
        ' or DB2 form of the task subquery below.
        Dim StrDB As String = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
        Dim StrOuter As String = CadenaOuter()

        Cadena = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Cadena = Cadena & " E.IDTipoEmbarque,TE.Nombre as NombreTipoEmbarque,"
        Cadena = Cadena & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        Cadena = Cadena & " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Cadena = Cadena & " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Cadena = Cadena & " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Cadena = Cadena & " DE.IDRecepcionTransporte,E.IDBodega,B.Nombre as NombreBodega,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre as NombreAnden,"
        Cadena = Cadena & " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Cadena = Cadena & " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Cadena = Cadena & " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Cadena = Cadena & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Cadena = Cadena & " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Cadena = Cadena & " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Cadena = Cadena & " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Cadena = Cadena & " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Cadena = Cadena & " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        ' TE, EE and TA are comma-joined and matched in the WHERE clause, so a detail with no
        ' matching entry in them is dropped. The LEFT JOINs instead keep the row and return a null
        ' name.
        Cadena = Cadena & " FROM TipoEmbarque TE,EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        Cadena = Cadena & " INNER JOIN Embarque E ON E.IDEmbarque = DE.IDEmbarque "
        Cadena = Cadena & " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Cadena = Cadena & " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Cadena = Cadena & " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Cadena = Cadena & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Cadena = Cadena & " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Cadena = Cadena & " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Cadena = Cadena & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Cadena = Cadena & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Cadena = Cadena & " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Cadena = Cadena & " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Cadena = Cadena & " WHERE E.IDTipoEmbarque = TE.IDTipoEmbarque "
        Cadena = Cadena & " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Cadena = Cadena & " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        ' IDBodega and IDCompania are written into the text as literals through ToString, without
        ' quotes.
        Cadena = Cadena & " AND E.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND E.IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND DE.IDEstadoEmbarque IN (3,4,5)"

        ' When strDB is none of the three cases, no task filter is added. Every detail in states 3
        ' to 5 is then returned.
        Select Case StrDB
            Case "SQL"
                ' SQL Server has no row-value IN, so both sides build one string key from
                ' IDEmbarque plus STR of the detail number. STR right-justifies to ten characters,
                ' so embarque 'E1' with detail 7 gives 'E1' followed by nine spaces and '7' on
                ' both sides.
                Cadena = Cadena & " AND (DE.IDEmbarque + STR(DE.IDDetalleEmbarque)) IN ("
                Cadena = Cadena & " SELECT IDEmbarque + STR(IDDetalleEmbarque)"
                Cadena = Cadena & " FROM DetalleTareaSurtido"
                Cadena = Cadena & " WHERE IDEstadoTarea IN (1,2,3,4,5,6,12,13))"
            Case "ORA"
                ' Oracle compares the two key columns as a pair, so no string key is needed.
                Cadena = Cadena & " AND (DE.IDEmbarque, DE.IDDetalleEmbarque) IN ("
                Cadena = Cadena & " SELECT IDEmbarque,IDDetalleEmbarque"
                Cadena = Cadena & " FROM DetalleTareaSurtido"
                Cadena = Cadena & " WHERE IDEstadoTarea IN (1,2,3,4,5,6,12,13))"
            Case "DB2"
                ' DB2 builds the key with CONCAT and CHAR. The outer and inner expressions must
                ' stay identical so that the keys compare equal.
                Cadena = Cadena & " AND (DE.IDEmbarque CONCAT CHAR(DE.IDDetalleEmbarque)) IN ("
                Cadena = Cadena & " SELECT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                Cadena = Cadena & " FROM DetalleTareaSurtido"
                Cadena = Cadena & " WHERE IDEstadoTarea IN (1,2,3,4,5,6,12,13))"
        End Select

        ' Or and OrElse share precedence and are read left to right. When either sort property
        ' equals Nothing, OrElse skips _OrdenaValido, so that method only runs when both are set.
        ' Any rejected pair falls back to the default order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenaValido() Then
            Cadena = Cadena & " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            ' Only one direction is appended. For "DE.Peso, DE.Volumen" with DESC, SQL sorts Peso
            ' ascending and Volumen descending.
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Builds the load-report list of details whose state is 3 to 6. It can be narrowed to one dock
    ''' and to one embarque when those properties are set.
    ''' </summary>
    Private Function _CreaCadenaConsultaReporteCarga() As String
        Dim Cadena As String
        Dim StrOuter As String = CadenaOuter()

        Cadena = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        Cadena = Cadena & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        Cadena = Cadena & " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        Cadena = Cadena & " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        Cadena = Cadena & " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        Cadena = Cadena & " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre as NombreAnden,"
        Cadena = Cadena & " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        Cadena = Cadena & " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        Cadena = Cadena & " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        Cadena = Cadena & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Cadena = Cadena & " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        Cadena = Cadena & " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        Cadena = Cadena & " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        Cadena = Cadena & " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        Cadena = Cadena & " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        ' Embarque is comma-joined and linked to the detail through the first WHERE condition, not
        ' through an INNER JOIN.
        Cadena = Cadena & " FROM Embarque E, EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        Cadena = Cadena & " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        Cadena = Cadena & " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        Cadena = Cadena & " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        Cadena = Cadena & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Cadena = Cadena & " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        Cadena = Cadena & " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        Cadena = Cadena & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Cadena = Cadena & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Cadena = Cadena & " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        Cadena = Cadena & " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        Cadena = Cadena & " WHERE DE.IDEmbarque = E.IDEmbarque"
        Cadena = Cadena & " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        Cadena = Cadena & " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        ' The strict bounds keep states 3, 4, 5 and 6.
        Cadena = Cadena & " AND DE.IDEstadoEmbarque > 2 AND DE.IDEstadoEmbarque < 7"
        Cadena = Cadena & " AND E.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND E.IDCompania = " & IDCompania.ToString

        ' The dock filter is added only when IDAnden differs from its default value. It also pins
        ' DE.IDBodega, because a dock is identified per warehouse, as the Anden join shows.
        If Not IDAnden = Nothing Then
            Cadena = Cadena & " AND DE.IDBodega = " & IDBodega.ToString
            Cadena = Cadena & " AND DE.IDAnden = " & IDAnden.ToString
        End If
        ' The embarque is matched exactly and quoted as text, with single quotes doubled. The
        ' value O'Neil becomes 'O''Neil'.
        If Not (IDEmbarque = Nothing) Then Cadena = Cadena & " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenaValido() Then
            Cadena = Cadena & " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Lists the details in exactly one shipment state, IDEstadoEmbarque, with their warehouse,
    ''' company, state names and assigned quantity. An optional search filter on one of six fields
    ''' can narrow the list.
    ''' </summary>
    Private Function _CreaCadenaConsultaEnEstadoEmbarque() As String
        Dim Cadena As String
        Dim StrOuter As String = CadenaOuter()

        Cadena = " SELECT DE.IDEmbarque, DE.IDDetalleEmbarque,"
        Cadena = Cadena & " E.IDBodega, B.Nombre as NombreBodega,"
        Cadena = Cadena & " E.IDCompania, C.Nombre as NombreCompania,"
        Cadena = Cadena & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        Cadena = Cadena & " DE.IDEstadoSurtido, ES.Nombre as NombreEstadoSurtido,"
        Cadena = Cadena & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre NombreAnden, DE.Placas, DE.Peso, DE.Volumen,"
        ' CantidadAsignada is summed over all DetalleSalida rows of the detail. This is why the
        ' query needs the GROUP BY below.
        Cadena = Cadena & " SUM(DetSal.CantidadAsignada) as CantidadAsignada, DE.Observacion, DE.LiberaTareasSecuencias"
        Cadena = Cadena & " FROM EstadoEmbarque EE,Embarque E,Bodega B, Compania C, DetalleEmbarque DE "
        ' DetalleSalida drives the RIGHT JOIN, but the WHERE clause compares DE columns. A
        ' DetalleSalida row with no matching detail gets nulls there and is filtered out, so only
        ' details that have output lines appear.
        Cadena = Cadena & " RIGHT JOIN DetalleSalida DetSal ON DetSal.IDEmbarque = DE.IDEmbarque AND DetSal.IDDetalleEmbarque = DE.IDDetalleEmbarque "
        Cadena = Cadena & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Cadena = Cadena & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Cadena = Cadena & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Cadena = Cadena & " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque "
        Cadena = Cadena & " AND DE.IDEmbarque = E.IDEmbarque"
        Cadena = Cadena & " AND E.IDBodega = B.IDBodega"
        Cadena = Cadena & " AND E.IDCompania = C.IDCompania"
        Cadena = Cadena & " AND E.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND E.IDCompania = " & IDCompania.ToString
        ' Only the single state in IDEstadoEmbarque is kept, inserted as a bare number.
        Cadena = Cadena & " AND DE.IDEstadoEmbarque = " & IDEstadoEmbarque.ToString

        ' The search runs only when ValorBusca is set. An unrecognised CampoBusca adds no
        ' condition.
        If ValorBusca <> Nothing Then
            Select Case CampoBusca
                Case "IDEmbarque"
                    ' Text fields match by prefix, so ValorBusca "AB" becomes LIKE 'AB%'. Quotes
                    ' are doubled first.
                    Cadena = Cadena & " AND DE.IDEmbarque LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDDetalleEmbarque"
                    ' Numeric fields go through Val and Str. Val reads the leading number, so
                    ' "12x" becomes 12 and "abc" becomes 0. Str adds a leading space for positive
                    ' values, giving "= 12".
                    Cadena = Cadena & " AND DE.IDDetalleEmbarque= " & Str(Val(ValorBusca))
                Case "IDAnden"
                    Cadena = Cadena & " AND DE.IDAnden= " & Str(Val(ValorBusca))
                Case "Placas"
                    Cadena = Cadena & " AND DE.Placas LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "Peso"
                    Cadena = Cadena & " AND DE.Peso= " & Str(Val(ValorBusca))
                Case "Volumen"
                    Cadena = Cadena & " AND DE.Volumen= " & Str(Val(ValorBusca))
            End Select
        End If

        ' Every non-aggregated column of the SELECT must appear here. A column added to the SELECT
        ' list has to be added to this list as well, or the database rejects the query.
        Cadena = Cadena & " GROUP BY DE.IDEmbarque, DE.IDDetalleEmbarque, E.IDBodega, B.Nombre,"
        Cadena = Cadena & " E.IDCompania, C.Nombre, DE.IDEstadoEmbarque, EE.Nombre,"
        Cadena = Cadena & " DE.IDEstadoSurtido, ES.Nombre, DE.IDEstadoCarga, EC.Nombre,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre, DE.Placas, DE.Peso, DE.Volumen, DE.Observacion, DE.LiberaTareasSecuencias"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenaValido() Then
            Cadena = Cadena & " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Same as the single-state query, but it accepts a list of shipment states, and its search
    ''' supports only IDEmbarque, IDDetalleEmbarque and IDAnden.
    ''' </summary>
    Private Function _CreaCadenaConsultaEnListaEstadoEmbarque() As String
        Dim Cadena As String
        Dim StrOuter As String = CadenaOuter()

        Cadena = " SELECT DE.IDEmbarque, DE.IDDetalleEmbarque,"
        Cadena = Cadena & " E.IDBodega, B.Nombre as NombreBodega,"
        Cadena = Cadena & " E.IDCompania, C.Nombre as NombreCompania,"
        Cadena = Cadena & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        Cadena = Cadena & " DE.IDEstadoSurtido, ES.Nombre as NombreEstadoSurtido,"
        Cadena = Cadena & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre NombreAnden, DE.Placas, DE.Peso, DE.Volumen,"
        Cadena = Cadena & " SUM(DetSal.CantidadAsignada) as CantidadAsignada, DE.Observacion, DE.LiberaTareasSecuencias"
        Cadena = Cadena & " FROM EstadoEmbarque EE,Embarque E,Bodega B, Compania C, DetalleEmbarque DE "
        Cadena = Cadena & " RIGHT JOIN DetalleSalida DetSal ON DetSal.IDEmbarque = DE.IDEmbarque AND DetSal.IDDetalleEmbarque = DE.IDDetalleEmbarque "
        Cadena = Cadena & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Cadena = Cadena & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Cadena = Cadena & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Cadena = Cadena & " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque "
        Cadena = Cadena & " AND DE.IDEmbarque = E.IDEmbarque"
        Cadena = Cadena & " AND E.IDBodega = B.IDBodega"
        Cadena = Cadena & " AND E.IDCompania = C.IDCompania"
        Cadena = Cadena & " AND E.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND E.IDCompania = " & IDCompania.ToString
        ' ListaEstadoEmbarque is inserted as-is inside IN (...). Its ToString must therefore yield
        ' comma-separated numbers such as "3,4".
        Cadena = Cadena & " AND DE.IDEstadoEmbarque IN (" & ListaEstadoEmbarque.ToString & ")"

        ' Placas, Peso and Volumen are not searchable here. A CampoBusca naming one of them adds
        ' no condition.
        If ValorBusca <> Nothing Then
            Select Case CampoBusca
                Case "IDEmbarque"
                    Cadena = Cadena & " AND DE.IDEmbarque LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDDetalleEmbarque"
                    Cadena = Cadena & " AND DE.IDDetalleEmbarque= " & Str(Val(ValorBusca))
                Case "IDAnden"
                    Cadena = Cadena & " AND DE.IDAnden= " & Str(Val(ValorBusca))
            End Select
        End If

        Cadena = Cadena & " GROUP BY DE.IDEmbarque, DE.IDDetalleEmbarque, E.IDBodega, B.Nombre,"
        Cadena = Cadena & " E.IDCompania, C.Nombre, DE.IDEstadoEmbarque, EE.Nombre,"
        Cadena = Cadena & " DE.IDEstadoSurtido, ES.Nombre, DE.IDEstadoCarga, EC.Nombre,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre, DE.Placas, DE.Peso, DE.Volumen, DE.Observacion, DE.LiberaTareasSecuencias"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenaValido() Then
            Cadena = Cadena & " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Narrows the single-state query to details with the given shipment state, surtido state and
    ''' load state that are marked for truck loading. It returns the same columns, grouping and
    ''' search fields.
    ''' </summary>
    Private Function _CreaCadenaConsultaEnEdoEmbarqueEdoSurtidoEdoCargaSICC() As String
        Dim Cadena As String
        Dim StrOuter As String = CadenaOuter()

        Cadena = " SELECT DE.IDEmbarque, DE.IDDetalleEmbarque,"
        Cadena = Cadena & " E.IDBodega, B.Nombre as NombreBodega,"
        Cadena = Cadena & " E.IDCompania, C.Nombre as NombreCompania,"
        Cadena = Cadena & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        Cadena = Cadena & " DE.IDEstadoSurtido, ES.Nombre as NombreEstadoSurtido,"
        Cadena = Cadena & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre NombreAnden, DE.Placas, DE.Peso, DE.Volumen,"
        Cadena = Cadena & " SUM(DetSal.CantidadAsignada) as CantidadAsignada, DE.Observacion, DE.LiberaTareasSecuencias"
        Cadena = Cadena & " FROM EstadoEmbarque EE,Embarque E,Bodega B, Compania C, DetalleEmbarque DE "
        Cadena = Cadena & " RIGHT JOIN DetalleSalida DetSal ON DetSal.IDEmbarque = DE.IDEmbarque AND DetSal.IDDetalleEmbarque = DE.IDDetalleEmbarque "
        Cadena = Cadena & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Cadena = Cadena & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Cadena = Cadena & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Cadena = Cadena & " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque "
        Cadena = Cadena & " AND DE.IDEmbarque = E.IDEmbarque"
        Cadena = Cadena & " AND E.IDBodega = B.IDBodega"
        Cadena = Cadena & " AND E.IDCompania = C.IDCompania"
        Cadena = Cadena & " AND E.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND E.IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND DE.IDEstadoEmbarque = " & IDEstadoEmbarque.ToString
        Cadena = Cadena & " AND DE.IDEstadoSurtido = " & IDEstadoSurtido.ToString
        ' CargaCamion is compared with the literal 'SI', so details with any other value are
        ' excluded.
        Cadena = Cadena & " AND DE.CargaCamion = 'SI'"
        ' IDEstadoCarga comes from the instance, unlike the fixed value used in
        ' _CreaCadenaConsultaEnSurtidoPorCargar.
        Cadena = Cadena & " AND DE.IDEstadoCarga = " & IDEstadoCarga.ToString

        If ValorBusca <> Nothing Then
            Select Case CampoBusca
                Case "IDEmbarque"
                    Cadena = Cadena & " AND DE.IDEmbarque LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDDetalleEmbarque"
                    Cadena = Cadena & " AND DE.IDDetalleEmbarque= " & Str(Val(ValorBusca))
                Case "IDAnden"
                    Cadena = Cadena & " AND DE.IDAnden= " & Str(Val(ValorBusca))
                Case "Placas"
                    Cadena = Cadena & " AND DE.Placas LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "Peso"
                    Cadena = Cadena & " AND DE.Peso= " & Str(Val(ValorBusca))
                Case "Volumen"
                    Cadena = Cadena & " AND DE.Volumen= " & Str(Val(ValorBusca))
            End Select
        End If

        Cadena = Cadena & " GROUP BY DE.IDEmbarque, DE.IDDetalleEmbarque, E.IDBodega, B.Nombre,"
        Cadena = Cadena & " E.IDCompania, C.Nombre, DE.IDEstadoEmbarque, EE.Nombre,"
        Cadena = Cadena & " DE.IDEstadoSurtido, ES.Nombre, DE.IDEstadoCarga, EC.Nombre,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre, DE.Placas, DE.Peso, DE.Volumen, DE.Observacion, DE.LiberaTareasSecuencias"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenaValido() Then
            Cadena = Cadena & " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Lists the details with the given shipment and surtido states that are marked for truck
    ''' loading and are still in load state 1. The search options match the single-state query.
    ''' </summary>
    Private Function _CreaCadenaConsultaEnSurtidoPorCargar() As String
        Dim Cadena As String
        Dim StrOuter As String = CadenaOuter()

        Cadena = " SELECT DE.IDEmbarque, DE.IDDetalleEmbarque,"
        Cadena = Cadena & " E.IDBodega, B.Nombre as NombreBodega,"
        Cadena = Cadena & " E.IDCompania, C.Nombre as NombreCompania,"
        Cadena = Cadena & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        Cadena = Cadena & " DE.IDEstadoSurtido, ES.Nombre as NombreEstadoSurtido,"
        Cadena = Cadena & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre NombreAnden, DE.Placas, DE.Peso, DE.Volumen,"
        Cadena = Cadena & " SUM(DetSal.CantidadAsignada) as CantidadAsignada, DE.Observacion, DE.LiberaTareasSecuencias"
        Cadena = Cadena & " FROM EstadoEmbarque EE,Embarque E,Bodega B, Compania C, DetalleEmbarque DE "
        Cadena = Cadena & " RIGHT JOIN DetalleSalida DetSal ON DetSal.IDEmbarque = DE.IDEmbarque AND DetSal.IDDetalleEmbarque = DE.IDDetalleEmbarque "
        Cadena = Cadena & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        Cadena = Cadena & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        Cadena = Cadena & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        Cadena = Cadena & " WHERE DE.IDEstadoEmbarque = EE.IDEstadoEmbarque "
        Cadena = Cadena & " AND DE.IDEmbarque = E.IDEmbarque"
        Cadena = Cadena & " AND E.IDBodega = B.IDBodega"
        Cadena = Cadena & " AND E.IDCompania = C.IDCompania"
        Cadena = Cadena & " AND E.IDBodega = " & IDBodega.ToString
        Cadena = Cadena & " AND E.IDCompania = " & IDCompania.ToString
        Cadena = Cadena & " AND DE.IDEstadoEmbarque = " & IDEstadoEmbarque.ToString
        Cadena = Cadena & " AND DE.IDEstadoSurtido = " & IDEstadoSurtido.ToString

        ' The load state is fixed at 1 here rather than read from IDEstadoCarga. The parentheses
        ' keep both conditions together.
        Cadena = Cadena & " AND (DE.CargaCamion = 'SI' AND DE.IDEstadoCarga = 1)"

        If ValorBusca <> Nothing Then
            Select Case CampoBusca
                Case "IDEmbarque"
                    Cadena = Cadena & " AND DE.IDEmbarque LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "IDDetalleEmbarque"
                    Cadena = Cadena & " AND DE.IDDetalleEmbarque= " & Str(Val(ValorBusca))
                Case "IDAnden"
                    Cadena = Cadena & " AND DE.IDAnden= " & Str(Val(ValorBusca))
                Case "Placas"
                    Cadena = Cadena & " AND DE.Placas LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
                Case "Peso"
                    Cadena = Cadena & " AND DE.Peso= " & Str(Val(ValorBusca))
                Case "Volumen"
                    Cadena = Cadena & " AND DE.Volumen= " & Str(Val(ValorBusca))
            End Select
        End If

        Cadena = Cadena & " GROUP BY DE.IDEmbarque, DE.IDDetalleEmbarque, E.IDBodega, B.Nombre,"
        Cadena = Cadena & " E.IDCompania, C.Nombre, DE.IDEstadoEmbarque, EE.Nombre,"
        Cadena = Cadena & " DE.IDEstadoSurtido, ES.Nombre, DE.IDEstadoCarga, EC.Nombre,"
        Cadena = Cadena & " DE.IDAnden, A.Nombre, DE.Placas, DE.Peso, DE.Volumen, DE.Observacion, DE.LiberaTareasSecuencias"

        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenaValido() Then
            Cadena = Cadena & " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return Cadena

    End Function

    ''' <summary>
    ''' Accepts the sort settings only when the direction is ASC or DESC and the field text is a
    ''' list of plain or alias-qualified column names. Rejected settings make every builder use its
    ''' default ORDER BY.
    ''' </summary>
    Private Function _OrdenaValido() As Boolean
        ' Trimming and upper-casing with the invariant culture lets " desc " pass as DESC.
        Dim Direccion As String = TipoOrdena.ToString.Trim.ToUpperInvariant
        If Direccion <> "ASC" AndAlso Direccion <> "DESC" Then Return False
        ' The pattern allows names made of letters, digits and underscores that do not start with
        ' a digit, with at most one dot prefix, separated by commas and optional spaces. "DE.Peso,
        ' E.IDBodega" passes. "DE.Peso DESC" and "Peso;x" fail, because a space followed by a word
        ' and any other symbol are not allowed.
        Return Regex.IsMatch(CampoOrdena.ToString, "^\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?\s*(,\s*[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?\s*)*$")
    End Function

End Class
