' Holds the data of an outgoing document and writes it to the DocumentoSalida table and its link
' table andendoctosalida using SQL built from strings. Public properties fill private fields. The
' private routines _Agrega, _Elimina, _AgregaAndenDocto, _EliminaAndenDocto and
' _ModificaAndenCargaRemision read those fields, build one statement each, and run it through a
' late-bound data object obtained from TipoDB. Once Comando has been assigned, every statement
' runs on that command, so several calls can share the caller's transaction; otherwise each
' statement runs on its own. After each statement the data object's Err and ErrorStr are copied
' into _Err and _ErrorStr. Option Strict Off lets those late-bound calls compile.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math

Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object supplied by a caller; when it is set, every private routine passes it to
    ''' EjecutaDB so the statement joins the caller's work.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True as soon as Comando is assigned, even with Nothing, and nothing here resets it;
    ''' each routine branches on it to choose between EjecutaDB(sSQL, _Comando) and EjecutaDB(sSQL).
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Connection object supplied by a caller; _ConConexion records that one was given.
    ''' </summary>
    Private _Conexion As Object
    Private _ConConexion As Boolean = False
    ' Propiedades Privadas
    Private _IDDocumentoSalida As String

    ''' <summary>
    ''' Warehouse key; written as a number in the document insert and combined with
    ''' IDDocumentoSalida to match rows in andendoctosalida.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoSalida As Integer
    'Agregar Origen Interno - 14-01-2012
    Private _IDDestino As String
    ''' <summary>
    ''' Unlike _IDDestino, which is always written as a quoted value, this origin is optional in the
    ''' insert and is written as NULL when unset.
    ''' </summary>
    Private _IDOrigen As String
    'privada que estadocalidad
    Private _IDEstadoCalidad As String
    Private _IDProducto As String

    ''' <summary>
    ''' Zero means not set. _Agrega compares this value with Nothing, which is 0 for an Integer, and
    ''' writes NULL. The same holds for _IDTipoBackOrder and _IDRuta.
    ''' </summary>
    Private _IDPrioridad As Integer
    Private _IDTipoBackOrder As Integer

    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _FechaDocumento As Date
    Private _FechaInicio As Date
    Private _FechaFin As Date
    ''' <summary>
    ''' Already rounded to nDECIMALES by the Cantidad setter, so the value read back never carries
    ''' more decimals than that.
    ''' </summary>
    Private _Cantidad As Double
    ''' <summary>
    ''' Only this date has a NULL branch in the insert; the document, start and end dates are always
    ''' formatted and written.
    ''' </summary>
    Private _FechaCaducidad As Date
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _IDClienteDestino As String
    Private _IDEstadoExportacion As Integer
    Private _IDUsuario As String
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Long
    Private _IDZona As Long

    Private _IDRuta As Long

    ''' <summary>
    ''' Display names exposed read-only; nothing in this part of the class assigns them.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoSalida As String
    Private _NombreDestino As String
    Private _NombreOrigen As String
    Private _NombreProducto As String
    Private _NombrePrioridad As String
    Private _NombreTipoBackOrder As String


    'Para reporteador se agrega la propiedad
    Private _NombreClienteDestino As String

    Private _ListaEstaciones As String
    Private _IncluyeSinEstacion As String

    Private _IDTipoProducto As Integer
    Private _IDDivisionProducto As Integer
    Private _IDGrupoProducto As Integer
    Private _IDFamiliaProducto As Integer

    Private _IDLineaVenta As Integer

    ''' <summary>
    ''' Kept apart from _FechaInicio and _FechaFin. These two dates and _TipoConsulta are not
    ''' written by _Agrega.
    ''' </summary>
    Private _FechaInicial As Date
    Private _FechaFinal As Date
    ''' <summary>
    ''' Has no getter; it can only be set through the write-only TpoConsulta property.
    ''' </summary>
    Private _TipoConsulta As Integer

    Private _IDEquipo As Integer
    Private _IDAnden As Integer

    'Para documentos salida nuevos
    Private _AsignaExistenciaAutomatico As String
    ''' <summary>
    ''' This flag and _AsignaExistenciaAutomatico are held as strings and are not part of the insert
    ''' built in _Agrega.
    ''' </summary>
    Private _ArmaEmbarqueAutomatico As String


    ''' <summary>
    ''' Assigning this property switches the object into transaction mode for all later statements;
    ''' see _EsTransaccion.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property


    ''' <summary>
    ''' Setting this property also sets _ConConexion to True.
    ''' </summary>
    Public Property Conexion() As Object
        Get
            Conexion = _Conexion
        End Get
        Set(ByVal value As Object)
            _Conexion = Value
            _ConConexion = True
        End Set
    End Property


    Public Property IDDocumentoSalida() As String
        Get
            IDDocumentoSalida = _IDDocumentoSalida
        End Get
        Set(ByVal value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property


    Public Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDTipoSalida() As Integer
        Get
            IDTipoSalida = _IDTipoSalida
        End Get
        Set(ByVal value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property

    'Agregar Origen Interno - 14-01-2012
    Public Property IDDestino() As String
        Get
            IDDestino = _IDDestino
        End Get
        Set(ByVal value As String)
            _IDDestino = value
        End Set
    End Property

    'Agregar Origen Interno - 14-01-2012
    Public Property IDOrigen() As String
        Get
            IDOrigen = _IDOrigen
        End Get
        Set(ByVal value As String)
            _IDOrigen = Value
        End Set
    End Property


    Public Property IDProducto() As String
        Get
            IDProducto = _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDPrioridad() As Integer
        Get
            IDPrioridad = _IDPrioridad
        End Get
        Set(ByVal value As Integer)
            _IDPrioridad = Value
        End Set
    End Property

    Public Property IDTipoBackOrder() As Integer
        Get
            IDTipoBackOrder = _IDTipoBackOrder
        End Get
        Set(ByVal value As Integer)
            _IDTipoBackOrder = Value
        End Set
    End Property

    Public Property DocumentoReferencia() As String
        Get
            DocumentoReferencia = _DocumentoReferencia
        End Get
        Set(ByVal value As String)
            _DocumentoReferencia = Value
        End Set
    End Property

    Public Property DocumentoAlternativo() As String
        Get
            DocumentoAlternativo = _DocumentoAlternativo
        End Get
        Set(ByVal value As String)
            _DocumentoAlternativo = Value
        End Set
    End Property

    Public Property FechaDocumento() As Date
        Get
            FechaDocumento = _FechaDocumento
        End Get
        Set(ByVal value As Date)
            _FechaDocumento = Value
        End Set
    End Property

    Public Property FechaInicio() As Date
        Get
            FechaInicio = _FechaInicio
        End Get
        Set(ByVal value As Date)
            _FechaInicio = Value
        End Set
    End Property

    Public Property FechaFin() As Date
        Get
            FechaFin = _FechaFin
        End Get
        Set(ByVal value As Date)
            _FechaFin = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounds on both read and write with Math.Round, which sends midpoints to the even digit. With
    ''' nDECIMALES = 2, 2.125 becomes 2.12 and 2.375 becomes 2.38.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Cantidad = Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Cantidad = Round(value, nDECIMALES)
        End Set
    End Property

    Public Property FechaCaducidad() As Date
        Get
            FechaCaducidad = _FechaCaducidad
        End Get
        Set(ByVal value As Date)
            _FechaCaducidad = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Observacion = _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = Value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Nota1 = _Nota1
        End Get
        Set(ByVal value As String)
            _Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Nota2 = _Nota2
        End Get
        Set(ByVal value As String)
            _Nota2 = Value
        End Set
    End Property

    Public Property IDClienteDestino() As String
        Get
            IDClienteDestino = _IDClienteDestino
        End Get
        Set(ByVal value As String)
            _IDClienteDestino = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property IDEmbarque() As String
        Get
            IDEmbarque = _IDEmbarque
        End Get
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Long
        Get
            IDDetalleEmbarque = _IDDetalleEmbarque
        End Get
        Set(ByVal value As Long)
            _IDDetalleEmbarque = value
        End Set
    End Property

    Public Property IDZona() As Long
        Get
            IDZona = _IDZona
        End Get
        Set(ByVal value As Long)
            _IDZona = value
        End Set
    End Property

    Public Property IDRuta() As Long
        Get
            IDRuta = _IDRuta
        End Get
        Set(ByVal value As Long)
            _IDRuta = value
        End Set
    End Property


    Public Property IDEstadoExportacion() As Integer
        Get
            IDEstadoExportacion = _IDEstadoExportacion
        End Get
        Set(ByVal value As Integer)
            _IDEstadoExportacion = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only to callers; its backing field is not assigned in this part of the class.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            NombreCompania = _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreTipoSalida() As String
        Get
            NombreTipoSalida = _NombreTipoSalida
        End Get
    End Property

    'Agregar Origen Interno - 14-01-2012
    Public ReadOnly Property NombreDestino() As String
        Get
            NombreDestino = _NombreDestino
        End Get
    End Property

    'Agregar Origen Interno - 14-01-2012
    Public ReadOnly Property NombreOrigen() As String
        Get
            NombreOrigen = _NombreOrigen
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            NombreProducto = _NombreProducto
        End Get
    End Property

    Public ReadOnly Property NombrePrioridad() As String
        Get
            NombrePrioridad = _NombrePrioridad
        End Get
    End Property

    Public ReadOnly Property NombreTipoBackOrder() As String
        Get
            NombreTipoBackOrder = _NombreTipoBackOrder
        End Get
    End Property

    Public Property ListaEstaciones() As String
        Get
            ListaEstaciones = _ListaEstaciones
        End Get
        Set(ByVal value As String)
            _ListaEstaciones = value
        End Set
    End Property

    Public Property IncluyeSinEstacion() As String
        Get
            IncluyeSinEstacion = _IncluyeSinEstacion
        End Get
        Set(ByVal value As String)
            _IncluyeSinEstacion = value
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            IDEstadoCalidad = _IDEstadoCalidad
        End Get
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
    End Property

    Public Property IDTipoProducto() As Integer
        Get
            IDTipoProducto = _IDTipoProducto
        End Get
        Set(ByVal value As Integer)
            _IDTipoProducto = value
        End Set
    End Property

    Public Property IDDivisionProducto() As Integer
        Get
            IDDivisionProducto = _IDDivisionProducto
        End Get
        Set(ByVal value As Integer)
            _IDDivisionProducto = value
        End Set
    End Property

    Public Property IDGrupoProducto() As Integer
        Get
            IDGrupoProducto = _IDGrupoProducto
        End Get
        Set(ByVal value As Integer)
            _IDGrupoProducto = value
        End Set
    End Property

    Public Property IDFamiliaProducto() As Integer
        Get
            IDFamiliaProducto = _IDFamiliaProducto
        End Get
        Set(ByVal value As Integer)
            _IDFamiliaProducto = value
        End Set
    End Property

    Public Property IDLineaVenta() As Integer
        Get
            IDLineaVenta = _IDLineaVenta
        End Get
        Set(ByVal value As Integer)
            _IDLineaVenta = value
        End Set
    End Property

    Public Property FechaInicial() As Date
        Get
            FechaInicial = _FechaInicial
        End Get
        Set(ByVal value As Date)
            _FechaInicial = value
        End Set
    End Property

    Public Property FechaFinal() As Date
        Get
            FechaFinal = _FechaFinal
        End Get
        Set(ByVal value As Date)
            _FechaFinal = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; the value goes to _TipoConsulta, whose name differs from the property's.
    ''' </summary>
    Public WriteOnly Property TpoConsulta() As Integer
        Set(ByVal value As Integer)
            _TipoConsulta = value
        End Set
    End Property

    Public Property IDEquipo() As Integer
        Get
            IDEquipo = _IDEquipo
        End Get
        Set(ByVal value As Integer)
            _IDEquipo = value
        End Set
    End Property

    Public Property IDAnden() As Integer
        Get
            IDAnden = _IDAnden
        End Get
        Set(ByVal value As Integer)
            _IDAnden = value
        End Set
    End Property


    Public Property AsignaExistenciaAutomatico() As String
        Get
            AsignaExistenciaAutomatico = _AsignaExistenciaAutomatico
        End Get
        Set(ByVal value As String)
            _AsignaExistenciaAutomatico = value
        End Set
    End Property

    Public Property ArmaEmbarqueAutomatico() As String
        Get
            ArmaEmbarqueAutomatico = _ArmaEmbarqueAutomatico
        End Get
        Set(ByVal value As String)
            _ArmaEmbarqueAutomatico = value
        End Set
    End Property


    'Para reporteador se agrega la propiedad

    Public Property NombreClienteDestino() As String
        Get
            ' Unlike the other Nombre properties, this one also has a setter, so a caller can fill
            ' it directly.
            NombreClienteDestino = _NombreClienteDestino
        End Get
        Set(ByVal value As String)

            _NombreClienteDestino = value

        End Set
    End Property

    '   Funciones Privadas

    Private Sub _Agrega()


        ' The data object comes from TipoDB for the key "strConnSQL". It is typed Object, so
        ' EjecutaDB, Err and ErrorStr are resolved at run time.
        Dim oData As Object = TipoDB("strConnSQL")

        ' The 21 columns listed here must stay in the same order as the values appended below.
        ' Each value is followed by a comma except the last, which closes the parenthesis.
        Dim sSQL As String = "INSERT INTO DocumentoSalida (IDDocumentoSalida,IDBodega,IDCompania,IDTipoSalida,"
        sSQL &= " IDDestino,IDOrigen,IDProducto,IDPrioridad,IDTipoBackOrder,"
        sSQL &= " DocumentoReferencia,DocumentoAlternativo,"
        sSQL &= " FechaDocumento,FechaInicio,FechaFin,Cantidad,"
        sSQL &= " FechaCaducidad,Observacion,Nota1,Nota2,IDClienteDestino,IDRuta)"
        sSQL &= " VALUES ('"
        ' Single quotes inside text values are doubled so each value stays inside its quoted
        ' literal; for example, a'b is written as 'a''b'.
        sSQL &= Replace(IDDocumentoSalida, "'", "''") & "',"

        sSQL &= _IDBodega.ToString & ","
        sSQL &= _IDCompania.ToString & ","
        'Ordenes de Salida Adicionales
        sSQL &= _IDTipoSalida.ToString & ",'"
        'Agregar Origen Interno - 14-01-2012
        sSQL &= Replace(_IDDestino, "'", "''") & "',"
        'Agregar Origen Interno - 14-01-2012
        sSQL &= IIf(_IDOrigen = Nothing, "NULL", "'" & Replace(_IDOrigen, "'", "''") & "'") & ","
        ' Optional text columns use IIf: a value equal to Nothing becomes the bare keyword NULL,
        ' and any other value is escaped and quoted. IIf evaluates both branches before choosing,
        ' so Replace runs even when the value is unset.
        sSQL &= IIf(_IDProducto = Nothing, "NULL", "'" & Replace(_IDProducto, "'", "''") & "'") & ","
        'Si el IDPrioridad/IDTipoBackOrder es Cero
        sSQL &= IIf(_IDPrioridad = Nothing, "NULL", _IDPrioridad.ToString) & ","
        ' Because Nothing equals 0 for numeric types, a priority or back-order type of 0 is stored
        ' as NULL rather than 0.
        sSQL &= IIf(_IDTipoBackOrder = Nothing, "NULL", _IDTipoBackOrder.ToString) & ","
        sSQL &= IIf(_DocumentoReferencia = Nothing, "NULL", "'" & Replace(_DocumentoReferencia, "'", "''") & "'") & ","
        sSQL &= IIf(_DocumentoAlternativo = Nothing, "NULL", "'" & Replace(_DocumentoAlternativo, "'", "''") & "'") & ","

        ' FormateaFecha's result is appended without surrounding quotes, so it must return a
        ' complete SQL date literal. These three dates have no NULL branch.
        sSQL &= FormateaFecha(_FechaDocumento) & ","
        sSQL &= FormateaFecha(_FechaInicio) & ","
        sSQL &= FormateaFecha(_FechaFin) & ","
        ' Uses the rounded Cantidad property with the invariant culture, so the decimal separator
        ' is always a dot: 1234.5 is written 1234.5 even where the current culture would write
        ' 1234,5. A quantity of 0 becomes NULL.
        sSQL &= IIf(Cantidad = Nothing, "NULL", Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        ' A Date equal to Nothing is the default Date value, which is written as NULL instead of
        ' being formatted.
        sSQL &= IIf(_FechaCaducidad = Nothing, "NULL", FormateaFecha(_FechaCaducidad)) & ","
        sSQL &= IIf(_Observacion = Nothing, "NULL", "'" & Replace(_Observacion, "'", "''") & "'") & ","
        sSQL &= IIf(_Nota1 = Nothing, "NULL", "'" & Replace(_Nota1, "'", "''") & "'") & ","
        sSQL &= IIf(_Nota2 = Nothing, "NULL", "'" & Replace(_Nota2, "'", "''") & "'") & ","
        sSQL &= IIf(_IDClienteDestino = Nothing, "NULL", "'" & Replace(_IDClienteDestino, "'", "''") & "'") & ","
        ' A route of 0 becomes NULL; this value closes the VALUES list.
        sSQL &= IIf(_IDRuta = Nothing, "NULL", _IDRuta.ToString) & ")"

        ' With a command supplied, the insert runs inside the caller's transaction; otherwise the
        ' data object executes it on its own.
        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, _Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        ' Errors are not raised here. The outcome is copied into _Err and _ErrorStr for the caller
        ' to check before continuing, for example before adding a link row.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub

    'NOTA: El nombre del parámetro debe ser IDAnden no IDDestino
    '      ya que existe una propiedad IDDestino que hace conflicto 

    Private Sub _AgregaAndenDocto(ByVal IDAnden As Long)
        ' Inserts one link row that ties the given IDAnden to this document. IDDocumentoSalida and
        ' IDBodega are taken from the object's current state, so both must be set before calling.
        Dim oData As Object = TipoDB("strConnSQL")
        '   Crear SQL
        Dim sSQL As String = "INSERT INTO AndenDoctoSalida (IDAnden, IDBodega, IDDocumentoSalida)"
        sSQL &= " VALUES (" & IDAnden.ToString & ", "
        sSQL &= _IDBodega.ToString & "  ,'"
        sSQL &= Replace(IDDocumentoSalida, "'", "''") & "') "

        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, _Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub
    Private Sub _Elimina()
        ' Deletes the header row matched only by IDDocumentoSalida. Link rows in andendoctosalida
        ' are not touched here; _EliminaAndenDocto removes them.
        Dim oData As Object = TipoDB("strConnSQL")
        Dim sSQL As String = "DELETE FROM DocumentoSalida"
        sSQL &= " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, _Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub
    Private Sub _EliminaAndenDocto()
        ' Removes the link rows for this document, limited to the current IDBodega, so links to
        ' the same document under another warehouse remain.
        Dim oData As Object = TipoDB("strConnSQL")
        '   Crear SQL
        Dim sSQL As String = "DELETE FROM andendoctosalida"
        sSQL &= " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        sSQL &= " AND IDBodega = " & IDBodega.ToString

        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, _Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub

    Private Sub _ModificaAndenCargaRemision()
        ' Sets CargaCamion to 'SI' on every andendoctosalida row for this document. Unlike
        ' _EliminaAndenDocto, it does not filter by IDBodega, so rows under all warehouses are
        ' updated.
        Dim oData As Object = TipoDB("strConnSQL")
        '   Crear SQL
        Dim sSQL As String = "Update andendoctosalida set CargaCamion ='SI' "
        sSQL &= " where iddocumentosalida ='" & Replace(IDDocumentoSalida, "'", "''") & "'"

        If _EsTransaccion Then
            oData.EjecutaDB(sSQL, _Comando)
        Else
            oData.EjecutaDB(sSQL)
        End If

        ' As in the other routines, each call overwrites _Err and _ErrorStr, so a caller chaining
        ' several routines must check them after each one.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Sub

End Class
