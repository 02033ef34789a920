' Holds one DocumentoIngreso row as properties and turns it into INSERT, UPDATE or DELETE text for
' that table, built by concatenation with single quotes doubled and empty values sent as NULL.
' Each write routine asks TipoDB("strConnSQL") for a late-bound module, passes it the SQL through
' EjecutaDB, then copies that module's Err and ErrorStr into _Err and _ErrorStr, which is how the
' outcome is reported back. Assigning Comando before a write makes that and every later write pass
' the shared command object as a second argument, so several writes can share one transaction. The
' Nombre properties are read-only here, and the product, task and date-range fields are carried
' but not written by any routine in this file.
Imports System.Data.SqlClient

Partial Public Class DocumentoIngreso_Class
    Inherits EntidadGenerica_Class

#Region " Variables Privadas "

    ''' <summary>
    ''' Command object handed to EjecutaDB as its second argument when _EsTransaccion is True; it is
    ''' typed Object, so any type EjecutaDB accepts can be stored.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and is set to True only by the Comando setter; nothing in this file sets it
    ''' back, so after one assignment every later write on the same instance goes through Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' IDDocumentoIngreso is the key used in the WHERE clause of both UPDATE forms and of the
    ''' DELETE, and is always written as a quoted literal.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoIngreso As Integer
    Private _IDEstadoIngreso As Integer
    Private _IDProcedencia As Integer
    Private _IDOrigen As String
    Private _IDCondicionIngreso As Integer
    Private _IDDestino As String
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _FechaDocumento As Date
    Private _FechaInicio As Date
    Private _FechaFin As Date
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    ''' <summary>
    ''' These two are Integer even though their properties are String; 0 here means "no value" and
    ''' is written as NULL by _Agrega.
    ''' </summary>
    Private _IDClaseMotivoAjuste As Integer
    Private _IDMotivoAjuste As Integer

    ''' <summary>
    ''' Fields from here to FechaFinal are not read by any write routine in this file; they are only
    ''' stored and returned through their properties.
    ''' </summary>
    Private _IDTipoTarea As Integer
    Private _IDProducto As String
    Private _IDTipoProducto As Integer
    Private _IDDivisionProducto As Integer
    Private _IDGrupoProducto As Integer
    Private _IDFamiliaProducto As Integer
    Private _IDLineaVenta As Integer
    Private _IDUsuario As String
    Private _IDCitaTransporte As String
    Private _FechaInicial As Date
    Private _FechaFinal As Date

    ''' <summary>
    ''' Display names for the related records; their properties have no setters, so only code inside
    ''' the class can fill them.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoIngreso As String
    Private _NombreEstadoIngreso As String
    Private _NombreProcedencia As String
    Private _NombreOrigen As String
    Private _NombreCondicionIngreso As String
    Private _NombreDestino As String
    Private _NombreVariable As String
    Private _ListaEstadoIngreso As String
    Private _IDRecepcionTransporte As String

    ''' <summary>
    ''' Written only through the write-only TipoConsulta property, so its value can be read only
    ''' from inside the class.
    ''' </summary>
    Private _TipoConsulta As Integer
#End Region

