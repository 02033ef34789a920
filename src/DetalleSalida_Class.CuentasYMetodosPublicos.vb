' Builds and runs SQL against the DetalleSalida table. It covers a filtered general search, a
' family of count queries, a loader that fills a drop-down with shipment IDs, and a DUN14 check.
' Each query is assembled as text from the instance's current property values, so callers set the
' relevant properties (or clear them with Reinicia) before calling. Most queries go through the
' object returned by TipoDB, and its error flag and text are copied into _Err and _ErrorStr. The
' public methods at the end only forward to the private implementations.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient

Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class DetalleSalida_Class
    Inherits LORSANIX.EntidadGenerica_Class

    ''' <summary>
    ''' Search-field codes numbered in the same order as the selected columns, without
    ''' DocumentoAlternativo and EtiquetaMaestra; of these codes, _ComboSeleccion maps only
    ''' IDDocumentoSalida to a column name.
    ''' </summary>
    Private Enum TipoBusqueda
        IDDocumentoSalida = 0
        IDDetalleSalida = 1
        IDSubDetalleSalida = 2
        IDCompania = 3
        IDProducto = 4
        IDTipoContenedor = 5
        Lote = 6
        IDTipoLote = 7
        UnidadXCaja = 8
        CajaXConjunto = 9
        IDMotivoCancelacion = 10
        IDEstadoCalidad = 11
        IDEstadoAsignacion = 12
        IDEstadoSurtido = 13
        IDEstadoEmpaque = 14
        IDEstadoCarga = 15
        IDProcedencia = 16
        IDEmbarque = 17
        IDDetalleEmbarque = 18
        SecuenciaCarga = 19
        CantidadImportada = 20
        CantidadRequerida = 21
        CantidadAsignada = 22
        CantidadXPresurtir = 23
        CantidadPresurtida = 24
        CantidadSurtida = 25
        CantidadEmpacada = 26
        CantidadCargada = 27
        Observacion = 28
        Nota1 = 29
        Nota2 = 30
    End Enum

    ''' <summary>
    ''' Selects which count query _CuentaPorCondicion runs; each of the twelve members has its own
    ''' builder in _CreaCuentaCondicion.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorDocumento
        CuentaPorDetalle
        CuentaPorDocumentoSinMotivoCancelacion
        CuentaPorDetalleEmbarque
        CuentaDetallesDeUnDocumentoSinEmbarqueParaCancelar
        CuentaSurtidoParcialIncompleto
        CuentaSurtidoCompleto
        CuentaPorDocumentoProducto
        CuentaPorLote
        CuentaPorCantidadSurtidaCargada
        CuentaPorEtiquetaMaestra
    End Enum

