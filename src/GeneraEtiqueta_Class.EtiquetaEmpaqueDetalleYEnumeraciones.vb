' Builds and prints packing-detail labels. EtiquetaEmpaqueDetalle clears the shared error state,
' records the label type and ID, then fills CadenaEtiqueta through _DetalleEtiquetaDetalle.
' ImprimeEtiquetaEmpaqueDetalle sets the user and master label before calling
' _ArchivoEtiquetaEmpaqueDetalle with that string. The enumerations give the numeric codes these
' steps pass along.
Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

    'funcion publica que controla el flujo para la impresion de la etiqueta
    Public Function EtiquetaEmpaqueDetalle(ByRef CadenaEtiqueta As String, ByVal EtiquetaMaestra As String, ByVal contador As Integer, ByVal IdEtiqueta As Integer) As Boolean
        ' Clear the error fields first so a failure left over from an earlier label on the same
        ' instance cannot make this call fail.
        EtiquetaEmpaqueDetalle = False
        _Err = False
        _ErrorStr = Nothing
        _TipoDatos = TipoEtiqueta.EmpaqueDetalle
        _IDEtiqueta = IdEtiqueta
        ' CadenaEtiqueta is passed ByRef all the way through, so the caller gets back the label
        ' text this step builds.
        _DetalleEtiquetaDetalle(CadenaEtiqueta, EtiquetaMaestra, contador)
        If Not Err Then EtiquetaEmpaqueDetalle = True
    End Function

    Public Sub ImprimeEtiquetaEmpaqueDetalle(ByVal CadenaEtiqueta As String, ByVal Usuario As String, ByVal Etiqueta As String)
        IDUsuario = Usuario
        EtiquetaMaestra = Etiqueta
        ' Ninguna is passed as the print level, so no grouping level is applied to this label.
        _ArchivoEtiquetaEmpaqueDetalle(CadenaEtiqueta, TipoEtiqueta.EmpaqueDetalle, NivelImpresionEtiqueta.Ninguna)
    End Sub

    ''' <summary>
    ''' Values are explicit and the sequences skip numbers (TipoEtiqueta jumps from 9 to 12,
    ''' TipoTarea from 3 to 13), so give any new member its own number rather than relying on
    ''' declaration order.
    ''' </summary>
    Private Enum NivelImpresionEtiqueta
        Ninguna = 1
        Conjunto = 2
        Cajas = 3
        Piezas = 4
        ConjuntoCajas = 5
        ConjuntoPiezas = 6
        ConjuntoCajasPiezas = 7
    End Enum

    Public Enum TipoEtiqueta
        Inventario = 1
        Ingreso = 2
        Empaque = 3
        CargaCamion = 4
        Ubicacion = 5
        Producto = 6
        Contenedor = 7
        Conjunto = 8
        Salida = 9
        EmpaqueDetalle = 12
    End Enum

    Private Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
        PorPreverificarConjunto = 13
    End Enum

    Private Enum TipoTransaccion
        CreaConjunto = 1
        VerificaConjunto = 2
        AsignaUbicacion = 3
        ConfirmaUbicacion = 4
        CreaConjuntoPorIngresoDeProductoAUnaUbicacion = 21
    End Enum

End Class