#Region " Propiedades Publicas "

    Public Property Comando() As Object
        Set(ByVal vComando As Object)
            ' Assigning a command here also flips _EsTransaccion, so setting Comando is the single
            ' switch between standalone and shared-command execution for _Agrega, _Elimina and
            ' both _Modifica forms.
            _Comando = vComando
            _EsTransaccion = True
        End Set
        Get
            Return _Comando
        End Get
    End Property

    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal Valor As String)
            _IDDocumentoIngreso = Valor
        End Set
    End Property

    Public Property IDBodega As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Valor As Integer)
            _IDTipoIngreso = Valor
        End Set
    End Property

    Public Property IDEstadoIngreso() As Integer
        Get
            Return _IDEstadoIngreso
        End Get
        Set(ByVal Valor As Integer)
            _IDEstadoIngreso = Valor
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

    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Valor As String)
            _IDOrigen = Valor
        End Set
    End Property

    Public Property IDCondicionIngreso() As Integer
        Get
            Return _IDCondicionIngreso
        End Get
        Set(ByVal Valor As Integer)
            _IDCondicionIngreso = Valor
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Valor As String)
            _IDDestino = Valor
        End Set
    End Property

    Public Property DocumentoReferencia() As String
        Get
            Return _DocumentoReferencia
        End Get
        Set(ByVal Valor As String)
            _DocumentoReferencia = Valor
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

    Public Property FechaDocumento() As Date
        Get
            Return _FechaDocumento
        End Get
        Set(ByVal Valor As Date)
            _FechaDocumento = Valor
        End Set
    End Property

    Public Property FechaInicio() As Date
        Get
            Return _FechaInicio
        End Get
        Set(ByVal Valor As Date)
            _FechaInicio = Valor
        End Set
    End Property

    Public Property FechaFin() As Date
        Get
            Return _FechaFin
        End Get
        Set(ByVal Valor As Date)
            _FechaFin = Valor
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

    ''' <summary>
    ''' The property is String over an Integer field, so the getter returns the number as text, for
    ''' example 0 comes back as "0" rather than an empty string.
    ''' </summary>
    Public Property IDClaseMotivoAjuste() As String
        Get
            Return _IDClaseMotivoAjuste
        End Get
        Set(ByVal Value As String)
            ' Null or "" is stored as 0, which _Agrega later writes as NULL; any other text is
            ' converted implicitly to Integer, so "7" becomes 7 and text that is not a number
            ' raises a cast error at assignment.
            _IDClaseMotivoAjuste = IIf(String.IsNullOrEmpty(Value), 0, Value)
        End Set
    End Property

    ''' <summary>
    ''' Same String-over-Integer shape as IDClaseMotivoAjuste: reading returns the stored number as
    ''' text, and 0 stands for "not set".
    ''' </summary>
    Public Property IDMotivoAjuste() As String
        Get
            Return _IDMotivoAjuste
        End Get
        Set(ByVal Value As String)
            ' Null or "" becomes 0 and is written as NULL on insert; any other value must convert
            ' to Integer, so "12" is stored as 12.
            _IDMotivoAjuste = IIf(String.IsNullOrEmpty(Value), 0, Value)
        End Set
    End Property

    Public Property IDTipoTarea() As Integer
        Get
            Return _IDTipoTarea
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTarea = Value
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

    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property

    Public Property IDDivisionProducto() As Integer
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal Value As Integer)
            _IDDivisionProducto = Value
        End Set
    End Property

    Public Property IDGrupoProducto() As Integer
        Get
            Return _IDGrupoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDGrupoProducto = Value
        End Set
    End Property

    Public Property IDFamiliaProducto() As Integer
        Get
            Return _IDFamiliaProducto
        End Get
        Set(ByVal Value As Integer)
            _IDFamiliaProducto = Value
        End Set
    End Property

    Public Property IDLineaVenta() As Integer
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property IDCitaTransporte() As String
        Get
            Return _IDCitaTransporte
        End Get
        Set(ByVal Value As String)
            _IDCitaTransporte = Value
        End Set
    End Property

    Public Property FechaInicial() As Date
        Get
            Return _FechaInicial
        End Get
        Set(ByVal Value As Date)
            _FechaInicial = Value
        End Set
    End Property

    Public Property FechaFinal() As Date
        Get
            Return _FechaFinal
        End Get
        Set(ByVal Value As Date)
            _FechaFinal = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only here, so callers get whatever the class itself loaded; an instance that only
    ''' received setters returns Nothing.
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

    Public ReadOnly Property NombreTipoIngreso() As String
        Get
            Return _NombreTipoIngreso
        End Get
    End Property

    Public ReadOnly Property NombreEstadoIngreso() As String
        Get
            Return _NombreEstadoIngreso
        End Get
    End Property

    Public ReadOnly Property NombreProcedencia() As String
        Get
            Return _NombreProcedencia
        End Get
    End Property

    Public ReadOnly Property NombreOrigen() As String
        Get
            Return _NombreOrigen
        End Get
    End Property

    Public ReadOnly Property NombreCondicionIngreso() As String
        Get
            Return _NombreCondicionIngreso
        End Get
    End Property

    Public ReadOnly Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
    End Property

    Public Property NombreVariable() As String
        Get
            Return _NombreVariable
        End Get
        Set(ByVal value As String)
            _NombreVariable = value
        End Set
    End Property

    Public Property ListaEstadoIngreso() As String
        Get
            Return _ListaEstadoIngreso
        End Get
        Set(ByVal Value As String)
            _ListaEstadoIngreso = Value
        End Set
    End Property

    Public Property IDRecepcionTransporte() As String
        Get
            Return _IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only: callers can choose a query mode but cannot read it back through this property.
    ''' </summary>
    Public WriteOnly Property TipoConsulta() As Integer
        Set(ByVal Value As Integer)
            _TipoConsulta = Value
        End Set
    End Property

#End Region