#Region "  Metodos  "


    ''' <summary>
    ''' Returns every listed column for the rows that match whichever filters are set on the
    ''' instance. A filter is skipped when its property equals Nothing, which for the numeric ones
    ''' also means zero: with IDCompania = 0 no company filter is added. The "WHERE 1 = 1" lets
    ''' every filter be appended uniformly with AND.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Cadena As String
        Dim Tabla As DataTable
        Dim oData As Object = TipoDB("strConnSQL")
        Dim Columnas As String
        ' The same comma-separated list is used for the SELECT and as the whitelist that
        ' _EsOrdenValido checks sort fields against, so a column added here also becomes sortable.
        Columnas = "IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida," _
                                    & " IDCompania,IDProducto,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto," _
                                    & " IDMotivoCancelacion,IDEstadoCalidad,IDEstadoAsignacion," _
                                    & " IDEstadoSurtido,IDEstadoEmpaque,IDEstadoCarga," _
                                    & " IDProcedencia,IDEmbarque,IDDetalleEmbarque,DocumentoAlternativo," _
                                    & " SecuenciaCarga,CantidadImportada," _
                                    & " CantidadRequerida,CantidadAsignada,CantidadXPresurtir," _
                                    & " CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada," _
                                    & " EtiquetaMaestra,Observacion,Nota1,Nota2"
        Cadena = " SELECT " & Columnas _
                                    & " FROM DetalleSalida" _
                                    & " WHERE 1 = 1"
        If IDDocumentoSalida <> Nothing Then
            ' Text values are quoted with embedded single quotes doubled; numeric values further
            ' down are appended unquoted through ToString.
            Cadena = Cadena & " AND IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
        End If
        If Me.IDEmbarque <> Nothing Then
            Cadena = Cadena & " AND IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        End If
        If Me.IDDetalleEmbarque <> Nothing Then
            Cadena = Cadena & " AND IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString()
        End If

        If Me.IDCompania <> Nothing Then
            Cadena = Cadena & " AND IDCompania = " & Me.IDCompania.ToString()
        End If
        If Me.IDProducto <> Nothing Then
            Cadena = Cadena & " AND IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If
        If Me.IDEstadoCalidad <> Nothing Then
            Cadena = Cadena & " AND IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        End If
        If Me.IDTipoContenedor <> Nothing Then
            Cadena = Cadena & " AND IDTipoContenedor = " & Me.IDTipoContenedor.ToString()
        End If
        If Me.Lote <> Nothing Then
            Cadena = Cadena & " AND Lote = '" & Replace(Me.Lote, "'", "''") & "'"
        End If
        If Me.IDTipoLote <> Nothing Then
            Cadena = Cadena & " AND IDTipoLote = " & Me.IDTipoLote.ToString()
        End If
        ' Because Or does not short-circuit, both parts are evaluated, but the ElseIf is reached
        ' only when both sort properties are set, so _EsOrdenValido never gets Nothing. Missing or
        ' rejected sort settings fall back to the key order.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        ElseIf Not _EsOrdenValido(Me.CampoOrdena, Me.TipoOrdena, Columnas) Then
            Cadena = Cadena & " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            ' The direction is applied only after the last listed field, and TipoOrdena is
            ' appended as given. For example, CampoOrdena "Lote, IDProducto" with TipoOrdena
            ' "desc" yields "ORDER BY Lote, IDProducto desc", which sorts Lote ascending.
            Cadena = Cadena & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        ' The transaction command takes precedence over the shared connection; with neither, the
        ' data layer uses its own connection.
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = oData.SeleccionaDB(Cadena, "DetalleSalida", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBuscaGeneral = oData.SeleccionaDB(Cadena, "DetalleSalida", Conexion)
        Else
            _SeleccionaBuscaGeneral = oData.SeleccionaDB(Cadena, "DetalleSalida")
        End If
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Function

    ''' <summary>
    ''' Accepts a sort only when Tipo, trimmed and upper-cased, is ASC or DESC, and every
    ''' comma-separated name in Campo matches a column in Columnas, ignoring case and surrounding
    ''' spaces. For example, "lote,IDCOMPANIA" with " Desc" passes, while "Lote;1" fails because it
    ''' matches no column.
    ''' </summary>
    Private Shared Function _EsOrdenValido(ByVal Campo As String, ByVal Tipo As String, ByVal Columnas As String) As Boolean
        Dim Tipos() As String = {"ASC", "DESC"}
        If Array.IndexOf(Tipos, Tipo.Trim().ToUpperInvariant()) < 0 Then Return False
        Dim Lista() As String = Columnas.Split(","c)
        For Each Parte As String In Campo.Split(","c)
            Dim Nombre As String = Parte.Trim()
            Dim Encontrado As Boolean = False
            For Each Col As String In Lista
                If String.Equals(Col.Trim(), Nombre, StringComparison.OrdinalIgnoreCase) Then Encontrado = True
            Next
            If Not Encontrado Then Return False
        Next
        Return True
    End Function


    ''' <summary>
    ''' Maps a TipoBusqueda code to a column name; any code other than IDDocumentoSalida leaves the
    ''' result at its default, Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDDocumentoSalida : _ComboSeleccion = "IDDocumentoSalida"
        End Select
    End Function


    ''' <summary>
    ''' Sets every property to Nothing (zero for numeric ones), so that a later general search or
    ''' count starts with no filters left over from earlier use.
    ''' </summary>
    Private Sub _Reinicia()
        Me.IDDocumentoSalida = Nothing
        Me.IDDetalleSalida = Nothing
        Me.IDSubDetalleSalida = Nothing
        Me.IDCompania = Nothing
        Me.IDProducto = Nothing
        Me.IDTipoContenedor = Nothing
        Me.Lote = Nothing
        Me.IDTipoLote = Nothing
        Me.UnidadXCaja = Nothing
        Me.CajaXConjunto = Nothing
        Me.IDMotivoCancelacion = Nothing
        Me.IDEstadoCalidad = Nothing
        Me.IDEstadoAsignacion = Nothing
        Me.IDEstadoSurtido = Nothing
        Me.IDEstadoEmpaque = Nothing
        Me.IDEstadoCarga = Nothing
        Me.IDProcedencia = Nothing
        Me.IDEmbarque = Nothing
        Me.IDDetalleEmbarque = Nothing
        Me.SecuenciaCarga = Nothing
        Me.CantidadImportada = Nothing
        Me.CantidadRequerida = Nothing
        Me.CantidadAsignada = Nothing
        Me.CantidadXPresurtir = Nothing
        Me.CantidadPresurtida = Nothing
        Me.CantidadSurtida = Nothing
        Me.CantidadEmpacada = Nothing
        Me.CantidadCargada = Nothing
        Me.EtiquetaMaestra = Nothing
        Me.Observacion = Nothing
        Me.Nota1 = Nothing
        Me.Nota2 = Nothing
        Me.SurtidoInterno = Nothing
    End Sub

    ''' <summary>
    ''' Counts rows by the full three-part key; IDDocumentoSalida, IDDetalleSalida and
    ''' IDSubDetalleSalida must all be set first. A result of 0 or 1 tells whether that key already
    ''' exists.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Return "SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" _
             & " AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString() _
             & " AND IDSubdetalleSalida = " & Me.IDSubDetalleSalida.ToString()
    End Function

    Private Function _CreaCadenaCuentaPorDocumento() As String
        Return "SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Counts the document's lines for one company and product; IDCompania is compared as a number
    ''' and IDProducto as text.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorDocumentoProducto() As String
        Return "SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" _
             & " AND IDCompania = " & Me.IDCompania.ToString() _
             & " AND IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
    End Function


    Private Function _CreaCadenaCuentaPorDetalle() As String
        Return "SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" _
             & " AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString()
    End Function


    ''' <summary>
    ''' Counts the document's lines that carry no cancellation reason.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorDocumentoSinMotivoCancelacion() As String
        Return "SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" _
             & " AND IDMotivoCancelacion IS NULL"
    End Function

    ''' <summary>
    ''' Counts the lines tied to one shipment detail, keyed by IDEmbarque and IDDetalleEmbarque
    ''' rather than by document.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorDetalleEmbarque() As String
        Return "SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'" _
             & " AND IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString()
    End Function

    ''' <summary>
    ''' All three NULL conditions must hold, so a line that has either shipment field set or a
    ''' cancellation reason is not counted.
    ''' </summary>
    Private Function _CreaCadenaCuentaDetallesDeUnDocumentoSinEmbarqueParaCancelar() As String
        'Seleccionar el numero de Detalles de un documento que no tienen Embarque asignado
        Return " SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" _
             & " AND IDEmbarque IS NULL" _
             & " AND IDDetalleEmbarque IS NULL" _
             & " AND IDMotivoCancelacion IS NULL"
    End Function

    ''' <summary>
    ''' Counts non-cancelled lines of the document whose IDEstadoSurtido is 2 or 4; the repeated
    ''' cancellation condition does not change the result.
    ''' </summary>
    Private Function _CreaCadenaCuentaSurtidoParcialIncompleto() As String
        'Seleccionar el numero de Detalles de un documento que quedaron con surtido parcial o incompleto
        Return " SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" _
             & " AND IDMotivoCancelacion IS NULL" _
             & " AND IDEstadoSurtido IN (2,4)" _
             & " AND IDMotivoCancelacion IS NULL"
    End Function

    ''' <summary>
    ''' Same shape as the previous count, but matches only IDEstadoSurtido 3.
    ''' </summary>
    Private Function _CreaCadenaCuentaSurtidoCompleto() As String
        'Seleccionar el numero de Detalles de un documento que quedaron con surtido Completo
        Return " SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" _
             & " AND IDMotivoCancelacion IS NULL" _
             & " AND IDEstadoSurtido = 3" _
             & " AND IDMotivoCancelacion IS NULL"
    End Function

    ''' <summary>
    ''' Counts non-cancelled lines with the given Lote across all documents, since no document
    ''' filter is applied.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLote() As String
        'Seleccionar el numero de Detalles de un Lote
        Return " SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE Lote = '" & Replace(Me.Lote, "'", "''") & "'" _
             & " AND IDMotivoCancelacion IS NULL"
    End Function


    ''' <summary>
    ''' Each OR pair is true whenever the column is not NULL, so a line with CantidadSurtida = 0 is
    ''' counted; only lines where both quantities are NULL are left out.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorCantidadSurtidaCargada() As String
        'Seleccionar el numero de Detalles afectados por Cantidades Surtida/Cargada en PK_CancelaSalidas
        Return " SELECT Count(*) AS nRegistros" _
            & " FROM DetalleSalida" _
            & " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'" _
            & " AND ((CantidadSurtida > 0 OR CantidadSurtida IS NOT NULL)" _
            & " OR (CantidadCargada > 0 OR CantidadCargada IS NOT NULL))"
    End Function


    ''' <summary>
    ''' Counts lines that carry the given EtiquetaMaestra, across all documents.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorEtiquetaMaestra() As String
        Return " SELECT Count(*) AS nRegistros" _
             & " FROM DetalleSalida" _
             & " WHERE EtiquetaMaestra = '" & Replace(Me.EtiquetaMaestra, "'", "''") & "'"
    End Function


    ''' <summary>
    ''' Dispatches the option to its SQL builder. cadOuter is accepted but not passed to any
    ''' builder, and an option with no matching case returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorLlave
                Return _CreaCadenaCuentaPorLlave()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorDocumento
                Return _CreaCadenaCuentaPorDocumento()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorDocumentoProducto
                Return _CreaCadenaCuentaPorDocumentoProducto()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorDetalle
                Return _CreaCadenaCuentaPorDetalle()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorDocumentoSinMotivoCancelacion
                Return _CreaCadenaCuentaPorDocumentoSinMotivoCancelacion()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorDetalleEmbarque
                Return _CreaCadenaCuentaPorDetalleEmbarque()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaDetallesDeUnDocumentoSinEmbarqueParaCancelar
                Return _CreaCadenaCuentaDetallesDeUnDocumentoSinEmbarqueParaCancelar()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaSurtidoParcialIncompleto
                Return _CreaCadenaCuentaSurtidoParcialIncompleto()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaSurtidoCompleto
                Return _CreaCadenaCuentaSurtidoCompleto()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorLote
                Return _CreaCadenaCuentaPorLote()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorCantidadSurtidaCargada
                Return _CreaCadenaCuentaPorCantidadSurtidaCargada()
            Case LORSANIX.DetalleSalida_Class.OpcionCuenta.CuentaPorEtiquetaMaestra
                Return _CreaCadenaCuentaPorEtiquetaMaestra()
        End Select
    End Function

    ''' <summary>
    ''' Runs the chosen count and returns the nRegistros value from the first row. It returns 0 when
    ''' no row comes back, when the count is NULL, or when the query fails; in the failure case only
    ''' _Err and _ErrorStr distinguish it, so callers should check them.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cadOuter As String
        Dim Tabla As DataTable
        Dim nRegistros As Integer = 0
        Dim oData As Object

        oData = TipoDB("strConnSQL")

        cadOuter = CadenaOuter()
        Dim Cadena As String
        ' Cadena starts as Nothing, and string concatenation treats Nothing as empty, so the
        ' result is just the builder's SQL.
        Cadena += _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        Dim oDataSet As DataSet
        If _EsTransaccion Then
            oDataSet = oData.SeleccionaDB(Cadena, "DetalleSalida", Comando)
        ElseIf _ConConexion Then
            oDataSet = oData.SeleccionaDB(Cadena, "DetalleSalida", Conexion)
        Else
            oDataSet = oData.SeleccionaDB(Cadena, "DetalleSalida")
        End If

        If Not oData.err Then
            Tabla = oDataSet.Tables(0) 'Seleccionar la tabla de la base de datos
            If Tabla.Rows.Count > 0 Then 'Si se encontraron registros
                ' IIf evaluates both branches; a NULL count becomes Nothing, which is stored as 0
                ' in the Integer.
                nRegistros = IIf(Tabla.Rows(0).IsNull("nRegistros"), Nothing, Tabla.Rows(0)("nRegistros"))
            End If
        Else
            _Err = oData.Err
            _ErrorStr = oData.ErrorStr
        End If

        ' The DataSet is disposed before the table taken from it; both are disposed only after
        ' nRegistros has been read.
        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        If Tabla IsNot Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

        _CuentaPorCondicion = nRegistros
    End Function

    ''' <summary>
    ''' Fills the drop-down with the distinct shipment IDs of this document's lines that are linked
    ''' to an existing DetalleEmbarque row by both IDEmbarque and IDDetalleEmbarque. It always uses
    ''' the data layer's default connection, even when the instance is in a transaction or holds a
    ''' connection.
    ''' </summary>
    Private Sub _CargaEmbarqueComboDB(ByRef ComboBox As DropDownList)
        Dim Cadena As String
        Dim Tabla As DataTable
        Dim oRow As DataRow
        Dim oData As Object = TipoDB("strConnSQL")

        Cadena = "SELECT DISTINCT DS.IDEmbarque FROM DetalleSalida AS DS INNER JOIN"
        Cadena += " DetalleEmbarque AS DE ON DS.IDEmbarque = DE.IDEmbarque AND DS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        Cadena += " WHERE DS.IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
        Cadena += " AND DS.IDEmbarque IS NOT NULL"
        Cadena += " AND DS.IDDetalleEmbarque IS NOT NULL"
        Cadena += " ORDER BY DS.IDEmbarque"

        Dim oDataSet As DataSet = oData.SeleccionaDB(Cadena, "DetalleSalida")
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        ' The list is cleared only when the query succeeds; on error the drop-down keeps its
        ' previous items.
        If Not _Err Then
            Tabla = oDataSet.Tables(0)
            ComboBox.Items.Clear()
            If Tabla.Rows.Count > 0 Then
                For Each oRow In Tabla.Rows
                    ' Each item's text and value are both the shipment ID, so later code can read
                    ' either one.
                    ComboBox.Items.Add(oRow("IDEmbarque"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = oRow("IDEmbarque")
                Next
            End If
        End If

        If oDataSet IsNot Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        If Tabla IsNot Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the shipment has at least one line and every line's product has a
    ''' DUN14 that is neither NULL nor blank after trimming; a DBNull DUN14 becomes an empty string
    ''' through ToString. No lines, one blank DUN14, or any exception all give False. The query goes
    ''' through DBNew_Class.ObtienConsulta instead of TipoDB, so it does not use the transaction or
    ''' connection state and does not set _Err.
    ''' </summary>
    Private Function _ValidaDUN14() As Boolean
        _ValidaDUN14 = False
        Dim cadena As String = Nothing

        Dim oDataSet As DataSet
        Dim BaseDatos As New DBNew_Class
        Dim i As Integer = 0

        Try
            cadena = "SELECT DT.IDDocumentoSalida,DT.IDProducto,P.DUN14"
            cadena += " FROM DetalleSalida DT"
            cadena += "	INNER JOIN Producto P on P.IDProducto = DT.IDProducto"
            cadena += " WHERE DT.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"

            oDataSet = BaseDatos.ObtienConsulta(cadena)

            If oDataSet.Tables(0).Rows.Count > 0 Then
                For i = 0 To oDataSet.Tables(0).Rows.Count - 1
                    ' The loop stops at the first blank DUN14, so the result is False whatever the
                    ' later rows hold.
                    If oDataSet.Tables(0).Rows(i)("DUN14").ToString.Trim = Nothing Then
                        _ValidaDUN14 = False
                        Exit For
                    Else
                        _ValidaDUN14 = True
                    End If
                Next

            End If

        Catch ex As Exception
            _ValidaDUN14 = False
        Finally
            oDataSet = Nothing
            BaseDatos = Nothing
        End Try

    End Function

    Public Function ValidaDUN14() As Boolean
        ValidaDUN14 = _ValidaDUN14()
    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Elimina(ByVal TipoEliminacion As LORSANIX.DetalleSalida_Class.TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Sub Modifica(ByVal TipoModificacion As LORSANIX.DetalleSalida_Class.TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As LORSANIX.DetalleSalida_Class.TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function maxDetalle() As Long
        maxDetalle = _maxDetalle()
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaEmbarque() As DataSet
        SeleccionaBuscaEmbarque = _SeleccionaBuscaEmbarque()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The search drop-down is always built for the IDDocumentoSalida field.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDDocumentoSalida", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    Public Function maxSubDetalle() As Long
        maxSubDetalle = _maxSubDetalle()
    End Function

    ''' <summary>
    ''' The count is returned as a Double, and 0 also means the query failed; check the error state
    ''' before relying on it.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

    ''' <summary>
    ''' Set IDDocumentoSalida before calling, because the loader filters on it.
    ''' </summary>
    Public Sub CargaEmbarqueComboDB(ByRef ComboBox As DropDownList)
        _CargaEmbarqueComboDB(ComboBox)
    End Sub

    Public Function CreaCadenaGuiaDetalleEmbarqueElvovia(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As String, ByVal ParaPDF As Boolean) As String
        CreaCadenaGuiaDetalleEmbarqueElvovia = _CreaCadenaGuiaDetalleEmbarqueElvovia(IDEmbarque, IDDetalleEmbarque, ParaPDF)
    End Function

    Public Function CreaCadenaGuiaDetalleEmbarqueElvoviaTotal(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As String) As String
        CreaCadenaGuiaDetalleEmbarqueElvoviaTotal = _CreaCadenaGuiaDetalleEmbarqueElvoviaTotal(IDEmbarque, IDDetalleEmbarque)
    End Function


#End Region

End Class
