Imports Xunit

' The site's web services as the outside systems call them (SOAP over ServicioPrueba): each test makes
' its own rows (ids starting W1, numbers 2100-2199), calls the operation and checks what it answers and
' the rows it leaves.
Public Class ServiciosTests
    Inherits PruebaEnSitio

    Private Const Interfaz As String = "WebServices/Interfaz.asmx"

    ' The outbound document W1DS01 of warehouse 1 / company 1 with its line 1 (product W1P01, 12 units)
    ' as the host sends it.
    Private Const DocumentoSalida As String = "<miListaDocumentoSalida><DocumentoSalidaImport_Class><IDDocumentoSalida>W1DS01</IDDocumentoSalida>" &
        "<IDBodega>1</IDBodega><IDCompania>1</IDCompania><IDTipoSalida>1</IDTipoSalida><IDDestino>W1DES01</IDDestino>" &
        "<DocumentoReferencia>PED-W101</DocumentoReferencia><FechaDocumento>2024-03-05T00:00:00</FechaDocumento><FechaInicio>2024-03-05T00:00:00</FechaInicio>" &
        "<DetalleSalidaImportacion><DetalleSalidaImport_Class><IDDocumentoSalida>W1DS01</IDDocumentoSalida><IDDetalleSalida>1</IDDetalleSalida>" &
        "<IDProducto>W1P01</IDProducto><IDEstadoCalidad>A</IDEstadoCalidad><CantidadRequerida>12</CantidadRequerida></DetalleSalidaImport_Class>" &
        "</DetalleSalidaImportacion></DocumentoSalidaImport_Class></miListaDocumentoSalida>"

    Private Const LimpiaSalida As String = "Delete From DocumentoSalida Where IDDocumentoSalida Like 'W1%'; Delete From DetalleSalida Where IDDocumentoSalida Like 'W1%'"

    Private Shared Function Resultado(ByVal Metodo As String, ByVal Respuesta As String) As String
        Dim M As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Respuesta, "<" & Metodo & "Result>(.*?)</" & Metodo & "Result>", Text.RegularExpressions.RegexOptions.Singleline)
        Assert.True(M.Success, Respuesta)
        Return M.Groups(1).Value
    End Function

    ' Interfaz.asmx AgregaDocumentoSalidaImportacion, EliminaDocumentoSalidaImportacion: the host's
    ' outbound document is added with its line, then removed by its key.
    <Fact>
    Public Sub InterfazAgregaYEliminaDocumentoDeSalida()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(LimpiaSalida)
        Try
            Assert.Equal("1", Resultado("AgregaDocumentoSalidaImportacion", ServicioPrueba.Llama(Interfaz, "AgregaDocumentoSalidaImportacion", DocumentoSalida)))
            Assert.Equal("1 1 W1DES01 PED-W101", DB.ObtienePrimerDato("Select Concat(IDBodega, ' ', IDTipoSalida, ' ', IDDestino, ' ', DocumentoReferencia) From DocumentoSalida Where IDDocumentoSalida = 'W1DS01' And IDCompania = 1"))
            Assert.Equal("W1P01 A 12", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', IDEstadoCalidad, ' ', CantidadRequerida) From DetalleSalida Where IDDocumentoSalida = 'W1DS01' And IDDetalleSalida = 1"))
            Assert.Equal("1", Resultado("EliminaDocumentoSalidaImportacion", ServicioPrueba.Llama(Interfaz, "EliminaDocumentoSalidaImportacion", DocumentoSalida)))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoSalida Where IDDocumentoSalida = 'W1DS01'"))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleSalida Where IDDocumentoSalida = 'W1DS01'"))
        Finally
            DB.EjecutaQuery(LimpiaSalida)
        End Try
    End Sub

    ' A document sent twice is refused as existing (one line kept), and removing a document the
    ' program does not hold answers that it does not exist.
    <Fact>
    Public Sub DocumentoDeSalidaRepetidoOInexistente()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(LimpiaSalida)
        Try
            Assert.Equal("2 : No Existe", Resultado("EliminaDocumentoSalidaImportacion", ServicioPrueba.Llama(Interfaz, "EliminaDocumentoSalidaImportacion", DocumentoSalida)))
            Assert.Equal("1", Resultado("AgregaDocumentoSalidaImportacion", ServicioPrueba.Llama(Interfaz, "AgregaDocumentoSalidaImportacion", DocumentoSalida)))
            Assert.Equal("2 : Ya Existe", Resultado("AgregaDocumentoSalidaImportacion", ServicioPrueba.Llama(Interfaz, "AgregaDocumentoSalidaImportacion", DocumentoSalida)))
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleSalida Where IDDocumentoSalida = 'W1DS01'"))
        Finally
            DB.EjecutaQuery(LimpiaSalida)
            Dim Bitacora As New DBNew_Class
            Bitacora.TipoDB = "strConnInterfaz"
            Bitacora.EjecutaQuery("Delete From BitacoraWebService Where Mensaje Like '%W1DS01%'")
        End Try
    End Sub

    ' In a list of two outbound documents whose first has a line sent twice, the first is
    ' removed without leaving its later lines and the answer reports its failure, not the second's
    ' success.
    <Fact>
    Public Sub DocumentoDeSalidaConLineaFallidaSeReportaYNoDejaLineas()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From DocumentoSalida Where IDDocumentoSalida Like 'J2DS%'; Delete From DetalleSalida Where IDDocumentoSalida Like 'J2DS%'"
        DB.EjecutaQuery(Limpia)
        Dim Linea As Func(Of String, Integer, String) = Function(Clave, Numero) "<DetalleSalidaImport_Class><IDDocumentoSalida>" & Clave & "</IDDocumentoSalida>" &
            "<IDDetalleSalida>" & Numero & "</IDDetalleSalida><IDProducto>J2P01</IDProducto><IDEstadoCalidad>A</IDEstadoCalidad><CantidadRequerida>5</CantidadRequerida></DetalleSalidaImport_Class>"
        Dim Documento As Func(Of String, String, String) = Function(Clave, Lineas) "<DocumentoSalidaImport_Class><IDDocumentoSalida>" & Clave & "</IDDocumentoSalida>" &
            "<IDBodega>1</IDBodega><IDCompania>1</IDCompania><IDTipoSalida>1</IDTipoSalida><IDDestino>J2DES01</IDDestino><FechaDocumento>2024-03-05T00:00:00</FechaDocumento>" &
            "<FechaInicio>2024-03-05T00:00:00</FechaInicio><DetalleSalidaImportacion>" & Lineas & "</DetalleSalidaImportacion></DocumentoSalidaImport_Class>"
        Try
            Dim Respuesta As String = Resultado("AgregaDocumentoSalidaImportacion", ServicioPrueba.Llama(Interfaz, "AgregaDocumentoSalidaImportacion",
                "<miListaDocumentoSalida>" & Documento("J2DS01", Linea("J2DS01", 1) & Linea("J2DS01", 1) & Linea("J2DS01", 2)) & Documento("J2DS02", Linea("J2DS02", 1)) & "</miListaDocumentoSalida>"))
            Assert.StartsWith("3 : ", Respuesta)
            Assert.Equal("0 0", DB.ObtienePrimerDato("Select Concat((Select Count(*) From DocumentoSalida Where IDDocumentoSalida = 'J2DS01'), ' ', (Select Count(*) From DetalleSalida Where IDDocumentoSalida = 'J2DS01'))"))
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleSalida Where IDDocumentoSalida = 'J2DS02'"))
        Finally
            DB.EjecutaQuery(Limpia)
            Dim Bitacora As New DBNew_Class
            Bitacora.TipoDB = "strConnInterfaz"
            Bitacora.EjecutaQuery("Delete From BitacoraWebService Where Mensaje Like '%J2DS0%'")
        End Try
    End Sub

    ' Interfaz.asmx RegresaIDDocumentoSalida: the next outbound document number of the warehouse's
    ' sequence (prefix, today's date, number) on the day the sequence started; on a later day, also
    ' the same day of the month a year later, the sequence starts again from its first value.
    <Fact>
    Public Sub InterfazRegresaElSiguienteDocumentoDeSalida()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From SecuenciaDocumentoSalida Where IDBodega = 2100; " & DatosMovimiento.BorraBodega(2100, "W1", Nothing)
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(DatosMovimiento.Bodega(2100, "W1", Nothing) &
                " Insert Into SecuenciaDocumentoSalida (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial)" &
                " Values (2100, 1, 2100, 41, '" & Today.ToString("yyyy-MM-dd") & "', 'W', 7)")
            Dim Cuerpo As String = "<IDBodega>2100</IDBodega><IDCompania>1</IDCompania>"
            Assert.Equal("W" & Today.ToString("yyyyMMdd") & "000042", Resultado("RegresaIDDocumentoSalida", ServicioPrueba.Llama(Interfaz, "RegresaIDDocumentoSalida", Cuerpo)))
            Assert.Equal("42", DB.ObtienePrimerDato("Select Secuencia From SecuenciaDocumentoSalida Where IDBodega = 2100"))
            DB.EjecutaQuery("Update SecuenciaDocumentoSalida Set FechaInicioSecuencia = '" & Today.AddDays(-1).ToString("yyyy-MM-dd") & "' Where IDBodega = 2100")
            Assert.Equal("W" & Today.ToString("yyyyMMdd") & "000007", Resultado("RegresaIDDocumentoSalida", ServicioPrueba.Llama(Interfaz, "RegresaIDDocumentoSalida", Cuerpo)))
            Assert.Equal("7 " & Today.ToString("yyyy-MM-dd"), DB.ObtienePrimerDato("Select Concat(Secuencia, ' ', Date(FechaInicioSecuencia)) From SecuenciaDocumentoSalida Where IDBodega = 2100"))
            DB.EjecutaQuery("Update SecuenciaDocumentoSalida Set FechaInicioSecuencia = '" & Today.AddYears(-1).ToString("yyyy-MM-dd") & "' Where IDBodega = 2100")
            Assert.Equal("W" & Today.ToString("yyyyMMdd") & "000007", Resultado("RegresaIDDocumentoSalida", ServicioPrueba.Llama(Interfaz, "RegresaIDDocumentoSalida", Cuerpo)))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' A catalogue row sent by Metodo (Envio(Afectacion, Nombre) gives the request), read back by Tabla
    ' ("Producto Where ...") and removed by Limpia: added (A), changed (C) and removed (X).
    Private Shared Sub AgregaCambiaYElimina(ByVal Metodo As String, ByVal Envio As Func(Of String, String, String), ByVal Tabla As String, ByVal Limpia As String)
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        Try
            Assert.Equal("1", Resultado(Metodo, ServicioPrueba.Llama(Interfaz, Metodo, Envio("A", "Alta W1"))))
            Assert.Equal("Alta W1", DB.ObtienePrimerDato("Select Nombre From " & Tabla))
            Assert.Equal("1", Resultado(Metodo, ServicioPrueba.Llama(Interfaz, Metodo, Envio("C", "Cambio W1"))))
            Assert.Equal("Cambio W1", DB.ObtienePrimerDato("Select Nombre From " & Tabla))
            Assert.Equal("0", Resultado(Metodo, ServicioPrueba.Llama(Interfaz, Metodo, Envio("X", "Cambio W1"))))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From " & Tabla))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The same row: a change before it exists answers that it does not exist (nothing added); once
    ' added, adding it again answers code 2 and leaves it unchanged. Clave names it in the call log.
    Private Shared Sub RepetidoOInexistente(ByVal Metodo As String, ByVal Envio As Func(Of String, String, String), ByVal Tabla As String, ByVal Limpia As String, ByVal Clave As String)
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        Try
            Assert.Equal("2 : No Existe", Resultado(Metodo, ServicioPrueba.Llama(Interfaz, Metodo, Envio("C", "Cambio W1"))))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From " & Tabla))
            Assert.Equal("1", Resultado(Metodo, ServicioPrueba.Llama(Interfaz, Metodo, Envio("A", "Alta W1"))))
            Assert.StartsWith("2 : ", Resultado(Metodo, ServicioPrueba.Llama(Interfaz, Metodo, Envio("A", "Cambio W1"))))
            Assert.Equal("Alta W1", DB.ObtienePrimerDato("Select Nombre From " & Tabla))
        Finally
            DB.EjecutaQuery(Limpia)
            Dim Bitacora As New DBNew_Class
            Bitacora.TipoDB = "strConnInterfaz"
            Bitacora.EjecutaQuery("Delete From BitacoraWebService Where Mensaje Like '%" & Clave & "%'")
        End Try
    End Sub

    ' The product W1P02 of company 1 as the host sends it, with the change asked (A, C, X).
    Private Shared Function Producto(ByVal Afectacion As String, ByVal Nombre As String) As String
        Return "<miListaProducto><ProductoImportacion_ClassWS><IDCompania>1</IDCompania><IDProducto>W1P02</IDProducto><IDTipoProducto>1</IDTipoProducto>" &
            "<IDLineaVenta>1</IDLineaVenta><IDDefinicionAlmacenaje>1</IDDefinicionAlmacenaje><IDCaducidad>1</IDCaducidad><IDUnidadCubicacion>1</IDUnidadCubicacion>" &
            "<Nombre>" & Nombre & "</Nombre><SeEmpaca>NO</SeEmpaca><Etiqueta>NO</Etiqueta><IDTipoAfectacion>" & Afectacion & "</IDTipoAfectacion>" &
            "</ProductoImportacion_ClassWS></miListaProducto>"
    End Function

    Private Const TablaProducto As String = "Producto Where IDCompania = 1 And IDProducto = 'W1P02'"

    ' Interfaz.asmx AgregaProductoImportacion: the host's product is added (A), changed (C) and
    ' removed (X) in the company's catalogue.
    <Fact>
    Public Sub InterfazImportaProducto()
        If EnOtroDominio() Then Return
        AgregaCambiaYElimina("AgregaProductoImportacion", AddressOf Producto, TablaProducto, "Delete From " & TablaProducto)
    End Sub

    ' A product the company has is not added again, and a change to one it lacks is refused.
    <Fact>
    Public Sub ProductoImportadoRepetidoOInexistente()
        If EnOtroDominio() Then Return
        RepetidoOInexistente("AgregaProductoImportacion", AddressOf Producto, TablaProducto, "Delete From " & TablaProducto, "W1P02")
    End Sub

    ' In a list of two products whose first is a change to a product the company lacks, the
    ' answer reports that refusal, not the second product's success.
    <Fact>
    Public Sub ProductosImportadosReportanLaPrimeraFalla()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Producto Where IDCompania = 1 And IDProducto In ('J2P01', 'J2P02')"
        Dim Uno As Func(Of String, String, String) = Function(Clave, Afectacion) "<ProductoImportacion_ClassWS><IDCompania>1</IDCompania><IDProducto>" & Clave & "</IDProducto><IDTipoProducto>1</IDTipoProducto>" &
            "<IDLineaVenta>1</IDLineaVenta><IDDefinicionAlmacenaje>1</IDDefinicionAlmacenaje><IDCaducidad>1</IDCaducidad><IDUnidadCubicacion>1</IDUnidadCubicacion>" &
            "<Nombre>Producto J2</Nombre><SeEmpaca>NO</SeEmpaca><Etiqueta>NO</Etiqueta><IDTipoAfectacion>" & Afectacion & "</IDTipoAfectacion></ProductoImportacion_ClassWS>"
        DB.EjecutaQuery(Limpia)
        Try
            Assert.Equal("2 : No Existe", Resultado("AgregaProductoImportacion", ServicioPrueba.Llama(Interfaz, "AgregaProductoImportacion",
                "<miListaProducto>" & Uno("J2P01", "C") & Uno("J2P02", "A") & "</miListaProducto>")))
            Assert.Equal("0 1", DB.ObtienePrimerDato("Select Concat((Select Count(*) From Producto Where IDCompania = 1 And IDProducto = 'J2P01'), ' ', (Select Count(*) From Producto Where IDCompania = 1 And IDProducto = 'J2P02'))"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The customer destination W1DES02 of company 1 as the host sends it, with the change asked.
    Private Shared Function Destino(ByVal Afectacion As String, ByVal Nombre As String) As String
        Return "<miListaDestino><DestinoImportacion_ClassWS><IDCompania>1</IDCompania><IDDestino>W1DES02</IDDestino><IDTipoDestino>1</IDTipoDestino>" &
            "<IDPrioridad>1</IDPrioridad><IDZona>1</IDZona><Nombre>" & Nombre & "</Nombre><RazonSocial>" & Nombre & " SA</RazonSocial><RFC>TNO920101AB1</RFC>" &
            "<IDTipoAfectacion>" & Afectacion & "</IDTipoAfectacion></DestinoImportacion_ClassWS></miListaDestino>"
    End Function

    Private Const TablaDestino As String = "Destino Where IDCompania = 1 And IDDestino = 'W1DES02'"

    ' Interfaz.asmx AgregaDestinoImportacion: the host's destination is added (A), changed (C) and
    ' removed (X).
    <Fact>
    Public Sub InterfazImportaDestino()
        If EnOtroDominio() Then Return
        AgregaCambiaYElimina("AgregaDestinoImportacion", AddressOf Destino, TablaDestino, "Delete From Destino Where IDDestino = 'W1DES02'")
    End Sub

    ' A destination already held is not added again, and a change to one not held is refused.
    <Fact>
    Public Sub DestinoImportadoRepetidoOInexistente()
        If EnOtroDominio() Then Return
        RepetidoOInexistente("AgregaDestinoImportacion", AddressOf Destino, TablaDestino, "Delete From Destino Where IDDestino = 'W1DES02'", "W1DES02")
    End Sub
    ' Removing one destination (X) leaves the company's other destinations in place.
    <Fact>
    Public Sub DestinoImportadoEliminaSoloElSuyo()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Destino Where IDDestino In ('Y4DES2701', 'Y4DES2702')"
        DB.EjecutaQuery(Limpia & "; Insert Into Destino (IDDestino, IDTipoDestino, IDPrioridad, IDZona, IDCompania, Nombre)" &
            " Values ('Y4DES2701', 1, 1, 1, 1, 'Y4 uno'), ('Y4DES2702', 1, 1, 1, 1, 'Y4 dos')")
        Try
            Assert.Equal("0", Resultado("AgregaDestinoImportacion", ServicioPrueba.Llama(Interfaz, "AgregaDestinoImportacion",
                "<miListaDestino><DestinoImportacion_ClassWS><IDCompania>1</IDCompania><IDDestino>Y4DES2701</IDDestino>" &
                "<IDTipoAfectacion>X</IDTipoAfectacion></DestinoImportacion_ClassWS></miListaDestino>")))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Destino Where IDDestino = 'Y4DES2701'"))
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From Destino Where IDDestino = 'Y4DES2702'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Removing one product (X) leaves the company's other products in place.
    <Fact>
    Public Sub ProductoImportadoEliminaSoloElSuyo()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Producto Where IDProducto In ('J3P2801', 'J3P2802')"
        DB.EjecutaQuery(Limpia & "; Insert Into Producto (IDCompania, IDProducto, Nombre)" &
            " Values (1, 'J3P2801', 'J3 uno'), (1, 'J3P2802', 'J3 dos')")
        Try
            Assert.Equal("0", Resultado("AgregaProductoImportacion", ServicioPrueba.Llama(Interfaz, "AgregaProductoImportacion",
                "<miListaProducto><ProductoImportacion_ClassWS><IDCompania>1</IDCompania><IDProducto>J3P2801</IDProducto>" &
                "<IDTipoAfectacion>X</IDTipoAfectacion></ProductoImportacion_ClassWS></miListaProducto>")))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Producto Where IDProducto = 'J3P2801'"))
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From Producto Where IDProducto = 'J3P2802'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Calls IngresoWMS.asmx VerificacionAutomaticaPorConjunto for the pallet as user W1ADMIN.
    Private Shared Function Verifica(ByVal IDConjunto As String) As String
        Return ServicioPrueba.Llama("WebServices/IngresoWMS.asmx", "VerificacionAutomaticaPorConjunto", "<_IDConjunto>" & IDConjunto & "</_IDConjunto><_IDUsuario>W1ADMIN</_IDUsuario>")
    End Function

    ' IngresoWMS.asmx: the site serves the service's description, and VerificacionAutomaticaPorConjunto
    ' verifies the received pallet W1CJ1 waiting at its dock: its verification task gives way to put-away.
    <Fact>
    Public Sub IngresoWMSVerificaElPalletRecibido()
        If EnOtroDominio() Then Return
        Assert.Contains("<wsdl:operation name=""VerificacionAutomaticaPorConjunto"">", ServicioPrueba.Descripcion("WebServices/IngresoWMS.asmx"))
        Dim DB As DBNew_Class = RecepcionPrueba.CreaRecepcion("W1", "21")
        Try
            DB.EjecutaQuery(RecepcionPrueba.Criterio("W1") & DatosPrueba.PalletPorVerificar("W1", 2100))
            Assert.Contains("<Err>false</Err>", Verifica("W1CJ1"))
            Assert.Equal("2 4", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDEstadoTarea) From ConjuntoTarea Where IDConjunto = 'W1CJ1'"))
        Finally
            DB.EjecutaQuery(RecepcionPrueba.LimpiaRecepcion("W1", "21"))
        End Try
    End Sub

    ' A pallet the program does not hold, and one whose product lacks its picking criteria, are
    ' answered with the error and the pallet stays waiting for verification.
    <Fact>
    Public Sub IngresoWMSNoVerificaSinPalletOCriterio()
        If EnOtroDominio() Then Return
        Dim DB As DBNew_Class = RecepcionPrueba.CreaRecepcion("W1", "21")
        Try
            DB.EjecutaQuery(DatosPrueba.PalletPorVerificar("W1", 2100))
            Assert.Contains("<Err>true</Err><ErrorStr>Falta información en la entidad Conjunto para el IDConjunto W1CJ9</ErrorStr>", Verifica("W1CJ9"))
            Assert.Contains("<ErrorStr>Falta información en la entidad CriterioSurtido para el IDCompania,IDProducto 1,W1P1</ErrorStr>", Verifica("W1CJ1"))
            Assert.Equal("1 4", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDEstadoTarea) From ConjuntoTarea Where IDConjunto = 'W1CJ1'"))
        Finally
            DB.EjecutaQuery(RecepcionPrueba.LimpiaRecepcion("W1", "21"))
        End Try
    End Sub
End Class
