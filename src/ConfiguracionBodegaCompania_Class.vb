' Maps one row of the ConfiguracionBodegaCompania table, keyed by the pair IDBodega and
' IDCompania, onto properties and builds the SQL text to insert, update, delete and query that
' row. Every data method gets a helper from TipoDB("strConnSQL") and builds one SQL string by
' concatenation, doubling single quotes in text values. It runs the string either on its own or on
' the command stored through Comando, then copies the helper's Err and ErrorStr into _Err and
' _ErrorStr for the caller to check. SeleccionaProceso reads the keyed row back into the
' properties, including the read-only Nombre values that nothing else sets. Option Strict Off is
' what allows the late-bound EjecutaDB and SeleccionaDB calls and the implicit conversions from
' DataRow values.
Option Strict Off
Option Explicit On

''' <summary>
''' Public methods only forward to the private underscored ones, so behaviour lives in the private
''' methods.
''' </summary>
Public Class ConfiguracionBodegaCompania_Class
    Inherits EntidadGenerica_Class

#Region "DECLARACION DE VARIABLES"
    ''' <summary>
    ''' Passed as the extra argument to EjecutaDB and SeleccionaDB once _EsTransaccion is True;
    ''' typed Object, so any value the helper accepts can be stored.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and becomes True on any assignment to Comando, even Nothing; no code in this
    ''' class sets it back, so once set, every later call on this instance uses the command
    ''' overload.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Together with _IDCompania this is the row key used by the WHERE clauses of _Elimina,
    ''' _Modifica and _SeleccionaLlave.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDCompania As Long
    ''' <summary>
    ''' Zero means no selection: insert and update write NULL for 0, and _SeleccionaProceso turns a
    ''' NULL column back into 0.
    ''' </summary>
    Private _IDSurtidoSeleccion As Integer
    Private _IDEtiquetaEmpaque As Integer
    ''' <summary>
    ''' Unlike the other integer IDs, a 0 here is written as the number 0, not NULL.
    ''' </summary>
    Private _ProductoConversionTipoIngreso As Integer
    Private _IDEtiquetaEmpaqueReimpresion As Integer
    ''' <summary>
    ''' Most flag fields below are free strings written as quoted SQL literals; the class does not
    ''' limit which values they hold.
    ''' </summary>
    Private _InventarioInicialAUnConteo As String
    Private _CancelarDoctoEnCierreEmbarque As String
    Private _GeneraDoctoAlternativoSal As String
    Private _DiasVigenciaDocumento As Integer
    Private _AplicaModuloCitas As String
    Private _AplicaModuloPatios As String
    Private _SurteCjPzaDeAlmacenGral As String
    Private _CancelaDocumentosVencidos As String
    Private _Empaque As String
    Private _CambiaUbicacionTarea As String
    Private _CambiaUbicacionTareaProducto As String
    Private _LoteAsignaExistencia As String
    Private _EstadoCalidadAsignaExistencia As String
    Private _DevolucionMultipleDestino As String
    Private _CapacidadUbicacion As String
    Private _SolicitaPesoVolumen As String
    Private _CapacidadXPiezaUbicacion As String
    Private _PickingDinamico As String
    Private _CargaParcial As String
    Private _RelacionDetalleConjunto As String
    Private _UbicacionVirtual As String
    Private _CapturaDocumentoIngreso As String
    ''' <summary>
    ''' Kept as a string and written quoted; _SeleccionaLlave joins it INNER to TipoImpresion, so a
    ''' value with no match there makes the keyed row unreadable.
    ''' </summary>
    Private _IDTipoImpresion As String
    Private _ReabastoAutomatico1a1 As String
    ''' <summary>
    ''' Zero is written as NULL by insert and update.
    ''' </summary>
    Private _PickingDinamicoSector As Integer

    ''' <summary>
    ''' The Nombre fields come only from the joins in _SeleccionaLlave, copied by
    ''' _SeleccionaProceso; they have no setters.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoSalida As String
    Private _NombreEtiquetaEmpaque As String
    ''' <summary>
    ''' Restricts Selecciona, SeleccionaBusca and SeleccionaBuscaGeneral to warehouses linked to
    ''' this user and IDCompania in UsuarioBodegaCompania; the value is quote-doubled before use.
    ''' </summary>
    Private _IDUsuario As String
    Private _NombreTipoImpresion As String
#End Region

    ''' <summary>
    ''' Ordinals 0 to 11 are what _ComboSeleccion turns into search field names; the first ten
    ''' follow the same order as the list passed in ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDSurtidoSeleccion
        NombreTipoSalida
        InventarioInicialAUnConteo
        CancelarDoctoEnCierreEmbarque
        DiasVigenciaDocumento
        AplicaModuloCitas
        AplicaModuloPatios
        SurteCjPzaDeAlmacenGral
        Empaque
        ProductoConversionTipoIngreso
    End Enum

