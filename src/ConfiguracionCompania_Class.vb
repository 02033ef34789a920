' Maps one company's configuration row in ConfiguracionCompania to properties and back, building
' each SQL statement as text and handing it to the object returned by TipoDB. Callers fill the
' properties, then call Agrega, Modifica or Elimina to write, or Selecciona, SeleccionaLlave or
' SeleccionaBusca to get a DataSet. SeleccionaProceso instead loads the row for IDCompania into
' the properties themselves. Setting Comando routes every later statement through that command,
' and setting Conexion routes reads through that connection. After each call _Err and _ErrorStr
' hold the database object's outcome, so callers check them before trusting the result.
Imports LORSANIX.General_Module

Public Class ConfiguracionCompania_Class
    Inherits EntidadGenerica_Class

    Private _Comando                            As Object   'Para guardar el Comando en el caso de Transacción
    ''' <summary>
    ''' Turned on only by the Comando setter and never turned off in this class, so once a command
    ''' is given, every later insert, update, delete and query on this instance passes it to the
    ''' database object.
    ''' </summary>
    Private _EsTransaccion                      As Boolean = False
    Private _Conexion                           As Object   'Para la conexión
    ''' <summary>
    ''' Turned on only by the Conexion setter. The selects use Conexion only when no Comando was
    ''' set, and the insert, update and delete never use it.
    ''' </summary>
    Private _ConConexion                        As Boolean = False

    Private _ProductoConversionTipoIngreso      As Integer
    ''' <summary>
    ''' Key of the row: it is the first inserted value and the WHERE condition of update, delete and
    ''' the key lookup. Its default of 0 is still sent as a real ID.
    ''' </summary>
    Private _IDCompania                         As Long
    Private _IDTipoCubicacionEmbarque           As Integer
    Private _IDTipoCubicacionEmpaque            As Integer
    ''' <summary>
    ''' The string settings below are written as quoted SQL literals and read back with CStr; no
    ''' allowed values are checked in this class.
    ''' </summary>
    Private _AsignaExistencias                  As String
    Private _AsignaSustitutos                   As String
    Private _EmpacaConjunto                     As String
    Private _EmpacaCaja                         As String
    Private _EmpacaPieza                        As String
    Private _ValidaArmado                       As String
    Private _ValidaCapacidadUbicacion           As String
    Private _ConsolidadoSurtido                 As String
    Private _IDEtiquetaProducto                 As Integer
    Private _MultipleEmpaque                    As String
    Private _EmpacaFraccion                     As String
    Private _EdicionTraspaso                    As String
    Private _VinculadoTMS                       As String
    Private _TipoRotacion                       As String
    Private _EmpaqueMultipleDoctoSalida         As String
    Private _SolicitaEstacionOrigen             As String
    Private _SolicitaTipoEmpaque                As String
    Private _RellenaPS                          As String
    ''' <summary>
    ''' Stored in and read from the column ActualizaCamposProductoInterfaz rather than a column
    ''' named after the property.
    ''' </summary>
    Private _ProductoInterfaz                   As String

    ''' <summary>
    ''' These three names are filled only by SeleccionaProceso from the joined Compania and
    ''' TipoCubicacion rows. Being read-only, they never go into an insert or update.
    ''' </summary>
    Private _NombreCompania                     As String
    Private _NombreTipoCubicacionEmb            As String
    Private _NombreTipoCubicacionEmp            As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning any value, even Nothing, switches the instance to command mode for the
            ' rest of its life.
            _EsTransaccion = True
        End Set
    End Property

    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get
        Set(ByVal Value As Object)
            _Conexion = Value
            ' Assigning any value, even Nothing, makes the selects pass Conexion unless a Comando
            ' has also been set.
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

    Public Property ProductoConversionTipoIngreso() As Integer
        Get
            Return _ProductoConversionTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _ProductoConversionTipoIngreso = Value
        End Set
    End Property

    Public Property IDTipoCubicacionEmbarque() As Integer
        Get
            Return _IDTipoCubicacionEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDTipoCubicacionEmbarque = Value
        End Set
    End Property

    Public Property IDTipoCubicacionEmpaque() As Integer
        Get
            Return _IDTipoCubicacionEmpaque
        End Get
        Set(ByVal Value As Integer)
            _IDTipoCubicacionEmpaque = Value
        End Set
    End Property

    Public Property AsignaExistencias() As String
        Get
            Return _AsignaExistencias
        End Get
        Set(ByVal Value As String)
            _AsignaExistencias = Value
        End Set
    End Property

    Public Property AsignaSustitutos() As String
        Get
            Return _AsignaSustitutos
        End Get
        Set(ByVal Value As String)
            _AsignaSustitutos = Value
        End Set
    End Property

    Public Property EmpacaConjunto() As String
        Get
            Return _EmpacaConjunto
        End Get
        Set(ByVal Value As String)
            _EmpacaConjunto = Value
        End Set
    End Property

    Public Property EmpacaCaja() As String
        Get
            Return _EmpacaCaja
        End Get
        Set(ByVal Value As String)
            _EmpacaCaja = Value
        End Set
    End Property

    Public Property EmpacaPieza() As String
        Get
            Return _EmpacaPieza
        End Get
        Set(ByVal Value As String)
            _EmpacaPieza = Value
        End Set
    End Property

    Public Property ValidaArmado() As String
        Get
            Return _ValidaArmado
        End Get
        Set(ByVal Value As String)
            _ValidaArmado = Value
        End Set
    End Property

    Public Property ValidaCapacidadUbicacion() As String
        Get
            Return _ValidaCapacidadUbicacion
        End Get
        Set(ByVal Value As String)
            _ValidaCapacidadUbicacion = Value
        End Set
    End Property

    Public Property ConsolidadoSurtido() As String
        Get
            Return _ConsolidadoSurtido
        End Get
        Set(ByVal Value As String)
            _ConsolidadoSurtido = Value
        End Set
    End Property

    Public Property IDEtiquetaProducto() As Integer
        Get
            Return _IDEtiquetaProducto
        End Get
        Set(ByVal Value As Integer)
            _IDEtiquetaProducto = Value
        End Set
    End Property

    Public Property MultipleEmpaque() As String
        Get
            Return _MultipleEmpaque
        End Get
        Set(ByVal Value As String)
            _MultipleEmpaque = Value
        End Set
    End Property

    Public Property EmpacaFraccion() As String
        Get
            Return _EmpacaFraccion
        End Get
        Set(ByVal Value As String)
            _EmpacaFraccion = Value
        End Set
    End Property

    Public Property EdicionTraspaso() As String
        Get
            Return _EdicionTraspaso
        End Get
        Set(ByVal Value As String)
            _EdicionTraspaso = Value
        End Set
    End Property

    Public Property VinculadoTMS() As String
        Get
            Return _VinculadoTMS
        End Get
        Set(ByVal Value As String)
            _VinculadoTMS = Value
        End Set
    End Property

    Public Property TipoRotacion() As String
        Get
            Return _TipoRotacion
        End Get
        Set(ByVal Value As String)
            _TipoRotacion = Value
        End Set
    End Property

    Public Property EmpaqueMultipleDoctoSalida() As String
        Get
            Return _EmpaqueMultipleDoctoSalida
        End Get
        Set(ByVal Value As String)
            _EmpaqueMultipleDoctoSalida = Value
        End Set
    End Property

    Public Property SolicitaEstacionOrigen() As String
        Get
            Return _SolicitaEstacionOrigen
        End Get
        Set(ByVal Value As String)
            _SolicitaEstacionOrigen = Value
        End Set
    End Property

    Public Property SolicitaTipoEmpaque() As String
        Get
            Return _SolicitaTipoEmpaque
        End Get
        Set(ByVal Value As String)
            _SolicitaTipoEmpaque = Value
        End Set
    End Property

    Public Property RellenaPS() As String
        Get
            Return _RellenaPS
        End Get
        Set(ByVal Value As String)
            _RellenaPS = Value
        End Set
    End Property

    Public Property ProductoInterfaz() As String
        Get
            Return _ProductoInterfaz
        End Get
        Set(ByVal Value As String)
            _ProductoInterfaz = Value
        End Set
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreTipoCubicacionEmb() As String
        Get
            Return _NombreTipoCubicacionEmb
        End Get
    End Property

    Public ReadOnly Property NombreTipoCubicacionEmp() As String
        Get
            Return _NombreTipoCubicacionEmp
        End Get
    End Property

    Private Sub _Agrega()

        Dim ObjDB As Object
        ' The result is held as Object, so EjecutaDB, Err and ErrorStr are resolved at run time; a
        ' helper lacking one of them fails only when the call runs.
        ObjDB = TipoDB("strConnSQL")
        'Se declaran e inicializan las variables que se van utilizar.

        Dim strInsert       As String = ""

        'ColumnNames del insert, los values se cargan en la cadena.
        strInsert = "INSERT INTO ConfiguracionCompania (IDCompania,IDTipoCubicacionEmbarque,"
        ' Columns and values must stay in the same order, 22 of each; the last column,
        ' ActualizaCamposProductoInterfaz, takes ProductoInterfaz.
        strInsert &= "IDTipoCubicacionEmpaque,AsignaExistencias,AsignaSustitutos,"
        strInsert &= "EmpacaConjunto,EmpacaCaja,EmpacaPieza,"
        strInsert &= "ValidaArmado,ValidaCapacidadUbicacion,ConsolidadoSurtido,IDEtiquetaProducto,"
        strInsert &= "MultipleEmpaque,EmpacaFraccion,EdicionTraspaso,VinculadoTMS,TipoRotacion,EmpaqueMultipleDoctoSalida,"
        strInsert &= "SolicitaEstacionOrigen,SolicitaTipoEmpaque,RellenaPS,ActualizaCamposProductoInterfaz)"
        strInsert &= " VALUES ("

        'los values del insert.
        strInsert &= IDCompania.ToString & ","
        strInsert &= IDTipoCubicacionEmbarque.ToString & ","
        ' Numbers go in bare and strings inside quotes, so each line's tail closes the previous
        ' literal and opens the next: here a comma follows the second ID and a quote opens
        ' AsignaExistencias.
        strInsert &= IDTipoCubicacionEmpaque.ToString & ",'"
        ' Doubling single quotes keeps a value inside its literal: Bodega's is written as
        ' 'Bodega''s'.
        strInsert &= Replace(AsignaExistencias, "'", "''") & "','"
        strInsert &= Replace(AsignaSustitutos, "'", "''") & "','"
        strInsert &= Replace(EmpacaConjunto, "'", "''") & "','"
        strInsert &= Replace(EmpacaCaja, "'", "''") & "','"
        strInsert &= Replace(EmpacaPieza, "'", "''") & "','"
        strInsert &= Replace(ValidaArmado, "'", "''") & "','"
        strInsert &= Replace(ValidaCapacidadUbicacion, "'", "''") & "','"
        ' The quote closes without opening another because IDEtiquetaProducto is numeric; the next
        ' line reopens it for MultipleEmpaque.
        strInsert &= Replace(ConsolidadoSurtido, "'", "''") & "',"
        strInsert &= IDEtiquetaProducto.ToString & ",'"
        strInsert &= Replace(MultipleEmpaque, "'", "''") & "','"
        strInsert &= Replace(EmpacaFraccion, "'", "''") & "','"
        strInsert &= Replace(EdicionTraspaso, "'", "''") & "','"
        strInsert &= Replace(VinculadoTMS, "'", "''") & "','"
        strInsert &= Replace(TipoRotacion, "'", "''") & "','"
        strInsert &= Replace(EmpaqueMultipleDoctoSalida, "'", "''") & "','"
        strInsert &= Replace(SolicitaEstacionOrigen, "'", "''") & "','"
        strInsert &= Replace(SolicitaTipoEmpaque, "'", "''") & "','"
        strInsert &= Replace(RellenaPS, "'", "''") & "','"
        ' The final quote and parenthesis close both the last literal and the VALUES list.
        strInsert &= Replace(ProductoInterfaz, "'", "''") & "')"

        'insert a la base de datos
        With ObjDB
            ' With a command set, the statement is run through Comando; otherwise EjecutaDB
            ' receives only the SQL text.
            If _EsTransaccion Then
                .EjecutaDB(strInsert, Comando)
            Else
                .EjecutaDB(strInsert)
            End If
            ' The helper's Err and ErrorStr are copied back after the call, so the caller reads
            ' the outcome from this entity and not from the helper.
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Sub

    Private Sub _Elimina()
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")

        Dim strDelete As String = ""

        strDelete = "DELETE FROM ConfiguracionCompania"
        ' Removes every row whose IDCompania matches; with the property left at 0, the statement
        ' targets ID 0.
        strDelete &= " WHERE IDCompania = " & IDCompania.ToString

        With ObjDB
            If _EsTransaccion Then
                .EjecutaDB(strDelete, Comando)
            Else
                .EjecutaDB(strDelete)
            End If
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Sub

    Private Sub _Modifica()
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")

        Dim strUpdate As String = ""

        strUpdate = "UPDATE ConfiguracionCompania SET "

        ' IDCompania is not in the SET list; it is used only in the WHERE clause to pick the row,
        ' so the ID itself cannot be changed by this update.
        strUpdate &= " IDTipoCubicacionEmbarque = " & IDTipoCubicacionEmbarque.ToString & ","
        strUpdate &= " IDTipoCubicacionEmpaque = " & IDTipoCubicacionEmpaque.ToString & ","
        strUpdate &= " AsignaExistencias = '" & Replace(AsignaExistencias, "'", "''") & "',"
        strUpdate &= " AsignaSustitutos = '" & Replace(AsignaSustitutos, "'", "''") & "',"
        strUpdate &= " EmpacaConjunto = '" & Replace(EmpacaConjunto, "'", "''") & "',"
        strUpdate &= " EmpacaCaja = '" & Replace(EmpacaCaja, "'", "''") & "',"
        strUpdate &= " EmpacaPieza = '" & Replace(EmpacaPieza, "'", "''") & "',"
        strUpdate &= " ValidaArmado = '" & Replace(ValidaArmado, "'", "''") & "',"
        strUpdate &= " ValidaCapacidadUbicacion = '" & Replace(ValidaCapacidadUbicacion, "'", "''") & "',"
        strUpdate &= " ConsolidadoSurtido = '" & Replace(ConsolidadoSurtido, "'", "''") & "',"
        strUpdate &= " IDEtiquetaProducto = " & IDEtiquetaProducto.ToString & ","
        strUpdate &= " MultipleEmpaque = '" & Replace(MultipleEmpaque, "'", "''") & "',"
        strUpdate &= " EmpacaFraccion = '" & Replace(EmpacaFraccion, "'", "''") & "',"
        strUpdate &= " EdicionTraspaso = '" & Replace(EdicionTraspaso, "'", "''") & "',"
        strUpdate &= " VinculadoTMS = '" & Replace(VinculadoTMS, "'", "''") & "',"
        strUpdate &= " TipoRotacion = '" & Replace(TipoRotacion, "'", "''") & "',"
        strUpdate &= " EmpaqueMultipleDoctoSalida = '" & Replace(EmpaqueMultipleDoctoSalida, "'", "''") & "',"
        strUpdate &= " SolicitaEstacionOrigen = '" & Replace(SolicitaEstacionOrigen, "'", "''") & "',"
        strUpdate &= " SolicitaTipoEmpaque = '" & Replace(SolicitaTipoEmpaque, "'", "''") & "',"
        strUpdate &= " RellenaPS = '" & Replace(RellenaPS, "'", "''") & "',"
        ' The last assignment has no trailing comma because the WHERE clause follows directly.
        strUpdate &= " ActualizaCamposProductoInterfaz = '" & Replace(ProductoInterfaz, "'", "''") & "'"

        strUpdate &= " WHERE IDCompania = " & IDCompania.ToString

        With ObjDB
            If _EsTransaccion Then
                .EjecutaDB(strUpdate, Comando)
            Else
                .EjecutaDB(strUpdate)
            End If
            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
    End Sub
    ''' <summary>
    ''' Returns every configuration row with the company name and both cubication type names. The
    ''' inner joins drop any row whose company, shipping type or packing type has no match in its
    ''' table.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")
        Dim DtsDatos As DataSet

        Dim strConsulta As String = ""

        strConsulta = "SELECT  CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoCubicacionEmbarque, TEmb.Nombre AS NombreTipoCubicacionEmb, CC.IDTipoCubicacionEmpaque, "
        strConsulta &= " TEmp.Nombre AS NombreTipoCubicacionEmp, CC.AsignaExistencias, CC.AsignaSustitutos, CC.EmpacaConjunto, CC.EmpacaCaja, CC.EmpacaPieza, CC.ValidaArmado, "
        strConsulta &= " CC.ValidaCapacidadUbicacion, CC.ConsolidadoSurtido, CC.IDEtiquetaProducto, CC.MultipleEmpaque, CC.EmpacaFraccion, CC.EdicionTraspaso, CC.VinculadoTMS, "
        strConsulta &= " CC.TipoRotacion, CC.EmpaqueMultipleDoctoSalida, CC.SolicitaEstacionOrigen, CC.SolicitaTipoEmpaque, CC.RellenaPS, CC.ActualizaCamposProductoInterfaz"
        strConsulta &= " FROM ConfiguracionCompania AS CC INNER JOIN"
        strConsulta &= " Compania AS C ON CC.IDCompania = C.IDCompania INNER JOIN"
        strConsulta &= " TipoCubicacion AS TEmb ON CC.IDTipoCubicacionEmbarque = TEmb.IDTipoCubicacion INNER JOIN"
        strConsulta &= " TipoCubicacion AS TEmp ON CC.IDTipoCubicacionEmpaque = TEmp.IDTipoCubicacion"

        ' If either CampoOrdena or TipoOrdena is Nothing or empty (VB string comparison treats
        ' both alike), sorting falls back to CC.IDCompania; otherwise both are inserted as given,
        ' e.g. C.Nombre and DESC give ORDER BY C.Nombre DESC.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strConsulta &= " ORDER BY CC.IDCompania"
        Else
            strConsulta &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        With ObjDB
            ' Comando takes precedence over Conexion; with neither set, SeleccionaDB receives only
            ' the query and the name ConfiguracionCompania.
            If _EsTransaccion Then
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania", Comando)
            ElseIf _ConConexion Then
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania", Conexion)
            Else
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania")
            End If

            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
        ' The DataSet is returned exactly as SeleccionaDB gave it, even when _Err is set.
        Return DtsDatos
    End Function

    ''' <summary>
    ''' Same columns and joins as _Selecciona, narrowed to the row for IDCompania and without an
    ''' ORDER BY.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")
        Dim DtsDatos As DataSet

        Dim strConsulta As String = ""

        strConsulta = "SELECT  CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoCubicacionEmbarque, TEmb.Nombre AS NombreTipoCubicacionEmb, CC.IDTipoCubicacionEmpaque, "
        strConsulta &= " TEmp.Nombre AS NombreTipoCubicacionEmp, CC.AsignaExistencias, CC.AsignaSustitutos, CC.EmpacaConjunto, CC.EmpacaCaja, CC.EmpacaPieza, CC.ValidaArmado, "
        strConsulta &= " CC.ValidaCapacidadUbicacion, CC.ConsolidadoSurtido, CC.IDEtiquetaProducto, CC.MultipleEmpaque, CC.EmpacaFraccion, CC.EdicionTraspaso, CC.VinculadoTMS, "
        strConsulta &= " CC.TipoRotacion, CC.EmpaqueMultipleDoctoSalida, CC.SolicitaEstacionOrigen, CC.SolicitaTipoEmpaque, CC.RellenaPS, CC.ActualizaCamposProductoInterfaz"
        strConsulta &= " FROM ConfiguracionCompania AS CC INNER JOIN"
        strConsulta &= " Compania AS C ON CC.IDCompania = C.IDCompania INNER JOIN"
        strConsulta &= " TipoCubicacion AS TEmb ON CC.IDTipoCubicacionEmbarque = TEmb.IDTipoCubicacion INNER JOIN"
        strConsulta &= " TipoCubicacion AS TEmp ON CC.IDTipoCubicacionEmpaque = TEmp.IDTipoCubicacion"
        ' WHERE 1 = 1 lets each optional filter begin with AND without checking whether it is the
        ' first.
        strConsulta &= " WHERE 1 = 1"

        ' IDCompania is a Long, so IsNothing on it is always False and this filter is always
        ' added; an unset ID looks up company 0.
        If IsNothing(IDCompania) = False Then
            strConsulta &= " AND C.IDCompania=" & IDCompania.ToString
        End If

        With ObjDB
            If _EsTransaccion Then
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania", Comando)
            ElseIf _ConConexion Then
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania", Conexion)
            Else
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania")
            End If

            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
        Return DtsDatos
    End Function

    ''' <summary>
    ''' Same columns and joins again, narrowed by one filter chosen from CampoBusca and ValorBusca,
    ''' then sorted like _Selecciona.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")
        Dim DtsDatos As DataSet

        Dim strConsulta As String = ""

        strConsulta = "SELECT CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoCubicacionEmbarque, TEmb.Nombre AS NombreTipoCubicacionEmb, CC.IDTipoCubicacionEmpaque, "
        strConsulta &= " TEmp.Nombre AS NombreTipoCubicacionEmp, CC.AsignaExistencias, CC.AsignaSustitutos, CC.EmpacaConjunto, CC.EmpacaCaja, CC.EmpacaPieza, CC.ValidaArmado, "
        strConsulta &= " CC.ValidaCapacidadUbicacion, CC.ConsolidadoSurtido, CC.IDEtiquetaProducto, CC.MultipleEmpaque, CC.EmpacaFraccion, CC.EdicionTraspaso, CC.VinculadoTMS, "
        strConsulta &= " CC.TipoRotacion, CC.EmpaqueMultipleDoctoSalida, CC.SolicitaEstacionOrigen, CC.SolicitaTipoEmpaque, CC.RellenaPS, CC.ActualizaCamposProductoInterfaz"
        strConsulta &= " FROM ConfiguracionCompania AS CC INNER JOIN"
        strConsulta &= " Compania AS C ON CC.IDCompania = C.IDCompania INNER JOIN"
        strConsulta &= " TipoCubicacion AS TEmb ON CC.IDTipoCubicacionEmbarque = TEmb.IDTipoCubicacion INNER JOIN"
        strConsulta &= " TipoCubicacion AS TEmp ON CC.IDTipoCubicacionEmpaque = TEmp.IDTipoCubicacion"
        strConsulta &= " WHERE 1 = 1"

        ' CampoBusca picks the filter; any other value, including empty, adds none and every
        ' joined row comes back. These case names match the strings _ComboSeleccion returns.
        Select Case CampoBusca
            Case "IDCompania"
                ' Val reads leading digits, so ValorBusca 12abc becomes 12 and abc becomes 0,
                ' which keeps the number unquoted.
                strConsulta &= " AND CC.IDCompania= " & Val(ValorBusca).ToString
            Case "Compania"
                ' Prefix match: ValorBusca Nor gives LIKE 'Nor%'. A % or _ typed into ValorBusca
                ' still acts as a LIKE wildcard.
                strConsulta &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoCubicacionEmbarque"
                strConsulta &= " AND CC.IDTipoCubicacionEmbarque= " & Val(ValorBusca).ToString
            Case "NombreTipoCubicacionEmb"
                ' Filters by the shipping type's name through the TEmb alias of TipoCubicacion.
                strConsulta &= " AND TEmb.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoCubicacionEmpaque"
                strConsulta &= " AND CC.IDTipoCubicacionEmpaque= " & Val(ValorBusca).ToString
            Case "NombreTipoCubicacionEmp"
                ' Filters by the packing type's name through the TEmp alias of the same table.
                strConsulta &= " AND TEmp.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strConsulta &= " ORDER BY CC.IDCompania"
        Else
            strConsulta &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        With ObjDB
            If _EsTransaccion Then
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania", Comando)
            ElseIf _ConConexion Then
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania", Conexion)
            Else
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania")
            End If

            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
        Return DtsDatos
    End Function

    ''' <summary>
    ''' Loads the row found by _SeleccionaLlave into this instance's properties, including the three
    ''' read-only names. It reports an empty result as an error and releases the DataSet either way.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Dts As DataSet          'DataSet local de la función
        Dts = _SeleccionaLlave()    'Ejecuta la función que devuelve datos de la tabla
        Dim Dtt As DataTable = Nothing

        ' _Err here is the outcome of the key query; when it failed, the properties keep whatever
        ' values they held before.
        If _Err = False Then        'Pasaron las validaciones y se ejecuto satisfactoriamente la consulta
            Dtt = Dts.Tables(0)         'Crea un DataTable

            If Dtt.Rows.Count > 0 Then  'Si hay datos en el DataTable
                'Pasa a las propiedades los datos obtenidos de la tabla
                IDCompania = CLng(Dtt.Rows(0).Item("IDCompania"))
                ' The read-only names are set through their fields because their properties have
                ' no setter.
                _NombreCompania = CStr(Dtt.Rows(0).Item("NombreCompania"))

                IDTipoCubicacionEmbarque = CInt(Dtt.Rows(0).Item("IDTipoCubicacionEmbarque"))
                _NombreTipoCubicacionEmb = CStr(Dtt.Rows(0).Item("NombreTipoCubicacionEmb"))

                IDTipoCubicacionEmpaque = CInt(Dtt.Rows(0).Item("IDTipoCubicacionEmpaque"))
                _NombreTipoCubicacionEmp = CStr(Dtt.Rows(0).Item("NombreTipoCubicacionEmp"))

                AsignaExistencias = CStr(Dtt.Rows(0).Item("AsignaExistencias"))
                AsignaSustitutos = CStr(Dtt.Rows(0).Item("AsignaSustitutos"))
                EmpacaConjunto = CStr(Dtt.Rows(0).Item("EmpacaConjunto"))
                EmpacaCaja = CStr(Dtt.Rows(0).Item("EmpacaCaja"))
                EmpacaPieza = CStr(Dtt.Rows(0).Item("EmpacaPieza"))

                ValidaArmado = CStr(Dtt.Rows(0).Item("ValidaArmado"))
                ValidaCapacidadUbicacion = CStr(Dtt.Rows(0).Item("ValidaCapacidadUbicacion"))
                ConsolidadoSurtido = CStr(Dtt.Rows(0).Item("ConsolidadoSurtido"))
                IDEtiquetaProducto = CInt(Dtt.Rows(0).Item("IDEtiquetaProducto"))
                MultipleEmpaque = CStr(Dtt.Rows(0).Item("MultipleEmpaque"))

                EmpacaFraccion = CStr(Dtt.Rows(0).Item("EmpacaFraccion"))
                EdicionTraspaso = CStr(Dtt.Rows(0).Item("EdicionTraspaso"))

                VinculadoTMS = CStr(Dtt.Rows(0).Item("VinculadoTMS"))
                TipoRotacion = CStr(Dtt.Rows(0).Item("TipoRotacion"))
                EmpaqueMultipleDoctoSalida = CStr(Dtt.Rows(0).Item("EmpaqueMultipleDoctoSalida"))
                SolicitaEstacionOrigen = CStr(Dtt.Rows(0).Item("SolicitaEstacionOrigen"))
                SolicitaTipoEmpaque = CStr(Dtt.Rows(0).Item("SolicitaTipoEmpaque"))
                RellenaPS = CStr(Dtt.Rows(0).Item("RellenaPS"))
                ' The column ActualizaCamposProductoInterfaz lands in ProductoInterfaz, mirroring
                ' how the insert and update write it.
                ProductoInterfaz = CStr(Dtt.Rows(0).Item("ActualizaCamposProductoInterfaz"))

            Else    'Si no hay datos manda un mensaje
                ' No row is reported the same way as a database error, e.g. for IDCompania 7 the
                ' message ends with the ID 7.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionCompania para el IDCompania " & IDCompania.ToString
            End If
        End If

        ' All values were already copied into properties, so the DataSet and table are released
        ' whether or not the load succeeded; Dtt is still Nothing when the query failed.
        If Not Dts Is Nothing Then
            Dts.Dispose()
            Dts = Nothing
        End If

        If Not Dtt Is Nothing Then
            Dtt.Dispose()
            Dtt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds filters from whichever properties hold non-default values, so a caller sets only the
    ''' fields to match and leaves the rest at their defaults.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim ObjDB As Object
        ObjDB = TipoDB("strConnSQL")
        Dim DtsDatos As DataSet

        Dim strConsulta As String = ""

        strConsulta = "SELECT CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoCubicacionEmbarque, TEmb.Nombre AS NombreTipoCubicacionEmb, CC.IDTipoCubicacionEmpaque, "
        strConsulta &= " TEmp.Nombre AS NombreTipoCubicacionEmp, CC.AsignaExistencias, CC.AsignaSustitutos, CC.EmpacaConjunto, CC.EmpacaCaja, CC.EmpacaPieza, CC.ValidaArmado, "
        strConsulta &= " CC.ValidaCapacidadUbicacion, CC.ConsolidadoSurtido, CC.IDEtiquetaProducto, CC.MultipleEmpaque, CC.EmpacaFraccion, CC.EdicionTraspaso, CC.VinculadoTMS, "
        ' Same columns as the other selects except ActualizaCamposProductoInterfaz.
        strConsulta &= " CC.TipoRotacion, CC.EmpaqueMultipleDoctoSalida, CC.SolicitaEstacionOrigen, CC.SolicitaTipoEmpaque, CC.RellenaPS"
        strConsulta &= " FROM ConfiguracionCompania AS CC INNER JOIN"
        strConsulta &= " Compania AS C ON CC.IDCompania = C.IDCompania INNER JOIN"
        strConsulta &= " TipoCubicacion AS TEmb ON CC.IDTipoCubicacionEmbarque = TEmb.IDTipoCubicacion INNER JOIN"
        strConsulta &= " TipoCubicacion AS TEmp ON CC.IDTipoCubicacionEmpaque = TEmp.IDTipoCubicacion"
        strConsulta &= " WHERE 1 = 1"

        ' For numbers, <> Nothing means non-zero, so an ID of 0 adds no filter; IDCompania 5 with
        ' the other IDs at 0 filters on company 5 alone.
        If IDCompania <> Nothing Then
            strConsulta &= " AND CC.IDCompania = " & IDCompania.ToString
        End If

        If IDTipoCubicacionEmbarque <> Nothing Then
            strConsulta &= " AND CC.IDTipoCubicacionEmbarque = " & IDTipoCubicacionEmbarque.ToString
        End If

        If IDTipoCubicacionEmpaque <> Nothing Then
            strConsulta &= " AND CC.IDTipoCubicacionEmpaque = " & IDTipoCubicacionEmpaque.ToString
        End If

        ' For strings, Nothing and empty compare equal, so only non-empty values filter. Only
        ' these five string settings take part; the other settings are never filtered here.
        If AsignaExistencias <> Nothing Then
            strConsulta &= " AND AsignaExistencias = '" & Replace(AsignaExistencias, "'", "''") & "'"
        End If

        If AsignaSustitutos <> Nothing Then
            strConsulta &= " AND AsignaSustitutos = '" & Replace(AsignaSustitutos, "'", "''") & "'"
        End If

        If EmpacaConjunto <> Nothing Then
            strConsulta &= " AND EmpacaConjunto = '" & Replace(EmpacaConjunto, "'", "''") & "'"
        End If

        If EmpacaCaja <> Nothing Then
            strConsulta &= " AND EmpacaCaja = '" & Replace(EmpacaCaja, "'", "''") & "'"
        End If

        If EmpacaPieza <> Nothing Then
            strConsulta &= " AND EmpacaPieza = '" & Replace(EmpacaPieza, "'", "''") & "'"
        End If

        ' Same ordering rule as _Selecciona: both sort values must be non-empty or the rows sort
        ' by CC.IDCompania.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strConsulta &= " ORDER BY CC.IDCompania"
        Else
            strConsulta &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        With ObjDB
            If _EsTransaccion Then
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania", Comando)
            ElseIf _ConConexion Then
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania", Conexion)
            Else
                DtsDatos = .SeleccionaDB(strConsulta, "ConfiguracionCompania")
            End If

            _Err = .Err
            _ErrorStr = .ErrorStr
        End With
        Return DtsDatos
    End Function

    ''' <summary>
    ''' Turns a TipoBusqueda number into the CampoBusca name _SeleccionaBusca expects, e.g. 3 gives
    ''' NombreTipoCubicacionEmb. Any number outside 0 to 5 matches no case and returns Nothing,
    ''' which leads _SeleccionaBusca to apply no filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDCompania
                _ComboSeleccion = "IDCompania"
            Case TipoBusqueda.Compania
                _ComboSeleccion = "Compania"
            Case TipoBusqueda.IDTipoCubicacionEmbarque
                _ComboSeleccion = "IDTipoCubicacionEmbarque"
            Case TipoBusqueda.NombreTipoCubicacionEmb
                _ComboSeleccion = "NombreTipoCubicacionEmb"
            Case TipoBusqueda.IDTipoCubicacionEmpaque
                _ComboSeleccion = "IDTipoCubicacionEmpaque"
            Case TipoBusqueda.NombreTipoCubicacionEmp
                _ComboSeleccion = "NombreTipoCubicacionEmp"

        End Select
    End Function

    ''' <summary>
    ''' Values 0 to 5 follow the order of the names passed in ComboBusqueda, so a position in that
    ''' list and the number given to ComboSeleccion refer to the same search field.
    ''' </summary>
    Private Enum TipoBusqueda
        IDCompania = 0
        Compania = 1
        IDTipoCubicacionEmbarque = 2
        NombreTipoCubicacionEmb = 3
        IDTipoCubicacionEmpaque = 4
        NombreTipoCubicacionEmp = 5
    End Enum

    '------------------------------------------------------------------------------------------------------------------------
    'Funciones y Procedimientos PUBLIC
    '------------------------------------------------------------------------------------------------------------------------
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Unlike the other public calls, this returns nothing; results arrive through the properties
    ''' and through _Err and _ErrorStr.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The comma-separated names are listed in the same order as TipoBusqueda's values 0 to 5
        ' and match the cases in _SeleccionaBusca, so reordering one list means reordering the
        ' others.
        _ComboBusqueda("IDCompania,Compania,IDTipoCubicacionEmbarque,NombreTipoCubicacionEmb,IDTipoCubicacionEmpaque,NombreTipoCubicacionEmp", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Pass the number of the chosen search field; the returned name is meant to be assigned to
        ' CampoBusca before calling SeleccionaBusca.
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
