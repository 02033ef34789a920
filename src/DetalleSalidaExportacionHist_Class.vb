' Holds one row of the DetalleSalidaExportacionHist table in properties and builds SQL text from
' them to insert, delete, update, select and count rows. Callers set the properties first, and
' each operation reads them either as values to write or as WHERE filters; zero numbers, empty
' strings and the default Date mostly mean NULL or "no filter". Every statement runs through the
' object returned by TipoDB, on Comando once that has been set, and the object's Err and ErrorStr
' are then copied into _Err and _ErrorStr, which callers must check after each call.
' SeleccionaFechaHora runs the same query as Selecciona and writes the key columns of the first
' row back into the properties.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient


Public Class DetalleSalidaExportacionHist_Class
    Inherits EntidadGenerica_Class


#Region "Variables/Propiedades"
    ''' <summary>
    ''' Command handed to the data library as the extra argument of EjecutaDB and SeleccionaDB so
    ''' statements run inside the caller's transaction; it is read only while _EsTransaccion is
    ''' True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Picks between the two call forms in every data method; it starts False, so a new object runs
    ''' each statement on its own until Comando is assigned.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Long
    Private _IDSubDetalleSalida As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDTipoContenedor As Integer

    Private _Lote As String
    Private _IDTipoLote As String
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Long
    Private _IDMotivoCancelacion As Integer
    Private _IDEstadoCalidad As String
    Private _IDProcedencia As Integer

    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Integer
    Private _DocumentoAlternativo As String

    Private _CantidadImportada As Double
    Private _CantidadRequerida As Double
    Private _CantidadAsignada As Double
    Private _CantidadCargada As Double

    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _IDOpcionExportacion As Integer
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Old interface state used as a filter by Elimina, Modifica and Selecciona, while
    ''' IDEstadoInterfaz is the value that Agrega writes, Modifica sets and CuentaPorDocumentoEstado
    ''' matches.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    ''' <summary>
    ''' Its meaning depends on the operation: an inserted value, an exact match in the document
    ''' delete and in both counts, a lower bound in Selecciona and Modifica, and an exclusive upper
    ''' bound in the CondicionFecha delete.
    ''' </summary>
    Private _FechaHora As Date

    ''' <summary>
    ''' FechaHoraInicial and FechaHoraFinal are read only by Selecciona, as an inclusive range; the
    ''' default Date adds no bound.
    ''' </summary>
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date

    ''' <summary>
    ''' CondicionEstadoInterfaz moves every row from one interface state to another;
    ''' CondicionDoctoEdoIntFecha does the same for a single IDDocumentoSalida.
    ''' </summary>
    Public Enum TipoModificacion
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum


    ''' <summary>
    ''' CondicionPorDocumentoEstado deletes the rows of one document in one interface state;
    ''' CondicionFecha deletes every row older than FechaHora.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionPorDocumentoEstado
        CondicionFecha
    End Enum


    ''' <summary>
    ''' Both count one document, shipment and shipment line; CuentaPorDocumentoEstado also requires
    ''' the interface state to equal IDEstadoInterfaz.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorDocumento
        CuentaPorDocumentoEstado
    End Enum


    ''' <summary>
    ''' Setting Comando marks the object as transactional, and nothing shown here clears that
    ''' flag. From then on the insert, update, delete, select and count run on this command.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Valor As Object)
            _Comando = Valor
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Valor As String)
            _IDDocumentoSalida = Valor
        End Set
    End Property

    Public Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Valor As Long)
            _IDDetalleSalida = Valor
        End Set
    End Property

    Public Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal Valor As Long)
            _IDSubDetalleSalida = Valor
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Valor As Long)
            _IDCompania = Valor
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Valor As String)
            _IDProducto = Valor
        End Set
    End Property

    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoContenedor = Valor
        End Set
    End Property

    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Valor As String)
            _Lote = Valor
        End Set
    End Property

    Public Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Valor As String)
            _IDTipoLote = Valor
        End Set
    End Property

    ''' <summary>
    ''' Rounded on both set and get with the default Math.Round midpoint rule (round half to even);
    ''' for example, with nDECIMALES = 2 the value 0.125 is stored as 0.12.
    ''' </summary>
    Public Property UnidadXCaja() As Double
        Get
            Return System.Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _UnidadXCaja = System.Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Valor As Long)
            _CajaXConjunto = Valor
        End Set
    End Property

    Public Property IDMotivoCancelacion() As Integer
        Get
            Return _IDMotivoCancelacion
        End Get
        Set(ByVal Valor As Integer)
            _IDMotivoCancelacion = Valor
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Valor As String)
            _IDEstadoCalidad = Valor
        End Set
    End Property

    Public Property IDProcedencia() As Integer
        Get
            Return _IDProcedencia
        End Get
        Set(ByVal Valor As Integer)
            _IDProcedencia = Valor
        End Set
    End Property

    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Valor As String)
            _IDEmbarque = Valor
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Integer
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Valor As Integer)
            _IDDetalleEmbarque = Valor
        End Set
    End Property

    Public Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal Valor As String)
            _DocumentoAlternativo = Valor
        End Set
    End Property

    ''' <summary>
    ''' The quantities round the same way, and a value that rounds to zero is written as NULL by
    ''' Agrega; with nDECIMALES = 2, 0.004 becomes 0 and so NULL.
    ''' </summary>
    Public Property CantidadImportada() As Double
        Get
            Return System.Math.Round(_CantidadImportada, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _CantidadImportada = System.Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property CantidadRequerida() As Double
        Get
            Return System.Math.Round(_CantidadRequerida, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _CantidadRequerida = System.Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property CantidadAsignada() As Double
        Get
            Return System.Math.Round(_CantidadAsignada, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _CantidadAsignada = System.Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property CantidadCargada() As Double
        Get
            Return System.Math.Round(_CantidadCargada, nDECIMALES)
        End Get
        Set(ByVal Valor As Double)
            _CantidadCargada = System.Math.Round(Valor, nDECIMALES)
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Valor As String)
            _Observacion = Valor
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Valor As String)
            _Nota1 = Valor
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Valor As String)
            _Nota2 = Valor
        End Set
    End Property

    Public Property IDOpcionExportacion() As Integer
        Get
            Return _IDOpcionExportacion
        End Get
        Set(ByVal Valor As Integer)
            _IDOpcionExportacion = Valor
        End Set
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Valor As Integer)
            _IDEstadoInterfaz = Valor
        End Set
    End Property

    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Valor As Integer)
            _IDEstadoInterfazCondicion = Valor
        End Set
    End Property

    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Valor As Date)
            _FechaHora = Valor
        End Set
    End Property

    Public Property FechaHoraInicial() As Date
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Valor As Date)
            _FechaHoraInicial = Valor
        End Set
    End Property

    Public Property FechaHoraFinal() As Date
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Valor As Date)
            _FechaHoraFinal = Valor
        End Set
    End Property

#End Region


#Region "Constructor"
#End Region


#Region "Utilerias"
    ''' <summary>
    ''' Doubles each single quote so a value stays inside its SQL string literal, for example D'A
    ''' becomes D''A; Nothing passes through and concatenates as an empty string.
    ''' </summary>
    Private Function _EscapaComillas(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Nothing
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Whitelist for caller-supplied ORDER BY columns, because CampoOrdena is pasted into the SQL
    ''' text as it is.
    ''' </summary>
    Private Shared ReadOnly _ColumnasOrdenables As String() = { _
        "IDDocumentoSalida", "IDDetalleSalida", "IDSubDetalleSalida", _
        "IDCompania", "IDProducto", "IDTipoContenedor", "Lote", "IDTipoLote", "UnidadXCaja", "CajaXConjunto", _
        "IDMotivoCancelacion", "IDEstadoCalidad", "IDProcedencia", "IDEmbarque", "IDDetalleEmbarque", _
        "DocumentoAlternativo", "CantidadImportada", "CantidadRequerida", "CantidadAsignada", "CantidadCargada", _
        "Observacion", "Nota1", "Nota2", "IDOpcionExportacion", "IDEstadoInterfaz", "DateTime"}

    ''' <summary>
    ''' Accepts only ASC or DESC in any case, plus a comma list whose every trimmed item matches a
    ''' listed column: "Lote, DateTime" with " desc" passes, while "Lote," fails on its empty item
    ''' and "Lote DESC" fails as a whole item.
    ''' </summary>
    Private Function _EsOrdenValido(ByVal Campos As String, ByVal Tipo As String) As Boolean
        Dim strTipo As String = Tipo.Trim()
        If Not (String.Equals(strTipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
                String.Equals(strTipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        For Each strCampo As String In Campos.Split(","c)
            Dim bEncontrado As Boolean = False
            For Each strColumna As String In _ColumnasOrdenables
                If String.Equals(strCampo.Trim(), strColumna, StringComparison.OrdinalIgnoreCase) Then
                    bEncontrado = True
                    Exit For
                End If
            Next
            If Not bEncontrado Then Return False
        Next
        Return True
    End Function
#End Region


#Region "Agrega"
    ''' <summary>
    ''' Builds one INSERT from every property and runs it; nothing is read back, so callers check
    ''' _Err and _ErrorStr afterwards.
    ''' </summary>
    Private Sub _Agrega()

        ' Uses the strConnSQL connection, while the delete, update, select and count use
        ' strConnInterfaz.
        Dim ADOLibrary As Object = TipoDB("strConnSQL")

        Dim strAgrega As String

        strAgrega = " INSERT INTO DetalleSalidaExportacionHist (IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strAgrega += " IDCompania,IDProducto,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,"
        strAgrega += " IDMotivoCancelacion,IDEstadoCalidad,IDProcedencia,IDEmbarque,IDDetalleEmbarque,"
        strAgrega += " DocumentoAlternativo,CantidadImportada,CantidadRequerida,CantidadAsignada,CantidadCargada,"
        strAgrega += " Observacion,Nota1,Nota2,IDOpcionExportacion,IDEstadoInterfaz,DateTime)"
        strAgrega += " VALUES ('"

        ' The four key columns are always written, with no NULL mapping; an unset
        ' IDDocumentoSalida or IDProducto becomes an empty string literal.
        strAgrega &= _EscapaComillas(IDDocumentoSalida) & "',"
        strAgrega &= IDDetalleSalida.ToString & ","
        strAgrega &= IDSubDetalleSalida.ToString & ","
        strAgrega &= IDCompania.ToString & ",'"

        strAgrega &= _EscapaComillas(IDProducto) & "',"

        ' Optional numeric columns map 0 to NULL, so a genuine zero cannot be stored in them.
        strAgrega &= IIf(IDTipoContenedor = 0, "NULL", IDTipoContenedor.ToString) & ","

        ' In Visual Basic, comparing a String with Nothing treats Nothing as "", so both Nothing
        ' and an empty string are stored as NULL here.
        strAgrega &= IIf(Lote = Nothing, "NULL", "'" & _EscapaComillas(Lote) & "'") & ","
        strAgrega &= IIf(IDTipoLote = Nothing, "NULL", "'" & _EscapaComillas(IDTipoLote) & "'") & ","

        ' Doubles use the invariant culture so the decimal separator is always a period whatever
        ' the thread culture, which keeps the SQL literal valid.
        strAgrega &= IIf(UnidadXCaja = 0, "NULL", UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strAgrega &= IIf(CajaXConjunto = 0, "NULL", CajaXConjunto.ToString) & ","

        strAgrega &= IIf(IDMotivoCancelacion = 0, "NULL", IDMotivoCancelacion.ToString) & ","
        strAgrega &= IIf(IDEstadoCalidad = Nothing, "NULL", "'" & _EscapaComillas(IDEstadoCalidad) & "'") & ","
        strAgrega &= IIf(IDProcedencia = 0, "NULL", IDProcedencia.ToString) & ","

        strAgrega &= IIf(IDEmbarque = Nothing, "NULL", "'" & _EscapaComillas(IDEmbarque) & "'") & ","
        strAgrega &= IIf(IDDetalleEmbarque = 0, "NULL", IDDetalleEmbarque.ToString) & ","

        strAgrega &= IIf(DocumentoAlternativo = Nothing, "NULL", "'" & _EscapaComillas(DocumentoAlternativo) & "'") & ","

        strAgrega &= IIf(CantidadImportada = 0, "NULL", CantidadImportada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strAgrega &= IIf(CantidadRequerida = 0, "NULL", CantidadRequerida.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strAgrega &= IIf(CantidadAsignada = 0, "NULL", CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strAgrega &= IIf(CantidadCargada = 0, "NULL", CantidadCargada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","

        strAgrega &= IIf(Observacion = Nothing, "NULL", "'" & _EscapaComillas(Observacion) & "'") & ","
        strAgrega &= IIf(Nota1 = Nothing, "NULL", "'" & _EscapaComillas(Nota1) & "'") & ","
        strAgrega &= IIf(Nota2 = Nothing, "NULL", "'" & _EscapaComillas(Nota2) & "'") & ","

        strAgrega &= IIf(IDOpcionExportacion = 0, "NULL", IDOpcionExportacion.ToString) & ","
        ' IDEstadoInterfaz is always written as a number, even 0, unlike the other optional
        ' integers.
        strAgrega &= IDEstadoInterfaz.ToString & ","

        ' FechaHora is always formatted, even when it was never set.
        strAgrega &= FormateaFechaHora(FechaHora) & ")"

        ' Same pattern in every data method: with a command the statement joins the caller's
        ' transaction, otherwise the library runs it alone.
        If _EsTransaccion = True Then

            ADOLibrary.EjecutaDB(strAgrega, Comando)

        Else

            ADOLibrary.EjecutaDB(strAgrega)

        End If

        ' Copies the outcome into the inherited error fields; nothing is thrown, so a failed
        ' insert is visible only through these.
        _Err = ADOLibrary.Err
        _ErrorStr = ADOLibrary.ErrorStr

    End Sub
#End Region


#Region "Elimina"

    ''' <summary>
    ''' Builds the DELETE text for the chosen mode from the current properties.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String

        Dim strEliminacion As String

        strEliminacion = "DELETE FROM DetalleSalidaExportacionHist"

        Select Case TipoEliminacion

            ' IDEmbarque, IDDetalleEmbarque, IDOpcionExportacion and FechaHora narrow the match
            ' only when non-empty, non-zero or not the default Date.
            Case DetalleSalidaExportacionHist_Class.TipoEliminacion.CondicionPorDocumentoEstado

                strEliminacion = strEliminacion & " WHERE IDDocumentoSalida = '" & _EscapaComillas(IDDocumentoSalida) & "'"

                If IDEmbarque <> Nothing Then
                    strEliminacion = strEliminacion & " AND IDEmbarque = '" & _EscapaComillas(IDEmbarque) & "'"
                End If

                If IDDetalleEmbarque <> Nothing Then
                    strEliminacion = strEliminacion & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                End If

                ' Always added, so with IDEstadoInterfazCondicion left at 0 only rows in state 0
                ' are deleted.
                strEliminacion = strEliminacion & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

                If IDOpcionExportacion <> Nothing Then
                    strEliminacion = strEliminacion & " AND IDOpcionExportacion = " & IDOpcionExportacion.ToString
                End If

                If FechaHora <> Nothing Then
                    strEliminacion = strEliminacion & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If

            ' Ignores every property except FechaHora.
            Case DetalleSalidaExportacionHist_Class.TipoEliminacion.CondicionFecha

                ' Uses FormateaFecha rather than FormateaFechaHora, so the cutoff comes from that
                ' formatter, and the comparison is strict.
                strEliminacion = strEliminacion & " WHERE DateTime < " & FormateaFecha(FechaHora)

        End Select

        ' A value outside the two enum members leaves the statement with no WHERE clause.
        Return strEliminacion

    End Function


    ''' <summary>
    ''' Builds the delete text and runs it on strConnInterfaz or on Comando, then copies the
    ''' library's error state.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)

        Dim ADOLibrary As Object = TipoDB("strConnInterfaz")

        '-- Crea y ejecuta la instrucción
        Dim strEliminacion As String = _CreaCadenaEliminacion(TipoEliminacion)
        If _EsTransaccion = True Then
            ADOLibrary.EjecutaDB(strEliminacion, Comando)
        Else
            ADOLibrary.EjecutaDB(strEliminacion)
        End If

        _Err = ADOLibrary.Err
        _ErrorStr = ADOLibrary.ErrorStr

    End Sub
#End Region


#Region "Modifica"

    ''' <summary>
    ''' Every mode writes the new state IDEstadoInterfaz into the rows currently in state
    ''' IDEstadoInterfazCondicion; for example, condition 1 and new value 2 move rows from 1 to 2.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String

        Dim strModificacion As String

        strModificacion = "UPDATE DetalleSalidaExportacionHist SET "

        Select Case TipoModificacion

            Case DetalleSalidaExportacionHist_Class.TipoModificacion.CondicionEstadoInterfaz
                strModificacion = strModificacion & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strModificacion = strModificacion & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' FechaHora limits the rows only when set, and is formatted with FormateaFecha
                ' here.
                If FechaHora <> Nothing Then
                    strModificacion = strModificacion & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If

            Case DetalleSalidaExportacionHist_Class.TipoModificacion.CondicionDoctoEdoIntFecha
                strModificacion = strModificacion & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strModificacion = strModificacion & " WHERE IDDocumentoSalida = '" & _EscapaComillas(IDDocumentoSalida) & "'"
                strModificacion = strModificacion & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' Unlike the other mode, this bound is always added and uses FormateaFechaHora, so
                ' an unset FechaHora compares against the formatted default Date.
                strModificacion = strModificacion & " AND DateTime >= " & FormateaFechaHora(FechaHora)

        End Select

        Return strModificacion

    End Function


    ''' <summary>
    ''' Builds the update text and runs it on strConnInterfaz or on Comando, then copies the
    ''' library's error state.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim ADOLibrary As Object = TipoDB("strConnInterfaz")

        '-- Crea y ejecuta la instrucción
        Dim strModificacion As String = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion = True Then

            ADOLibrary.EjecutaDB(strModificacion, Comando)

        Else

            ADOLibrary.EjecutaDB(strModificacion)

        End If

        _Err = ADOLibrary.Err
        _ErrorStr = ADOLibrary.ErrorStr

    End Sub
#End Region


#Region "Selecciona"

    ''' <summary>
    ''' Returns a DataSet with a table named DetalleSalidaExportacionHist holding every column,
    ''' filtered by the current properties; the caller owns and disposes it.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim ADOLibrary As Object = TipoDB("strConnInterfaz")

        '-- Crea y ejecuta la instrucción
        Dim str As String

        str = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        str += " IDCompania,IDProducto,IDTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,"
        str += " IDMotivoCancelacion,IDEstadoCalidad,IDProcedencia,IDEmbarque,IDDetalleEmbarque,"
        str += " DocumentoAlternativo,CantidadImportada,CantidadRequerida,CantidadAsignada,CantidadCargada,"
        str += " Observacion,Nota1,Nota2,IDOpcionExportacion,IDEstadoInterfaz,DateTime"

        str += " FROM DetalleSalidaExportacionHist"

        ' The document filter is always present, so an unset IDDocumentoSalida matches only rows
        ' whose key is an empty string.
        str = str & " WHERE IDDocumentoSalida = '" & _EscapaComillas(IDDocumentoSalida) & "'"

        If IDEmbarque <> Nothing Then
            str = str & " AND IDEmbarque = '" & _EscapaComillas(IDEmbarque) & "'"
        End If

        If IDDetalleEmbarque <> Nothing Then
            str = str & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        End If

        If IDEstadoInterfazCondicion <> Nothing Then
            str = str & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        End If

        ' FechaHora and FechaHoraInicial both add a lower bound, so the later of the two wins:
        ' with FechaHora at noon and FechaHoraInicial at nine on the same day, only rows from noon
        ' on are returned.
        If FechaHora <> Nothing Then
            str = str & " AND DateTime >= " & FormateaFechaHora(FechaHora)
        End If

        If FechaHoraInicial <> Nothing Then
            str = str & " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)
        End If

        If FechaHoraFinal <> Nothing Then
            str = str & " AND DateTime <= " & FormateaFechaHora(FechaHoraFinal)
        End If

        ' The default order is used when either sort value is unset or fails the whitelist; OrElse
        ' keeps _EsOrdenValido from being called on an unset value.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _EsOrdenValido(CStr(CampoOrdena), CStr(TipoOrdena)) Then
            str = str & " ORDER BY IDDocumentoSalida, IDDetalleSalida, DateTime"
        Else
            ' The untrimmed caller strings go into the SQL only after _EsOrdenValido has accepted
            ' them.
            str = str & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Dim ds As DataSet

        If _EsTransaccion = True Then

            ds = ADOLibrary.SeleccionaDB(str, "DetalleSalidaExportacionHist", Comando)

        Else

            ds = ADOLibrary.SeleccionaDB(str, "DetalleSalidaExportacionHist")

        End If

        _Err = ADOLibrary.Err

        _ErrorStr = ADOLibrary.ErrorStr

        Return ds

    End Function


    ''' <summary>
    ''' Loads the first row of Selecciona into IDDocumentoSalida, IDDetalleSalida,
    ''' IDSubDetalleSalida and FechaHora, leaving every other property as it was.
    ''' </summary>
    Private Sub _SeleccionaFechaHora()
        '-- Selecciona el registro solicitado
        Dim ds As DataSet = _Selecciona()

        Dim dt As DataTable

        ' On a query error, dt stays Nothing and the library's error is kept as it is.
        If Not _Err = True Then
            dt = ds.Tables(0)
            ' With the default order, the first row has the lowest IDDetalleSalida of the document
            ' and its earliest DateTime, and FechaHora is overwritten with that row's value.
            If dt.Rows.Count > 0 Then
                IDDocumentoSalida = CStr(dt.Rows(0).Item("IDDocumentoSalida"))
                IDDetalleSalida = CLng(dt.Rows(0).Item("IDDetalleSalida"))
                IDSubDetalleSalida = CLng(dt.Rows(0).Item("IDSubDetalleSalida"))
                FechaHora = CDate(dt.Rows(0).Item("DateTime"))
            Else
                ' No matching row is reported through the error fields rather than thrown, and the
                ' message uses the properties as the caller set them.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleIngresoExportacion " & _
                        "para el IDDocumentoSalida " & IDDocumentoSalida & " " & _
                        "y IDDetalleSalida " & IDDetalleSalida.ToString & " " & _
                        "y IDSubDetalleSalida " & IDSubDetalleSalida.ToString
            End If
        End If

        ' The DataSet and its table are disposed here because none of their data leaves this
        ' method except the copied values.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub
#End Region


#Region "CuentaPorCondicion"

    ''' <summary>
    ''' Builds the count text; unlike Selecciona and Elimina, both options always filter on
    ''' IDEmbarque and IDDetalleEmbarque, so an empty or zero value matches only rows holding that
    ''' value.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String

        Dim strCuenta As String

        Select Case OpcionCuenta

            Case DetalleSalidaExportacionHist_Class.OpcionCuenta.CuentaPorDocumento
                strCuenta = "SELECT Count(*) AS nRegistros"
                strCuenta += " FROM DetalleSalidaExportacionHist"
                strCuenta = strCuenta & " WHERE IDDocumentoSalida = '" & _EscapaComillas(IDDocumentoSalida) & "'"
                strCuenta = strCuenta & " AND IDEmbarque = '" & _EscapaComillas(IDEmbarque) & "'"
                strCuenta = strCuenta & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

                If FechaHora <> Nothing Then
                    strCuenta = strCuenta & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If

            Case DetalleSalidaExportacionHist_Class.OpcionCuenta.CuentaPorDocumentoEstado
                strCuenta = "SELECT Count(*) AS nRegistros"
                strCuenta += " FROM DetalleSalidaExportacionHist"
                strCuenta = strCuenta & " WHERE IDDocumentoSalida = '" & _EscapaComillas(IDDocumentoSalida) & "'"
                strCuenta = strCuenta & " AND IDEmbarque = '" & _EscapaComillas(IDEmbarque) & "'"
                strCuenta = strCuenta & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                ' Matches IDEstadoInterfaz, not IDEstadoInterfazCondicion as Elimina and
                ' Selecciona do.
                strCuenta = strCuenta & " AND IDEstadoInterfaz = " & IDEstadoInterfaz.ToString

                If FechaHora <> Nothing Then
                    strCuenta = strCuenta & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If

        End Select


        Return strCuenta

    End Function


    ''' <summary>
    ''' Runs the count on strConnInterfaz or on Comando and returns the nRegistros value of the
    ''' first row, or 0 when the query fails or returns no row.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        Dim nRegistros As Integer = 0
        Dim ADOLibrary As Object = TipoDB("strConnInterfaz")

        '-- Crea y ejecuta la instrucción
        Dim strCuenta As String
        ' Appending to an unassigned String works because Visual Basic treats Nothing as "" in
        ' concatenation.
        strCuenta += _CreaCuentaCondicion(OpcionCuenta)

        Dim ds As DataSet
        Dim dt As DataTable

        If _EsTransaccion = True Then

            ds = ADOLibrary.SeleccionaDB(strCuenta, "DetalleSalidaExportacionHist", Comando)

        Else

            ds = ADOLibrary.SeleccionaDB(strCuenta, "DetalleSalidaExportacionHist")

        End If

        _Err = ADOLibrary.Err
        _ErrorStr = ADOLibrary.ErrorStr

        If Not ADOLibrary.err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Nothing assigned to an Integer becomes 0, so a NULL count yields 0.
                nRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If

        Else
            _Err = ADOLibrary.Err
            _ErrorStr = ADOLibrary.ErrorStr

        End If

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

        ' The Integer count is widened to the Double return type.
        Return nRegistros

    End Function

#End Region


#Region "Funciones PUBLIC"
    ''' <summary>
    ''' The public methods only forward to the private ones, so all behaviour and error reporting
    ''' lives in the private versions.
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
        Return _Selecciona()
    End Function

    Public Sub SeleccionaFechaHora()
        _SeleccionaFechaHora()
    End Sub


    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region


End Class
