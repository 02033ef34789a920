' Maps one row of the DetalleSalidaExportacion table onto properties and builds SQL text from them
' to insert, delete, update, select and count rows. Each public method calls a private twin that
' builds the statement by string concatenation, runs it through the object returned by TipoDB, and
' copies that object's Err and ErrorStr into _Err and _ErrorStr for the caller to check
' afterwards. The same properties serve as row data for the insert and as filter values for the
' other statements, so callers set the filter properties before calling Elimina, Modifica,
' Selecciona, SeleccionaFechaHora or CuentaPorCondicion. Once Comando has been assigned, every
' statement is passed that command.
Imports System.Data

Public Class DetalleSalidaExportacion_Class

    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Setting Comando routes inserts, updates, deletes, selects and counts through that command.
    ''' </summary>
    Private _Comando As Object

    ''' <summary>
    ''' Chooses between the two-argument and one-argument EjecutaDB/SeleccionaDB calls; it starts
    ''' False and only the Comando setter changes it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Assigning any value, even Nothing, sets _EsTransaccion to True, and no member here sets it
    ''' back, so every later statement on this instance is passed Me.Comando.
    ''' </summary>
    Public Property Comando() As Object
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
        Get
            Return _Comando
        End Get
    End Property

    Private _IDDocumentoSalida As String
    Public Property IDDocumentoSalida() As String
        Set(ByVal value As String)
            _IDDocumentoSalida = value
        End Set
        Get
            Return _IDDocumentoSalida
        End Get
    End Property

    Private _IDDetalleSalida As Long
    Public Property IDDetalleSalida() As Long
        Set(ByVal value As Long)
            _IDDetalleSalida = value
        End Set
        Get
            Return _IDDetalleSalida
        End Get
    End Property

    Private _IDSubDetalleSalida As Long
    Public Property IDSubDetalleSalida() As Long
        Set(ByVal value As Long)
            _IDSubDetalleSalida = value
        End Set
        Get
            Return _IDSubDetalleSalida
        End Get
    End Property

    Private _IDCompania As Long
    Public Property IDCompania() As Long
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
        Get
            Return _IDCompania
        End Get
    End Property

    Private _IDProducto As String
    Public Property IDProducto() As String
        Set(ByVal value As String)
            _IDProducto = value
        End Set
        Get
            Return _IDProducto
        End Get
    End Property


    Private _IDTipoContenedor As Int32
    Public Property IDTipoContenedor() As Int32
        Set(ByVal value As Int32)
            _IDTipoContenedor = value
        End Set
        Get
            Return _IDTipoContenedor
        End Get
    End Property

    Private _Lote As String
    Public Property Lote() As String
        Set(ByVal value As String)
            _Lote = value
        End Set
        Get
            Return _Lote
        End Get
    End Property

    Private _IDTipoLote As String
    Public Property IDTipoLote() As String
        Set(ByVal value As String)
            _IDTipoLote = value
        End Set
        Get
            Return _IDTipoLote
        End Get
    End Property

    ''' <summary>
    ''' Rounded to nDECIMALES places both when stored and when read, so the value written by the
    ''' insert is already rounded; with nDECIMALES at 2, 3.14159 is stored as 3.14.
    ''' </summary>
    Private _UnidadXCaja As Double
    Public Property UnidadXCaja() As Double
        Set(ByVal value As Double)
            _UnidadXCaja = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
    End Property

    Private _CajaXConjunto As Long
    Public Property CajaXConjunto() As Long
        Set(ByVal value As Long)
            _CajaXConjunto = value
        End Set
        Get
            Return _CajaXConjunto
        End Get
    End Property

    Private _IDMotivoCancelacion As Int32
    Public Property IDMotivoCancelacion() As Int32
        Set(ByVal value As Int32)
            _IDMotivoCancelacion = value
        End Set
        Get
            Return _IDMotivoCancelacion
        End Get
    End Property

    Private _IDEstadoCalidad As String
    Public Property IDEstadoCalidad() As String
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
        Get
            Return _IDEstadoCalidad
        End Get
    End Property


    Private _IDProcedencia As Int32
    Public Property IDProcedencia() As Int32
        Set(ByVal value As Int32)
            _IDProcedencia = value
        End Set
        Get
            Return _IDProcedencia
        End Get
    End Property

    Private _IDEmbarque As String
    Public Property IDEmbarque() As String
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
        Get
            Return _IDEmbarque
        End Get
    End Property

    Private _IDDetalleEmbarque As Int32
    Public Property IDDetalleEmbarque() As Int32
        Set(ByVal value As Int32)
            _IDDetalleEmbarque = value
        End Set
        Get
            Return _IDDetalleEmbarque
        End Get
    End Property

    Private _DocumentoAlternativo As String
    Public Property DocumentoAlternativo() As String
        Set(ByVal value As String)
            _DocumentoAlternativo = value
        End Set
        Get
            Return _DocumentoAlternativo
        End Get
    End Property

    ''' <summary>
    ''' The four quantity properties below round the same way as UnidadXCaja, to nDECIMALES places
    ''' on set and on get.
    ''' </summary>
    Private _CantidadImportada As Double
    Public Property CantidadImportada() As Double
        Set(ByVal value As Double)
            _CantidadImportada = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadImportada, nDECIMALES)
        End Get
    End Property

    Private _CantidadRequerida As Double
    Public Property CantidadRequerida() As Double
        Set(ByVal value As Double)
            _CantidadRequerida = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadRequerida, nDECIMALES)
        End Get
    End Property

    Private _CantidadAsignada As Double
    Public Property CantidadAsignada() As Double
        Set(ByVal value As Double)
            _CantidadAsignada = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadAsignada, nDECIMALES)
        End Get
    End Property

    Private _CantidadCargada As Double
    Public Property CantidadCargada() As Double
        Set(ByVal value As Double)
            _CantidadCargada = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadCargada, nDECIMALES)
        End Get
    End Property

    Private _Observacion As String
    Public Property Observacion() As String
        Set(ByVal value As String)
            _Observacion = value
        End Set
        Get
            Return _Observacion
        End Get
    End Property

    Private _Nota1 As String
    Public Property Nota1() As String
        Set(ByVal value As String)
            _Nota1 = value
        End Set
        Get
            Return _Nota1
        End Get
    End Property

    Private _Nota2 As String
    Public Property Nota2() As String
        Set(ByVal value As String)
            _Nota2 = value
        End Set
        Get
            Return _Nota2
        End Get
    End Property

    Private _IDOpcionExportacion As Int32
    Public Property IDOpcionExportacion() As Int32
        Set(ByVal value As Int32)
            _IDOpcionExportacion = value
        End Set
        Get
            Return _IDOpcionExportacion
        End Get
    End Property

    Private _IDEstadoInterfaz As Int32
    Public Property IDEstadoInterfaz() As Int32
        Set(ByVal value As Int32)
            _IDEstadoInterfaz = value
        End Set
        Get
            Return _IDEstadoInterfaz
        End Get
    End Property

    Private _IDEstadoInterfazCondicion As Int32
    Public Property IDEstadoInterfazCondicion() As Int32
        Set(ByVal value As Int32)
            _IDEstadoInterfazCondicion = value
        End Set
        Get
            Return _IDEstadoInterfazCondicion
        End Get
    End Property

    Private _FechaHora As System.DateTime
    Public Property FechaHora() As System.DateTime
        Set(ByVal value As System.DateTime)
            _FechaHora = value
        End Set
        Get
            Return _FechaHora
        End Get
    End Property

    Private _FechaHoraInicial As System.DateTime
    Public Property FechaHoraInicial() As System.DateTime
        Set(ByVal value As System.DateTime)
            _FechaHoraInicial = value
        End Set
        Get
            Return _FechaHoraInicial
        End Get
    End Property

    Private _FechaHoraFinal As System.DateTime
    Public Property FechaHoraFinal() As System.DateTime
        Set(ByVal value As System.DateTime)
            _FechaHoraFinal = value
        End Set
        Get
            Return _FechaHoraFinal
        End Get
    End Property

    ''' <summary>
    ''' Doubles every single quote so a text value stays inside its quoted SQL literal, e.g. O'Brien
    ''' becomes O''Brien; Nothing is passed through unchanged and concatenates as empty text.
    ''' </summary>
    Private Shared Function _EscapaTexto(ByVal valor As String) As String

        If valor Is Nothing Then

            Return valor

        End If

        Return valor.Replace("'", "''")

    End Function

    ''' <summary>
    ''' Accepts a sort request only when tipo is ASC or DESC in any case and every comma-separated
    ''' name in campos matches one of the listed columns in any case; _Selecciona uses this to
    ''' decide whether caller text may go into ORDER BY.
    ''' </summary>
    Private Shared Function _OrdenValido(ByVal campos As String, ByVal tipo As String) As Boolean

        ' The accepted names are exactly the columns the SELECT returns, with DateTime as the
        ' column behind FechaHora.
        Dim columnas() As String = {"IDDocumentoSalida", "IDDetalleSalida", "IDSubDetalleSalida", _
                                    "IDCompania", "IDProducto", "IDTipoContenedor", "Lote", "IDTipoLote", _
                                    "UnidadXCaja", "CajaXConjunto", "IDMotivoCancelacion", "IDEstadoCalidad", _
                                    "IDProcedencia", "IDEmbarque", "IDDetalleEmbarque", "DocumentoAlternativo", _
                                    "CantidadImportada", "CantidadRequerida", "CantidadAsignada", "CantidadCargada", _
                                    "Observacion", "Nota1", "Nota2", "IDOpcionExportacion", "IDEstadoInterfaz", "DateTime"}

        If campos Is Nothing OrElse tipo Is Nothing Then

            Return False

        End If

        Dim sentido As String = tipo.Trim()

        If Not (String.Equals(sentido, "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
                String.Equals(sentido, "DESC", StringComparison.OrdinalIgnoreCase)) Then

            Return False

        End If

        ' Each piece is trimmed before the lookup, so "Lote, IDProducto" passes, while
        ' "Lote;IDProducto" fails because the semicolon keeps it as one name that is not in the
        ' list.
        For Each campo As String In campos.Split(","c)

            Dim nombre As String = campo.Trim()

            If Not Array.Exists(columnas, Function(c As String) String.Equals(c, nombre, StringComparison.OrdinalIgnoreCase)) Then

                Return False

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Builds one INSERT from the current properties and runs it; the values follow the same order
    ''' as the 26 listed columns.
    ''' </summary>
    Private Sub _Agrega()


        ' The insert uses the connection named strConnSQL, while delete, update, select and count
        ' use strConnInterfaz.
        Dim nomConn = TipoDB("strConnSQL")


        Dim strSQL As String = " INSERT INTO DetalleSalidaExportacion (IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " IDCompania,IDProducto,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,"
        strSQL &= " IDMotivoCancelacion,IDEstadoCalidad,IDProcedencia,IDEmbarque,IDDetalleEmbarque,"
        strSQL &= " DocumentoAlternativo,CantidadImportada,CantidadRequerida,CantidadAsignada,CantidadCargada,"
        strSQL &= " Observacion,Nota1,Nota2,IDOpcionExportacion,IDEstadoInterfaz,DateTime)"

        strSQL &= " VALUES ('"

        ' The key columns IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida and IDCompania,
        ' and IDProducto, are always written as values, never as NULL.
        strSQL &= _EscapaTexto(IDDocumentoSalida) & "',"
        strSQL &= IDDetalleSalida.ToString & ","
        strSQL &= IDSubDetalleSalida.ToString & ","
        strSQL &= IDCompania.ToString & ",'"
        strSQL &= _EscapaTexto(IDProducto) & "',"

        ' In VB a numeric compared with Nothing tests for zero, so an IDTipoContenedor of 0 is
        ' written as NULL, not 0; the same holds for every numeric column below that is wrapped in
        ' IIf.
        strSQL &= IIf(IDTipoContenedor = Nothing, "NULL", IDTipoContenedor.ToString) & ","


        ' A String compared with Nothing is also true for the empty string, so both Nothing and ""
        ' become NULL rather than an empty literal.
        strSQL &= IIf(Me.Lote = Nothing, "NULL", "'" & _EscapaTexto(Me.Lote) & "'") & ","

        strSQL &= IIf(Me.IDTipoLote = Nothing, "NULL", "'" & _EscapaTexto(Me.IDTipoLote) & "'") & ","

        ' Decimal values are formatted with the invariant culture so the separator is always a
        ' dot, e.g. 12.5 and never 12,5, whatever the thread culture is.
        strSQL &= IIf(Me.UnidadXCaja = Nothing, "NULL", UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","

        strSQL &= IIf(Me.CajaXConjunto = Nothing, "NULL", CajaXConjunto.ToString) & ","

        strSQL &= IIf(Me.IDMotivoCancelacion = Nothing, "NULL", IDMotivoCancelacion.ToString) & ","

        strSQL &= IIf(Me.IDEstadoCalidad = Nothing, "NULL", "'" + _EscapaTexto(Me.IDEstadoCalidad) + "'") & ","

        strSQL &= IIf(Me.IDProcedencia = Nothing, "NULL", IDProcedencia.ToString) & ","

        strSQL &= IIf(Me.IDEmbarque = Nothing, "NULL", "'" & _EscapaTexto(Me.IDEmbarque) & "'") & ","

        strSQL &= IIf(Me.IDDetalleEmbarque = Nothing, "NULL", Me.IDDetalleEmbarque.ToString) & ","

        strSQL &= IIf(Me.DocumentoAlternativo = Nothing, "NULL", "'" & _EscapaTexto(Me.DocumentoAlternativo) & "'") & ","

        strSQL &= IIf(Me.CantidadImportada = Nothing, "NULL", CantidadImportada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","

        strSQL &= IIf(Me.CantidadRequerida = Nothing, "NULL", CantidadRequerida.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","

        strSQL &= IIf(Me.CantidadAsignada = Nothing, "NULL", Me.CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","

        strSQL &= IIf(Me.CantidadCargada = Nothing, "NULL", Me.CantidadCargada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","

        strSQL &= IIf(Me.Observacion = Nothing, "NULL", "'" & _EscapaTexto(Me.Observacion) & "'") & ","

        strSQL &= IIf(Me.Nota1 = Nothing, "NULL", "'" & _EscapaTexto(Me.Nota1) & "'") & ","

        strSQL &= IIf(Me.Nota2 = Nothing, "NULL", "'" & _EscapaTexto(Me.Nota2) & "'") & ","

        strSQL &= IIf(Me.IDOpcionExportacion = Nothing, "NULL", IDOpcionExportacion.ToString) & ","

        ' IDEstadoInterfaz is always written as a number, so 0 is stored as 0 rather than NULL,
        ' unlike the IIf-wrapped columns.
        strSQL &= IDEstadoInterfaz.ToString() & ","
        strSQL &= FormateaFechaHora(FechaHora) & ")"


        If _EsTransaccion Then


            nomConn.EjecutaDB(strSQL, Me.Comando)


        Else


            nomConn.EjecutaDB(strSQL)

        End If


        ' Error state is copied after either branch, so the caller checks _Err once whether or not
        ' a command was supplied.
        _Err = nomConn.Err
        _ErrorStr = nomConn.ErrorStr


    End Sub

    ''' <summary>
    ''' Builds the DELETE text for the chosen mode; a value matching neither Case gets no WHERE
    ''' clause appended.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String

        Dim strSQL As String = "DELETE FROM DetalleSalidaExportacion"

        Select Case TipoEliminacion

            ' Document, IDEmbarque and IDDetalleEmbarque are always compared here, even when empty
            ' or zero, and the interface state matched is IDEstadoInterfazCondicion, not
            ' IDEstadoInterfaz.
            Case TipoEliminacion.CondicionPorDocumentoEstado

                strSQL &= " WHERE IDDocumentoSalida = '" & _EscapaTexto(_IDDocumentoSalida) & "'"

                strSQL &= " AND IDEmbarque = '" & _EscapaTexto(_IDEmbarque) & "'"
                strSQL &= " AND IDDetalleEmbarque = " & _IDDetalleEmbarque.ToString()

                strSQL &= " AND IDEstadoInterfaz = " & _IDEstadoInterfazCondicion.ToString()

                ' An IDOpcionExportacion of 0 leaves the option filter off, so rows with every
                ' option value match.
                If Me.IDOpcionExportacion <> Nothing Then

                    strSQL &= " AND IDOpcionExportacion = " & _IDOpcionExportacion.ToString()

                End If

                ' FechaHora left at its default DateTime value drops the filter; otherwise only
                ' rows with exactly that date and time are deleted.
                If Me.FechaHora <> Nothing Then

                    strSQL &= " AND DateTime = " & FormateaFechaHora(FechaHora)

                End If

            ' Removes every row older than FechaHora, formatted by FormateaFecha instead of
            ' FormateaFechaHora, ignoring all the other properties.
            Case TipoEliminacion.CondicionFecha

                strSQL &= " WHERE DateTime < " & FormateaFecha(FechaHora)

        End Select

        Return strSQL

    End Function

    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)

        Dim nomConn = TipoDB("strConnInterfaz")

        Dim strSQL As String = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion Then
            nomConn.EjecutaDB(strSQL, Me.Comando)
        Else
            nomConn.EjecutaDB(strSQL)
        End If

        _Err = nomConn.Err
        _ErrorStr = nomConn.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds an UPDATE that moves rows from the state in IDEstadoInterfazCondicion to the state in
    ''' IDEstadoInterfaz; e.g. condition 1 and state 2 give SET IDEstadoInterfaz = 2 WHERE
    ''' IDEstadoInterfaz = 1.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String

        Dim strSQL As String = "UPDATE DetalleSalidaExportacion SET "

        Select Case TipoModificacion

            ' Applies to every document; the DateTime lower bound is added only when FechaHora is
            ' set.
            Case TipoModificacion.CondicionEstadoInterfaz

                strSQL &= " IDEstadoInterfaz = " & _IDEstadoInterfaz.ToString()

                strSQL &= " WHERE IDEstadoInterfaz = " & _IDEstadoInterfazCondicion.ToString()

                If FechaHora <> Nothing Then

                    strSQL &= " AND DateTime >= " & FormateaFecha(FechaHora)

                End If

            ' Limits the change to one document and always adds the DateTime lower bound, so a
            ' FechaHora left at its default gives a bound at the minimum DateTime.
            Case TipoModificacion.CondicionDoctoEdoIntFecha

                strSQL &= " IDEstadoInterfaz = " & _IDEstadoInterfaz.ToString()

                strSQL &= " WHERE IDDocumentoSalida = '" & _EscapaTexto(_IDDocumentoSalida) & "'"
                strSQL &= " AND IDEstadoInterfaz = " & _IDEstadoInterfazCondicion.ToString()
                strSQL &= " AND DateTime >= " & FormateaFechaHora(FechaHora)

        End Select

        Return strSQL

    End Function

    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)

        Dim nomConn = TipoDB("strConnInterfaz")

        Dim strSQL As String = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then


            nomConn.EjecutaDB(strSQL, Me.Comando)


        Else


            nomConn.EjecutaDB(strSQL)

        End If

        _Err = nomConn.Err
        _ErrorStr = nomConn.ErrorStr

    End Sub

    ''' <summary>
    ''' Only IDDocumentoSalida is a required filter; every other filter is added only when its
    ''' property holds a non-default value.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim nomConn = TipoDB("strConnInterfaz")

        Dim strSQL As String = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL &= " IDCompania,IDProducto,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,"
        strSQL &= " IDMotivoCancelacion,IDEstadoCalidad,IDProcedencia,IDEmbarque,IDDetalleEmbarque,"
        strSQL &= " DocumentoAlternativo,CantidadImportada,CantidadRequerida,CantidadAsignada,CantidadCargada,"
        strSQL &= " Observacion,Nota1,Nota2,IDOpcionExportacion,IDEstadoInterfaz,DateTime"
        strSQL &= " FROM DetalleSalidaExportacion"
        strSQL &= " WHERE IDDocumentoSalida = '" & _EscapaTexto(_IDDocumentoSalida) & "'"

        ' An IDEmbarque that is Nothing or "" adds no filter, so rows of all shipments for the
        ' document are returned.
        If _IDEmbarque <> Nothing Then

            strSQL &= " AND IDEmbarque = '" & _EscapaTexto(_IDEmbarque) & "'"

        End If

        If _IDDetalleEmbarque <> Nothing Then

            strSQL &= " AND IDDetalleEmbarque = " & _IDDetalleEmbarque.ToString()

        End If

        ' An IDEstadoInterfazCondicion of 0 adds no filter, so a state of 0 cannot be selected on
        ' its own.
        If IDEstadoInterfazCondicion <> Nothing Then

            strSQL &= " AND IDEstadoInterfaz = " & _IDEstadoInterfazCondicion.ToString()

        End If

        ' FechaHora and FechaHoraInicial each add their own lower bound; when both are set the
        ' later of the two decides.
        If FechaHora <> Nothing Then

            strSQL &= " AND DateTime >= " & FormateaFechaHora(FechaHora)

        End If

        If Me.FechaHoraInicial <> Nothing Then

            strSQL &= " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)

        End If

        If Me.FechaHoraFinal <> Nothing Then

            strSQL &= " AND DateTime <= " & FormateaFechaHora(FechaHoraFinal)

        End If

        ' Falls back to the default order when either sort property is empty or fails
        ' _OrdenValido, so only listed column names and ASC or DESC reach the ORDER BY text.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse _
           Not _OrdenValido(Convert.ToString(Me.CampoOrdena), Convert.ToString(Me.TipoOrdena)) Then

            strSQL &= " ORDER BY IDDocumentoSalida, IDDetalleSalida, DateTime"

        Else

            ' E.g. CampoOrdena "Lote" and TipoOrdena "DESC" give " ORDER BY Lote DESC".
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena

        End If

        If _EsTransaccion Then


            _Selecciona = nomConn.SeleccionaDB(strSQL, "DetalleSalidaExportacion", Me.Comando)


        Else


            _Selecciona = nomConn.SeleccionaDB(strSQL, "DetalleSalidaExportacion")

        End If

        _Err = nomConn.Err
        _ErrorStr = nomConn.ErrorStr

    End Function

    ''' <summary>
    ''' Runs _Selecciona with the current filters and copies the first row's keys and DateTime back
    ''' into the properties, so the first row depends on the sort properties; with the default order
    ''' it is the lowest document, the lowest detail and the earliest time.
    ''' </summary>
    Private Sub _SeleccionaFechaHora()

        Dim ds As DataSet = _Selecciona()
        Dim dt As DataTable

        If _Err = False Then

            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then

                IDDocumentoSalida = dt.Rows(0).Item("IDDocumentoSalida")
                IDDetalleSalida = dt.Rows(0).Item("IDDetalleSalida")
                IDSubDetalleSalida = dt.Rows(0).Item("IDSubDetalleSalida")
                ' Overwriting FechaHora changes the lower bound that the next _Selecciona call on
                ' this instance will apply.
                FechaHora = dt.Rows(0).Item("DateTime")

            Else

                ' An empty result is reported through _Err and _ErrorStr rather than an exception,
                ' and the properties keep their previous values.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleIngresoExportacion para el " & _
                            "IDDocumentoSalida " & IDDocumentoSalida & " y " & _
                            "IDDetalleSalida " & IDDetalleSalida.ToString()

            End If

        End If

        If Not (ds Is Nothing) Then

            ds.Dispose()
            ds = Nothing

        End If

        If Not (dt Is Nothing) Then

            dt.Dispose()
            dt = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Both modes filter on document, shipment and shipment detail, with an exact DateTime match
    ''' only when FechaHora is set; a value matching neither Case leaves strSQL as Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String

        Dim strSQL As String

        Select Case OpcionCuenta

            Case OpcionCuenta.CuentaPorDocumento

                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL &= " FROM DetalleSalidaExportacion"
                strSQL &= " WHERE IDDocumentoSalida = '" & _EscapaTexto(_IDDocumentoSalida) & "'"

                strSQL &= " AND IDEmbarque = '" & _EscapaTexto(_IDEmbarque) & "'"
                strSQL &= " AND IDDetalleEmbarque = " & _IDDetalleEmbarque.ToString()

                If Me.FechaHora <> Nothing Then

                    strSQL &= " AND DateTime = " & FormateaFechaHora(FechaHora)

                End If

            Case OpcionCuenta.CuentaPorDocumentoEstado

                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL &= " FROM DetalleSalidaExportacion"
                strSQL &= " WHERE IDDocumentoSalida = '" & _EscapaTexto(_IDDocumentoSalida) & "'"

                strSQL &= " AND IDEmbarque = '" & _EscapaTexto(_IDEmbarque) & "'"
                strSQL &= " AND IDDetalleEmbarque = " & _IDDetalleEmbarque.ToString()

                ' This count matches IDEstadoInterfaz itself, while the delete and select filters
                ' use IDEstadoInterfazCondicion.
                strSQL &= " AND IDEstadoInterfaz = " & _IDEstadoInterfaz.ToString()

                If Me.FechaHora <> Nothing Then

                    strSQL &= " AND DateTime = " & FormateaFechaHora(FechaHora)

                End If

        End Select

        Return strSQL

    End Function

    ''' <summary>
    ''' Returns the Integer count as a Double. It gives 0 when there is no row, a NULL or an error.
    ''' _Err and _ErrorStr are copied from the connection on every call.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        ' Assigning Nothing to an Integer gives 0, which is what the caller receives when no count
        ' is read.
        Dim nRegistros As Integer = Nothing
        Dim nomConn = TipoDB("strConnInterfaz")

        Dim strSQL As String
        ' Appending to the still-unassigned string yields just the text returned by
        ' _CreaCuentaCondicion.
        strSQL &= _CreaCuentaCondicion(OpcionCuenta)

        Dim ds As DataSet
        Dim dt As DataTable


        If _EsTransaccion Then


            ds = nomConn.SeleccionaDB(strSQL, "DetalleSalidaExportacion", Me.Comando)


        Else


            ds = nomConn.SeleccionaDB(strSQL, "DetalleSalidaExportacion")

        End If

        _Err = nomConn.Err
        _ErrorStr = nomConn.ErrorStr

        If Not nomConn.err Then

            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then

                ' A NULL count becomes Nothing, which converts to 0; any other value is converted
                ' to Integer on assignment.
                nRegistros = IIf(dt.Rows(0).IsNull("nRegistros") = True, Nothing, dt.Rows(0).Item("nRegistros"))


            End If

        Else


            _Err = nomConn.Err
            _ErrorStr = nomConn.ErrorStr


        End If

        If Not (ds Is Nothing) Then

            ds.Dispose()
            ds = Nothing

        End If

        If Not (dt Is Nothing) Then

            dt.Dispose()
            dt = Nothing

        End If

        Return nRegistros

    End Function

    ''' <summary>
    ''' The public members below each forward to their private twin and add nothing to it.
    ''' </summary>
    Public Sub Agrega()

        _Agrega()

    End Sub

    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)

        _Elimina(TipoEliminacion)

    End Sub

    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)

        _Modifica(TipoModificacion)

    End Sub

    Public Function Selecciona() As DataSet

        Selecciona = _Selecciona()

    End Function

    ''' <summary>
    ''' The first row found overwrites IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida and
    ''' FechaHora on this instance.
    ''' </summary>
    Public Sub SeleccionaFechaHora()

        _SeleccionaFechaHora()

    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)

    End Function

    ''' <summary>
    ''' Selects which filter set _CreaCuentaCondicion builds; the two modes differ only in the added
    ''' IDEstadoInterfaz filter.
    ''' </summary>
    Public Enum OpcionCuenta

        CuentaPorDocumento = 0
        CuentaPorDocumentoEstado = 1


    End Enum

    ''' <summary>
    ''' Selects the WHERE clause built by _CreaCadenaEliminacion: one document, shipment and state,
    ''' or all rows before a date.
    ''' </summary>
    Public Enum TipoEliminacion

        CondicionPorDocumentoEstado = 0
        CondicionFecha = 1


    End Enum

    ''' <summary>
    ''' Selects the WHERE clause built by _CreaCadenaModificacion: all documents from a date on, or
    ''' one document from a date and time on.
    ''' </summary>
    Public Enum TipoModificacion

        CondicionEstadoInterfaz = 0
        CondicionDoctoEdoIntFecha = 1


    End Enum

End Class
