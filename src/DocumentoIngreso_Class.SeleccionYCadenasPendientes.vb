Imports System.Data.SqlClient
Imports System.Web


Partial Public Class DocumentoIngreso_Class

    Inherits EntidadGenerica_Class

#Region "Variables públicas de la Clase"
#End Region

#Region "Funciones Públicas de la Clase"

    ''' <summary>
    ''' Función que retorna un DataSet con los DocumentoIngreso que correspondan a los filtros seleccionados.
    ''' </summary>
    ''' <returns>Retorna un DataSet con la información del DocumentoIngreso seleccionado.</returns>
    ''' <remarks>Las siguientes propiedades de la clase DocumentoIngreso_Class deben poseer un valor cargado, 
    ''' Propiedad a evaluar: CampoOrdena y TipoOrdena, los cuales no podrán estar vacíos.
    ''' Propiedades a evaluar en la cláusula Where: IDBodega, IDCompania. Los cuales no podrán estar vacíos.
    ''' En base a las propiedades cargadas se arma la cadena SQL que recupera el DocumentoIngreso_Class de la base de datos.
    ''' </remarks>

    Private Function _Selecciona() As DataSet
        Dim _TipoDB As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()

        Dim strSQL As String
        strSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        ' Destino is the only LEFT OUTER JOIN, so documents without a matching destino still
        ' appear with NombreDestino NULL. Every other join is INNER, so a document missing any of
        ' those rows is left out.
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino"
        ' WHERE 1 = 1 lets every optional filter below be appended as " AND ..." regardless of
        ' which ones precede it.
        strSQL &= " WHERE 1 = 1"
        ' Zero means no warehouse filter. Any other value restricts the list to that IDBodega, and
        ' IDCompania follows the same rule.
        If IDBodega <> 0 Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' If either CampoOrdena or TipoOrdena is not loaded, the list falls back to ascending
        ' IDDocumentoIngreso. Both must be loaded for a custom order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDDocumentoIngreso"
        Else
            strSQL &= " ORDER BY " & _CampoOrdenaSQL() & " " & _TipoOrdenaSQL()
        End If

        Dim dtsResultado As DataSet
        ' When _EsTransaccion is set the query is passed Comando. Otherwise the helper runs it
        ' without it.
        If _EsTransaccion Then
            dtsResultado = _TipoDB.SeleccionaDB(strSQL, "DocumentoIngreso", Comando)
        Else
            dtsResultado = _TipoDB.SeleccionaDB(strSQL, "DocumentoIngreso")
        End If

        ' Error state is copied from the database helper after every call, replacing any earlier
        ' value. Callers read _Err and _ErrorStr.
        _Err = _TipoDB.Err
        _ErrorStr = _TipoDB.ErrorStr

        Return dtsResultado

    End Function

#End Region

#Region "Funciones de Consultas SQL"

    ''' <summary>
    ''' Función que genera una sentencia SELECT de SQL para ser usada en una consulta a la base de datos.
    ''' </summary>
    ''' <param name="cadOuter">Cadena de SQL usada en conjunto con el objeto AutoCompleteExtender 
    ''' formada por clausulas LEFT OUTER JOIN</param>
    ''' <returns>Retorna la sentencia formada para ser usada en una consulta</returns>
    ''' <remarks>Las siguientes propiedades de la clase DocumentoIngreso_Class deben poseer un valor cargado, 
    ''' Propiedad a evaluar en la cláusula Where: IDBodega, IDCompania, los cuales no podrán estar vacíos.
    ''' En base a las propiedades cargadas se arma la cadena SQL que recupera el DocumentoIngreso_Class de la base de datos.
    ''' </remarks>
    Private Function _SqlSelecciona(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        ' NULL AS IDAnden gives this result shape the same IDAnden column as the query joined to
        ' RecepcionTransporte, always empty here.
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, NULL AS IDAnden"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino"
        strSQL &= " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' Returned without ORDER BY and still inside the WHERE clause, so callers can append
        ' further AND conditions. The ORDER BY must always be added last.
        Return strSQL

    End Function
    ''' <summary>
    ''' Función que genera una cadena SQL básica para una consulta de DocumentoIngreso_Class.
    ''' </summary>
    ''' <param name="cadOuter">Cadena de SQL usada en conjunto con el objeto AutoCompleteExtender 
    ''' formada por clausulas LEFT OUTER JOIN</param>
    ''' <returns>Retorna la cadena SQL generales formada para una consulta</returns>
    Private Function _CreaCadenaSeleccionaGeneral(ByVal cadOuter As String) As String
        Dim strSQL As String

        'Obtengo la cadena SQL General
        strSQL = _SqlSelecciona(cadOuter)

        'Si existe un campo de ordenamiento cargado
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDDocumentoIngreso"
        Else
            strSQL &= " ORDER BY " & _CampoOrdenaSQL() & " " & _TipoOrdenaSQL()
        End If

        Return strSQL
    End Function
    ''' <summary>
    ''' Función que genera una cadena SQL específica con condiciones de DEstino FechaInicio y FechaFin activas
    ''' </summary>
    ''' <param name="cadOuter">Cadena de SQL usada en conjunto con el objeto AutoCompleteExtender 
    ''' formada por clausulas LEFT OUTER JOIN</param>
    ''' <returns>Retorna la cadena SQL para la selección de Ingresos Pendientes de Recepción, validando Ingresos
    ''' que ya Iniciaron la recepción de mercadería entre las fechas del filtro (FechaInicio y FechaFin)</returns>
    ''' <remarks>Esta cadena SQL selecciona todos los Ingresos pendientes (IDEstadoIngreso = 1,2), 
    ''' que posean fecha de indicio de descarga entre las fecha del filtro (FechaInicio y FechaFin)</remarks>
    Private Function _CreaCadenaSeleccionaSeleccionaPendientes(ByVal cadOuter As String) As String
        Dim strSQL As String
        'Obtengo la cadena SQL General
        strSQL = _SqlSelecciona(cadOuter)

        'Le agrego que busque los ingresos pendientes (IDEstadoIngreso = 1,2)
        strSQL &= " AND DI.IDEstadoIngreso IN (1,2)"

        'Si se ha cargado una fecha inicio realiza el filtro por la Fecha de Documento
        If FechaInicial <> Nothing Then
            ' In this query FechaInicial and FechaFinal bound FechaDocumento, while FechaInicio
            ' and FechaFin bound the DI.FechaInicio and DI.FechaFin columns themselves. In the
            ' other pending queries FechaInicio and FechaFin bound FechaDocumento instead.
            strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicial)
        End If

        'Si se ha cargado una fecha fin realiza el filtro por la Fecha de Documento
        If FechaFinal <> Nothing Then
            strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFinal)
        End If

        If FechaInicio <> Nothing Then
            strSQL &= " AND DI.FechaInicio >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> Nothing Then
            strSQL &= " AND DI.FechaFin <= " & FormateaFecha(FechaFin)
        End If

        'Si existe un campo de ordenamiento cargado
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDDocumentoIngreso"
        Else
            strSQL &= " ORDER BY " & _CampoOrdenaSQL() & " " & _TipoOrdenaSQL()
        End If

        Return strSQL
    End Function
    ''' <summary>
    ''' Función que retorna una lista con aquellos Ingresos Pendientes (IDEstadoIngreso = 1,2) que serán vigentes
    ''' (FechaFin >= FechaActual) a la Fecha de Hoy.
    ''' en aquellas bodegas y compañías que no requieren cita, no requieren modulo de patios, y no han iniciado recpción.
    ''' </summary>
    ''' <remarks>El Filtro de Tipo de Ingreso, Bodega y Compañía son opcionales. La cadena SQL filtrará los ingresos 
    ''' desde la fecha actual hacia adelante.
    ''' Además se incluyen las fechas de documento e inicio descarga en caso que exista información de está en los 
    ''' filtros
    ''' </remarks>
    Private Function _CreaCadenaSeleccionaPendientesSinAnden(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        ' The two configuration flags are returned so each row carries the patio and cita settings
        ' of its warehouse, company and type.
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        ' INNER JOIN on the warehouse, company and type triple. A document with no matching
        ' ConfiguracionIngreso row is dropped, and each matching configuration row produces its
        ' own result row.
        strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        strSQL &= " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        'Se agrega el filtro para incluir solo Ingresos vigentes
        strSQL &= " AND DI.FechaFin >= " & FormateaFecha(Now)

        'Le agrego que busque los ingresos pendientes (IDEstadoIngreso = 1,2)
        strSQL &= " AND DI.IDEstadoIngreso IN (1,2)"

        'Se agrega el filtro que el ingreso no posea anden (No ha comenzado la descarga)
        strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso"
        strSQL &= " FROM RecepcionDoctoIngreso)"

        If FechaInicio <> Nothing Then
            strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> Nothing Then
            strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        'Si existe un campo de ordenamiento cargado, lo usa en la cadena SQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDDocumentoIngreso"
        Else
            strSQL &= " ORDER BY " & _CampoOrdenaSQL() & " " & _TipoOrdenaSQL()
        End If

        Return strSQL
    End Function
    ''' <summary>
    ''' Función que retorna una lista de Ingresos Pendientes (IDEstadoIngreso = 1,2) que no se hayan iniciado su
    ''' proceso de recepción. Filtra solo en aquellas bodegas, compañía y tipo de ingreso que son 
    ''' requeridos módulo de patios (ConfiguracionIngreso.AplicaModuloPatios = 'SI').
    ''' </summary>
    ''' <param name="cadOuter">Cadena de SQL usada en conjunto con el objeto AutoCompleteExtender 
    ''' formada por clausulas LEFT OUTER JOIN</param>
    ''' <returns>La cadena SQL formada para esta consulta</returns>
    ''' <remarks>La lista de Ingresos Pendientes (IDEstadoIngreso = 1,2) a retornar, debe ser de aquellos que no han 
    ''' iniciado su proceso de recepción de mercadería (IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso FROM RecepcionDoctoIngreso))
    ''' El Filtro de Tipo de Ingreso, Bodega, Compañía son opcionales
    ''' La consulta buscará todos los ingresos cuyo indicio de descarga se encuentre en el rango de fechas
    ''' (FechaInicio - FechaFin), en caso que dichas propiedades halla un valor cargado.
    ''' </remarks>
    Private Function _CreaCadenaSeleccionaPendientesSinAndenConModPatio(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        ' Only combinations whose AplicaModuloPatios is exactly 'SI' are listed. Any other value,
        ' including NULL, excludes them.
        strSQL &= " WHERE ConfI.AplicaModuloPatios = 'SI'"

        If IDBodega <> 0 Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        'Le agrego que busque los ingresos pendientes (IDEstadoIngreso = 1,2)
        strSQL &= " AND DI.IDEstadoIngreso IN (1,2)"

        'Se agrega el filtro que el ingreso no posea anden (No ha comenzado la descarga)
        strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso"
        strSQL &= " FROM RecepcionDoctoIngreso)"

        'Se filtra aquellos ingresos que no se encuentran cargados en el llamador
        If IDUsuario <> Nothing And NombreVariable <> Nothing Then
            ' Excludes documents whose ID appears as Valor in a VariablesPC row of this user whose
            ' NombreVariable starts with the given text. For example "Llamador" matches
            ' "Llamador", "Llamador1" and "LlamadorX". A % or _ inside NombreVariable acts as a
            ' LIKE wildcard, and Valor must not be NULL for the same NOT IN reason.
            strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT Valor FROM VariablesPC"
            ' Each single quote is doubled so the value stays one string literal. For example a'b
            ' is written as 'a''b'.
            strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
            strSQL &= " AND NombreVariable LIKE '" & Replace(NombreVariable, "'", "''") & "%')"
        End If

        If FechaInicio <> Nothing Then
            strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> Nothing Then
            strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        'Si existe un campo de ordenamiento cargado, lo usa en la cadena SQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDDocumentoIngreso"
        Else
            strSQL &= " ORDER BY " & _CampoOrdenaSQL() & " " & _TipoOrdenaSQL()
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Función que retorna una lista de Ingresos Pendientes (IDEstadoIngreso = 1,2) que se hayan iniciado su
    ''' proceso de recepción. Quitando Filtro cargado
    ''' </summary>
    ''' <param name="cadOuter">Cadena de SQL usada en conjunto con el objeto AutoCompleteExtender 
    ''' formada por clausulas LEFT OUTER JOIN</param>
    ''' <returns>La cadena SQL formada para esta consulta</returns>
    ''' <remarks>La lista de Ingresos Pendientes (IDEstadoIngreso = 1,2) a retornar, sin considerar si ya
    ''' iniciaron la recepción de mercadería.
    ''' El Filtro de Bodega y Compañía son opcionales
    ''' La consulta buscará todos los ingresos cuya fecha de documento se encuentre en el rango de fechas
    ''' (FechaInicio - FechaFin), en caso que dichas propiedades halla un valor cargado.
    ''' </remarks>
    Private Function _CreaCadenaSeleccionaPendientesSinAndenConModPatioSimultaneo(ByVal cadOuter As String) As String
        Dim strSQL As String

        ' Same shape and filters as the query above, except that documents which already started
        ' reception are not excluded here.
        strSQL = "SELECT DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        strSQL &= " WHERE ConfI.AplicaModuloPatios = 'SI'"

        If IDBodega <> 0 Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        'Le agrego que busque los ingresos pendientes (IDEstadoIngreso = 1,2)
        strSQL &= " AND DI.IDEstadoIngreso IN (1,2)"

        'Se filtra aquellos ingresos que no se encuentran cargados en el llamador
        If IDUsuario <> Nothing And NombreVariable <> Nothing Then
            strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT Valor FROM VariablesPC"
            strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
            strSQL &= " AND NombreVariable LIKE '" & Replace(NombreVariable, "'", "''") & "%')"
        End If

        If FechaInicio <> Nothing Then
            strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> Nothing Then
            strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        'Si existe un campo de ordenamiento cargado, lo usa en la cadena SQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDDocumentoIngreso"
        Else
            strSQL &= " ORDER BY " & _CampoOrdenaSQL() & " " & _TipoOrdenaSQL()
        End If

        Return strSQL

    End Function
    ''' <summary>
    ''' Función que retorna una lista de Ingresos Pendientes (IDEstadoIngreso = 1,2) del Origen cargado, que no se
    ''' encuentren en una cita vigente ni hayan iniciado su proceso de recepción. Filtra solo en aquellas bodegas,
    ''' compañía y tipo de ingreso que requieren módulo de citas (ConfiguracionIngreso.AplicaModuloCitas = 'SI').
    ''' </summary>
    ''' <param name="cadOuter">Cadena de SQL usada en conjunto con el objeto AutoCompleteExtender 
    ''' formada por clausulas LEFT OUTER JOIN</param>
    ''' <returns>La cadena SQL formada para esta consulta</returns>
    ''' <remarks>El Filtro de Bodega y Compañía son opcionales.
    ''' La consulta buscará todos los ingresos cuya fecha de documento se encuentre en el rango de fechas
    ''' (FechaInicio - FechaFin), en caso que dichas propiedades halla un valor cargado.
    ''' </remarks>
    Private Function _CreaCadenaSeleccionaPendientesSinAndenConModCita(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso"
        strSQL &= " WHERE 1 = 1"
        ' IDOrigen is always applied, with no zero or empty check, so it must be loaded before
        ' this string is built. It is compared as a quoted string literal.
        strSQL &= " AND DI.IDOrigen='" & Replace(IDOrigen.ToString, "'", "''") & "'"
        ' Only combinations whose AplicaModuloCitas is exactly 'SI' are listed. A NULL flag also
        ' excludes them.
        strSQL &= " AND ConfI.AplicaModuloCitas = 'SI'"

        If IDBodega <> 0 Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        'Le agrego que busque los ingresos pendientes (IDEstadoIngreso = 1,2)
        strSQL &= " AND DI.IDEstadoIngreso IN (1,2)"

        'Se excluyen los ingresos que ya se encuentran en una cita vigente
        strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso FROM CitaDoctoIngreso WHERE IDCitaTransporte IN (select IDCitaTransporte from CitaTransporte where IDEstadoCita NOT IN(4,5)))"

        'Se agrega el filtro que el ingreso no posea anden (No ha comenzado la descarga)
        strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT IDDocumentoIngreso"
        strSQL &= " FROM RecepcionDoctoIngreso)"

        'Se filtra aquellos ingresos que no se encuentran cargados en el llamador
        If IDUsuario <> Nothing And NombreVariable <> Nothing Then
            strSQL &= " AND DI.IDDocumentoIngreso NOT IN (SELECT Valor FROM VariablesPC"
            strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
            strSQL &= " AND NombreVariable LIKE '" & Replace(NombreVariable, "'", "''") & "%')"
        End If

        If FechaInicio <> Nothing Then
            strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> Nothing Then
            strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        'Si existe un campo de ordenamiento cargado, lo usa en la cadena SQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDDocumentoIngreso"
        Else
            strSQL &= " ORDER BY " & _CampoOrdenaSQL() & " " & _TipoOrdenaSQL()
        End If

        Return strSQL

    End Function
    ''' <summary>
    ''' Función que retorna una lista de Ingresos Pendientes (IDEstadoIngreso = 1,2) que ya iniciaron su proceso
    ''' de recepción, junto con la información de su recepción y anden.
    ''' </summary>
    ''' <param name="cadOuter">Cadena de SQL usada en conjunto con el objeto AutoCompleteExtender 
    ''' formada por clausulas LEFT OUTER JOIN</param>
    ''' <returns>La cadena SQL formada para esta consulta</returns>
    ''' <remarks>
    ''' - Para la lista de Ingresos Pendientes (IDEstadoIngreso = 1,2) 
    ''' - El Filtro de Bodega y Compañía y IDDocumentoIngreso son opcionales
    ''' La consulta buscará todos los ingresos cuya fecha de documento se encuentre en el rango de fechas
    ''' (FechaInicio - FechaFin), en caso que dichas propiedades halla un valor cargado.
    ''' </remarks>
    Private Function _CreaCadenaSeleccionaPendientesConAnden(ByVal cadOuter As String) As String
        Dim strSQL As String

        strSQL = "SELECT  DI.IDDocumentoIngreso, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDTipoIngreso, "
        strSQL &= " TI.Nombre AS NombreTipoIngreso, DI.IDEstadoIngreso, EI.Nombre AS NombreEstadoIngreso, DI.IDProcedencia, P.Nombre AS NombreProcedencia, DI.IDOrigen, "
        strSQL &= " O.Nombre AS NombreOrigen, DI.IDCondicionIngreso, CI.Nombre AS NombreCondicionIngreso, DI.IDDestino, D.Nombre AS NombreDestino, DI.DocumentoReferencia, "
        strSQL &= " DI.FechaDocumento, DI.FechaInicio, DI.FechaFin, DI.Observacion, DI.Nota1, DI.Nota2, ConfI.AplicaModuloPatios, ConfI.AplicaModuloCitas, R.IDEstadoRecepcion, "
        strSQL &= " RDI.IDRecepcionTransporte, R.IDAnden, ConfI.PreIngreso"
        strSQL &= " FROM DocumentoIngreso AS DI INNER JOIN"
        strSQL &= " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON DI.IDCompania = C.IDCompania INNER JOIN"
        strSQL &= " TipoIngreso AS TI ON DI.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        strSQL &= " EstadoIngreso AS EI ON DI.IDEstadoIngreso = EI.IDEstadoIngreso INNER JOIN"
        strSQL &= " Procedencia AS P ON DI.IDProcedencia = P.IDProcedencia INNER JOIN"
        strSQL &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        strSQL &= " CondicionIngreso AS CI ON DI.IDCondicionIngreso = CI.IDCondicionIngreso LEFT OUTER JOIN"
        strSQL &= " Destino AS D ON DI.IDDestino = D.IDDestino INNER JOIN"
        strSQL &= " ConfiguracionIngreso AS ConfI ON DI.IDBodega = ConfI.IDBodega AND DI.IDCompania = ConfI.IDCompania AND DI.IDTipoIngreso = ConfI.IDTipoIngreso INNER JOIN"
        ' These INNER JOINs keep only documents already linked to a reception. They yield one row
        ' per RecepcionDoctoIngreso link, so a document linked to several receptions appears once
        ' per reception.
        strSQL &= " RecepcionDoctoIngreso AS RDI ON DI.IDDocumentoIngreso = RDI.IDDocumentoIngreso INNER JOIN"
        strSQL &= " RecepcionTransporte AS R ON RDI.IDRecepcionTransporte = R.IDRecepcionTransporte"
        strSQL &= " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL &= " AND DI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        If IDDocumentoIngreso <> Nothing Then
            ' IDDocumentoIngreso is optional. When set, it is quoted with single quotes doubled
            ' and narrows the result to that document's reception rows.
            strSQL &= " AND DI.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End If

        'Le agrego que busque los ingresos pendientes (IDEstadoIngreso = 1,2)
        strSQL &= " AND DI.IDEstadoIngreso IN (1,2)"

        If FechaInicio <> Nothing Then
            strSQL &= " AND DI.FechaDocumento >= " & FormateaFecha(FechaInicio)
        End If

        If FechaFin <> Nothing Then
            strSQL &= " AND DI.FechaDocumento <= " & FormateaFecha(FechaFin)
        End If

        'Si existe un campo de ordenamiento cargado, lo usa en la cadena SQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            ' Qualified with DI because RecepcionDoctoIngreso is joined here and also has an
            ' IDDocumentoIngreso column, so the bare name would be ambiguous.
            strSQL &= " ORDER BY DI.IDDocumentoIngreso"
        Else
            strSQL &= " ORDER BY " & _CampoOrdenaSQL() & " " & _TipoOrdenaSQL()
        End If

        Return strSQL

    End Function

    ''' <summary>
    ''' Devuelve CampoOrdena con cada columna (y su prefijo de tabla) delimitada entre corchetes.
    ''' </summary>
    Private Function _CampoOrdenaSQL() As String
        Dim columnas() As String = CStr(CampoOrdena).Split(","c)
        For i As Integer = 0 To columnas.Length - 1
            Dim partes() As String = columnas(i).Split("."c)
            For j As Integer = 0 To partes.Length - 1
                ' Each comma-separated entry is split on dots, trimmed, stripped of any brackets
                ' it already had, and has every inner closing bracket doubled before being
                ' wrapped, so each part stays one bracketed identifier. For example
                ' "DI.FechaDocumento, B.Nombre" becomes "[DI].[FechaDocumento], [B].[Nombre]", and
                ' a part written "a]b" becomes "[a]]b]".
                partes(j) = "[" & partes(j).Trim().Trim("["c, "]"c).Replace("]", "]]") & "]"
            Next
            columnas(i) = String.Join(".", partes)
        Next
        Return String.Join(", ", columnas)
    End Function

    ''' <summary>
    ''' Devuelve la dirección de ordenamiento (ASC o DESC) según TipoOrdena.
    ''' </summary>
    Private Function _TipoOrdenaSQL() As String
        ' Only "DESC", after trimming and ignoring case, gives a descending sort. Any other value,
        ' such as "descending" or an unknown word, falls back to ASC.
        If String.Equals(CStr(TipoOrdena).Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then
            Return "DESC"
        End If
        Return "ASC"
    End Function
#End Region

End Class
