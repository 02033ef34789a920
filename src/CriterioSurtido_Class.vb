' Maps one row of the CriterioSurtido table, keyed by IDCompania and IDProducto, to per-product
' picking options that are held mostly as text flags, plus a day count and two percentages. The
' data methods build a SQL string from the current property values and run it through the object
' returned by TipoDB("strConnSQL"). They then copy that object's Err and ErrorStr into _Err and
' _ErrorStr, so callers check those after each call. Assigning Comando routes every statement
' through that command, while assigning Conexion affects only the reads. SeleccionaProceso loads
' the keyed row back into the properties. The list, search and count methods share the filters
' CampoBusca, ValorBusca, CampoOrdena and TipoOrdena.
Imports System.Configuration

Public Class CriterioSurtido_Class
    Inherits LORSANIX.EntidadGenerica_Class
    'Definicion de Variables Privadas de las propiedades
    Private _Comando As Object
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Connection used only by the reads (the selects and the count), and only when no Comando has
    ''' been assigned; the writes never pass it.
    ''' </summary>
    Private _Conexion As Object
    Private _ConConexion As Boolean = False

    ''' <summary>
    ''' IDCompania and IDProducto together form the key used by the WHERE clauses of Elimina,
    ''' Modifica, SeleccionaLlave and the key count. In the list and search queries, a company value
    ''' of 0 means no company filter.
    ''' </summary>
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _AplicaTipoContenedor As String
    Private _TipoContenedorObligatorio As String
    Private _AplicaEstadoCalidad As String
    Private _EstadoCalidadObligatorio As String
    Private _AplicaLote As String
    Private _LoteObligatorio As String
    Private _IDTipoLote As String
    Private _AplicaArmado As String
    Private _ArmadoObligatorio As String
    Private _AplicaCaducidad As String
    Private _CaducidadObligatoria As String
    ''' <summary>
    ''' DiasCaducidad and the two percentages use 0 to stand for a database NULL: writes send NULL
    ''' for 0, and SeleccionaProceso turns NULL back into 0.
    ''' </summary>
    Private _DiasCaducidad As Integer
    Private _GeneraMovPiezas As String
    Private _VerificaProductoSurtido As String
    Private _VerificaProductoCarga As String
    Private _Pesar As String
    Private _PorcentajeCancelacion As Double
    Private _PorcentajeSurtidoAdicional As Double
    Private _SurtidoConCajas As String
    Private _SeparaLoteSurtido As String
    Private _SolicitaLoteSurtido As String
    Private _SeparaDoctoSurtido As String
    Private _SolicitaLoteEmpaque As String
    Private _NumeroSerieEmpaque As String
    Private _CapturaSeriesCarga As String

    ''' <summary>
    ''' Filled only by SeleccionaProceso from the joined Compania and Producto names, and exposed
    ''' read-only.
    ''' </summary>
    Private _NombreCompania As String
    Private _NombreProducto As String

    'Constructor a nivel de instancia
    Public Sub New()

    End Sub

    'Declaracion de las propiedades de la entidad
    Public Enum OpcionCuenta
        ''' <summary>
        ''' Only key-based counting is built; _CreaCuentaCondicion returns Nothing for any other
        ''' value.
        ''' </summary>
        CuentaPorLlave
    End Enum

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal Value As Object)
            _Conexion = Value
            _ConConexion = True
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

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property AplicaTipoContenedor() As String
        Get
            Return _AplicaTipoContenedor
        End Get
        Set(ByVal Value As String)
            _AplicaTipoContenedor = Value
        End Set
    End Property

    Public Property TipoContenedorObligatorio() As String
        Get
            Return _TipoContenedorObligatorio
        End Get
        Set(ByVal Value As String)
            _TipoContenedorObligatorio = Value
        End Set
    End Property

    Public Property AplicaEstadoCalidad() As String
        Get
            Return _AplicaEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _AplicaEstadoCalidad = Value
        End Set
    End Property

    Public Property EstadoCalidadObligatorio() As String
        Get
            Return _EstadoCalidadObligatorio
        End Get
        Set(ByVal Value As String)
            _EstadoCalidadObligatorio = Value
        End Set
    End Property

    Public Property AplicaLote() As String
        Get
            Return _AplicaLote
        End Get
        Set(ByVal Value As String)
            _AplicaLote = Value
        End Set
    End Property

    Public Property LoteObligatorio() As String
        Get
            Return _LoteObligatorio
        End Get
        Set(ByVal Value As String)
            _LoteObligatorio = Value
        End Set
    End Property

    Public Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Value As String)
            _IDTipoLote = Value
        End Set
    End Property

    Public Property AplicaArmado() As String
        Get
            Return _AplicaArmado
        End Get
        Set(ByVal Value As String)
            _AplicaArmado = Value
        End Set
    End Property

    Public Property ArmadoObligatorio() As String
        Get
            Return _ArmadoObligatorio
        End Get
        Set(ByVal Value As String)
            _ArmadoObligatorio = Value
        End Set
    End Property

    Public Property AplicaCaducidad() As String
        Get
            Return _AplicaCaducidad
        End Get
        Set(ByVal Value As String)
            _AplicaCaducidad = Value
        End Set
    End Property

    Public Property CaducidadObligatoria() As String
        Get
            Return _CaducidadObligatoria
        End Get
        Set(ByVal Value As String)
            _CaducidadObligatoria = Value
        End Set
    End Property

    Public Property DiasCaducidad() As Integer
        Get
            Return _DiasCaducidad
        End Get
        Set(ByVal Value As Integer)
            _DiasCaducidad = Value
        End Set
    End Property

    Public Property GeneraMovPiezas() As String
        Get
            Return _GeneraMovPiezas
        End Get
        Set(ByVal Value As String)
            _GeneraMovPiezas = Value
        End Set
    End Property

    Public Property VerificaProductoSurtido() As String
        Get
            Return _VerificaProductoSurtido
        End Get
        Set(ByVal Value As String)
            _VerificaProductoSurtido = Value
        End Set
    End Property

    Public Property VerificaProductoCarga() As String
        Get
            Return _VerificaProductoCarga
        End Get
        Set(ByVal Value As String)
            _VerificaProductoCarga = Value
        End Set
    End Property

    Public Property Pesar() As String
        Get
            Return _Pesar
        End Get
        Set(ByVal Value As String)
            _Pesar = Value
        End Set
    End Property

    Public Property PorcentajeCancelacion() As Double
        Get
            Return _PorcentajeCancelacion
        End Get
        Set(ByVal Value As Double)
            _PorcentajeCancelacion = Value
        End Set
    End Property

    Public Property PorcentajeSurtidoAdicional() As Double
        Get
            Return _PorcentajeSurtidoAdicional
        End Get
        Set(ByVal Value As Double)
            _PorcentajeSurtidoAdicional = Value
        End Set
    End Property

    Public Property SurtidoConCajas() As String
        Get
            Return _SurtidoConCajas
        End Get
        Set(ByVal Value As String)
            _SurtidoConCajas = Value
        End Set
    End Property

    Public Property SeparaLoteSurtido() As String
        Get
            Return _SeparaLoteSurtido
        End Get
        Set(ByVal Value As String)
            _SeparaLoteSurtido = Value
        End Set
    End Property

    Public Property SeparaDoctoSurtido() As String
        Get
            Return _SeparaDoctoSurtido
        End Get
        Set(ByVal Value As String)
            _SeparaDoctoSurtido = Value
        End Set
    End Property

    Public Property SolicitaLoteEmpaque() As String
        Get
            Return _SolicitaLoteEmpaque
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteEmpaque = Value
        End Set
    End Property

    Public Property NumeroSerieEmpaque() As String
        Get
            Return _NumeroSerieEmpaque
        End Get
        Set(ByVal Value As String)
            _NumeroSerieEmpaque = Value
        End Set
    End Property

    Public Property CapturaSeriesCarga() As String
        Get
            Return _CapturaSeriesCarga
        End Get
        Set(ByVal Value As String)
            _CapturaSeriesCarga = Value
        End Set
    End Property

    Public Property SolicitaLoteSurtido() As String
        Get
            Return _SolicitaLoteSurtido
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteSurtido = Value
        End Set
    End Property


    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

    'Definicion de los metodos de la entidad
    Private Sub _Agrega()
        ' Builds one INSERT whose VALUES list must stay in the same order as the column list above
        ' it. Text values are quoted after _EscapaTexto doubles their single quotes.
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        StrSQL = "INSERT INTO CriterioSurtido (IDCompania,IDProducto,AplicaTipoContenedor,"
        StrSQL = StrSQL & " TipoContenedorObligatorio,AplicaEstadoCalidad,"
        StrSQL = StrSQL & " EstadoCalidadObligatorio,AplicaLote,"
        StrSQL = StrSQL & " LoteObligatorio,IDTipoLote,AplicaArmado,"
        StrSQL = StrSQL & " ArmadoObligatorio,AplicaCaducidad,"
        StrSQL = StrSQL & " CaducidadObligatoria,DiasCaducidad,GeneraMovPiezas,"
        StrSQL = StrSQL & " VerificaProductoSurtido,VerificaProductoCarga,Pesar,PorcentajeCancelacion,"
        StrSQL = StrSQL & " PorcentajeSurtidoAdicional,SurtidoConCajas,SeparaLoteSurtido,SolicitaLoteSurtido,SeparaDoctoSurtido,NumeroSerieEmpaque,SolicitaLoteEmpaque,CapturaSeriesCarga)"
        StrSQL = StrSQL & " VALUES ("
        StrSQL = StrSQL & IDCompania.ToString & ",'"
        ' ToString is called on the property itself, so IDProducto must be set before Agrega runs.
        StrSQL = StrSQL & _EscapaTexto(IDProducto.ToString) & "','"
        StrSQL = StrSQL & _EscapaTexto(AplicaTipoContenedor) & "','"
        StrSQL = StrSQL & _EscapaTexto(TipoContenedorObligatorio) & "','"
        StrSQL = StrSQL & _EscapaTexto(AplicaEstadoCalidad) & "','"
        StrSQL = StrSQL & _EscapaTexto(EstadoCalidadObligatorio) & "','"
        StrSQL = StrSQL & _EscapaTexto(AplicaLote) & "','"
        ' In VB, comparing a String with Nothing using = is also true for an empty string, so both
        ' Nothing and "" store NULL for IDTipoLote. IIf evaluates both branches, so _EscapaTexto
        ' runs even when the NULL branch is chosen.
        StrSQL = StrSQL & _EscapaTexto(LoteObligatorio) & "'," &
                            IIf(IDTipoLote = Nothing, "NULL", "'" & _EscapaTexto(IDTipoLote) & "'") & ",'"
        StrSQL = StrSQL & _EscapaTexto(AplicaArmado) & "','"
        StrSQL = StrSQL & _EscapaTexto(ArmadoObligatorio) & "','"
        StrSQL = StrSQL & _EscapaTexto(AplicaCaducidad) & "','"
        ' A DiasCaducidad of 0 is written as NULL. For example, 30 produces ,30, while 0 produces
        ' ,NULL,.
        StrSQL = StrSQL & _EscapaTexto(CaducidadObligatoria) & "'," &
                            IIf(DiasCaducidad = 0, "NULL", DiasCaducidad.ToString) & ",'"
        StrSQL = StrSQL & _EscapaTexto(GeneraMovPiezas) & "','"
        StrSQL = StrSQL & _EscapaTexto(VerificaProductoSurtido) & "','"
        StrSQL = StrSQL & _EscapaTexto(VerificaProductoCarga) & "','"
        StrSQL = StrSQL & _EscapaTexto(Pesar) & "',"
        ' Invariant culture keeps the decimal point: 12.5 is written as 12.5 even under a culture
        ' that would print 12,5, which would otherwise read as two SQL values. A value of 0 is
        ' written as NULL.
        StrSQL = StrSQL & IIf(PorcentajeCancelacion = 0, "NULL", PorcentajeCancelacion.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        StrSQL = StrSQL & IIf(PorcentajeSurtidoAdicional = 0, "NULL", PorcentajeSurtidoAdicional.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ",'"
        StrSQL = StrSQL & _EscapaTexto(SurtidoConCajas) & "','"
        StrSQL = StrSQL & _EscapaTexto(SeparaLoteSurtido) & "','"
        StrSQL = StrSQL & _EscapaTexto(SolicitaLoteSurtido) & "','"
        StrSQL = StrSQL & _EscapaTexto(SeparaDoctoSurtido) & "','"
        StrSQL = StrSQL & _EscapaTexto(NumeroSerieEmpaque) & "','"
        StrSQL = StrSQL & _EscapaTexto(SolicitaLoteEmpaque) & "','"
        StrSQL = StrSQL & _EscapaTexto(CapturaSeriesCarga) & "')"

        ' Writes use the assigned Comando when there is one; otherwise EjecutaDB is called with
        ' the SQL alone, even if Conexion was set.
        If _EsTransaccion Then
            Obj.EjecutaDB(StrSQL, Comando)
        Else
            Obj.EjecutaDB(StrSQL)
        End If

        ' Err and ErrorStr are copied whether the statement succeeded or not, so each call
        ' replaces the outcome of the previous one.
        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        ' Deletes by the full key. The only outcome reported is whatever EjecutaDB leaves in Err
        ' and ErrorStr.
        StrSQL = "DELETE FROM CriterioSurtido"
        StrSQL = StrSQL & " WHERE IDCompania = " & IDCompania.ToString
        StrSQL = StrSQL & "   AND IDProducto = '" & _EscapaTexto(IDProducto) & "'"


        If _EsTransaccion Then
            Obj.EjecutaDB(StrSQL, Comando)
        Else
            Obj.EjecutaDB(StrSQL)
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        ' Rewrites every non-key column of the keyed row from the current properties, so a
        ' property left unset overwrites the stored value. Loading the row first with
        ' SeleccionaProceso keeps the untouched fields as they were.
        StrSQL = "UPDATE CriterioSurtido SET "
        StrSQL = StrSQL & " AplicaTipoContenedor = '" & _EscapaTexto(AplicaTipoContenedor) & "',"
        StrSQL = StrSQL & " TipoContenedorObligatorio = '" & _EscapaTexto(TipoContenedorObligatorio) & "',"
        StrSQL = StrSQL & " AplicaEstadoCalidad = '" & _EscapaTexto(AplicaEstadoCalidad) & "',"
        StrSQL = StrSQL & " EstadoCalidadObligatorio = '" & _EscapaTexto(EstadoCalidadObligatorio) & "',"
        StrSQL = StrSQL & " AplicaLote = '" & _EscapaTexto(AplicaLote) & "',"
        StrSQL = StrSQL & " LoteObligatorio = '" & _EscapaTexto(LoteObligatorio) & "',"
        ' Same NULL rules as in Agrega: an empty or Nothing IDTipoLote, and 0 for the day count
        ' and percentages, become NULL.
        StrSQL = StrSQL & " IDTipoLote = " &
                            IIf(IDTipoLote = Nothing, "NULL", "'" & _EscapaTexto(IDTipoLote) & "'") & ","
        StrSQL = StrSQL & " AplicaArmado = '" & _EscapaTexto(AplicaArmado) & "',"
        StrSQL = StrSQL & " ArmadoObligatorio = '" & _EscapaTexto(ArmadoObligatorio) & "',"
        StrSQL = StrSQL & " AplicaCaducidad = '" & _EscapaTexto(AplicaCaducidad) & "',"
        StrSQL = StrSQL & " CaducidadObligatoria = '" & _EscapaTexto(CaducidadObligatoria) & "',"
        StrSQL = StrSQL & " DiasCaducidad = " & IIf(DiasCaducidad = 0, "NULL", DiasCaducidad.ToString) & ","
        StrSQL = StrSQL & " GeneraMovPiezas = '" & _EscapaTexto(GeneraMovPiezas) & "',"
        StrSQL = StrSQL & " VerificaProductoSurtido = '" & _EscapaTexto(VerificaProductoSurtido) & "',"
        StrSQL = StrSQL & " VerificaProductoCarga = '" & _EscapaTexto(VerificaProductoCarga) & "',"
        StrSQL = StrSQL & " Pesar = '" & _EscapaTexto(Pesar) & "',"
        StrSQL = StrSQL & " PorcentajeCancelacion = " & IIf(PorcentajeCancelacion = 0, "NULL", PorcentajeCancelacion.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        StrSQL = StrSQL & " PorcentajeSurtidoAdicional = " & IIf(PorcentajeSurtidoAdicional = 0, "NULL", PorcentajeSurtidoAdicional.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        StrSQL = StrSQL & " SurtidoConCajas = '" & _EscapaTexto(SurtidoConCajas) & "',"
        StrSQL = StrSQL & " SeparaLoteSurtido = '" & _EscapaTexto(SeparaLoteSurtido) & "',"
        StrSQL = StrSQL & " SolicitaLoteSurtido = '" & _EscapaTexto(SolicitaLoteSurtido) & "',"
        StrSQL = StrSQL & " SeparaDoctoSurtido = '" & _EscapaTexto(SeparaDoctoSurtido) & "',"
        StrSQL = StrSQL & " NumeroSerieEmpaque = '" & _EscapaTexto(NumeroSerieEmpaque) & "',"
        StrSQL = StrSQL & " SolicitaLoteEmpaque = '" & _EscapaTexto(SolicitaLoteEmpaque) & "',"
        StrSQL = StrSQL & " CapturaSeriesCarga = '" & _EscapaTexto(CapturaSeriesCarga) & "'"
        ' The key columns appear only in the WHERE clause, so Modifica cannot change IDCompania or
        ' IDProducto; moving a row takes Elimina followed by Agrega.
        StrSQL = StrSQL & " WHERE IDCompania = " & IDCompania.ToString
        StrSQL = StrSQL & "   AND IDProducto = '" & _EscapaTexto(IDProducto) & "'"


        If _EsTransaccion Then
            Obj.EjecutaDB(StrSQL, Comando)
        Else
            Obj.EjecutaDB(StrSQL)
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        ' Lists criteria together with their company and product names. The inner joins drop any
        ' CriterioSurtido row whose company or product row does not exist.
        StrSQL = "SELECT  CS.IDCompania, C.Nombre AS NombreCompania, CS.IDProducto, P.Nombre AS NombreProducto, CS.AplicaTipoContenedor, CS.TipoContenedorObligatorio, "
        StrSQL = StrSQL & " CS.AplicaEstadoCalidad, CS.EstadoCalidadObligatorio, CS.AplicaLote, CS.LoteObligatorio, CS.IDTipoLote, CS.AplicaArmado, CS.ArmadoObligatorio, "
        StrSQL = StrSQL & " CS.AplicaCaducidad, CS.CaducidadObligatoria, CS.DiasCaducidad, CS.GeneraMovPiezas, CS.VerificaProductoSurtido, CS.VerificaProductoCarga, CS.Pesar, "
        StrSQL = StrSQL & " CS.PorcentajeCancelacion, CS.PorcentajeSurtidoAdicional, CS.SurtidoConCajas, CS.SeparaLoteSurtido, CS.SolicitaLoteSurtido, CS.SeparaDoctoSurtido,CS.NumeroSerieEmpaque,CS.SolicitaLoteEmpaque,CS.CapturaSeriesCarga"
        StrSQL = StrSQL & " FROM CriterioSurtido AS CS INNER JOIN"
        StrSQL = StrSQL & " Compania AS C ON CS.IDCompania = C.IDCompania INNER JOIN"
        StrSQL = StrSQL & " Producto AS P ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto"
        ' WHERE 1 = 1 lets each optional filter be appended as AND ... without tracking whether it
        ' is the first one.
        StrSQL = StrSQL & " WHERE 1 = 1"
        ' A Long compared with Nothing is compared with 0, so IDCompania = 0 lists every company.
        If IDCompania <> Nothing Then
            StrSQL = StrSQL & " AND CS.IDCompania = " & IDCompania.ToString
        End If

        ' When either CampoOrdena or TipoOrdena is empty or Nothing, rows come back by company and
        ' then product. Otherwise, _CampoOrden brackets the field list and _TipoOrden reduces the
        ' direction to ASC or DESC.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            StrSQL = StrSQL & " ORDER BY CS.IDCompania,CS.IDProducto"
        Else
            StrSQL = StrSQL & " ORDER BY " & _CampoOrden(CampoOrdena) & " " & _TipoOrden(TipoOrdena)
        End If

        ' Reads prefer the transaction command, then the assigned connection, then a call with no
        ' connection argument.
        If _EsTransaccion Then
            _Selecciona = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Comando)
        ElseIf _ConConexion Then
            _Selecciona = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Conexion)
        Else
            _Selecciona = Obj.SeleccionaDB(StrSQL, "CriterioSurtido")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        ' Same columns and joins as _Selecciona, but always filtered on both key properties and
        ' without ordering.
        StrSQL = "SELECT CS.IDCompania, C.Nombre AS NombreCompania, CS.IDProducto, P.Nombre AS NombreProducto, CS.AplicaTipoContenedor, CS.TipoContenedorObligatorio, "
        StrSQL = StrSQL & " CS.AplicaEstadoCalidad, CS.EstadoCalidadObligatorio, CS.AplicaLote, CS.LoteObligatorio, CS.IDTipoLote, CS.AplicaArmado, CS.ArmadoObligatorio, "
        StrSQL = StrSQL & " CS.AplicaCaducidad, CS.CaducidadObligatoria, CS.DiasCaducidad, CS.GeneraMovPiezas, CS.VerificaProductoSurtido, CS.VerificaProductoCarga, CS.Pesar, "
        StrSQL = StrSQL & " CS.PorcentajeCancelacion, CS.PorcentajeSurtidoAdicional, CS.SurtidoConCajas, CS.SeparaLoteSurtido, CS.SolicitaLoteSurtido, CS.SeparaDoctoSurtido,CS.NumeroSerieEmpaque,CS.SolicitaLoteEmpaque,CS.CapturaSeriesCarga "
        StrSQL = StrSQL & " FROM CriterioSurtido AS CS INNER JOIN"
        StrSQL = StrSQL & " Compania AS C ON CS.IDCompania = C.IDCompania INNER JOIN"
        StrSQL = StrSQL & " Producto AS P ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto"
        ' Unlike the list queries, 0 is not treated as "all" here: the company filter is always
        ' applied, so IDCompania = 0 looks for company 0.
        StrSQL = StrSQL & " WHERE CS.IDCompania = " & IDCompania.ToString
        StrSQL = StrSQL & " AND CS.IDProducto = '" & _EscapaTexto(IDProducto) & "'"

        If _EsTransaccion Then
            _SeleccionaLlave = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Comando)
        ElseIf _ConConexion Then
            _SeleccionaLlave = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Conexion)
        Else
            _SeleccionaLlave = Obj.SeleccionaDB(StrSQL, "CriterioSurtido")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        StrSQL = "SELECT  CS.IDCompania, C.Nombre AS NombreCompania, CS.IDProducto, P.Nombre AS NombreProducto, CS.AplicaTipoContenedor, CS.TipoContenedorObligatorio, "
        StrSQL = StrSQL & " CS.AplicaEstadoCalidad, CS.EstadoCalidadObligatorio, CS.AplicaLote, CS.LoteObligatorio, CS.IDTipoLote, CS.AplicaArmado, CS.ArmadoObligatorio, "
        StrSQL = StrSQL & " CS.AplicaCaducidad, CS.CaducidadObligatoria, CS.DiasCaducidad, CS.GeneraMovPiezas, CS.VerificaProductoSurtido, CS.VerificaProductoCarga, CS.Pesar, "
        StrSQL = StrSQL & " CS.PorcentajeCancelacion, CS.PorcentajeSurtidoAdicional, CS.SurtidoConCajas, CS.SeparaLoteSurtido, CS.SolicitaLoteSurtido, CS.SeparaDoctoSurtido,CS.NumeroSerieEmpaque,CS.SolicitaLoteEmpaque,CS.CapturaSeriesCarga"
        StrSQL = StrSQL & " FROM CriterioSurtido AS CS INNER JOIN"
        StrSQL = StrSQL & " Compania AS C ON CS.IDCompania = C.IDCompania INNER JOIN"
        StrSQL = StrSQL & " Producto AS P ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto"
        StrSQL = StrSQL & " WHERE 1 = 1"
        If IDCompania <> Nothing Then
            StrSQL = StrSQL & " AND CS.IDCompania = " & IDCompania.ToString
        End If

        ' CampoBusca picks at most one extra filter built from ValorBusca, and an unrecognised
        ' name adds none. Every case except IDCompania is a prefix match; for example, ValorBusca
        ' "AB" with Producto gives P.Nombre LIKE 'AB%'. A % or _ inside ValorBusca keeps its LIKE
        ' meaning.
        Select Case CampoBusca
            Case "IDCompania"
                ' This is an exact comparison against a quoted literal, not a prefix match, and it
                ' is added on top of the filter from the IDCompania property above.
                StrSQL = StrSQL & " AND CS.IDCompania= '" & _EscapaTexto(ValorBusca) & "'"
            Case "Compania"
                StrSQL = StrSQL & " AND C.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "IDProducto"
                StrSQL = StrSQL & " AND CS.IDProducto LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "Producto"
                StrSQL = StrSQL & " AND P.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "AplicaTipoContenedor"
                StrSQL = StrSQL & " AND AplicaTipoContenedor LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "AplicaEstadoCalidad"
                StrSQL = StrSQL & " AND AplicaEstadoCalidad LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "AplicaLote"
                StrSQL = StrSQL & " AND AplicaLote LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "AplicaArmado"
                StrSQL = StrSQL & " AND AplicaArmado LIKE '" & _EscapaTexto(ValorBusca) & "%'"
            Case "AplicaCaducidad"
                StrSQL = StrSQL & " AND AplicaCaducidad LIKE '" & _EscapaTexto(ValorBusca) & "%'"
        End Select

        ' Same ordering rule as _Selecciona.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            StrSQL = StrSQL & " ORDER BY CS.IDCompania,CS.IDProducto"
        Else
            StrSQL = StrSQL & " ORDER BY " & _CampoOrden(CampoOrdena) & " " & _TipoOrden(TipoOrdena)
        End If

        If _EsTransaccion Then
            _SeleccionaBusca = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBusca = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Conexion)
        Else
            _SeleccionaBusca = Obj.SeleccionaDB(StrSQL, "CriterioSurtido")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Function

    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet
        Dim Dt As DataTable

        ' Loads the keyed row into this instance's properties. Callers set IDCompania and
        ' IDProducto first and check _Err afterwards.
        Ds = _SeleccionaLlave()

        If Not _Err Then
            Dt = Ds.Tables(0)

            ' An empty result becomes an error that carries the key. For example, IDCompania 5 and
            ' IDProducto "A1" end the message with "5,A1". Because of the inner joins, a row whose
            ' company or product is missing also lands here.
            If Dt.Rows.Count > 0 Then
                IDCompania = CLng(Dt.Rows(0)("IDCompania"))
                _NombreCompania = Dt.Rows(0)("NombreCompania")

                IDProducto = Dt.Rows(0)("IDProducto")
                _NombreProducto = Dt.Rows(0)("NombreProducto")

                ' These text columns are assigned without a NULL check, so they are expected to
                ' hold values. The nullable columns are each handled on their own line below.
                AplicaTipoContenedor = Dt.Rows(0)("AplicaTipoContenedor")
                TipoContenedorObligatorio = Dt.Rows(0)("TipoContenedorObligatorio")
                AplicaEstadoCalidad = Dt.Rows(0)("AplicaEstadoCalidad")
                EstadoCalidadObligatorio = (Dt.Rows(0)("EstadoCalidadObligatorio"))
                AplicaLote = Dt.Rows(0)("AplicaLote")
                LoteObligatorio = Dt.Rows(0)("LoteObligatorio")
                ' A NULL IDTipoLote becomes Nothing, which Agrega and Modifica write back as NULL.
                IDTipoLote = IIf(Dt.Rows(0).IsNull("IDTipoLote"), Nothing, Dt.Rows(0)("IDTipoLote"))
                AplicaArmado = Dt.Rows(0)("AplicaArmado")
                ArmadoObligatorio = Dt.Rows(0)("ArmadoObligatorio")
                AplicaCaducidad = Dt.Rows(0)("AplicaCaducidad")
                CaducidadObligatoria = Dt.Rows(0)("CaducidadObligatoria")
                ' CInt(Nothing) and CDbl(Nothing) give 0, so a NULL day count or percentage comes
                ' back as 0. This matches the writes, which send 0 as NULL.
                DiasCaducidad = CInt(IIf(Dt.Rows(0).IsNull("DiasCaducidad"), Nothing, Dt.Rows(0)("DiasCaducidad")))
                GeneraMovPiezas = Dt.Rows(0)("GeneraMovPiezas")
                VerificaProductoSurtido = Dt.Rows(0)("VerificaProductoSurtido")
                VerificaProductoCarga = Dt.Rows(0)("VerificaProductoCarga")
                Pesar = Dt.Rows(0)("Pesar")
                PorcentajeCancelacion = CDbl(IIf(Dt.Rows(0).IsNull("PorcentajeCancelacion"), Nothing, Dt.Rows(0)("PorcentajeCancelacion")))
                PorcentajeSurtidoAdicional = CDbl(IIf(Dt.Rows(0).IsNull("PorcentajeSurtidoAdicional"), Nothing, Dt.Rows(0)("PorcentajeSurtidoAdicional")))
                SurtidoConCajas = Dt.Rows(0)("SurtidoConCajas")
                SeparaLoteSurtido = Dt.Rows(0)("SeparaLoteSurtido")
                SolicitaLoteSurtido = Dt.Rows(0)("SolicitaLoteSurtido")
                SeparaDoctoSurtido = Dt.Rows(0)("SeparaDoctoSurtido")
                ' NULL in these three columns becomes "NO" rather than Nothing, so a later
                ' Modifica stores "NO" where the row had NULL.
                NumeroSerieEmpaque = IIf(Dt.Rows(0).IsNull("NumeroSerieEmpaque"), "NO", Dt.Rows(0)("NumeroSerieEmpaque"))
                SolicitaLoteEmpaque = IIf(Dt.Rows(0).IsNull("SolicitaLoteEmpaque"), "NO", Dt.Rows(0)("SolicitaLoteEmpaque"))
                CapturaSeriesCarga = IIf(Dt.Rows(0).IsNull("CapturaSeriesCarga"), "NO", Dt.Rows(0)("CapturaSeriesCarga"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CriterioSurtido para el IDCompania,IDProducto "
                _ErrorStr = _ErrorStr & IDCompania.ToString & "," & IDProducto
            End If
        End If

        ' The DataSet and its table are disposed whether or not a row was found. Dt is still
        ' Nothing when the query failed, so it is checked separately.
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If

        If Dt IsNot Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Obj As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        ' Same query as _Selecciona: the company filter applies only when IDCompania is non-zero,
        ' the ordering is the same, and none of the CampoBusca filters are applied.
        StrSQL = "SELECT CS.IDCompania, C.Nombre AS NombreCompania, CS.IDProducto, P.Nombre AS NombreProducto, CS.AplicaTipoContenedor, CS.TipoContenedorObligatorio, "
        StrSQL = StrSQL & " CS.AplicaEstadoCalidad, CS.EstadoCalidadObligatorio, CS.AplicaLote, CS.LoteObligatorio, CS.IDTipoLote, CS.AplicaArmado, CS.ArmadoObligatorio, "
        StrSQL = StrSQL & " CS.AplicaCaducidad, CS.CaducidadObligatoria, CS.DiasCaducidad, CS.GeneraMovPiezas, CS.VerificaProductoSurtido, CS.VerificaProductoCarga, CS.Pesar, "
        StrSQL = StrSQL & " CS.PorcentajeCancelacion, CS.PorcentajeSurtidoAdicional, CS.SurtidoConCajas, CS.SeparaLoteSurtido, CS.SolicitaLoteSurtido, CS.SeparaDoctoSurtido,CS.NumeroSerieEmpaque,CS.SolicitaLoteEmpaque,CS.CapturaSeriesCarga"
        StrSQL = StrSQL & " FROM CriterioSurtido AS CS INNER JOIN"
        StrSQL = StrSQL & " Compania AS C ON CS.IDCompania = C.IDCompania INNER JOIN"
        StrSQL = StrSQL & " Producto AS P ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto"
        StrSQL = StrSQL & " WHERE 1 = 1"
        If IDCompania <> Nothing Then
            StrSQL = StrSQL & " AND CS.IDCompania = " & IDCompania.ToString
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            StrSQL = StrSQL & " ORDER BY CS.IDCompania,CS.IDProducto"
        Else
            StrSQL = StrSQL & " ORDER BY " & _CampoOrden(CampoOrdena) & " " & _TipoOrden(TipoOrdena)
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBuscaGeneral = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Conexion)
        Else
            _SeleccionaBuscaGeneral = Obj.SeleccionaDB(StrSQL, "CriterioSurtido")
        End If

        _Err = Obj.Err
        _ErrorStr = Obj.ErrorStr
    End Function

    'Funciones privadas para el manejo de la clase
    Private Function _EscapaTexto(ByVal Valor As String) As String
        ' Doubles single quotes so the text can sit inside '...' literals; for example, D'Arc
        ' becomes D''Arc, and other characters pass through unchanged.
        _EscapaTexto = Replace(Valor, "'", "''")
    End Function

    Private Function _CampoOrden(ByVal Campo As String) As String
        ' Brackets each part of a comma-separated list of names that may contain dots. For
        ' example, "cs.IDProducto, [C].Nombre" becomes "[cs].[IDProducto],[C].[Nombre]": each part
        ' is trimmed, stripped of outer brackets and rewrapped. A closing bracket inside a name is
        ' doubled, so a]b becomes [a]]b]. A direction written inside CampoOrdena, such as "Nombre
        ' DESC", is bracketed as part of the name, so the direction must come from TipoOrdena.
        Dim Columnas() As String = Campo.Split(","c)
        For i As Integer = 0 To Columnas.Length - 1
            Dim Partes() As String = Columnas(i).Trim().Split("."c)
            For j As Integer = 0 To Partes.Length - 1
                Partes(j) = "[" & Partes(j).Trim().TrimStart("["c).TrimEnd("]"c).Replace("]", "]]") & "]"
            Next
            Columnas(i) = String.Join(".", Partes)
        Next
        Return String.Join(",", Columnas)
    End Function

    Private Function _TipoOrden(ByVal Tipo As String) As String
        ' Only "DESC", ignoring case and surrounding spaces, gives descending order. For example,
        ' " desc " gives DESC, while "DESCENDING" or an unknown word gives ASC.
        If String.Equals(Trim(Tipo), "DESC", StringComparison.OrdinalIgnoreCase) Then
            Return "DESC"
        End If
        Return "ASC"
    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Turns a TipoBusqueda position into the field name that _SeleccionaBusca expects in
        ' CampoBusca; for example, 1 gives "Producto". Values outside 0 to 6 return Nothing.
        Select Case Seleccion
            Case TipoBusqueda.IDProducto
                _ComboSeleccion = "IDProducto"
            Case TipoBusqueda.Producto
                _ComboSeleccion = "Producto"
            Case TipoBusqueda.AplicaTipoContenedor
                _ComboSeleccion = "AplicaTipoContenedor"
            Case TipoBusqueda.AplicaEstadoCalidad
                _ComboSeleccion = "AplicaEstadoCalidad"
            Case TipoBusqueda.AplicaLote
                _ComboSeleccion = "AplicaLote"
            Case TipoBusqueda.AplicaArmado
                _ComboSeleccion = "AplicaArmado"
            Case TipoBusqueda.AplicaCaducidad
                _ComboSeleccion = "AplicaCaducidad"
        End Select
    End Function

    ''' <summary>
    ''' Positions 0 to 6 follow the same order as the field list passed to _ComboBusqueda in
    ''' ComboBusqueda, so each position in that list maps to the same name here.
    ''' </summary>
    Private Enum TipoBusqueda
        IDProducto
        Producto
        AplicaTipoContenedor
        AplicaEstadoCalidad
        AplicaLote
        AplicaArmado
        AplicaCaducidad
    End Enum

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        ' GetValue(0) is called on whatever GetValues returns, so the strDB app setting has to
        ' exist for this method to run.
        Dim Server As String = ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)

        'Obtener el numero de registros que cumplen las condiciones
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                ' Counts rows matching the full key without the joins, so a row whose company or
                ' product is missing is still counted here, unlike in SeleccionaProceso.
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM CriterioSurtido"
                _CreaCuentaCondicion &= " WHERE IDCompania = " & IDCompania.ToString
                _CreaCuentaCondicion &= " AND IDProducto = '" & _EscapaTexto(IDProducto) & "'"
        End Select
    End Function

    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim StrSQL As String
        Dim Ds As DataSet
        Dim Dt As DataTable
        Dim Obj As Object
        Dim cadOuter As String

        ' Starts at 0, so a failed query or an empty table yields 0.
        _CuentaPorCondicion = 0
        Obj = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        StrSQL += _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            Ds = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Comando)
        ElseIf _ConConexion Then
            Ds = Obj.SeleccionaDB(StrSQL, "CriterioSurtido", Conexion)
        Else
            Ds = Obj.SeleccionaDB(StrSQL, "CriterioSurtido")
        End If

        ' _Err and _ErrorStr are copied from the query result both on success and on failure.
        If Not Obj.err Then
            _Err = Obj.Err
            _ErrorStr = Obj.ErrorStr
            Dt = Ds.Tables(0)
            ' A NULL count becomes 0 through CInt(Nothing), and the Integer is widened to the
            ' Double return type.
            If Dt.Rows.Count > 0 Then _CuentaPorCondicion = CInt(IIf(Dt.Rows(0).IsNull("nRegistros"), Nothing, Dt.Rows(0)("nRegistros")))
        Else
            _Err = Obj.Err
            _ErrorStr = Obj.ErrorStr
        End If


        ' Disposed on both paths; Dt is still Nothing when the query failed.
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If

        If Dt IsNot Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Function

    'Subs -------------------------------------------------------------------------------
    Public Sub Agrega()
        ' Agrega, Elimina and Modifica return nothing, so success or failure is read from _Err and
        ' _ErrorStr afterwards.
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Call after setting IDCompania and IDProducto. On success, every property reflects the stored
    ''' row, including NombreCompania and NombreProducto.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' This field order must match TipoBusqueda, so that ComboSeleccion maps a chosen position
        ' back to the same name.
        _ComboBusqueda("IDProducto,Producto,AplicaTipoContenedor,AplicaEstadoCalidad,AplicaLote,AplicaArmado,AplicaCaducidad", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Returns 0 both when nothing matches and when the query fails, so only _Err tells the two
    ''' cases apart.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