#Region "PROPIEDADES PUBLICAS"

    ''' <summary>
    ''' Set this before calling any data method that must run inside the caller's transaction;
    ''' setting it switches the instance to the command overloads.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Tied to the assignment above so that the stored command and the flag that selects it
            ' change together.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert writes this bare and update writes it inside quotes; a NULL read back becomes 0.
    ''' </summary>
    Public Property ProductoConversionTipoIngreso() As Integer
        Get
            Return _ProductoConversionTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _ProductoConversionTipoIngreso = Value
        End Set
    End Property


    ''' <summary>
    ''' Read by _SeleccionaBusca's IDSurtidoSeleccion filter only through ValorBusca, not through
    ''' this property.
    ''' </summary>
    Public Property IDSurtidoSeleccion() As Integer
        Get
            Return _IDSurtidoSeleccion
        End Get
        Set(ByVal Value As Integer)
            _IDSurtidoSeleccion = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero becomes NULL on write; the LEFT JOIN to Etiqueta on this value supplies
    ''' NombreEtiquetaEmpaque.
    ''' </summary>
    Public Property IDEtiquetaEmpaque() As Integer
        Get
            Return _IDEtiquetaEmpaque
        End Get
        Set(ByVal Value As Integer)
            _IDEtiquetaEmpaque = Value
        End Set
    End Property

    Public Property IDEtiquetaEmpaqueReimpresion() As Integer
        Get
            Return _IDEtiquetaEmpaqueReimpresion
        End Get
        Set(ByVal Value As Integer)
            _IDEtiquetaEmpaqueReimpresion = Value
        End Set
    End Property
    Public Property InventarioInicialAUnConteo() As String
        Get
            Return _InventarioInicialAUnConteo
        End Get
        Set(ByVal Value As String)
            _InventarioInicialAUnConteo = Value
        End Set
    End Property

    Public Property CancelarDoctoEnCierreEmbarque() As String
        Get
            Return _CancelarDoctoEnCierreEmbarque
        End Get
        Set(ByVal Value As String)
            _CancelarDoctoEnCierreEmbarque = Value
        End Set
    End Property

    ''' <summary>
    ''' Both Nothing and "" count as = Nothing for a VB String, so either one is written as 'NO' by
    ''' insert and update.
    ''' </summary>
    Public Property GeneraDoctoAlternativoSal() As String
        Get
            Return _GeneraDoctoAlternativoSal
        End Get
        Set(ByVal Value As String)
            _GeneraDoctoAlternativoSal = Value
        End Set
    End Property

    Public Property CambiaUbicacionTarea() As String
        Get
            Return _CambiaUbicacionTarea
        End Get
        Set(ByVal Value As String)
            _CambiaUbicacionTarea = Value
        End Set
    End Property

    ''' <summary>
    ''' Written as a bare number, so it needs no quote handling.
    ''' </summary>
    Public Property DiasVigenciaDocumento() As Integer
        Get
            Return _DiasVigenciaDocumento
        End Get
        Set(ByVal Value As Integer)
            _DiasVigenciaDocumento = Value
        End Set
    End Property

    Public Property AplicaModuloCitas() As String
        Get
            Return _AplicaModuloCitas
        End Get
        Set(ByVal Value As String)
            _AplicaModuloCitas = Value
        End Set
    End Property

    Public Property AplicaModuloPatios() As String
        Get
            Return _AplicaModuloPatios
        End Get
        Set(ByVal Value As String)
            _AplicaModuloPatios = Value
        End Set
    End Property

    Public Property SurteCjPzaDeAlmacenGral() As String
        Get
            Return _SurteCjPzaDeAlmacenGral
        End Get
        Set(ByVal Value As String)
            _SurteCjPzaDeAlmacenGral = Value
        End Set
    End Property
    Public Property CancelaDocumentosVencidos() As String
        Get
            Return _CancelaDocumentosVencidos
        End Get
        Set(ByVal Value As String)
            _CancelaDocumentosVencidos = Value
        End Set
    End Property
    Public Property Empaque() As String
        Get
            Return _Empaque
        End Get
        Set(ByVal Value As String)
            _Empaque = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert writes 'NO' when the value is exactly "Ninguno", but update writes the value as
    ''' given, so the same object can store different text depending on which method runs.
    ''' </summary>
    Public Property LoteAsignaExistencia() As String
        Get
            Return _LoteAsignaExistencia
        End Get
        Set(ByVal Value As String)
            _LoteAsignaExistencia = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert writes NULL for Nothing or ""; update always writes a quoted string.
    ''' </summary>
    Public Property EstadoCalidadAsignaExistencia() As String
        Get
            Return _EstadoCalidadAsignaExistencia
        End Get
        Set(ByVal Value As String)
            _EstadoCalidadAsignaExistencia = Value
        End Set
    End Property
    Public Property DevolucionMultipleDestino() As String
        Get
            Return _DevolucionMultipleDestino
        End Get
        Set(ByVal Value As String)
            _DevolucionMultipleDestino = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing or "" is written as NULL by both insert and update.
    ''' </summary>
    Public Property CapacidadUbicacion() As String
        Get
            Return _CapacidadUbicacion
        End Get
        Set(ByVal Value As String)
            _CapacidadUbicacion = Value
        End Set
    End Property

    Public Property SolicitaPesoVolumen() As String
        Get
            Return _SolicitaPesoVolumen
        End Get
        Set(ByVal Value As String)
            _SolicitaPesoVolumen = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored in the column CapacidadPorPiezaUbicacion; the property and column names differ, and
    ''' the SQL in every method uses the column name.
    ''' </summary>
    Public Property CapacidadXPiezaUbicacion() As String
        Get
            Return _CapacidadXPiezaUbicacion
        End Get
        Set(ByVal Value As String)
            _CapacidadXPiezaUbicacion = Value
        End Set
    End Property

    Public Property PickingDinamico() As String
        Get
            Return _PickingDinamico
        End Get
        Set(ByVal Value As String)
            _PickingDinamico = Value
        End Set
    End Property

    Public Property CargaParcial() As String
        Get
            Return _CargaParcial
        End Get
        Set(ByVal Value As String)
            _CargaParcial = Value
        End Set
    End Property

    Public Property RelacionDetalleConjunto() As String
        Get
            Return _RelacionDetalleConjunto
        End Get
        Set(ByVal Value As String)
            _RelacionDetalleConjunto = Value
        End Set
    End Property

    ''' <summary>
    ''' Update writes NULL for Nothing or "", while insert always writes it quoted.
    ''' </summary>
    Public Property UbicacionVirtual() As String
        Get
            Return _UbicacionVirtual
        End Get
        Set(ByVal Value As String)
            _UbicacionVirtual = Value
        End Set
    End Property
    Public Property CapturaDocumentoIngreso() As String
        Get
            Return _CapturaDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _CapturaDocumentoIngreso = Value
        End Set
    End Property

    Public Property IDTipoImpresion() As String
        Get
            Return _IDTipoImpresion
        End Get
        Set(ByVal Value As String)
            _IDTipoImpresion = Value
        End Set
    End Property

    Public Property ReabastoAutomatico1a1() As String
        Get
            Return _ReabastoAutomatico1a1
        End Get
        Set(ByVal Value As String)
            _ReabastoAutomatico1a1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero is written as NULL, and a NULL column is read back as 0, so the value survives a
    ''' read-then-update round trip.
    ''' </summary>
    Public Property PickingDinamicoSector() As Integer
        Get
            Return _PickingDinamicoSector
        End Get
        Set(ByVal Value As Integer)
            _PickingDinamicoSector = Value
        End Set
    End Property

    Public Property CambiaUbicacionTareaProducto() As String
        Get
            Return _CambiaUbicacionTareaProducto
        End Get
        Set(ByVal Value As String)
            _CambiaUbicacionTareaProducto = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled only by _SeleccionaProceso; it stays Nothing after the other select methods, which
    ''' return a DataSet without touching properties.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreTipoSalida() As String
        Get
            Return _NombreTipoSalida
        End Get
    End Property

    Public ReadOnly Property NombreEtiquetaEmpaque() As String
        Get
            Return _NombreEtiquetaEmpaque
        End Get
    End Property

    ''' <summary>
    ''' Only the list queries use it; key lookups and writes ignore it.
    ''' </summary>
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public ReadOnly Property NombreTipoImpresion() As String
        Get
            Return _NombreTipoImpresion
        End Get
    End Property
