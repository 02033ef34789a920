' Holds one shipment detail row as a set of properties and writes that row to, or deletes it from,
' the DetalleEmbarque table. Callers fill the properties and may assign Comando. Then the private
' _Agrega or _Elimina builds a SQL statement as text from the current property values and runs it
' through the object that TipoDB returns for "strConnSQL". Once Comando has been assigned, both
' routines hand that command to EjecutaDB along with the statement; otherwise each statement runs
' on its own. After either routine runs, the outcome from the data object is copied into _Err and
' _ErrorStr for the caller to check.
Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' The command handed to EjecutaDB as a second argument whenever _EsTransaccion is True. It is
    ''' typed Object, so its real type is only known at run time.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False, so a new instance runs its statements without a command. The Comando setter is
    ''' the only code in this file that changes it, and this file never sets it back to False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Together with _IDDetalleEmbarque, this identifies the row that _Elimina deletes. _Agrega
    ''' always writes it as a quoted string and never as NULL.
    ''' </summary>
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Int64
    Private _IDEstadoEmbarque As Integer
    Private _IDTipoAgrupacion As Integer
    Private _IDTipoTransporte As Int64
    Private _IDUnidadTransporte As Int64
    Private _IDRecepcionTransporte As String
    Private _IDBodega As Int64
    Private _IDAnden As Integer
    Private _IDTipoSecuenciaCarga As Integer
    Private _IDUbicacion As Int64
    Private _IDEstadoSurtido As Integer
    Private _IDEstadoCarga As Integer
    Private _IDEstadoPresurtido As Integer
    Private _IDEstadoEmpaque As Integer
    Private _IDTipoCargaCamion As Integer
    Private _Placas As String
    Private _NumeroEconomico As String
    ''' <summary>
    ''' Peso, Volumen, FactorPeso and FactorVolumen pass through their properties, which round them
    ''' to nDECIMALES places on both set and get.
    ''' </summary>
    Private _Peso As Double
    Private _Volumen As Double
    Private _CargaPiso As String
    Private _CargaCamion As String
    Private _AplicaSurtidoConsolidado As String
    Private _CierraEmbarqueAutomatico As String
    Private _FactorPeso As Double
    Private _FactorVolumen As Double
    Private _MultipleAnden As String
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _LiberaTareasSecuencias As String
    Private _IDCompania As Int64
    'Nombres de referencia
    Private _NombreEstadoEmbarque As String
    Private _NombreTipoAgrupacion As String
    Private _NombreTipoTransporte As String
    Private _NombreUnidadTransporte As String
    Private _NombreBodega As String
    Private _NombreAnden As String
    Private _NombreTipoSecuenciaCarga As String
    Private _NombreEstadoSurtido As String
    Private _NombreEstadoCarga As String
    Private _NombreEstadoPresurtido As String
    Private _NombreEstadoEmpaque As String
    Private _NombreTipoCargaCamion As String
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer
    Private _Capacidad As Integer
    Private _IDUsuario As String
    Private _ListaEstaciones As String
    Private _IncluyeSinEstacion As String
    Private _ListaEstadoEmbarque As String
    Private _FechaInicial As Date
    Private _FechaFinal As Date

    Public Property Comando() As Object
        'El uso de esta propiedad indica que  la transaccion será realizada desde la capa de negocios
        Get
            Return Me._Comando
        End Get
        Set(ByVal Value As Object)
            Me._Comando = Value
            ' Any assignment switches the instance to the transactional path, even an assignment
            ' of Nothing. From then on, _Agrega and _Elimina call EjecutaDB with two arguments.
            Me._EsTransaccion = True
        End Set
    End Property

    Public Property IDEmbarque() As String
        Get
            Return Me._IDEmbarque
        End Get
        Set(ByVal Value As String)
            Me._IDEmbarque = Value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Int64
        Get
            Return Me._IDDetalleEmbarque
        End Get
        Set(ByVal Value As Int64)
            Me._IDDetalleEmbarque = Value
        End Set
    End Property

    Public Property IDEstadoEmbarque() As Integer
        Get
            Return Me._IDEstadoEmbarque
        End Get
        Set(ByVal Value As Integer)
            Me._IDEstadoEmbarque = Value
        End Set
    End Property

    Public Property IDTipoAgrupacion() As Integer
        Get
            Return Me._IDTipoAgrupacion
        End Get
        Set(ByVal Value As Integer)
            Me._IDTipoAgrupacion = Value
        End Set
    End Property


    Public Property IDTipoTransporte() As Int64
        Get
            Return Me._IDTipoTransporte
        End Get
        Set(ByVal Value As Int64)
            Me._IDTipoTransporte = Value
        End Set
    End Property

    Public Property IDUnidadTransporte() As Integer
        Get
            Return Me._IDUnidadTransporte
        End Get
        Set(ByVal Value As Integer)
            Me._IDUnidadTransporte = Value
        End Set
    End Property

    Public Property IDRecepcionTransporte() As String
        Get
            Return Me._IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            Me._IDRecepcionTransporte = Value
        End Set
    End Property

    Public Property IDBodega() As Int64
        Get
            Return Me._IDBodega
        End Get
        Set(ByVal Value As Int64)
            Me._IDBodega = Value
        End Set
    End Property

    Public Property IDAnden() As Integer
        Get
            Return Me._IDAnden
        End Get
        Set(ByVal Value As Integer)
            Me._IDAnden = Value
        End Set
    End Property

    Public Property IDTipoSecuenciaCarga() As Integer
        Get
            Return Me._IDTipoSecuenciaCarga
        End Get
        Set(ByVal Value As Integer)
            Me._IDTipoSecuenciaCarga = Value
        End Set
    End Property

    Public Property IDUbicacion() As Int64
        Get
            Return Me._IDUbicacion
        End Get
        Set(ByVal Value As Int64)
            Me._IDUbicacion = Value
        End Set
    End Property

    Public Property IDEstadoSurtido() As Integer
        Get
            Return Me._IDEstadoSurtido
        End Get
        Set(ByVal Value As Integer)
            Me._IDEstadoSurtido = Value
        End Set
    End Property

    Public Property IDEstadoCarga() As Integer
        Get
            Return Me._IDEstadoCarga
        End Get
        Set(ByVal Value As Integer)
            Me._IDEstadoCarga = Value
        End Set
    End Property

    Public Property IDEstadoPresurtido() As Integer
        Get
            Return Me._IDEstadoPresurtido
        End Get
        Set(ByVal Value As Integer)
            Me._IDEstadoPresurtido = Value
        End Set
    End Property

    Public Property IDEstadoEmpaque() As Integer
        Get
            Return Me._IDEstadoEmpaque
        End Get
        Set(ByVal Value As Integer)
            Me._IDEstadoEmpaque = Value
        End Set
    End Property

    Public Property IDTipoCargaCamion() As Integer
        Get
            Return Me._IDTipoCargaCamion
        End Get
        Set(ByVal Value As Integer)
            Me._IDTipoCargaCamion = Value
        End Set
    End Property

    Public Property Placas() As String
        Get
            Return Me._Placas
        End Get
        Set(ByVal Value As String)
            Me._Placas = Value
        End Set
    End Property


    Public Property NumeroEconomico() As String
        Get
            Return Me._NumeroEconomico
        End Get
        Set(ByVal Value As String)
            Me._NumeroEconomico = Value
        End Set
    End Property

    Public Property Peso() As Double
        Get
            ' The setter already stores a rounded value, so rounding again here returns the same
            ' number. Math.Round with a digit count uses round-half-to-even. For example, at zero
            ' digits 2.5 becomes 2 and 3.5 becomes 4.
            Return Math.Round(Me._Peso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            ' Rounding at assignment means the stored value, the returned value and the number
            ' written by _Agrega all agree.
            Me._Peso = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Volumen() As Double
        Get
            Return Math.Round(Me._Volumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._Volumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property CargaPiso() As String
        Get
            Return Me._CargaPiso
        End Get
        Set(ByVal Value As String)
            Me._CargaPiso = Value
        End Set
    End Property

    Public Property CargaCamion() As String
        Get
            Return Me._CargaCamion
        End Get
        Set(ByVal Value As String)
            Me._CargaCamion = Value
        End Set
    End Property

    Public Property AplicaSurtidoConsolidado() As String
        Get
            Return Me._AplicaSurtidoConsolidado
        End Get
        Set(ByVal Value As String)
            Me._AplicaSurtidoConsolidado = Value
        End Set
    End Property

    Public Property CierraEmbarqueAutomatico() As String
        Get
            Return Me._CierraEmbarqueAutomatico
        End Get
        Set(ByVal Value As String)
            Me._CierraEmbarqueAutomatico = Value
        End Set
    End Property

    Public Property FactorPeso() As Double
        Get
            ' Same rounding rule as Peso. _Agrega sees the rounded factor, so a factor that rounds
            ' to 0 is written as NULL.
            Return Math.Round(Me._FactorPeso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._FactorPeso = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property FactorVolumen() As Double
        Get
            Return Math.Round(Me._FactorVolumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._FactorVolumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property MultipleAnden() As String
        Get
            Return Me._MultipleAnden
        End Get
        Set(ByVal Value As String)
            Me._MultipleAnden = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return Me._Observacion
        End Get
        Set(ByVal Value As String)
            Me._Observacion = Value
        End Set
    End Property


    Public Property Nota1() As String
        Get
            Return Me._Nota1
        End Get
        Set(ByVal Value As String)
            Me._Nota1 = Value
        End Set
    End Property


    Public Property Nota2() As String
        Get
            Return Me._Nota2
        End Get
        Set(ByVal Value As String)
            Me._Nota2 = Value
        End Set
    End Property

    Public Property LiberaTareasSecuencias() As String
        Get
            Return Me._LiberaTareasSecuencias
        End Get
        Set(ByVal Value As String)
            Me._LiberaTareasSecuencias = Value
        End Set
    End Property

    Public Property IDCompania() As Int64
        Get
            Return Me._IDCompania
        End Get
        Set(ByVal Value As Int64)
            Me._IDCompania = Value
        End Set
    End Property

    'Nombres de Referencia
    Public ReadOnly Property NombreEstadoEmbarque() As String
        Get
            Return Me._NombreEstadoEmbarque
        End Get
    End Property


    Public ReadOnly Property NombreTipoAgrupacion() As String
        Get
            Return Me._NombreTipoAgrupacion
        End Get
    End Property


    Public ReadOnly Property NombreTipoTransporte() As String
        Get
            Return Me._NombreTipoTransporte
        End Get
    End Property


    Public ReadOnly Property NombreUnidadTransporte() As String
        Get
            Return Me._NombreUnidadTransporte
        End Get
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            Return Me._NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreAnden() As String
        Get
            Return Me._NombreAnden
        End Get
    End Property


    Public ReadOnly Property NombreTipoSecuenciaCarga() As String
        Get
            Return Me._NombreTipoSecuenciaCarga
        End Get
    End Property

    Public ReadOnly Property NombreEstadoSurtido() As String
        Get
            Return Me._NombreEstadoSurtido
        End Get
    End Property

    Public ReadOnly Property NombreEstadoCarga() As String
        Get
            Return Me._NombreEstadoCarga
        End Get
    End Property

    Public ReadOnly Property NombreEstadoPresurtido() As String
        Get
            Return Me._NombreEstadoPresurtido
        End Get
    End Property

    Public ReadOnly Property NombreEstadoEmpaque() As String
        Get
            Return Me._NombreEstadoEmpaque
        End Get
    End Property

    Public ReadOnly Property NombreTipoCargaCamion() As String
        Get
            Return Me._NombreTipoCargaCamion
        End Get
    End Property

    Public ReadOnly Property IDNave() As Integer
        Get
            Return Me._IDNave
        End Get
    End Property

    Public ReadOnly Property IDArea() As Integer
        Get
            Return Me._IDArea
        End Get
    End Property

    Public ReadOnly Property IDSector() As Integer
        Get
            Return Me._IDSector
        End Get
    End Property

    Public ReadOnly Property IDPasillo() As String
        Get
            Return Me._IDPasillo
        End Get
    End Property

    Public ReadOnly Property IDLado() As Integer
        Get
            Return Me._IDLado
        End Get
    End Property

    Public ReadOnly Property PosX() As Integer
        Get
            Return Me._PosX
        End Get
    End Property


    Public ReadOnly Property PosY() As Integer
        Get
            Return Me._PosY
        End Get
    End Property


    Public ReadOnly Property Capacidad() As Integer
        Get
            Return Me._Capacidad
        End Get
    End Property

    Public Property IDUsuario() As String
        Get
            Return Me._IDUsuario
        End Get
        Set(ByVal Value As String)
            Me._IDUsuario = Value
        End Set
    End Property

    Public Property ListaEstaciones() As String
        Get
            Return Me._ListaEstaciones
        End Get
        Set(ByVal Value As String)
            Me._ListaEstaciones = Value
        End Set
    End Property

    Public Property IncluyeSinEstacion() As String
        Get
            Return Me._IncluyeSinEstacion
        End Get
        Set(ByVal Value As String)
            Me._IncluyeSinEstacion = Value
        End Set
    End Property


    Public Property ListaEstadoEmbarque() As String
        Get
            Return Me._ListaEstadoEmbarque
        End Get
        Set(ByVal Value As String)
            Me._ListaEstadoEmbarque = Value
        End Set
    End Property

    Public Property FechaInicial() As Date
        Get
            Return Me._FechaInicial
        End Get
        Set(ByVal Value As Date)
            Me._FechaInicial = Value
        End Set
    End Property

    Public Property FechaFinal() As Date
        Get
            Return Me._FechaFinal
        End Get
        Set(ByVal Value As Date)
            Me._FechaFinal = Value
        End Set
    End Property


    ''' <summary>
    ''' Builds one INSERT statement from the current property values and runs it. Numeric IDs and
    ''' measures equal to 0 become NULL. Strings that are Nothing become NULL, and any other string
    ''' is quoted with its apostrophes doubled. The result of the run is left in _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Agrega()
        Dim oData As Object
        Dim strSQL As String

        ' oData is typed Object, so EjecutaDB, Err and ErrorStr are resolved at run time. A
        ' mismatch in their names or arguments only shows up when this line's object is used.
        oData = TipoDB("strConnSQL")

        ' The column list and the VALUES part must stay in the same order, with 31 entries each.
        ' Adding a column means adding one value line in the matching position below, or the
        ' insert fails on a count or type mismatch.
        strSQL = " INSERT INTO DetalleEmbarque (IDEmbarque,IDDetalleEmbarque,IDEstadoEmbarque,IDTipoAgrupacion,"
        strSQL += " IDTipoTransporte,IDUnidadTransporte,IDRecepcionTransporte,"
        strSQL += " IDBodega,IDAnden,IDTipoSecuenciaCarga,"
        strSQL += " IDUbicacion,IDEstadoSurtido,IDEstadoCarga,IDEstadoPresurtido,IDEstadoEmpaque,"
        strSQL += " IDTipoCargaCamion,Placas,NumeroEconomico,Peso,Volumen,CargaPiso,CargaCamion,"
        strSQL += " AplicaSurtidoConsolidado,CierraEmbarqueAutomatico,FactorPeso,FactorVolumen,MultipleAnden,"
        strSQL += " Observacion, Nota1, Nota2, LiberaTareasSecuencias)"
        strSQL += " VALUES ('"
        ' Doubling each apostrophe keeps the value inside its SQL quotes. For example, O'Neil is
        ' written as 'O''Neil'.
        strSQL += Replace(Me.IDEmbarque, "'", "''") & "',"
        ' Unlike the other IDs, this one is never turned into NULL. A value of 0 is written as the
        ' number 0.
        strSQL += Me.IDDetalleEmbarque.ToString & ","
        ' 0 is treated as "not set" and written as NULL, so a real ID of 0 cannot be stored
        ' through this routine. IIf evaluates both branches before choosing one, so the ToString
        ' call always runs.
        strSQL += IIf(Me.IDEstadoEmbarque = 0, "NULL", Me.IDEstadoEmbarque.ToString) & ","
        strSQL += IIf(Me.IDTipoAgrupacion = 0, "NULL", Me.IDTipoAgrupacion.ToString) & ","
        strSQL += IIf(Me.IDTipoTransporte = 0, "NULL", Me.IDTipoTransporte.ToString) & ","
        strSQL += IIf(Me.IDUnidadTransporte = 0, "NULL", Me.IDUnidadTransporte.ToString) & ","
        ' In Visual Basic, comparing a String with = Nothing is True for both Nothing and "". An
        ' empty IDRecepcionTransporte is therefore written as NULL, while "R1" is written as 'R1'.
        strSQL += IIf(Me.IDRecepcionTransporte = Nothing, "NULL", "'" & Replace(Me.IDRecepcionTransporte, "'", "''") & "'") & ","
        strSQL += IIf(Me.IDBodega = 0, "NULL", Me.IDBodega.ToString) & ","
        strSQL += IIf(Me.IDAnden = 0, "NULL", Me.IDAnden.ToString) & ","
        strSQL += IIf(Me.IDTipoSecuenciaCarga = 0, "NULL", Me.IDTipoSecuenciaCarga.ToString) & ","
        strSQL += IIf(Me.IDUbicacion = 0, "NULL", Me.IDUbicacion.ToString) & ","
        strSQL += IIf(Me.IDEstadoSurtido = 0, "NULL", Me.IDEstadoSurtido.ToString) & ","
        strSQL += IIf(Me.IDEstadoCarga = 0, "NULL", Me.IDEstadoCarga.ToString) & ","
        strSQL += IIf(Me.IDEstadoPresurtido = 0, "NULL", Me.IDEstadoPresurtido.ToString) & ","
        strSQL += IIf(Me.IDEstadoEmpaque = 0, "NULL", Me.IDEstadoEmpaque.ToString) & ","
        strSQL += IIf(Me.IDTipoCargaCamion = 0, "NULL", Me.IDTipoCargaCamion.ToString) & ","
        ' Placas, and every string column after it, follows the same rule: Nothing or empty
        ' becomes NULL, and anything else is quoted with its apostrophes doubled.
        strSQL += IIf(Me.Placas = Nothing, "NULL", "'" & Replace(Me.Placas, "'", "''") & "'") & ","
        strSQL += IIf(Me.NumeroEconomico = Nothing, "NULL", "'" & Replace(Me.NumeroEconomico, "'", "''") & "'") & ","
        ' InvariantCulture always uses a period as the decimal separator. Under a culture that
        ' uses a comma, 12.5 would print as "12,5", which SQL would read as two values and break
        ' the column count.
        strSQL += IIf(Me.Peso = 0, "NULL", Me.Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        ' Reads the Volumen property without the Me prefix. It refers to the same rounded value,
        ' and 0 again becomes NULL.
        strSQL += IIf(Volumen = 0, "NULL", Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQL += IIf(Me.CargaPiso = Nothing, "NULL", "'" & Replace(Me.CargaPiso, "'", "''") & "'") & ","
        strSQL += IIf(Me.CargaCamion = Nothing, "NULL", "'" & Replace(Me.CargaCamion, "'", "''") & "'") & ","
        strSQL += IIf(Me.AplicaSurtidoConsolidado = Nothing, "NULL", "'" & Replace(Me.AplicaSurtidoConsolidado, "'", "''") & "'") & ","
        strSQL += IIf(Me.CierraEmbarqueAutomatico = Nothing, "NULL", "'" & Replace(Me.CierraEmbarqueAutomatico, "'", "''") & "'") & ","
        ' FactorPeso and FactorVolumen use the same rules as Peso: invariant formatting, and NULL
        ' when the rounded value is 0.
        strSQL += IIf(Me.FactorPeso = 0, "NULL", Me.FactorPeso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQL += IIf(Me.FactorVolumen = 0, "NULL", Me.FactorVolumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQL += IIf(Me.MultipleAnden = Nothing, "NULL", "'" & Replace(Me.MultipleAnden, "'", "''") & "'") & ","
        strSQL += IIf(Me.Observacion = Nothing, "NULL", "'" & Replace(Me.Observacion, "'", "''") & "'") & ","
        strSQL += IIf(Me.Nota1 = Nothing, "NULL", "'" & Replace(Me.Nota1, "'", "''") & "'") & ","
        strSQL += IIf(Me.Nota2 = Nothing, "NULL", "'" & Replace(Me.Nota2, "'", "''") & "'") & ","
        ' The last value closes the VALUES parenthesis. If a column is added after this one, the
        ' closing ")" has to move to the new last line.
        strSQL += IIf(Me.LiberaTareasSecuencias = Nothing, "NULL", "'" & Replace(Me.LiberaTareasSecuencias, "'", "''") & "'") & ")"


        ' The transactional form passes the statement together with Comando, so the insert runs on
        ' that command. The other form lets the data object run the statement by itself.
        If _EsTransaccion Then
            oData.EjecutaDB(strSQL, Comando)
        Else
            oData.EjecutaDB(strSQL)
        End If

        ' Copied only after EjecutaDB returns, so the caller sees the outcome of this statement
        ' and not of an earlier one.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        ' Releases this routine's reference to the data object. _Err and _ErrorStr already hold
        ' the values needed afterward.
        oData = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the row matched by the pair IDEmbarque and IDDetalleEmbarque. It uses the same
    ''' connection name, the same transactional switch and the same error copying as _Agrega.
    ''' </summary>
    Private Sub _Elimina()
        Dim oData As Object
        Dim strSQL As String

        oData = TipoDB("strConnSQL")

        strSQL = "DELETE FROM DetalleEmbarque"
        ' The embarque key is quoted with its apostrophes doubled, as in _Agrega. The leading
        ' spaces on each appended piece keep the SQL keywords separate once the strings are
        ' joined.
        strSQL += " WHERE IDEmbarque= '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        ' The detail ID is an Int64 and is written as a bare number without quotes. For example, 7
        ' produces "AND IDDetalleEmbarque = 7".
        strSQL += "   AND IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString

        ' Follows the same rule as the insert. Once Comando has been assigned, the delete runs on
        ' that command.
        If _EsTransaccion Then
            oData.EjecutaDB(strSQL, Comando)
        Else
            oData.EjecutaDB(strSQL)
        End If

        ' The outcome of the delete overwrites any earlier values in _Err and _ErrorStr.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

        oData = Nothing
    End Sub
End Class
