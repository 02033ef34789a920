Imports System.Configuration
Imports System.IO
Imports Xunit

' InterfazEasyWMS.asmx as the automated warehouse (EasyWMS) calls it: its confirmation files dropped in
' strRutaArchivosWebS, the pallets and outbound lines of the shipment fixture (DatosSalida.Embarque,
' ids starting W3, numbers 2300-2301) and the interface database's web-service log.
Public Class EasyWMSEntradaTests
    Inherits PruebaEnSitio

    Private Const Servicio As String = "WebServices/InterfazEasyWMS.asmx"
    Private Const Espacio As String = "http://microsoft.com/webservices/"
    Private Shared ReadOnly Ruta As String = ConfigurationSettings.AppSettings("strRutaArchivosWebS")

    ' Where a pallet of the fixture may go: its receipt W3DI complete (supplier W3O, receipt type 2300)
    ' and the storage range of product W3P's storage definition over aisle AN of nave 2300 (location 2300).
    Private Const Destino As String = "; Insert Into Origen (IDOrigen, IDCompania, Nombre, RazonSocial) Values ('W3O', 1, 'Proveedor W3', 'Proveedor W3');" &
        " Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (2300, 'Ingreso W3');" &
        " Update DocumentoIngreso Set IDTipoIngreso = 2300, IDProcedencia = 2, IDOrigen = 'W3O', IDCondicionIngreso = 1 Where IDDocumentoIngreso = 'W3DI';" &
        " Insert Into ConfiguracionUbicacion (IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad)" &
        " Values (1, 1, 2300, 1, 1, 'A', 1, 1, 1), (1, 1, 2300, 1, 2, 'A', 1, 1, 1);" &
        " Insert Into RangoDefinicionAlmacenaje (IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
        " Values (1, 1, 2300, 'A', 2300, 1, 1, 'AN', 1, 1, 9, 1, 9, 1);" &
        " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
        " Values (1, 1, 1, 1, 'W3P', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO')"
    Private Const QuitaDestino As String = "Delete From Origen Where IDOrigen = 'W3O'; Delete From TipoIngreso Where IDTipoIngreso = 2300;" &
        " Delete From ConfiguracionUbicacion Where IDBodega = 1 And IDTipoIngreso = 2300; Delete From RangoDefinicionAlmacenaje Where IDBodega = 1 And IDDefinicionAlmacenaje = 2300;" &
        " Delete From CriterioAlmacenaje Where IDBodega = 1 And IDProducto = 'W3P'"

    Private Shared Function Llama(ByVal Metodo As String, ByVal Cuerpo As String) As String
        Return ServicioPrueba.Llama(Servicio, Metodo, Cuerpo, Espacio)
    End Function

    ' Runs Prueba with the file Archivo (text Texto) in EasyWMS's folder, removed after.
    Private Shared Sub ConArchivo(ByVal Archivo As String, ByVal Texto As String, ByVal Prueba As Action)
        File.WriteAllText(Ruta & Archivo, Texto)
        Try
            Prueba()
        Finally
            File.Delete(Ruta & Archivo) : File.Delete(Ruta & "Procesados/" & Archivo)
        End Try
    End Sub

    ' Runs Prueba on the shipment fixture W3 (document W3DS, pallet W3C1 at location 2301 of warehouse 1)
    ' with the rows of Mas; the fixture's rows, those Quita deletes and the log entries naming W3 or
    ' pallet P2300 are removed before and after.
    Private Shared Sub ConEmbarque(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        Dim Bitacora As New DBNew_Class
        Bitacora.TipoDB = "strConnInterfaz"
        Dim Limpia As String = Quita & ";" & DatosSalida.BorraEmbarque("W3", 2300, "W3USR")
        Dim LimpiaBitacora As String = "Delete From BitacoraWebService Where Mensaje Like 'W3%' Or Mensaje Like 'El conjunto W3%' Or Mensaje Like 'El conjunto P2300%'"
        DB.EjecutaQuery(Limpia) : Bitacora.EjecutaQuery(LimpiaBitacora)
        Try
            DB.EjecutaQuery(DatosSalida.Embarque("W3", 2300, "W3USR") & Mas)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia) : Bitacora.EjecutaQuery(LimpiaBitacora)
        End Try
    End Sub

    Private Shared Function Bitacora(ByVal Condicion As String) As String
        Dim DB As New DBNew_Class
        DB.TipoDB = "strConnInterfaz"
        Return DB.ObtienePrimerDato("Select Concat(IDTipoInterfaz, ' ', Mensaje) From BitacoraWebService Where " & Condicion)
    End Function

    ' ValidaSCode: the outbound document EasyWMS names exists.
    <Fact>
    Public Sub ValidaSCodeReconoceElDocumentoDeSalida()
        If EnOtroDominio() Then Return
        ConEmbarque("", "", Sub(DB)
                                Assert.Contains("<ValidaSCodeResult>true</ValidaSCodeResult>", Llama("ValidaSCode", "<_SCode>W3DS</_SCode>"))
                            End Sub)
    End Sub

    ' ValidaSCode: an outbound document that doesn't exist.
    <Fact>
    Public Sub ValidaSCodeRechazaUnDocumentoDesconocido()
        If EnOtroDominio() Then Return
        Assert.Contains("<ValidaSCodeResult>false</ValidaSCodeResult>", Llama("ValidaSCode", "<_SCode>W3NODS</_SCode>"))
    End Sub

    ' RegresaIDConjunoCSO: a return confirmation (CSO) gives its pallet (SSCC 00002300 is pallet
    ' P2300) and its order code.
    <Fact>
    Public Sub RegresaIDConjunoCSODaElPalletYElDocumento()
        If EnOtroDominio() Then Return
        ConArchivo("CSOW32301.txt", "CSO       " & "W3DS".PadRight(824) & "00002300".PadRight(50),
                   Sub()
                       Dim Respuesta As String = Llama("RegresaIDConjunoCSO", "<_Mensaje>CSOW32301.txt</_Mensaje><_Scode />")
                       Assert.Contains("<RegresaIDConjunoCSOResult>P2300</RegresaIDConjunoCSOResult>", Respuesta)
                       Assert.Contains("<_Scode>W3DS</_Scode>", Respuesta)
                   End Sub)
    End Sub

    ' RegresaIDConjunoCSO: a file shorter than the pallet's field is refused with a fault.
    <Fact>
    Public Sub RegresaIDConjunoCSORechazaUnArchivoCorto()
        If EnOtroDominio() Then Return
        ConArchivo("CSOW32302.txt", "CSO       W3DS",
                   Sub()
                       Dim Respuesta As String = Llama("RegresaIDConjunoCSO", "<_Mensaje>CSOW32302.txt</_Mensaje><_Scode />")
                       Assert.Contains("faultstring", Respuesta)
                       Assert.DoesNotContain("RegresaIDConjunoCSOResult", Respuesta)
                   End Sub)
    End Sub

    ' RegresaIDConjunoCCO, ValidaStatusCCO: a container confirmation (CCO) gives its pallet, and
    ' its status IN_WAREHOUSE is valid.
    <Fact>
    Public Sub RegresaIDConjunoCCODaElPalletEnAlmacen()
        If EnOtroDominio() Then Return
        ConArchivo("CCOW32303.txt", "CCO       " & "00002300".PadRight(50) & "IN_WAREHOUSE".PadRight(30),
                   Sub()
                       Assert.Contains("<RegresaIDConjunoCCOResult>P2300</RegresaIDConjunoCCOResult>", Llama("RegresaIDConjunoCCO", "<_Mensaje>CCOW32303.txt</_Mensaje>"))
                       Dim Respuesta As String = Llama("ValidaStatusCCO", "<_NombreDocumento>CCOW32303.txt</_NombreDocumento>")
                       Assert.Contains("<ValidaStatusCCOResult>true</ValidaStatusCCOResult>", Respuesta)
                       Assert.Contains("<_NombreDocumento>CCOW32303.txt</_NombreDocumento>", Respuesta)
                   End Sub)
    End Sub

    ' ValidaStatusCCO: any other status (the comparison heeds case) isn't valid.
    <Fact>
    Public Sub ValidaStatusCCORechazaOtroEstado()
        If EnOtroDominio() Then Return
        ConArchivo("CCOW32304.txt", "CCO       " & "00002300".PadRight(50) & "in_warehouse".PadRight(30),
                   Sub()
                       Assert.Contains("<ValidaStatusCCOResult>false</ValidaStatusCCOResult>", Llama("ValidaStatusCCO", "<_NombreDocumento>CCOW32304.txt</_NombreDocumento>"))
                   End Sub)
    End Sub

    ' RegresaIDConjunoCCO: a name with a folder part is refused (the files are read only from
    ' EasyWMS's folder).
    <Fact>
    Public Sub RegresaIDConjunoCCORechazaUnaRuta()
        If EnOtroDominio() Then Return
        Dim Respuesta As String = Llama("RegresaIDConjunoCCO", "<_Mensaje>../CCOW32305.txt</_Mensaje>")
        Assert.Contains("Nombre de archivo no valido", Respuesta)
        Assert.DoesNotContain("RegresaIDConjunoCCOResult", Respuesta)
    End Sub

    ' GeneraTraspaso: EasyWMS moves pallet W3C1 to location 2300 of warehouse 1.
    <Fact>
    Public Sub GeneraTraspasoMueveElPallet()
        If EnOtroDominio() Then Return
        ConEmbarque(Destino, QuitaDestino, Sub(DB)
                                Assert.Contains("<GeneraTraspasoResult>1</GeneraTraspasoResult>",
                                                Llama("GeneraTraspaso", "<sIDConjunto>W3C1</sIDConjunto><sIDBodega>1</sIDBodega><sIDUbicacion>2300</sIDUbicacion>"))
                                Assert.Equal("2300", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'W3C1'"))
                            End Sub)
    End Sub

    ' GeneraTraspaso: an unknown pallet isn't moved: answer 3 and the failure in the log.
    <Fact>
    Public Sub GeneraTraspasoRegistraElPalletDesconocido()
        If EnOtroDominio() Then Return
        ConEmbarque("", "", Sub(DB)
                                Assert.Contains("<GeneraTraspasoResult>3</GeneraTraspasoResult>",
                                                Llama("GeneraTraspaso", "<sIDConjunto>W3NOC</sIDConjunto><sIDBodega>1</sIDBodega><sIDUbicacion>2300</sIDUbicacion>"))
                                Assert.StartsWith("4 El conjunto W3NOC No ha podido ser traspasado a la ubicacion 2300", Bitacora("Mensaje Like 'El conjunto W3NOC%'"))
                            End Sub)
    End Sub

    ' AgregaErrorBitacora: EasyWMS's error is logged as an EasyWMS (type 4) entry.
    <Fact>
    Public Sub AgregaErrorBitacoraRegistraElError()
        If EnOtroDominio() Then Return
        ConEmbarque("", "", Sub(DB)
                                Llama("AgregaErrorBitacora", "<_mensaje>W3 pallet P2300 sin ubicacion</_mensaje>")
                                Assert.Equal("4 W3 pallet P2300 sin ubicacion", Bitacora("Mensaje Like 'W3 pallet%'"))
                            End Sub)
    End Sub

    ' The pallet of the fixture renamed P2300 (its SSCC 00002300) and its line 1 of W3DS as sub-detail 1,
    ' as EasyWMS's confirmations name them.
    Private Const PalletEasyWMS As String = "; Update DetalleSalida Set IDSubDetalleSalida = 1 Where IDDocumentoSalida = 'W3DS'; Update Conjunto Set IDConjunto = 'P2300' Where IDConjunto = 'W3C1'"

    ' A confirmation of W3DS (header, second line, one detail line for pallet 00002300 with the quantity
    ' picked in 7 integer and 5 decimal digits).
    Private Shared Function Confirmacion(ByVal Cantidad As String) As String
        Return "SOR       W3DS".PadRight(60) & vbCrLf & "SOR" & vbCrLf & "00002300".PadRight(100) & "W3P".PadRight(60) & Cantidad & vbCrLf
    End Function

    ' ActualizaDetalleSalida: an outbound confirmation records the 12.5 picked on line 1 of W3DS
    ' and puts its pallet P2300 at the shipping location 100003; the move to 100002, a location this
    ' warehouse lacks, is logged as failed.
    <Fact>
    Public Sub ActualizaDetalleSalidaRegistraLoSurtido()
        If EnOtroDominio() Then Return
        ConEmbarque(PalletEasyWMS, "Delete From Conjunto Where IDConjunto = 'P2300'",
                    Sub(DB)
                        ConArchivo("SORW32306.txt", Confirmacion("000001250000"),
                                   Sub()
                                       Assert.Contains("<ActualizaDetalleSalidaResult>1</ActualizaDetalleSalidaResult>", Llama("ActualizaDetalleSalida", "<_mensaje>SORW32306.txt</_mensaje>"))
                                       Assert.Equal("12.5 10", DB.ObtienePrimerDato("Select Concat(CantidadSurtida + 0, ' ', CantidadRequerida + 0) From DetalleSalida Where IDDocumentoSalida = 'W3DS' And IDDetalleSalida = 1"))
                                       Assert.Equal("100003", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'P2300'"))
                                       Assert.StartsWith("4 El conjunto P2300 No ha podido ser traspasado a la ubicacion 100002", Bitacora("Mensaje Like 'El conjunto P2300%'"))
                                       Assert.True(File.Exists(Ruta & "SORW32306.txt"))
                                   End Sub)
                    End Sub)
    End Sub

    ' ActualizaDetalleSalida: a quantity that isn't a number is refused with a fault, and the line
    ' and its pallet stay as they were.
    <Fact>
    Public Sub ActualizaDetalleSalidaRechazaUnaCantidadInvalida()
        If EnOtroDominio() Then Return
        ConEmbarque(PalletEasyWMS, "Delete From Conjunto Where IDConjunto = 'P2300'",
                    Sub(DB)
                        ConArchivo("SORW32307.txt", Confirmacion("00000AB50000"),
                                   Sub()
                                       Dim Respuesta As String = Llama("ActualizaDetalleSalida", "<_mensaje>SORW32307.txt</_mensaje>")
                                       Assert.Contains("faultstring", Respuesta)
                                       Assert.DoesNotContain("ActualizaDetalleSalidaResult", Respuesta)
                                       Assert.Equal("0 2301", DB.ObtienePrimerDato("Select Concat(IfNull(D.CantidadSurtida, 0) + 0, ' ', C.IDUbicacion) From DetalleSalida D, Conjunto C Where D.IDDocumentoSalida = 'W3DS' And C.IDConjunto = 'P2300'"))
                                   End Sub)
                    End Sub)
    End Sub
End Class