#Region " Metodos Privados "

    ''' <summary>
    ''' Agrega el registro actual a la base de datos.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub _Agrega()
        Dim ConsultaSQL As String
        ' TipoDB returns an Object, so EjecutaDB, Err and ErrorStr are resolved at run time; a
        ' module without those members fails only when the call is reached.
        Dim ModuloConeccion As Object = TipoDB("strConnSQL")

        '-----------------------------------------------------------------------------
        'Construye la consulta SQL, para ser ejecutada.
        '-----------------------------------------------------------------------------
        ConsultaSQL = "INSERT INTO DocumentoIngreso (IDDocumentoIngreso,IDBodega,IDCompania,IDTipoIngreso," _
                    & " IDEstadoIngreso,IDProcedencia,IDOrigen,IDCondicionIngreso,IDDestino," _
                    & " DocumentoReferencia,FechaDocumento,FechaInicio," _
                    & " FechaFin,Observacion,Nota1,Nota2,IDClaseMotivoAjuste,IDMotivoAjuste)" _
                    & " VALUES ('"
        ' Doubling each single quote keeps the value inside its SQL literal, for example O'Neil is
        ' sent as 'O''Neil'.
        ConsultaSQL = ConsultaSQL & Replace(IDDocumentoIngreso, "'", "''") & "',"
        ' Numeric columns are written with ToString and no quotes; they always hold a number
        ' because the backing fields are value types with a default of 0.
        ConsultaSQL = ConsultaSQL & IDBodega.ToString & ","
        ConsultaSQL = ConsultaSQL & IDCompania.ToString & ","
        ConsultaSQL = ConsultaSQL & IDTipoIngreso.ToString & ","
        ConsultaSQL = ConsultaSQL & IDEstadoIngreso.ToString & ","
        ' IDOrigen has no NULL branch: a missing value is still emitted between quotes, unlike
        ' IDDestino below.
        ConsultaSQL = ConsultaSQL & IDProcedencia.ToString & ",'"
        ConsultaSQL = ConsultaSQL & Replace(IDOrigen, "'", "''") & "',"
        ConsultaSQL = ConsultaSQL & IDCondicionIngreso.ToString & ","
        ' In Visual Basic a String compared with = to Nothing is also True for "", so both an
        ' unset and an empty IDDestino are written as NULL.
        ConsultaSQL = ConsultaSQL + IIf(IDDestino = Nothing, "NULL", "'" & Replace(IDDestino, "'", "''") & "'") + ","
        ConsultaSQL = ConsultaSQL + IIf(DocumentoReferencia = Nothing, "NULL", "'" & Replace(DocumentoReferencia, "'", "''") & "'") + ","
        ' A Date compared to Nothing is tested against its default value, so a date that was never
        ' assigned is sent as NULL; any other date is turned into literal text by FormateaFecha.
        ConsultaSQL = ConsultaSQL + IIf(FechaDocumento = Nothing, "NULL", FormateaFecha(FechaDocumento)) + ","
        ConsultaSQL = ConsultaSQL + IIf(FechaInicio = Nothing, "NULL", FormateaFecha(FechaInicio)) + ","
        ConsultaSQL = ConsultaSQL + IIf(FechaFin = Nothing, "NULL", FormateaFecha(FechaFin)) + ","
        ConsultaSQL = ConsultaSQL + IIf(Observacion = Nothing, "NULL", "'" + Replace(Observacion, "'", "''") + "'") + ","
        ConsultaSQL = ConsultaSQL + IIf(Nota1 = Nothing, "NULL", "'" + Replace(Nota1, "'", "''") + "'") + ","
        ConsultaSQL = ConsultaSQL + IIf(Nota2 = Nothing, "NULL", "'" + Replace(Nota2, "'", "''") + "'") + ","
        ' Uses the Integer fields directly rather than the String properties, so 0 maps to NULL
        ' and, for example, 5 is written as 5.
        ConsultaSQL = ConsultaSQL + IIf(_IDClaseMotivoAjuste = 0, "NULL", _IDClaseMotivoAjuste.ToString) + ","
        ConsultaSQL = ConsultaSQL + IIf(_IDMotivoAjuste = 0, "NULL", _IDMotivoAjuste.ToString) + ")"
        '-----------------------------------------------------------------------------
        'Ejecuta la consulta SQL en La Base de Datos.
        '-----------------------------------------------------------------------------
        If _EsTransaccion = True Then
            ' With a shared command the statement runs through Comando, so it succeeds or rolls
            ' back together with the other writes on that command.
            ModuloConeccion.EjecutaDB(ConsultaSQL, Comando)
        Else
            ModuloConeccion.EjecutaDB(ConsultaSQL)
        End If
        '-----------------------------------------------------------------------------
        'Guarda el posible mensaje de error que haya generado EjecutaDB().
        '-----------------------------------------------------------------------------
        _Err = ModuloConeccion.Err
        ' These copies are the only outcome this routine records; a caller has to check _Err and
        ' _ErrorStr after calling it.
        _ErrorStr = ModuloConeccion.ErrorStr
        '-----------------------------------------------------------------------------

    End Sub 'AgregaDB

    ''' <summary>
    ''' Elimina el registro de la base de datos basado en la clave principal.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub _Elimina()
        Dim ConsultaSQL As String
        Dim ModuloConeccion As Object = TipoDB("strConnSQL")

        '-----------------------------------------------------------------------------
        'Construye la consulta SQL, para ser ejecutada.
        '-----------------------------------------------------------------------------
        ConsultaSQL = "DELETE FROM DocumentoIngreso"
        ' The row is chosen only by IDDocumentoIngreso, with its quotes doubled the same way as in
        ' _Agrega.
        ConsultaSQL = ConsultaSQL & " WHERE IDDocumentoIngreso = '" & _
           Replace(IDDocumentoIngreso, "'", "''") & "'"
        '-----------------------------------------------------------------------------
        'Ejecuta la consulta SQL en La Base de Datos.
        '-----------------------------------------------------------------------------
        If _EsTransaccion = True Then
            ModuloConeccion.EjecutaDB(ConsultaSQL, Comando)
        Else
            ModuloConeccion.EjecutaDB(ConsultaSQL)
        End If
        '-----------------------------------------------------------------------------
        'Guarda el posible mensaje de error que haya generado EjecutaDB().
        '-----------------------------------------------------------------------------
        _Err = ModuloConeccion.Err
        _ErrorStr = ModuloConeccion.ErrorStr
        '-----------------------------------------------------------------------------

    End Sub 'EliminaDB

    ''' <summary>
    ''' This builds the UPDATE text for a partial change. Only TipoModificacion.EstadoIngreso adds a SET
    ''' clause and a key filter. For any other option the returned text is just the "UPDATE
    ''' DocumentoIngreso SET" prefix.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModifica As TipoModificacion) As String

        Dim Consulta As String

        '-----------------------------------------------------------------------------
        'Construye la consulta SQL, para ser ejecutada.
        '-----------------------------------------------------------------------------
        Consulta = "UPDATE DocumentoIngreso SET"

        ' Only the EstadoIngreso option is handled; with any other value the Select adds nothing
        ' and the bare prefix is returned.
        Select Case OpcionModifica
            Case TipoModificacion.EstadoIngreso

                ' The leading space matters because the prefix ends in "SET" with no trailing
                ' space; state 3 gives "UPDATE DocumentoIngreso SET IDEstadoIngreso = 3".
                Consulta = Consulta + " IDEstadoIngreso = " + Me.IDEstadoIngreso.ToString()

                ' The key filter is added in the same branch, so the state change touches only the
                ' row whose IDDocumentoIngreso matches this instance.
                Consulta = Consulta + " WHERE IDDocumentoIngreso = '" + Replace(Me.IDDocumentoIngreso, "'", "''") + "'"
        End Select

        Return Consulta

    End Function

    ''' <summary>
    ''' Runs whatever text _CreaCadenaModificacion returns for the chosen option, on Comando when
    ''' one was assigned, and reports through _Err and _ErrorStr like the other writes.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)

        Dim ConsultaSQL As String
        Dim ModuloConeccion As Object = TipoDB("strConnSQL")
        '-----------------------------------------------------------------------------
        'Construye la consulta SQL, para ser ejecutada.
        '-----------------------------------------------------------------------------

        ConsultaSQL = _CreaCadenaModificacion(OpcionModifica)

        '-----------------------------------------------------------------------------
        'Ejecuta la consulta SQL en La Base de Datos.
        '-----------------------------------------------------------------------------
        If _EsTransaccion = True Then
            ' The same shared-command rule as _Agrega applies, so a state change can join the
            ' insert or update it belongs with.
            ModuloConeccion.EjecutaDB(ConsultaSQL, Comando)
        Else
            ModuloConeccion.EjecutaDB(ConsultaSQL)
        End If

        '-----------------------------------------------------------------------------
        'Guarda el posible mensaje de error que haya generado EjecutaDB().
        '-----------------------------------------------------------------------------
        _Err = ModuloConeccion.Err
        _ErrorStr = ModuloConeccion.ErrorStr
        '-----------------------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Modifica el registro de la base de datos basado en la clave principal.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub _Modifica()
        ' Rewrites every stored column from the current property values, so a property left unset
        ' here overwrites the column with 0, NULL or an empty literal.
        Dim ConsultaSQL As String
        Dim ModuloConeccion As Object = TipoDB("strConnSQL")

        '-----------------------------------------------------------------------------
        'Construye la consulta SQL, para ser ejecutada.
        '-----------------------------------------------------------------------------
        ConsultaSQL = "UPDATE DocumentoIngreso SET "
        ' Each SET item ends with a comma except Nota2, which is last; a new column added after
        ' Nota2 must give Nota2 its comma.
        ConsultaSQL = ConsultaSQL + " IDBodega = " + Me.IDBodega.ToString + ","
        ConsultaSQL = ConsultaSQL + " IDCompania = " + Me.IDCompania.ToString + ","
        ConsultaSQL = ConsultaSQL + " IDTipoIngreso = " + Me.IDTipoIngreso.ToString + ","
        ConsultaSQL = ConsultaSQL + " IDEstadoIngreso = " + Me.IDEstadoIngreso.ToString + ","
        ConsultaSQL = ConsultaSQL + " IDProcedencia = " + Me.IDProcedencia.ToString + ","
        ' Like the insert, IDOrigen is always quoted, so an empty value becomes '' rather than
        ' NULL.
        ConsultaSQL = ConsultaSQL + " IDOrigen = '" + Replace(Me.IDOrigen, "'", "''") + "',"
        ConsultaSQL = ConsultaSQL + " IDCondicionIngreso = " + Me.IDCondicionIngreso.ToString + ","
        ' Nothing and "" both compare equal to Nothing here, so either clears the column to NULL.
        ConsultaSQL = ConsultaSQL + " IDDestino = " + IIf(IDDestino = Nothing, "NULL", "'" & Replace(IDDestino, "'", "''") & "'") + ","
        ConsultaSQL = ConsultaSQL + " DocumentoReferencia = " + IIf(DocumentoReferencia = Nothing, "NULL", "'" & Replace(DocumentoReferencia, "'", "''") & "'") + ","
        ' An unassigned date still holds the Date default, which matches Nothing and clears the
        ' column to NULL.
        ConsultaSQL = ConsultaSQL + " FechaDocumento = " + IIf(FechaDocumento = Nothing, "NULL", FormateaFecha(FechaDocumento)) + ","
        ConsultaSQL = ConsultaSQL + " FechaInicio = " + IIf(FechaInicio = Nothing, "NULL", FormateaFecha(FechaInicio)) + ","
        ConsultaSQL = ConsultaSQL + " FechaFin = " + IIf(FechaFin = Nothing, "NULL", FormateaFecha(FechaFin)) + ","
        ConsultaSQL = ConsultaSQL + " Observacion = " + IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") + ","
        ConsultaSQL = ConsultaSQL + " Nota1 = " + IIf(Nota1 = Nothing, "NULL", "'" & Replace(Nota1, "'", "''") & "'") + ","
        ' IDClaseMotivoAjuste and IDMotivoAjuste are not in this SET list, so a full update leaves
        ' those columns as they were.
        ConsultaSQL = ConsultaSQL + " Nota2 = " + IIf(Nota2 = Nothing, "NULL", "'" & Replace(Nota2, "'", "''") & "'")

        ' The key is only used to find the row and is not itself in the SET list, so this form
        ' cannot change IDDocumentoIngreso.
        ConsultaSQL = ConsultaSQL & " WHERE IDDocumentoIngreso = '" + Replace(Me.IDDocumentoIngreso, "'", "''") + "'"

        '-----------------------------------------------------------------------------
        'Ejecuta la consulta SQL en La Base de Datos.
        '-----------------------------------------------------------------------------
        If _EsTransaccion = True Then
            ' Runs on the shared Comando when one was assigned, otherwise as a standalone
            ' statement.
            ModuloConeccion.EjecutaDB(ConsultaSQL, Comando)
        Else
            ModuloConeccion.EjecutaDB(ConsultaSQL)
        End If

        '-----------------------------------------------------------------------------
        'Guarda el posible mensaje de error que haya generado EjecutaDB().
        '-----------------------------------------------------------------------------
        _Err = ModuloConeccion.Err
        ' As in the other writes, the module's error code and text are copied so the caller can
        ' inspect them after this returns.
        _ErrorStr = ModuloConeccion.ErrorStr
        '-----------------------------------------------------------------------------

    End Sub 'ModificaDB

#End Region

End Class 'DocumentoIngreso_Class