#End Region

#Region "METODOS"

    ''' <summary>
    ''' No setup is done: Long and Integer fields start at 0, strings at Nothing and _EsTransaccion
    ''' at False.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Builds one INSERT whose value list must keep the column list's order; each piece ends with
    ''' the comma, and any opening quote, of the next value. Adding a column means editing both the
    ''' column list and the tails of the neighbouring pieces.
    ''' </summary>
    Private Sub _Agrega()
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Unlike _Modifica, this includes the key columns, so both IDs must be set before the
        ' call.
        strSQL = "INSERT INTO ConfiguracionBodegaCompania (IDBodega,IDCompania,IDSurtidoSeleccion,"
        strSQL = strSQL & " InventarioInicialAUnConteo,CancelarDoctoEnCierreEmbarque,DiasVigenciaDocumento,"
        strSQL = strSQL & " AplicaModuloCitas,AplicaModuloPatios,SurteCjPzaDeAlmacenGral,CancelaDocumentosVencidos,"
        strSQL = strSQL & " Empaque,IDEtiquetaEmpaque,GeneraDoctoAlternativoSal,CambiaUbicacionTarea,LoteAsignaExistencia,"
        strSQL = strSQL & " EstadoCalidadAsignaExistencia,IDEtiquetaEmpaqueReimpresion,CapacidadUbicacion,DevolucionMultipleDestino, SolicitaPesoVolumen, CambiaUbicacionTareaProducto,"
        ' The CapacidadPorPiezaUbicacion column is fed from the CapacidadXPiezaUbicacion property
        ' further down.
        strSQL = strSQL & " CapacidadPorPiezaUbicacion,PickingDinamico,CargaParcial,RelacionDetalleConjunto,UbicacionVirtual,CapturaDocumentoIngreso,IDTipoImpresion,ReabastoAutomatico1a1,PickingDinamicoSector,ProductoConversionTipoIngreso)"
        strSQL = strSQL & " VALUES ("
        strSQL = strSQL & Me.IDBodega.ToString & ","
        strSQL = strSQL & Me.IDCompania.ToString & ","
        ' Example: IDSurtidoSeleccion 0 gives "NULL," and 5 gives "5,"; the trailing quote opens
        ' the literal for InventarioInicialAUnConteo.
        strSQL = strSQL & IIf(Me.IDSurtidoSeleccion = 0, "NULL", Me.IDSurtidoSeleccion.ToString) & ",'"
        ' Doubling quotes keeps a value inside its literal; for example, the text D'Leon is
        ' written as 'D''Leon'.
        strSQL = strSQL & Replace(Me.InventarioInicialAUnConteo, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.CancelarDoctoEnCierreEmbarque, "'", "''") & "',"
        strSQL = strSQL & Me.DiasVigenciaDocumento.ToString & ",'"
        strSQL = strSQL & Replace(Me.AplicaModuloCitas, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.AplicaModuloPatios, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.SurteCjPzaDeAlmacenGral, "'", "''") & "','"

        strSQL = strSQL & Replace(Me.CancelaDocumentosVencidos, "'", "''") & "','"
        ' Ends without a quote because IDEtiquetaEmpaque is numeric or NULL.
        strSQL = strSQL & Replace(Me.Empaque, "'", "''") & "',"
        strSQL = strSQL & IIf(Me.IDEtiquetaEmpaque = 0, "NULL", Me.IDEtiquetaEmpaque.ToString) & ","
        ' The quote is written outside the IIf, so both branches land inside one literal: empty
        ' gives 'NO', and the text A'B gives 'A''B'.
        strSQL = strSQL & "'" & IIf(Me.GeneraDoctoAlternativoSal = Nothing, "NO", Replace(Me.GeneraDoctoAlternativoSal, "'", "''")) & "','"

        strSQL = strSQL & Replace(Me.CambiaUbicacionTarea, "'", "''") & "',"
        ' Example: "Ninguno" is written as 'NO', and "FIFO" is written as 'FIFO'; the quotes are
        ' built inside each branch here.
        strSQL = strSQL & IIf(Me.LoteAsignaExistencia = "Ninguno", "'NO'", "'" & Replace(Me.LoteAsignaExistencia.ToString, "'", "''") & "'") & ","
        ' This uses the If operator instead of IIf, so only the chosen branch is evaluated;
        ' Nothing or "" gives NULL.
        strSQL = strSQL & If(Me.EstadoCalidadAsignaExistencia = Nothing, "NULL", "'" & Replace(Me.EstadoCalidadAsignaExistencia.ToString, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.IDEtiquetaEmpaqueReimpresion = 0, "NULL", Me.IDEtiquetaEmpaqueReimpresion.ToString) & ","
        strSQL = strSQL & IIf(Me.CapacidadUbicacion = Nothing, "NULL", "'" & Replace(Me.CapacidadUbicacion, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.DevolucionMultipleDestino = Nothing, "NULL", "'" & Replace(Me.DevolucionMultipleDestino, "'", "''") & "'") & ","
        ' The trailing ",'" opens the literal for CambiaUbicacionTareaProducto, so every value
        ' from here to ReabastoAutomatico1a1 is always quoted and never NULL.
        strSQL = strSQL & IIf(Me.SolicitaPesoVolumen = Nothing, "NULL", "'" & Replace(Me.SolicitaPesoVolumen, "'", "''") & "'") & ",'"
        strSQL = strSQL & Replace(Me.CambiaUbicacionTareaProducto, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.CapacidadXPiezaUbicacion, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.PickingDinamico, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.CargaParcial, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.RelacionDetalleConjunto, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.UbicacionVirtual, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.CapturaDocumentoIngreso, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.IDTipoImpresion, "'", "''") & "','"
        strSQL = strSQL & Replace(Me.ReabastoAutomatico1a1, "'", "''") & "',"
        ' Closes the statement: a sector of 0 becomes NULL and ProductoConversionTipoIngreso is
        ' appended as a bare number, for example ",NULL,2)".
        strSQL = strSQL & IIf(Me.PickingDinamicoSector = 0, "NULL", Me.PickingDinamicoSector.ToString) & "," & Me.ProductoConversionTipoIngreso.ToString & ")"

        ' The same SQL runs either way; the flag only decides whether the stored command is passed
        ' on.
        If Me._EsTransaccion Then
            CType(oData, Object).EjecutaDB(strSQL, Me.Comando)
        Else
            CType(oData, Object).EjecutaDB(strSQL)
        End If

        ' Copied right after execution so callers read the outcome from this object; CBool and
        ' CStr convert the late-bound results.
        _Err = CBool(oData.Err)
        _ErrorStr = CStr(oData.ErrorStr)
    End Sub

    ''' <summary>
    ''' Deletes only by the key pair; all other properties are ignored.
    ''' </summary>
    Private Sub _Elimina()
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM ConfiguracionBodegaCompania"
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString

        ' Same execution branching as _Agrega.
        If Me._EsTransaccion Then
            CType(oData, Object).EjecutaDB(strSQL, Me.Comando)
        Else
            CType(oData, Object).EjecutaDB(strSQL)
        End If

        _Err = CBool(oData.Err)
        _ErrorStr = CStr(oData.ErrorStr)
    End Sub

    ''' <summary>
    ''' Rewrites every non-key column of the keyed row from the current properties, so load the row
    ''' first, usually with SeleccionaProceso, or unset properties will overwrite stored values.
    ''' </summary>
    Private Sub _Modifica()
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE ConfiguracionBodegaCompania SET "
        ' IIf chooses "NULL" for 0, and otherwise the number, for example " IDSurtidoSeleccion =
        ' 7,".
        strSQL = strSQL &
            " IDSurtidoSeleccion = " &
            IIf(Me.IDSurtidoSeleccion = 0, "NULL", Me.IDSurtidoSeleccion.ToString) & ","

        strSQL = strSQL & " InventarioInicialAUnConteo = '" &
            Replace(Me.InventarioInicialAUnConteo, "'", "''") & "',"

        strSQL = strSQL & " CancelarDoctoEnCierreEmbarque = '" &
            Replace(Me.CancelarDoctoEnCierreEmbarque, "'", "''") & "',"

        strSQL = strSQL & " DiasVigenciaDocumento = " &
            Me.DiasVigenciaDocumento.ToString & ","

        strSQL = strSQL & " AplicaModuloCitas = '" &
            Replace(Me.AplicaModuloCitas, "'", "''") & "',"

        strSQL = strSQL & " AplicaModuloPatios = '" &
            Replace(Me.AplicaModuloPatios, "'", "''") & "',"

        strSQL = strSQL & " SurteCjPzaDeAlmacenGral = '" &
            Replace(Me.SurteCjPzaDeAlmacenGral, "'", "''") & "',"

        strSQL = strSQL & " CancelaDocumentosVencidos = '" &
             Replace(Me.CancelaDocumentosVencidos, "'", "''") & "',"
        strSQL = strSQL & " Empaque = '" &
             Replace(Me.Empaque, "'", "''") & "',"
        strSQL = strSQL & " IDEtiquetaEmpaque = " &
             IIf(Me.IDEtiquetaEmpaque = 0, "NULL", Me.IDEtiquetaEmpaque.ToString) & ","

        ' Same Nothing-or-empty to 'NO' rule as in _Agrega, so both paths store the same value.
        strSQL = strSQL & " GeneraDoctoAlternativoSal = '" &
      IIf(Me.GeneraDoctoAlternativoSal = Nothing, "NO", Replace(Me.GeneraDoctoAlternativoSal, "'", "''")) & "',"

        strSQL = strSQL & " CambiaUbicacionTarea = '" &
           Replace(Me.CambiaUbicacionTarea, "'", "''") & "',"

        ' The "Ninguno" mapping from _Agrega is not applied here.
        strSQL = strSQL & " LoteAsignaExistencia = '" &
            Replace(Me.LoteAsignaExistencia, "'", "''") & "',"
        ' Written quoted even when Nothing or empty, while _Agrega writes NULL for that case.
        strSQL = strSQL & " EstadoCalidadAsignaExistencia = '" &
            Replace(Me.EstadoCalidadAsignaExistencia, "'", "''") & "',"
        strSQL = strSQL & " IDEtiquetaEmpaqueReimpresion = " &
             IIf(Me.IDEtiquetaEmpaqueReimpresion = 0, "NULL", Me.IDEtiquetaEmpaqueReimpresion.ToString) & ","
        ' Nothing or "" becomes NULL; otherwise the value is quoted, for example
        ' CapacidadUbicacion = 'SI'.
        strSQL = strSQL & " CapacidadUbicacion = " &
           IIf(Me.CapacidadUbicacion = Nothing, "NULL", "'" & Replace(Me.CapacidadUbicacion, "'", "''") & "'") & ","
        strSQL = strSQL & " DevolucionMultipleDestino = " &
            IIf(Me.DevolucionMultipleDestino = Nothing, "NULL", "'" & Replace(Me.DevolucionMultipleDestino, "'", "''") & "'") & ","

        ' Placed between DevolucionMultipleDestino and SolicitaPesoVolumen, unlike its last
        ' position in the INSERT; SET order does not matter, but the separating commas do.
        strSQL = strSQL & " ProductoConversionTipoIngreso = '" &
         Me.ProductoConversionTipoIngreso.ToString & "',"

        strSQL = strSQL & " SolicitaPesoVolumen = " &
             IIf(Me.SolicitaPesoVolumen = Nothing, "NULL", "'" & Replace(Me.SolicitaPesoVolumen, "'", "''") & "'") & ", "

        strSQL = strSQL & " CambiaUbicacionTareaProducto = '" &
          Replace(Me.CambiaUbicacionTareaProducto, "'", "''") & "', "

        ' The CapacidadPorPiezaUbicacion column again takes the CapacidadXPiezaUbicacion property.
        strSQL = strSQL & " CapacidadPorPiezaUbicacion = '" &
         Replace(Me.CapacidadXPiezaUbicacion, "'", "''") & "', "

        strSQL = strSQL & " PickingDinamico = '" &
             Replace(Me.PickingDinamico, "'", "''") & "', "
        strSQL = strSQL & " CargaParcial = '" &
             Replace(Me.CargaParcial, "'", "''") & "', "
        strSQL = strSQL & " RelacionDetalleConjunto = '" &
             Replace(Me.RelacionDetalleConjunto, "'", "''") & "', "
        ' This column gets NULL for Nothing or "" here, but _Agrega always quotes it.
        strSQL = strSQL & " UbicacionVirtual = " &
             IIf(Me.UbicacionVirtual = Nothing, "NULL", "'" & Replace(Me.UbicacionVirtual, "'", "''") & "'") & ", "

        strSQL = strSQL & " CapturaDocumentoIngreso = '" &
             Replace(Me.CapturaDocumentoIngreso, "'", "''") & "', "
        strSQL = strSQL & " IDTipoImpresion = '" &
             Replace(Me.IDTipoImpresion, "'", "''") & "', "
        strSQL = strSQL & " ReabastoAutomatico1a1 = '" &
             Replace(Me.ReabastoAutomatico1a1, "'", "''") & "', "

        ' The last SET item has no trailing comma, so any new column must go before it with its
        ' own comma.
        strSQL = strSQL & " PickingDinamicoSector = " &
             IIf(Me.PickingDinamicoSector = 0, "NULL", Me.PickingDinamicoSector.ToString)

        ' The key properties only select the row; this method cannot change IDBodega or
        ' IDCompania.
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString

        ' Same execution branching as the other write methods.
        If Me._EsTransaccion Then
            CType(oData, Object).EjecutaDB(strSQL, Me.Comando)
        Else
            CType(oData, Object).EjecutaDB(strSQL)
        End If

        _Err = CBool(oData.Err)
        _ErrorStr = CStr(oData.ErrorStr)
    End Sub

    ''' <summary>
    ''' Lists configuration rows of IDCompania whose warehouse is linked to IDUsuario, with
    ''' warehouse, company and exit-type names; it returns fewer columns than _SeleccionaLlave.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet
        Dim strSQL As String
        Dim strCadena As String = CadenaOuter()

        strSQL = "SELECT  CBC.IDBodega, B.Nombre AS NombreBodega, CBC.IDCompania, C.Nombre AS NombreCompania, CBC.IDSurtidoSeleccion, "
        strSQL = strSQL & " TS.Nombre AS NombreTipoSalida, CBC.InventarioInicialAUnConteo, CBC.CancelarDoctoEnCierreEmbarque, CBC.DiasVigenciaDocumento, CBC.AplicaModuloCitas, "

        strSQL = strSQL & " CBC.AplicaModuloPatios, CBC.SurteCjPzaDeAlmacenGral, CBC.CancelaDocumentosVencidos, CBC.Empaque, CBC.IDEtiquetaEmpaque, "
        strSQL = strSQL & " CBC.GeneraDoctoAlternativoSal, CBC.CambiaUbicacionTarea, CBC.LoteAsignaExistencia, CBC.EstadoCalidadAsignaExistencia, CBC.IDEtiquetaEmpaqueReimpresion, "
        strSQL = strSQL & " CBC.CapacidadUbicacion, CBC.DevolucionMultipleDestino, CBC.ProductoConversionTipoIngreso"
        ' The INNER JOINs drop rows whose warehouse or company is missing, and the LEFT JOIN keeps
        ' rows with a NULL IDSurtidoSeleccion and leaves NombreTipoSalida NULL for them.
        strSQL = strSQL & " FROM ConfiguracionBodegaCompania AS CBC INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON CBC.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON CBC.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL = strSQL & " TipoSalida AS TS ON CBC.IDSurtidoSeleccion = TS.IDTipoSalida"
        strSQL = strSQL & " WHERE CBC.IDCompania = " & Me.IDCompania.ToString
        ' The subquery limits rows to this user's warehouses; with no matching links, the result
        ' is an empty table, not an error.
        strSQL = strSQL & " AND CBC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "')"

        ' Or evaluates both comparisons; if either field is Nothing or "", the default ordering is
        ' used.
        If (Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing) Then
            strSQL = strSQL & " ORDER BY CBC.IDBodega,CBC.IDCompania"
        Else
            ' Both values are appended as given, so they must form a valid ORDER BY for this
            ' query, for example CampoOrdena "B.Nombre" with TipoOrdena "DESC".
            strSQL = strSQL & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        If Me._EsTransaccion Then
            ' The DataSet table is named ConfiguracionBodegaCompania in both branches.
            oDataSet = CType(oData, Object).SeleccionaDB(strSQL, "ConfiguracionBodegaCompania", Me.Comando)
        Else
            oDataSet = CType(oData, Object).SeleccionaDB(strSQL, "ConfiguracionBodegaCompania")
        End If

        ' The error state is set before returning; check it before using the DataSet.
        _Err = CBool(oData.Err)
        _ErrorStr = CStr(oData.ErrorStr)

        Return oDataSet
    End Function

    ''' <summary>
    ''' Reads the single row for the key, with every column and the joined names that
    ''' _SeleccionaProceso needs.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet
        Dim strSQL As String
        Dim strCadena As String = CadenaOuter()

        strSQL = "SELECT CBC.IDBodega, B.Nombre AS NombreBodega, CBC.IDCompania, C.Nombre AS NombreCompania, CBC.IDSurtidoSeleccion, TS.Nombre AS NombreTipoSalida, "
        strSQL = strSQL & " CBC.InventarioInicialAUnConteo, CBC.CancelarDoctoEnCierreEmbarque, CBC.DiasVigenciaDocumento, CBC.AplicaModuloCitas, CBC.AplicaModuloPatios, "
        strSQL = strSQL & " CBC.SurteCjPzaDeAlmacenGral, CBC.CancelaDocumentosVencidos, CBC.Empaque, CBC.IDEtiquetaEmpaque, E.Nombre AS NombreEtiquetaEmpaque, "
        strSQL = strSQL & " CBC.GeneraDoctoAlternativoSal, CBC.CambiaUbicacionTarea, CBC.LoteAsignaExistencia, CBC.EstadoCalidadAsignaExistencia, CBC.IDEtiquetaEmpaqueReimpresion, "
        strSQL = strSQL & " CBC.CapacidadUbicacion, CBC.DevolucionMultipleDestino,CBC.ProductoConversionTipoIngreso, CBC.SolicitaPesoVolumen, CBC.CambiaUbicacionTareaProducto, "
        strSQL = strSQL & " CBC.CapacidadPorPiezaUbicacion,CBC.PickingDinamico,CBC.CargaParcial,CBC.RelacionDetalleConjunto,CBC.UbicacionVirtual,CBC.CapturaDocumentoIngreso, "
        strSQL = strSQL & " CBC.IDTipoImpresion,CBC.ReabastoAutomatico1a1,CBC.PickingDinamicoSector,TI.Nombre AS NombreTipoImpresion "
        ' WITH (NOLOCK) is a SQL Server table hint that reads without shared locks, so uncommitted
        ' changes by other sessions can be returned.
        strSQL = strSQL & " FROM ConfiguracionBodegaCompania AS CBC WITH (NOLOCK) "
        strSQL = strSQL & " INNER JOIN Bodega AS B WITH (NOLOCK) ON CBC.IDBodega = B.IDBodega "
        strSQL = strSQL & " INNER JOIN Compania AS C WITH (NOLOCK) ON CBC.IDCompania = C.IDCompania "
        ' An INNER join, so a row whose IDTipoImpresion has no TipoImpresion match is not
        ' returned, and _SeleccionaProceso reports it as missing.
        strSQL = strSQL & " INNER JOIN TipoImpresion AS TI WITH (NOLOCK) ON CBC.IDTipoImpresion = TI.IDTipoImpresion "
        ' The LEFT joins keep rows with NULL label or exit-type IDs; their names come back NULL.
        strSQL = strSQL & " LEFT OUTER JOIN TipoSalida AS TS WITH (NOLOCK) ON CBC.IDSurtidoSeleccion = TS.IDTipoSalida "
        strSQL = strSQL & " LEFT OUTER JOIN Etiqueta AS E WITH (NOLOCK) ON CBC.IDEtiquetaEmpaque = E.IDEtiqueta"
        ' No user filter here, unlike the list queries; the key alone decides the row.
        strSQL = strSQL & " WHERE CBC.IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND CBC.IDCompania = " & Me.IDCompania.ToString

        If Me._EsTransaccion Then
            oDataSet = CType(oData, Object).SeleccionaDB(strSQL, "ConfiguracionBodegaCompania", Me.Comando)
        Else
            oDataSet = CType(oData, Object).SeleccionaDB(strSQL, "ConfiguracionBodegaCompania")
        End If

        _Err = CBool(oData.Err)
        _ErrorStr = CStr(oData.ErrorStr)

        Return oDataSet
    End Function

    ''' <summary>
    ''' Same base query and user restriction as _Selecciona, plus at most one filter chosen by
    ''' CampoBusca with the value ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet
        Dim strSQL As String
        Dim strCadena As String = CadenaOuter()

        strSQL = "SELECT  CBC.IDBodega, B.Nombre AS NombreBodega, CBC.IDCompania, C.Nombre AS NombreCompania, CBC.IDSurtidoSeleccion, TS.Nombre AS NombreTipoSalida, "
        strSQL = strSQL & " CBC.InventarioInicialAUnConteo, CBC.CancelarDoctoEnCierreEmbarque, CBC.DiasVigenciaDocumento, CBC.AplicaModuloCitas, CBC.AplicaModuloPatios, "
        strSQL = strSQL & " CBC.SurteCjPzaDeAlmacenGral, CBC.CancelaDocumentosVencidos, CBC.Empaque, CBC.IDEtiquetaEmpaque, CBC.GeneraDoctoAlternativoSal, "
        strSQL = strSQL & " CBC.CambiaUbicacionTarea, CBC.LoteAsignaExistencia, CBC.EstadoCalidadAsignaExistencia, CBC.IDEtiquetaEmpaqueReimpresion, CBC.CapacidadUbicacion, "
        strSQL = strSQL & " CBC.DevolucionMultipleDestino,CBC.ProductoConversionTipoIngreso"
        strSQL = strSQL & " FROM ConfiguracionBodegaCompania AS CBC INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON CBC.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON CBC.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL = strSQL & " TipoSalida AS TS ON CBC.IDSurtidoSeleccion = TS.IDTipoSalida"
        strSQL = strSQL & " WHERE CBC.IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND CBC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "')"
        ' ID and day fields compare with a quoted ValorBusca; name and flag fields use a prefix
        ' LIKE, so "Cen" becomes LIKE 'Cen%'. A CampoBusca without a Case, such as "Empaque", adds
        ' no filter.
        Select Case Me.CampoBusca
            Case "IDBodega"
                strSQL = strSQL & " AND CBC.IDBodega = '" & Replace(Me.ValorBusca, "'", "''") & "'"
            Case "Bodega"
                strSQL = strSQL & " AND B.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDCompania"
                strSQL = strSQL & " AND CBC.IDCompania = '" & Replace(Me.ValorBusca, "'", "''") & "'"
            Case "Compania"
                strSQL = strSQL & " AND C.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDSurtidoSeleccion"
                strSQL = strSQL & " AND CBC.IDSurtidoSeleccion = '" & Replace(Me.ValorBusca, "'", "''") & "'"
            Case "NombreTipoSalida"
                strSQL = strSQL & " AND TS.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "InventarioInicialAUnConteo"
                strSQL = strSQL & " AND CBC.InventarioInicialAUnConteo LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "CancelarDoctoEnCierreEmbarque"
                strSQL = strSQL & " AND CBC.CancelarDoctoEnCierreEmbarque LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DiasVigenciaDocumento"
                strSQL = strSQL & " AND CBC.DiasVigenciaDocumento = '" & Replace(Me.ValorBusca, "'", "''") & "'"
            Case "AplicaModuloCitas"
                strSQL = strSQL & " AND CBC.AplicaModuloCitas LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "AplicaModuloPatios"
                strSQL = strSQL & " AND CBC.AplicaModuloPatios LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "SurteCjPzaDeAlmacenGral"
                strSQL = strSQL & " AND CBC.SurteCjPzaDeAlmacenGral LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select
        ' Same ordering rule as _Selecciona.
        If (Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing) Then
            strSQL = strSQL & " ORDER BY CBC.IDBodega,CBC.IDCompania"
        Else
            strSQL = strSQL & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        ' Same execution branching as the other selects.
        If Me._EsTransaccion Then
            oDataSet = CType(oData, Object).SeleccionaDB(strSQL, "ConfiguracionBodegaCompania", Me.Comando)
        Else
            oDataSet = CType(oData, Object).SeleccionaDB(strSQL, "ConfiguracionBodegaCompania")
        End If

        _Err = CBool(oData.Err)
        _ErrorStr = CStr(oData.ErrorStr)

        Return oDataSet
    End Function


    ''' <summary>
    ''' Loads the keyed row into this object: first set IDBodega and IDCompania, then call this
    ''' method and check _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable
        oDataSet = _SeleccionaLlave()
        ' On a query error the properties are left untouched and only the error state from
        ' _SeleccionaLlave remains.
        If Not _Err Then
            oDataTable = oDataSet.Tables(0)

            If oDataTable.Rows.Count > 0 Then
                ' Columns read without IsNull must be non-null in the table; Option Strict Off
                ' converts the boxed values to the property types.
                Me.IDBodega = oDataTable.Rows(0)("IDBodega")
                Me._NombreBodega = oDataTable.Rows(0)("NombreBodega")
                Me.IDCompania = oDataTable.Rows(0)("IDCompania")
                Me._NombreCompania = oDataTable.Rows(0)("NombreCompania")
                ' A NULL becomes Nothing, which turns into 0 for an Integer property, matching the
                ' 0 to NULL rule used on write.
                Me.IDSurtidoSeleccion = IIf(oDataTable.Rows(0).IsNull("IDSurtidoSeleccion"), Nothing, oDataTable.Rows(0)("IDSurtidoSeleccion"))
                ' Nothing stays Nothing for String targets, so callers must expect Nothing rather
                ' than "" for missing names.
                Me._NombreTipoSalida = IIf(oDataTable.Rows(0).IsNull("NombreTipoSalida"), Nothing, oDataTable.Rows(0)("NombreTipoSalida"))
                Me.InventarioInicialAUnConteo = oDataTable.Rows(0)("InventarioInicialAUnConteo")
                Me.CancelarDoctoEnCierreEmbarque = oDataTable.Rows(0)("CancelarDoctoEnCierreEmbarque")
                Me.DiasVigenciaDocumento = oDataTable.Rows(0)("DiasVigenciaDocumento")
                Me.AplicaModuloCitas = oDataTable.Rows(0)("AplicaModuloCitas")
                Me.AplicaModuloPatios = oDataTable.Rows(0)("AplicaModuloPatios")
                Me.SurteCjPzaDeAlmacenGral = oDataTable.Rows(0)("SurteCjPzaDeAlmacenGral")
                Me.CancelaDocumentosVencidos = oDataTable.Rows(0)("CancelaDocumentosVencidos")
                Me.Empaque = oDataTable.Rows(0)("Empaque")
                Me.IDEtiquetaEmpaque = IIf(oDataTable.Rows(0).IsNull("IDEtiquetaEmpaque"), Nothing, oDataTable.Rows(0)("IDEtiquetaEmpaque"))
                Me._NombreEtiquetaEmpaque = IIf(oDataTable.Rows(0).IsNull("NombreEtiquetaEmpaque"), Nothing, oDataTable.Rows(0)("NombreEtiquetaEmpaque"))
                Me.GeneraDoctoAlternativoSal = oDataTable.Rows(0)("GeneraDoctoAlternativoSal")
                Me.CambiaUbicacionTarea = oDataTable.Rows(0)("CambiaUbicacionTarea")
                Me.LoteAsignaExistencia = oDataTable.Rows(0)("LoteAsignaExistencia")
                Me.EstadoCalidadAsignaExistencia = IIf(oDataTable.Rows(0).IsNull("EstadoCalidadAsignaExistencia"), Nothing, oDataTable.Rows(0)("EstadoCalidadAsignaExistencia"))
                Me.IDEtiquetaEmpaqueReimpresion = IIf(oDataTable.Rows(0).IsNull("IDEtiquetaEmpaqueReimpresion"), Nothing, oDataTable.Rows(0)("IDEtiquetaEmpaqueReimpresion"))
                Me.CapacidadUbicacion = IIf(oDataTable.Rows(0).IsNull("CapacidadUbicacion"), Nothing, oDataTable.Rows(0)("CapacidadUbicacion"))
                Me.DevolucionMultipleDestino = IIf(oDataTable.Rows(0).IsNull("DevolucionMultipleDestino"), Nothing, oDataTable.Rows(0)("DevolucionMultipleDestino"))
                ' A NULL here becomes 0, which _Modifica then writes as '0', so a NULL is not
                ' preserved through a read and update.
                Me.ProductoConversionTipoIngreso = IIf(oDataTable.Rows(0).IsNull("ProductoConversionTipoIngreso"), Nothing, oDataTable.Rows(0)("ProductoConversionTipoIngreso"))
                Me.SolicitaPesoVolumen = IIf(oDataTable.Rows(0).IsNull("SolicitaPesoVolumen"), Nothing, oDataTable.Rows(0)("SolicitaPesoVolumen"))
                Me.CambiaUbicacionTareaProducto = oDataTable.Rows(0)("CambiaUbicacionTareaProducto")
                ' The column CapacidadPorPiezaUbicacion maps back into the
                ' CapacidadXPiezaUbicacion property.
                Me.CapacidadXPiezaUbicacion = oDataTable.Rows(0)("CapacidadPorPiezaUbicacion")
                Me.PickingDinamico = oDataTable.Rows(0)("PickingDinamico")
                Me.CargaParcial = oDataTable.Rows(0)("CargaParcial")
                Me.RelacionDetalleConjunto = oDataTable.Rows(0)("RelacionDetalleConjunto")
                Me.UbicacionVirtual = IIf(oDataTable.Rows(0).IsNull("UbicacionVirtual"), Nothing, oDataTable.Rows(0)("UbicacionVirtual"))
                Me.CapturaDocumentoIngreso = oDataTable.Rows(0)("CapturaDocumentoIngreso")
                Me.IDTipoImpresion = oDataTable.Rows(0)("IDTipoImpresion")
                Me._NombreTipoImpresion = oDataTable.Rows(0)("NombreTipoImpresion")
                Me.ReabastoAutomatico1a1 = oDataTable.Rows(0)("ReabastoAutomatico1a1")
                ' A NULL sector becomes 0, which the write methods turn back into NULL.
                Me.PickingDinamicoSector = IIf(oDataTable.Rows(0).IsNull("PickingDinamicoSector"), Nothing, oDataTable.Rows(0)("PickingDinamicoSector"))
            Else
                ' An empty result is reported as an error with the key appended; for example,
                ' IDBodega 3 and IDCompania 1 end the message with "3,1".
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionBodegaCompania para el IDBodega,IDCompania "
                _ErrorStr += Me.IDBodega.ToString & "," & Me.IDCompania.ToString
            End If
        End If
        ' Both objects are released whether or not the load succeeded; oDataTable is still Nothing
        ' when the query failed, so the second check skips it.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
        If Not oDataTable Is Nothing Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same list as _Selecciona, but the warehouse can be narrowed through IDBodega instead of
    ''' CampoBusca.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim oDataSet As DataSet
        Dim strSQL As String
        Dim strCadena As String = CadenaOuter()

        strSQL = "SELECT CBC.IDBodega, B.Nombre AS NombreBodega, CBC.IDCompania, C.Nombre AS NombreCompania, CBC.IDSurtidoSeleccion, "
        strSQL = strSQL & " TS.Nombre AS NombreTipoSalida, CBC.InventarioInicialAUnConteo, CBC.CancelarDoctoEnCierreEmbarque, CBC.DiasVigenciaDocumento, CBC.AplicaModuloCitas, "
        strSQL = strSQL & " CBC.AplicaModuloPatios, CBC.SurteCjPzaDeAlmacenGral, CBC.CancelaDocumentosVencidos, CBC.Empaque, CBC.IDEtiquetaEmpaque, "
        strSQL = strSQL & " CBC.GeneraDoctoAlternativoSal, CBC.CambiaUbicacionTarea, CBC.LoteAsignaExistencia, CBC.EstadoCalidadAsignaExistencia, CBC.IDEtiquetaEmpaqueReimpresion, "
        strSQL = strSQL & " CBC.CapacidadUbicacion, CBC.DevolucionMultipleDestino,CBC.ProductoConversionTipoIngreso"
        strSQL = strSQL & " FROM ConfiguracionBodegaCompania AS CBC INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON CBC.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON CBC.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL = strSQL & " TipoSalida AS TS ON CBC.IDSurtidoSeleccion = TS.IDTipoSalida"
        strSQL = strSQL & " WHERE CBC.IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND CBC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "')"

        ' Zero means all of the user's warehouses in the company; any other value adds an exact
        ' match, for example IDBodega 4 adds AND CBC.IDBodega = 4.
        If Me.IDBodega <> 0 Then
            strSQL = strSQL & " AND CBC.IDBodega = " & Me.IDBodega.ToString
        End If

        ' Same ordering rule as the other list queries.
        If (Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing) Then
            strSQL = strSQL & " ORDER BY CBC.IDBodega,CBC.IDCompania"
        Else
            strSQL = strSQL & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        ' Same execution branching as the other selects.
        If Me._EsTransaccion Then
            oDataSet = CType(oData, Object).SeleccionaDB(strSQL, "ConfiguracionBodegaCompania", Me.Comando)
        Else
            oDataSet = CType(oData, Object).SeleccionaDB(strSQL, "ConfiguracionBodegaCompania")
        End If

        _Err = CBool(oData.Err)
        _ErrorStr = CStr(oData.ErrorStr)

        Return oDataSet
    End Function

    ''' <summary>
    ''' Turns a TipoBusqueda ordinal into the field name that _SeleccionaBusca expects in
    ''' CampoBusca; for example, 1 gives "Bodega" and 6 gives "DiasVigenciaDocumento".
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return "IDBodega"
            Case TipoBusqueda.Bodega
                Return "Bodega"
            Case TipoBusqueda.IDSurtidoSeleccion
                Return "IDSurtidoSeleccion"
            Case TipoBusqueda.NombreTipoSalida
                Return "NombreTipoSalida"
            Case TipoBusqueda.InventarioInicialAUnConteo
                Return "InventarioInicialAUnConteo"
            Case TipoBusqueda.CancelarDoctoEnCierreEmbarque
                Return "CancelarDoctoEnCierreEmbarque"
            Case TipoBusqueda.DiasVigenciaDocumento
                Return "DiasVigenciaDocumento"
            Case TipoBusqueda.AplicaModuloCitas
                Return "AplicaModuloCitas"
            Case TipoBusqueda.AplicaModuloPatios
                Return "AplicaModuloPatios"
            Case TipoBusqueda.SurteCjPzaDeAlmacenGral
                Return "SurteCjPzaDeAlmacenGral"
            Case TipoBusqueda.Empaque
                Return "Empaque"
            Case TipoBusqueda.ProductoConversionTipoIngreso
                Return "ProductoConversionTipoIngreso"
        End Select
        ' Any number outside 0 to 11 falls through to Nothing, which _SeleccionaBusca treats as no
        ' filter.
        Return Nothing
    End Function


    ''' <summary>
    ''' Forwards to _Agrega; read _Err and _ErrorStr afterwards, because failures are not raised as
    ''' exceptions here.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' Forwards to _Modifica; load the row first so unchanged columns keep their stored values.
    ''' </summary>
    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Returns the raw keyed row without copying it into properties; use SeleccionaProceso to fill
    ''' them.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function


    ''' <summary>
    ''' Forwards to _SeleccionaProceso, which fills the properties or sets _Err.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Hands _ComboBusqueda the first ten search names in enum order, together with the control;
    ''' Empaque and ProductoConversionTipoIngreso are not in this list.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDSurtidoSeleccion,NombreTipoSalida,InventarioInicialAUnConteo,CancelarDoctoEnCierreEmbarque,DiasVigenciaDocumento,AplicaModuloCitas,AplicaModuloPatios,SurteCjPzaDeAlmacenGral", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' A position chosen from the ComboBusqueda list maps to the same name here, because both
    ''' follow the enum order; for example, position 3 gives "NombreTipoSalida".
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function


#End Region

End Class
