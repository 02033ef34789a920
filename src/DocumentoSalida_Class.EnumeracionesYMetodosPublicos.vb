' Defines the option enumerations for DocumentoSalida_Class and its public entry points. Most
' entry points forward to a private underscore method, which builds a SQL string, runs it through
' the object returned by TipoDB("strConnSQL"), and copies that object's Err and ErrorStr into _Err
' and _ErrorStr. Callers set instance values such as IDDocumentoSalida first, then call a method
' and check the error fields. Three private helpers here count documents by condition, read a
' document's destination with its container types, and list the master-label sets behind a
' document's detail lines. When _EsTransaccion is True, queries are given the shared Comando
' object.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Selects which count _CuentaPorCondicion asks _CreaCuentaCondicion to build. PorLlave is
    ''' pinned at 0 and the rest follow in order, so DoctosFacturados is 6 and
    ''' DocumentoSalidaEnEmbarque is 7.
    ''' </summary>
    Public Enum TipoCuenta
        PorLlave = 0
        TotalDoctos
        DoctosAsignados
        DoctosFalAsignacion
        DoctosProcesoNoEmb
        DoctosProcesoEmb
        DoctosFacturados
        DocumentoSalidaEnEmbarque
    End Enum

    Public Enum ConsultaCantidad
        Todos
        CantidadSurtida
    End Enum

    ''' <summary>
    ''' Chooses which single field the Modifica(TipoMod) overload updates; the value is passed
    ''' through unchanged to _Modifica.
    ''' </summary>
    Public Enum TipoModificacion
        TipoSalida
        DocumentoReferencia
        DocumentoAlternativo
        Observacion
    End Enum

    ''' <summary>
    ''' Chooses the query that Selecciona(OpcionConsulta) and SeleccionaProceso(OpcionConsulta) pass
    ''' down. Members take implicit values 0 through 41 in declaration order, so inserting or
    ''' reordering one renumbers every member after it.
    ''' </summary>
    Public Enum TipoConsulta
        AsignaExistencias
        PorEmbarcar
        PorEmbarcarPrimeroCalificarDocumento
        EnEmbarque
        DesAsignaExistencias
        TotalDoctos
        DoctosAsignados
        DoctosFalAsignacion
        DoctosProcesoNoEmb
        DoctosProcesoEmb
        DoctosFacturados
        EmbarquesPorSurtirse
        DoctosFalAsignacionConFecha
        DoctosFalAsignacionConFechaConsolDestino
        DoctosFalAsignacionConFechaConsolProducto
        DoctosFalAsignacionConFechaHistorico
        DoctosFalAsignacionConFechaConsolDestinoHistorico
        DoctosFalAsignacionConFechaConsolProductoHistorico
        SeleccionaTotalDoctosAgrupadoDocto
        SeleccionaTotalDoctosDetalleAgrupadoDetalle
        SeleccionaTotalDoctosAgrupadoOrigen
        SeleccionaTotalDoctosAgrupadoOrigenProducto
        SeleccionaTotalDoctosAgrupadoDestino
        SeleccionaTotalDoctosAgrupadoDestinoProducto
        SeleccionaTotalDoctosAgrupadoProducto
        SeleccionaTotalDoctosAgrupadoDoctoE
        SeleccionaTotalDoctosDetalleAgrupadoDetalleE
        SeleccionaTotalDoctosAgrupadoOrigenE
        SeleccionaTotalDoctosAgrupadoOrigenProductoE
        SeleccionaTotalDoctosAgrupadoDestinoE
        SeleccionaTotalDoctosAgrupadoDestinoProductoE
        SeleccionaTotalDoctosAgrupadoProductoE
        SeleccionaDocumentosEnEmbarqueSinCerrar
        SeleccionaDocumentosEnEmbarqueSinCerrarConEquipo
        SeleccionaDocumentosAlMenosCerrado
        SeleccionaPorDocumentoReferencia
        SeleccionaPorEmbarque
        SeleccionaDocumentosSinEmbarqueSinCerrarConEquipo
        SeleccionaDocumentosSinEmbarqueSinCerrarConAnden
        SeleccionaDocumentosPorSurtir
        SeleccionaDocumentosEnEmbarqueLiberadosSinCerrar
        AndenRemision
    End Enum
    ''' <summary>
    ''' The names here match the field names listed in the two ComboBusqueda strings below.
    ''' </summary>
    Private Enum TipoBusqueda
        IDDocumentoSalida
        DocumentoReferencia
        IDTipoSalida
        TipoSalida
        IDDestino
        Destino
        IDZona
    End Enum

    ''' <summary>
    ''' Returns the count held in column nRegistros of the first row of the query built by
    ''' _CreaCuentaCondicion. The value passes through an Integer before being returned as Double,
    ''' so it is a whole number.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As TipoCuenta) As Double
        Dim ConteoCuantos As Integer = 0
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim objDataSet As DataSet
        Dim objDataTable As DataTable

        CadenaOuter()

        strSQL = _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion = True Then
            objDataSet = objBD.SeleccionaDB(strSQL, "DocumentoSalida", Comando)
        Else
            objDataSet = objBD.SeleccionaDB(strSQL, "DocumentoSalida")
        End If
        If Not objBD.err Then
            objDataTable = objDataSet.Tables(0)
            ' An empty result leaves the count at 0. A NULL nRegistros becomes Nothing through
            ' IIf, which turns into 0 when stored in the Integer.
            If objDataTable.Rows.Count > 0 Then
                ConteoCuantos = IIf(objDataTable.Rows(0).IsNull("nRegistros"), Nothing, objDataTable.Rows(0)("nRegistros"))
            End If
        Else
            ' On failure the count stays 0 and the error shows only in _Err and _ErrorStr, so
            ' callers must check those to tell a failed query from a true zero.
            _Err = objBD.Err
            _ErrorStr = objBD.ErrorStr
        End If
        ' Only the number leaves the method, so the DataSet and its table are released before
        ' returning.
        If objDataSet IsNot Nothing Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If
        If objDataTable IsNot Nothing Then
            objDataTable.Dispose()
            objDataTable = Nothing
        End If
        Return ConteoCuantos
    End Function

    ''' <summary>
    ''' The left join keeps the document row even when its destination has no container type; in
    ''' that case IDTipoContenedor comes back NULL. A destination with several container types
    ''' yields one row per type.
    ''' </summary>
    Private Function _ObtieneDestinoTipoContenedor(ByVal IDDocumentoSalida As String) As DataSet
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim objDataSet As DataSet

        strSQL = " SELECT DS.IDDestino,DTC.IDTipoContenedor,DS.IDDocumentoSalida from DocumentoSalida DS Left join DestinoTipoContenedor AS DTC on"
        ' Single quotes in the key are doubled so the value stays inside the SQL literal; for
        ' example, A'1 becomes 'A''1'.
        strSQL = strSQL & " DS.IDDestino = DTC.IDDestino WHERE IDDocumentoSalida ='" & Replace(IDDocumentoSalida, "'", "''") & "'"

        If _EsTransaccion = True Then
            objDataSet = objBD.SeleccionaDB(strSQL, "DocumentoSalida", Comando)
        Else
            objDataSet = objBD.SeleccionaDB(strSQL, "DocumentoSalida")
        End If
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
        Return objDataSet
    End Function

    ''' <summary>
    ''' Runs the query rather than returning text. It joins Conjunto to DetalleSalida on
    ''' EtiquetaMaestra and lists each set's product, quantity and location beside its detail keys
    ''' for the instance's IDDocumentoSalida, ordered by IDDetalleSalida. Because of the inner join,
    ''' detail lines without a matching Conjunto are left out.
    ''' </summary>
    Private Function _CreaCadenaSeleccionCamionRemision() As DataSet
        Dim objBD As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim objDataSet As DataSet

        strSQL = " SELECT "
        strSQL = strSQL & "    CO.IDConjunto, CO.IDBodega, CO.IDCompania, CO.IDProducto, CO.Cantidad, CO.IDUbicacion, "
        strSQL = strSQL & "    DS.IDDocumentoSalida, DS.IDDetalleSalida, DS.IDSubDetalleSalida "
        strSQL = strSQL & " From "
        strSQL = strSQL & "    Conjunto CO Inner join DetalleSalida DS on "
        strSQL = strSQL & "       CO.IDConjunto = DS.EtiquetaMaestra "
        strSQL = strSQL & " Where "
        strSQL = strSQL & "    IDDocumentoSalida ='" & Replace(IDDocumentoSalida, "'", "''") & "'"
        strSQL = strSQL & " Order By "
        strSQL = strSQL & "    IDDetalleSalida "

        If _EsTransaccion = True Then
            objDataSet = objBD.SeleccionaDB(strSQL, "DocumentoSalida", Comando)
        Else
            objDataSet = objBD.SeleccionaDB(strSQL, "DocumentoSalida")
        End If
        _Err = objBD.Err
        _ErrorStr = objBD.ErrorStr
        Return objDataSet
    End Function

    ''' <summary>
    ''' Most public members below forward their arguments to a private underscore counterpart and
    ''' return its result with no logic of their own.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub AgregaAndenDocto(ByVal IDAnden As Long)
        _AgregaAndenDocto(IDAnden)
    End Sub

    Public Sub EliminAndenDocto()
        _EliminaAndenDocto()
    End Sub


    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub ModificaAndenCargaRemision()
        _ModificaAndenCargaRemision()
    End Sub

    Public Sub Modifica(ByVal TipoMod As TipoModificacion)
        _Modifica(TipoMod)
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaAndenCargaRemision(ByVal IDAnden As Long) As DataSet
        Return _SeleccionaAndenCargaRemision(IDAnden)
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaDocumentoSalidaRemision(ByVal IDAnden)

    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Function SeleccionaCamionRemision() As DataSet
        Return _CreaCadenaSeleccionCamionRemision()
    End Function

    Public Sub SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes a comma-separated list of field names for the search drop-down. ComboBusqueda2 drops
    ''' TipoSalida and Destino and adds IDZona.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda)
        _ComboBusqueda("IDDocumentoSalida, DocumentoReferencia, IDTipoSalida, TipoSalida, IDDestino, Destino", ddlBusqueda)
    End Sub

    Public Sub ComboBusqueda2(ByRef ddlBusqueda)
        _ComboBusqueda("IDDocumentoSalida, DocumentoReferencia, IDTipoSalida, IDDestino, IDZona", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' TransaccionDB is handed unchanged to _AsignaEmbarque.
    ''' </summary>
    Public Sub AsignaEmbarque(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As Long, ByVal TransaccionDB As Object)
        _AsignaEmbarque(IDEmbarque, IDDetalleEmbarque, TransaccionDB)
    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As TipoCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

    Public Function ObtieneDestinoTipoContenedor(ByVal IDDocumentoSalida As String) As DataSet
        Return _ObtieneDestinoTipoContenedor(IDDocumentoSalida)
    End Function


End Class
