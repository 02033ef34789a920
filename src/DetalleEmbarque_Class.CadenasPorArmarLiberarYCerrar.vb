' Builds the SELECT statements that load DetalleEmbarque rows for the shipment screens: details
' still to be assembled, details to be released, details to be closed (two variants), and a report
' of one detail joined to its output lines. Each builder first calls CadenaOuter. It then
' concatenates the column list, joins and filters from instance properties such as IDBodega,
' IDCompania, IDUsuario and IDEmbarque, and ends with an ORDER BY. The assemble and release
' builders read the strDB application setting to choose SQL Server, Oracle or DB2 syntax for one
' subquery. Text values are embedded as quoted literals with single quotes doubled, and the four
' list builders share _ClausulaOrdenamiento for ordering.
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Imports LORSANIX.General_Module


Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

    '================================================================================================
    'Esta función crea la cadena sql para hacer la consulta de DetalleEmbarque, para embarques por armar
    '================================================================================================
    Private Function _CreaCadenaConsultaPorArmar() As String
        ' The strDB setting names the database dialect, and only its first value is read.
        ' GetValues replaces the one-slot array with whatever the configuration holds. When the
        ' key is absent it returns Nothing, and GetValue(0) below then raises an exception.
        Dim strValoresDB(0) As String
        strValoresDB = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")

        Dim strCadenaConsulta As String

        CadenaOuter()

        ' Each ID from DE is paired with the Nombre of its catalog table under a Nombre alias.
        ' Unlike the release and close builders, this list returns DE.IDBodega rather than
        ' E.IDBodega and has no IDTipoEmbarque columns, even though TipoEmbarque is joined.
        strCadenaConsulta = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDAnden, A.Nombre as NombreAnden,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        strCadenaConsulta = strCadenaConsulta & " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        strCadenaConsulta = strCadenaConsulta & " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        strCadenaConsulta = strCadenaConsulta & " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        strCadenaConsulta = strCadenaConsulta & " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        ' Embarque, TipoEmbarque, EstadoEmbarque and TipoAgrupacion are comma-listed and joined
        ' through WHERE equalities. DetalleEmbarque comes last so that each LEFT JOIN below can
        ' reference DE in its ON condition. Every outer join here uses only DE columns, including
        ' Bodega on DE.IDBodega, so E can stay in the comma list.
        strCadenaConsulta = strCadenaConsulta & " FROM Embarque E,TipoEmbarque TE,EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        ' The outer joins keep a detail even when its transport, dock, location or state columns
        ' are null or match no catalog row; the matching Nombre columns then come back null. Anden
        ' and Ubicacion match on the bodega as well as on their own ID.
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "

        ' These inner joins are equalities, so a detail whose estado or agrupación has no catalog
        ' row is dropped. Bodega and compañía are written below as unquoted numbers taken from the
        ' instance.
        strCadenaConsulta = strCadenaConsulta & " WHERE DE.IDEmbarque = E.IDEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND E.IDTipoEmbarque = TE.IDTipoEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega = " & Me.IDBodega.ToString
        strCadenaConsulta = strCadenaConsulta & " AND E.IDCompania = " & Me.IDCompania.ToString

        'Filtro de acuerdo al estado
        strCadenaConsulta = strCadenaConsulta & " AND ((DE.IDEstadoEmbarque IN (1,2))"
        ' With the line above, this opens a group that accepts states 1 and 2 outright. State 3
        ' passes only when surtido has not started (null or 1) and no matching DetalleTareaSurtido
        ' task in state 5 or 13 has a user assigned. Example: a detail in state 3, surtido 1, with
        ' a state-5 task that has an IDUsuario is excluded; if that task's IDUsuario is null, the
        ' detail is kept.
        strCadenaConsulta = strCadenaConsulta & " OR  (DE.IDEstadoEmbarque = 3 "
        strCadenaConsulta = strCadenaConsulta & " AND (DE.IDEstadoSurtido IS NULL OR DE.IDEstadoSurtido = 1)"
        ' The exclusion subquery compares the key pair (IDEmbarque, IDDetalleEmbarque) against
        ' DetalleTareaSurtido, and each dialect spells this differently. Every branch ends with
        ' three closing parentheses: one for the subquery, one for the state-3 group and one for
        ' the outer OR group. strDB must therefore hold SQL, ORA or DB2 for the statement to be
        ' complete.
        Select Case CStr(strValoresDB.GetValue(0))
            Case "SQL"
                ' Both sides collapse the key into one string: IDEmbarque followed by STR of the
                ' detail number, which right-aligns it in a ten-character field. Example: 'E100'
                ' and 7 become 'E100' plus nine spaces and '7'. The subquery builds its values the
                ' same way, so equal keys produce equal strings.
                strCadenaConsulta = strCadenaConsulta & " AND (DE.IDEmbarque + STR(DE.IDDetalleEmbarque)) NOT IN ("
                strCadenaConsulta = strCadenaConsulta & " SELECT IDEmbarque + STR(IDDetalleEmbarque)"
                strCadenaConsulta = strCadenaConsulta & " FROM DetalleTareaSurtido"
                strCadenaConsulta = strCadenaConsulta & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                strCadenaConsulta = strCadenaConsulta & " AND IDUsuario IS NOT NULL)))"
            Case "ORA"
                ' Oracle accepts the pair directly as a row-value NOT IN, so no combined string is
                ' built.
                strCadenaConsulta = strCadenaConsulta & " AND (DE.IDEmbarque,DE.IDDetalleEmbarque) NOT IN ("
                strCadenaConsulta = strCadenaConsulta & " SELECT IDEmbarque,IDDetalleEmbarque"
                strCadenaConsulta = strCadenaConsulta & " FROM DetalleTareaSurtido"
                strCadenaConsulta = strCadenaConsulta & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                strCadenaConsulta = strCadenaConsulta & " AND IDUsuario IS NOT NULL)))"
            Case "DB2"
                ' DB2 uses CONCAT with CHAR of the detail number to form the same kind of
                ' single-value key on both sides.
                strCadenaConsulta = strCadenaConsulta & " AND (DE.IDEmbarque CONCAT CHAR(DE.IDDetalleEmbarque)) NOT IN ("
                strCadenaConsulta = strCadenaConsulta & " SELECT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                strCadenaConsulta = strCadenaConsulta & " FROM DetalleTareaSurtido"
                strCadenaConsulta = strCadenaConsulta & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                strCadenaConsulta = strCadenaConsulta & " AND IDUsuario IS NOT NULL)))"
        End Select

        ' Limits the result to bodegas the user holds in UsuarioBodegaCompania for this compañía;
        ' it is always applied in this builder. IDUsuario is embedded as a quoted literal with
        ' each single quote doubled, so ab'c becomes 'ab''c'. Together with E.IDBodega = IDBodega,
        ' the result is empty when the user lacks that bodega.
        strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega IN "
        strCadenaConsulta = strCadenaConsulta & " (SELECT IDBodega FROM UsuarioBodegaCompania "
        strCadenaConsulta = strCadenaConsulta & " WHERE IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        strCadenaConsulta = strCadenaConsulta & " AND IDCompania = " & Me.IDCompania.ToString & ")"

        ' The ORDER BY goes after every WHERE condition. _ClausulaOrdenamiento returns the
        ' caller's validated column and direction, or the default order by embarque and detail.
        strCadenaConsulta = strCadenaConsulta & _ClausulaOrdenamiento()

        Return strCadenaConsulta
    End Function
    '================================================================================================
    'Esta función crea la cadena sql para hacer la consulta de DetalleEmbarque, para embarques por liberar
    '================================================================================================
    Private Function _CreaCadenaConsultaPorLiberar() As String
        ' Same dialect lookup as the assemble query; a missing strDB key makes GetValue(0) fail.
        Dim strValoresDB(0) As String
        strValoresDB = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB")

        Dim strCadenaConsulta As String

        CadenaOuter()

        ' Same columns as the assemble query plus E.IDTipoEmbarque and its name. The bodega here
        ' comes from the shipment header (E.IDBodega) instead of the detail.
        strCadenaConsulta = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " E.IDTipoEmbarque,TE.Nombre as NombreTipoEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDRecepcionTransporte,E.IDBodega,B.Nombre as NombreBodega,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDAnden, A.Nombre as NombreAnden,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        strCadenaConsulta = strCadenaConsulta & " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        strCadenaConsulta = strCadenaConsulta & " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        strCadenaConsulta = strCadenaConsulta & " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        strCadenaConsulta = strCadenaConsulta & " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        strCadenaConsulta = strCadenaConsulta & " FROM TipoEmbarque TE,EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        ' Embarque is inner-joined inside the JOIN chain rather than comma-listed, because the
        ' Bodega join below references E.IDBodega. An ON condition can only see tables already in
        ' its own join chain, so moving E back to the comma list would break that reference.
        strCadenaConsulta = strCadenaConsulta & " INNER JOIN Embarque E ON E.IDEmbarque = DE.IDEmbarque "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        ' The bodega name comes from the header, while Anden and Ubicacion still match on
        ' DE.IDBodega.
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Bodega B ON B.IDBodega = E.IDBodega "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "

        ' There is no DE.IDEmbarque = E.IDEmbarque equality here because the INNER JOIN already
        ' carries it.
        strCadenaConsulta = strCadenaConsulta & " WHERE E.IDTipoEmbarque = TE.IDTipoEmbarque "
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega = " & Me.IDBodega.ToString
        strCadenaConsulta = strCadenaConsulta & " AND E.IDCompania = " & Me.IDCompania.ToString

        'Filtro de acuerdo al estado
        strCadenaConsulta = strCadenaConsulta & " AND ((DE.IDEstadoEmbarque = 2)"
        ' The state filter drops state 1: state 2 passes outright, and state 3 passes under the
        ' same surtido and task conditions as the assemble query. Example: a detail in state 1
        ' appears in the assemble list but never here.
        strCadenaConsulta = strCadenaConsulta & " OR  (DE.IDEstadoEmbarque = 3 "
        strCadenaConsulta = strCadenaConsulta & " AND (DE.IDEstadoSurtido IS NULL OR DE.IDEstadoSurtido = 1)"
        ' The dialect branches match the assemble query, each closing the same three parentheses.
        Select Case CStr(strValoresDB.GetValue(0))
            Case "SQL"
                strCadenaConsulta = strCadenaConsulta & " AND (DE.IDEmbarque + STR(DE.IDDetalleEmbarque)) NOT IN ("
                strCadenaConsulta = strCadenaConsulta & " SELECT IDEmbarque + STR(IDDetalleEmbarque)"
                strCadenaConsulta = strCadenaConsulta & " FROM DetalleTareaSurtido"
                strCadenaConsulta = strCadenaConsulta & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                strCadenaConsulta = strCadenaConsulta & " AND IDUsuario IS NOT NULL)))"
            Case "ORA"
                strCadenaConsulta = strCadenaConsulta & " AND (DE.IDEmbarque,DE.IDDetalleEmbarque) NOT IN ("
                strCadenaConsulta = strCadenaConsulta & " SELECT IDEmbarque,IDDetalleEmbarque"
                strCadenaConsulta = strCadenaConsulta & " FROM DetalleTareaSurtido"
                strCadenaConsulta = strCadenaConsulta & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                strCadenaConsulta = strCadenaConsulta & " AND IDUsuario IS NOT NULL)))"
            Case "DB2"
                strCadenaConsulta = strCadenaConsulta & " AND (DE.IDEmbarque CONCAT CHAR(DE.IDDetalleEmbarque)) NOT IN ("
                strCadenaConsulta = strCadenaConsulta & " SELECT IDEmbarque CONCAT CHAR(IDDetalleEmbarque)"
                strCadenaConsulta = strCadenaConsulta & " FROM DetalleTareaSurtido"
                strCadenaConsulta = strCadenaConsulta & " WHERE (IDEstadoTarea = 5 OR IDEstadoTarea = 13)"
                strCadenaConsulta = strCadenaConsulta & " AND IDUsuario IS NOT NULL)))"
        End Select
        ' Same unconditional user-bodega restriction as the assemble query.
        strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega IN "
        strCadenaConsulta = strCadenaConsulta & " (SELECT IDBodega FROM UsuarioBodegaCompania "
        strCadenaConsulta = strCadenaConsulta & " WHERE IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
        strCadenaConsulta = strCadenaConsulta & " AND IDCompania = " & Me.IDCompania.ToString & ")"

        strCadenaConsulta = strCadenaConsulta & _ClausulaOrdenamiento()

        Return strCadenaConsulta
    End Function

    '================================================================================================
    'Esta función crea la cadena sql para hacer la consulta de DetalleEmbarque, para embarques por cerrar
    '================================================================================================
    Private Function _CreaCadenaConsultaPorCerrarRemision() As String

        ' This builder and the next do not read strDB, because none of their filters depend on the
        ' dialect.
        CadenaOuter()

        Dim strCadenaConsulta As String

        ' Columns and joins match the release query, including the INNER JOIN on Embarque that the
        ' Bodega join on E.IDBodega needs.
        strCadenaConsulta = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " E.IDTipoEmbarque,TE.Nombre as NombreTipoEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDRecepcionTransporte,E.IDBodega,B.Nombre as NombreBodega,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDAnden, A.Nombre as NombreAnden,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        strCadenaConsulta = strCadenaConsulta & " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        strCadenaConsulta = strCadenaConsulta & " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        strCadenaConsulta = strCadenaConsulta & " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        strCadenaConsulta = strCadenaConsulta & " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        strCadenaConsulta = strCadenaConsulta & " FROM TipoEmbarque TE,EstadoEmbarque EE,TipoAgrupacion TA,DetalleEmbarque DE "
        strCadenaConsulta = strCadenaConsulta & " INNER JOIN Embarque E ON E.IDEmbarque = DE.IDEmbarque "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Bodega B ON B.IDBodega = E.IDBodega "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "

        strCadenaConsulta = strCadenaConsulta & " WHERE E.IDTipoEmbarque = TE.IDTipoEmbarque "
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"

        ' Bodega and compañía narrow the result only when nonzero. A zero value lists details from
        ' all bodegas or compañías that the other conditions allow.
        If Me.IDBodega <> 0 Then
            strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            strCadenaConsulta = strCadenaConsulta & " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        ' The flag is always compared as a quoted text literal, so only details whose
        ' CierraEmbarqueAutomatico equals the instance value are returned.
        strCadenaConsulta = strCadenaConsulta & " AND DE.CierraEmbarqueAutomatico = '" & Replace(Me.CierraEmbarqueAutomatico, "'", "''") & "'"
        ' A detail qualifies when its shipment has DetalleSalida lines, has no RegistroSurtido
        ' rows, and has at least one detail in embarque state 4 or 6 with surtido 5 or 6. That
        ' last test looks at any detail of the same shipment, not only this row. Example: shipment
        ' E with detail 1 (state 4, surtido 5) and detail 2 (state 3) returns both, if the other
        ' conditions hold.
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEmbarque in (Select Distinct IDEmbarque From DetalleSalida Where IDEmbarque not in (Select Distinct IDEmbarque From RegistroSurtido) And IDEmbarque in (Select IDEmbarque From DetalleEmbarque Where IDEstadoEmbarque in (4, 6) and IDEstadoSurtido in (5, 6))) "
        ' Excludes shipments that have a DetalleSalida line whose IDDocumentoSalida equals the
        ' DocumentoReferencia of a DocumentoSalida listed in AndendoctoSalida. The IS NOT NULL
        ' test keeps null shipment IDs out of that list.
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEmbarque Not in (Select Distinct IDEmbarque From DetalleSalida Where IDEmbarque is not Null and  IDDocumentoSalida in (Select DocumentoReferencia From DocumentoSalida Where IDDocumentoSalida in (Select IDDocumentoSalida From AndendoctoSalida)))"

        ' IDEmbarque acts as a prefix: the escaped text is followed by the % wildcard, so E10
        ' matches E10, E100 and E10A. When IDEmbarque is Nothing, no shipment filter is added.
        If Me.IDEmbarque <> Nothing Then
            strCadenaConsulta = strCadenaConsulta & " AND DE.IDEmbarque Like '" & Replace(Me.IDEmbarque, "'", "''") & "%' "
        End If

        ' The dock filter is added only when IDAnden differs from Nothing, which for a numeric
        ' property means nonzero. The value is written unquoted.
        If Me.IDAnden <> Nothing Then
            strCadenaConsulta = strCadenaConsulta & " AND DE.IDAnden = " & Me.IDAnden.ToString & " "
        End If

        ' When IDUsuario is set, results are restricted to the user's bodegas. The compañía
        ' condition inside the subquery is added only when IDCompania is nonzero, and the closing
        ' parenthesis is appended in both cases.
        If Me.IDUsuario <> Nothing Then
            strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega IN "
            strCadenaConsulta = strCadenaConsulta & " (SELECT IDBodega FROM UsuarioBodegaCompania "
            strCadenaConsulta = strCadenaConsulta & " WHERE IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
            If Me.IDCompania <> 0 Then
                strCadenaConsulta = strCadenaConsulta & " AND IDCompania = " & Me.IDCompania.ToString
            End If
            strCadenaConsulta = strCadenaConsulta & ")"

        End If

        ' The same ordering helper as the other list builders, appended after all optional
        ' filters.
        strCadenaConsulta = strCadenaConsulta & _ClausulaOrdenamiento()

        Return strCadenaConsulta
    End Function

    '================================================================================================
    'Esta función crea la cadena sql para hacer la consulta de DetalleEmbarque, para embarques por cerrar
    '================================================================================================
    Private Function _CreaCadenaConsultaPorCerrar() As String

        CadenaOuter()

        Dim strCadenaConsulta As String

        ' Same columns and joins as the release query; only the WHERE conditions differ.
        strCadenaConsulta = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " E.IDTipoEmbarque,TE.Nombre as NombreTipoEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDRecepcionTransporte,E.IDBodega,B.Nombre as NombreBodega,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDAnden, A.Nombre as NombreAnden,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        strCadenaConsulta = strCadenaConsulta & " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        strCadenaConsulta = strCadenaConsulta & " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        strCadenaConsulta = strCadenaConsulta & " DE.CargaPiso,DE.CargaCamion,DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        strCadenaConsulta = strCadenaConsulta & " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"
        strCadenaConsulta = strCadenaConsulta & " FROM TipoEmbarque TE,EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        strCadenaConsulta = strCadenaConsulta & " INNER JOIN Embarque E ON E.IDEmbarque = DE.IDEmbarque "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Bodega B ON B.IDBodega = E.IDBodega "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "

        strCadenaConsulta = strCadenaConsulta & " WHERE E.IDTipoEmbarque = TE.IDTipoEmbarque "
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"
        ' As in the remission variant, bodega and compañía narrow the result only when nonzero.
        If Me.IDBodega <> 0 Then
            strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            strCadenaConsulta = strCadenaConsulta & " AND E.IDCompania = " & Me.IDCompania.ToString
        End If
        strCadenaConsulta = strCadenaConsulta & " AND DE.CierraEmbarqueAutomatico = '" & Replace(Me.CierraEmbarqueAutomatico, "'", "''") & "'"
        ' A detail is ready to close when its embarque and surtido states are both 6 and its
        ' loading state fits its CargaCamion flag. With truck loading (SI), carga must be 3;
        ' without it (NO), carga must be null or 1. Example: state 6, surtido 6, CargaCamion NO
        ' and IDEstadoCarga 3 is excluded, while IDEstadoCarga 1 is kept.
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEstadoEmbarque = 6"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEstadoSurtido = 6 "
        strCadenaConsulta = strCadenaConsulta & " AND ((DE.IDEstadoCarga = 3 AND DE.CargaCamion = 'SI')"
        strCadenaConsulta = strCadenaConsulta & " OR (DE.IDEstadoCarga IS NULL AND DE.CargaCamion = 'NO')"
        strCadenaConsulta = strCadenaConsulta & " OR (DE.IDEstadoCarga = 1 AND DE.CargaCamion = 'NO'))"
        ' The user-bodega restriction is optional here, with the same conditional compañía clause
        ' as the remission variant.
        If Me.IDUsuario <> Nothing Then
            strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega IN "
            strCadenaConsulta = strCadenaConsulta & " (SELECT IDBodega FROM UsuarioBodegaCompania "
            strCadenaConsulta = strCadenaConsulta & " WHERE IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
            If Me.IDCompania <> 0 Then
                strCadenaConsulta = strCadenaConsulta & " AND IDCompania = " & Me.IDCompania.ToString
            End If
            strCadenaConsulta = strCadenaConsulta & ")"

        End If
        strCadenaConsulta = strCadenaConsulta & _ClausulaOrdenamiento()

        Return strCadenaConsulta
    End Function


    '================================================================================================
    'Esta funcion crea la cadena sql para hacer la consulta para el reporte de armado de embarque
    '================================================================================================
    Private Function _CreaCadenaConsultaReporteArmadoEmbarque() As String

        CadenaOuter()

        Dim strCadenaConsulta As String

        ' Returns one row per DetalleSalida line of a single shipment detail, with the detail's
        ' bodega, compañía and state names beside each line's product and quantities.
        strCadenaConsulta = " SELECT DE.IDEmbarque, DE.IDDetalleEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " E.IDBodega, B.Nombre as NombreBodega,"
        strCadenaConsulta = strCadenaConsulta & " E.IDCompania, C.Nombre as NombreCompania,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoEmbarque,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoSurtido, ES.Nombre as NombreEstadoSurtido,"
        strCadenaConsulta = strCadenaConsulta & " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        strCadenaConsulta = strCadenaConsulta & " DE.Peso,DE.Volumen,DS.IDDocumentoSalida,DS.IDDetalleSalida,"
        strCadenaConsulta = strCadenaConsulta & " DS.IDSubdetalleSalida, DS.IDProducto, P.Nombre NombreProducto,"
        strCadenaConsulta = strCadenaConsulta & " DS.CantidadImportada, DS.CantidadRequerida, DS.CantidadAsignada,"
        strCadenaConsulta = strCadenaConsulta & " DS.CantidadSurtida, DS.CantidadCargada, DE.LiberaTareasSecuencias"
        ' Every join except the surtido and carga states is a WHERE equality. A detail with no
        ' DetalleSalida lines, or whose product is missing from Producto for that compañía,
        ' therefore yields no rows. The LEFT JOINs can reference DE because it is last in the
        ' comma list.
        strCadenaConsulta = strCadenaConsulta & " FROM DetalleSalida DS, EstadoEmbarque EE, "
        strCadenaConsulta = strCadenaConsulta & " Embarque E, Bodega B, Compania C, Producto P, DetalleEmbarque DE "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        strCadenaConsulta = strCadenaConsulta & " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "

        strCadenaConsulta = strCadenaConsulta & " WHERE DS.IDEmbarque = DE.IDEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND DS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND DS.IDCompania = P.IDCompania"
        strCadenaConsulta = strCadenaConsulta & " AND DS.IDProducto = P.IDProducto"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEmbarque = E.IDEmbarque"
        strCadenaConsulta = strCadenaConsulta & " AND E.IDBodega = B.IDBodega"
        strCadenaConsulta = strCadenaConsulta & " AND E.IDCompania = C.IDCompania"
        ' Both keys are required: IDEmbarque must match exactly as an escaped literal, and
        ' IDDetalleEmbarque as a number. No bodega, compañía or user filter applies.
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        strCadenaConsulta = strCadenaConsulta & " AND DE.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString

        ' The ordering is fixed by shipment, document and line. This report skips
        ' _ClausulaOrdenamiento, so CampoOrdena and TipoOrdena have no effect on it.
        strCadenaConsulta = strCadenaConsulta & " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque,DS.IDDocumentoSalida,DS.IDDetalleSalida"

        Return strCadenaConsulta
    End Function

    '================================================================================================
    'Esta funcion arma la clausula ORDER BY a partir del campo y tipo de ordenamiento
    '================================================================================================
    Private Function _ClausulaOrdenamiento() As String
        ' This fallback is used whenever the caller's ordering is absent or fails validation. DE
        ' is the alias every list builder gives DetalleEmbarque, so it resolves in all four
        ' queries.
        Const strOrdenDefault As String = " ORDER BY DE.IDEmbarque, DE.IDDetalleEmbarque"
        ' Or evaluates both comparisons. If either property is unset, the default is returned, so
        ' a column given without a direction, or a direction without a column, is ignored.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Return strOrdenDefault
        End If
        ' Both values are trimmed before validation, so surrounding spaces do not cause a
        ' rejection.
        Dim strCampo As String = CStr(Me.CampoOrdena).Trim()
        Dim strTipo As String = CStr(Me.TipoOrdena).Trim()
        ' An identifier starts with a letter or underscore and continues with letters, digits or
        ' underscores. It may be qualified by one alias and a dot, as in Peso or DE.Peso.
        Dim strIdentificador As String = "[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?"
        ' The column text must be one or more such identifiers separated by commas, and the
        ' direction must be ASC or DESC in any case. Example: 'DE.Peso , E.IDBodega' with 'desc'
        ' passes. 'DE.Peso DESC' given as the column fails because of the inner space, and so does
        ' any text with quotes, semicolons or brackets; each returns the default.
        If Not Regex.IsMatch(strCampo, "^" & strIdentificador & "(\s*,\s*" & strIdentificador & ")*$") _
            OrElse Not Regex.IsMatch(strTipo, "^(ASC|DESC)$", RegexOptions.IgnoreCase) Then
            Return strOrdenDefault
        End If
        ' The direction is appended once after the whole list, so it applies to the last column
        ' only. Example: 'DE.Peso, E.IDBodega' with DESC sorts Peso ascending, the SQL default,
        ' and IDBodega descending.
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function
End Class
