''' <summary>
''' Holds the working values for an inventory count as one mutable record: user, warehouse and
''' company, count number, product, location, quantities, lot, container and date data, plus form
''' names. Almost every property just stores and returns its backing field. Cantidad,
''' CantidadContada, UnidadXCaja and FactorConversionCantidad instead round to nDECIMALES places
''' both when set and when read. Reinicia clears most fields through those same property setters so
''' the instance can hold new data, but it leaves three fields untouched.
''' </summary>
Public Class DatosInventario_Class
    Private _IDUsuario As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _FormaActual As String
    Private _FormaSiguiente As String
    Private _NombreCompania As String
    Private _NumeroConteo As Integer
    Private _NombreNumeroConteo As String
    Private _IDProducto As String
    Private _NombreProducto As String
    Private _IDUbicacion As Long
    Private _IDTipoUbicacion As Integer
    Private _IDUsoUbicacion As Integer
    Private _NombreUbicacion As String
    Private _Cantidad As Double
    Private _CantidadContada As Double
    Private _EtiquetaConjunto As String
    Private _IDEstadoCalidad As String
    Private _IDTipoContenedor As Integer
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    ''' <summary>
    ''' Typed Double so a fractional number of units per box can be kept; CajaXConjunto below is a
    ''' whole-number Long.
    ''' </summary>
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Long
    ''' <summary>
    ''' Like FechaReanalisis, this starts as Date.MinValue on a new instance; no date check is made
    ''' here.
    ''' </summary>
    Private _FechaCaducidad As Date
    Private _FechaReanalisis As Date
    Private _NumeroEtiquetas As Integer
    Private _NombreBuscar As String
    Private _IDUnidadMedidaSalida As String
    ''' <summary>
    ''' Also rounded on assignment, so a factor with more digits loses precision: with nDECIMALES at
    ''' 2, a value of 0.4536 is stored as 0.45.
    ''' </summary>
    Private _FactorConversionCantidad As Double

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property
    Public Property FormaActual() As String
        Get
            Return _FormaActual
        End Get
        Set(ByVal value As String)
            _FormaActual = value
        End Set
    End Property
    Public Property FormaSiguiente() As String
        Get
            Return _FormaSiguiente
        End Get
        Set(ByVal value As String)
            _FormaSiguiente = value
        End Set
    End Property
    Public Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
        Set(ByVal value As String)
            _NombreCompania = value
        End Set
    End Property
    Public Property NumeroConteo() As Integer
        Get
            Return _NumeroConteo
        End Get
        Set(ByVal value As Integer)
            _NumeroConteo = value
        End Set
    End Property
    Public Property NombreNumeroConteo() As String
        Get
            Return _NombreNumeroConteo
        End Get
        Set(ByVal value As String)
            _NombreNumeroConteo = value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property
    Public Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
        Set(ByVal value As String)
            _NombreProducto = value
        End Set
    End Property
    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal value As Long)
            _IDUbicacion = value
        End Set
    End Property
    Public Property IDTipoUbicacion() As Integer
        Get
            Return _IDTipoUbicacion
        End Get
        Set(ByVal value As Integer)
            _IDTipoUbicacion = value
        End Set
    End Property
    Public Property IDUsoUbicacion() As Integer
        Get
            Return _IDUsoUbicacion
        End Get
        Set(ByVal value As Integer)
            _IDUsoUbicacion = value
        End Set
    End Property
    Public Property NombreUbicacion() As String
        Get
            Return _NombreUbicacion
        End Get
        Set(ByVal value As String)
            _NombreUbicacion = value
        End Set
    End Property
    ''' <summary>
    ''' Math.Round without a MidpointRounding argument rounds halves to the even digit. With
    ''' nDECIMALES at 2, assigning 3.14159 stores 3.14, and assigning 0.125 stores 0.12 rather than
    ''' 0.13.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            ' Rounds again on read with the same digit count, so what callers see matches what the
            ' setter kept.
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Cantidad = Math.Round(value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Uses the same rounding rule as Cantidad, so values compared between the two are at the same
    ''' precision.
    ''' </summary>
    Public Property CantidadContada() As Double
        Get
            Return Math.Round(_CantidadContada, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadContada = Math.Round(value, nDECIMALES)
        End Set
    End Property
    Public Property EtiquetaConjunto() As String
        Get
            Return _EtiquetaConjunto
        End Get
        Set(ByVal value As String)
            _EtiquetaConjunto = value
        End Set
    End Property
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
    End Property
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal value As Integer)
            _IDTipoContenedor = value
        End Set
    End Property
    Public Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal value As String)
            _LoteFabricante = value
        End Set
    End Property
    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal value As String)
            _LoteProveedor = value
        End Set
    End Property
    ''' <summary>
    ''' Rounded like Cantidad; a product of UnidadXCaja and CajaXConjunto computed by a caller
    ''' starts from the rounded value.
    ''' </summary>
    Public Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _UnidadXCaja = Math.Round(value, nDECIMALES)
        End Set
    End Property
    Public Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal value As Long)
            _CajaXConjunto = value
        End Set
    End Property
    Public Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal value As Date)
            _FechaCaducidad = value
        End Set
    End Property
    Public Property FechaReanalisis() As Date
        Get
            Return _FechaReanalisis
        End Get
        Set(ByVal value As Date)
            _FechaReanalisis = value
        End Set
    End Property
    Public Property NumeroEtiquetas() As Integer
        Get
            Return _NumeroEtiquetas
        End Get
        Set(ByVal value As Integer)
            _NumeroEtiquetas = value
        End Set
    End Property
    Public Property NombreBuscar() As String
        Get
            Return _NombreBuscar
        End Get
        Set(ByVal value As String)
            _NombreBuscar = value
        End Set
    End Property
    Public Property IDUnidadMedidaSalida() As String
        Get
            Return _IDUnidadMedidaSalida
        End Get
        Set(ByVal value As String)
            _IDUnidadMedidaSalida = value
        End Set
    End Property
    ''' <summary>
    ''' Shares the two-sided rounding of the quantity properties, so a conversion result computed
    ''' from this factor uses the rounded factor, not the assigned one.
    ''' </summary>
    Public Property FactorConversionCantidad() As Double
        Get
            Return Math.Round(_FactorConversionCantidad, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _FactorConversionCantidad = Math.Round(value, nDECIMALES)
        End Set
    End Property


    ''' <summary>
    ''' Assigning Nothing to a value-typed property stores its default. Numbers become 0 and dates
    ''' become Date.MinValue; only the String fields become null. NumeroEtiquetas, NombreBuscar
    ''' and FactorConversionCantidad are not listed here and keep their values after a
    ''' reset.
    ''' </summary>
    Private Sub _Reinicia()
        ' Assigns through the properties rather than the fields, so the rounding setters run;
        ' Math.Round of 0 gives 0, and the numeric fields end at 0.
        IDUsuario = Nothing
        IDBodega = Nothing
        IDCompania = Nothing
        FormaActual = Nothing
        FormaSiguiente = Nothing
        NombreCompania = Nothing
        NumeroConteo = Nothing
        NombreNumeroConteo = Nothing
        IDProducto = Nothing
        NombreProducto = Nothing
        IDUbicacion = Nothing
        IDTipoUbicacion = Nothing
        IDUsoUbicacion = Nothing
        NombreUbicacion = Nothing
        ' Passes Nothing through the rounding setter, which leaves the stored quantity at 0.
        Cantidad = Nothing
        CantidadContada = Nothing
        EtiquetaConjunto = Nothing
        IDEstadoCalidad = Nothing
        IDTipoContenedor = Nothing
        LoteFabricante = Nothing
        LoteProveedor = Nothing
        UnidadXCaja = Nothing
        CajaXConjunto = Nothing
        ' Because a new instance also starts with these defaults, a reset returns the listed
        ' fields to the same state as a fresh object.
        FechaCaducidad = Nothing
        FechaReanalisis = Nothing
        IDUnidadMedidaSalida = Nothing
    End Sub

    ''' <summary>
    ''' The only public way to clear the record; it delegates to the private _Reinicia and does
    ''' nothing else. Values from the previous use stay in NumeroEtiquetas, NombreBuscar and
    ''' FactorConversionCantidad, so a caller reusing the instance must set those three itself.
    ''' </summary>
    Public Sub Reinicia()
        Call _Reinicia()
    End Sub
End Class
