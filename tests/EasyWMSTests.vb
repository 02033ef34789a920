Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports Xunit

' WS-05: the EasyWMS outgoing messages besides the product master (container receipt CON05, outbound
' orders SOR09 by product and by pallet, quality change CST05, stock request PST04), each built by
' InterfazEasyWMS with the values its caller in the program passes and uploaded as a fixed-width file
' to the FTP stand-in's folder. Products and pallets 'W2...'; each test removes the file it uploaded.
Public Class EasyWMSTests
    Inherits PruebaEnSitio

    Private Const Ftp As String = "/tmp/lorsanix/ftp/easywms/"

    ' Sends a message (its answer must be "1") and returns the lines of the file it uploaded with the
    ' prefix given, removing the file.
    Private Shared Function Subido(ByVal Prefijo As String, ByVal Envia As Func(Of String)) As String()
        Dim Inicio As DateTime = DateTime.Now.AddSeconds(-1)
        Assert.Equal("1", Envia())
        Dim Archivo As String = Directory.GetFiles(Ftp, Prefijo & "*").Where(Function(F) File.GetLastWriteTime(F) >= Inicio).OrderBy(Function(F) File.GetLastWriteTime(F)).Last()
        Dim Texto As String = File.ReadAllText(Archivo)
        File.Delete(Archivo)
        Return Texto.Replace(vbCr, "").Split(CChar(vbLf))
    End Function

    ' WS-05 CON05: a pallet moved into the automated warehouse's entry (TraspasoComun, state "ME")
    ' goes out as a container receipt: pallet as SSCC, warehouse 100000, one line of its product and
    ' quantity with status REC; state "Q" goes as QTY.
    <Fact>
    Public Sub RecepcionDeContenedor()
        If EnOtroDominio() Then Return
        Dim Interfaz As New InterfazEasyWMS
        Dim Lineas As String() = Subido("CON05", Function() Interfaz.Entradas("W2T1", "W2P1", 7, "ME"))
        Assert.Equal(2, Lineas.Length)
        Assert.StartsWith("APALLET    00002T1" & Space(43) & "100000    ", Lineas(0))
        Assert.EndsWith("0000000001", Lineas(0))
        Assert.StartsWith("/W2P1" & Space(46) & "UN        000000700000LORMETIX    ", Lineas(1))
        Assert.Equal("REC", Lineas(1).Substring(1 + 50 + 10 + 12 + 12 + 50 + 50 + 12 + 14 + 20, 3))
        Lineas = Subido("CON05", Function() Interfaz.Entradas("W2T2", "W2P1", 2, "Q"))
        Assert.Equal("QTY", Lineas(1).Substring(1 + 50 + 10 + 12 + 12 + 50 + 50 + 12 + 14 + 20, 3))
    End Sub

    ' WS-05 CON05: a pallet in the approved state ("A") is refused with its message and no file is
    ' uploaded.
    <Fact>
    Public Sub RecepcionDeContenedorAprobadoRechazada()
        If EnOtroDominio() Then Return
        Dim Antes As New List(Of String)(Directory.GetFiles(Ftp, "CON05*"))
        Assert.Equal("3 : No se puede traspasar pallets con estado de calidad Aprobado", New InterfazEasyWMS().Entradas("W2T1", "W2P1", 7, "A"))
        Assert.Empty(Directory.GetFiles(Ftp, "CON05*").Except(Antes))
    End Sub

    ' WS-05 SalidasPorProducto: the products chosen in Rep_InventarioSugerido go out as one order
    ' of the document, one numbered line per product with its own quantity.
    <Fact>
    Public Sub SalidasPorProducto()
        If EnOtroDominio() Then Return
        Dim Lista As New List(Of SalidasEasy_Class)
        Lista.Add(New SalidasEasy_Class With {.IDDocumentoSalida = "W2S1", .productCode = "W2P1", .idEstadoCalidad = "A", .cantidad = 3})
        Lista.Add(New SalidasEasy_Class With {.IDDocumentoSalida = "W2S1", .productCode = "W2P2", .idEstadoCalidad = "A", .cantidad = 4})
        Dim Lineas As String() = Subido("SOR09", Function() New InterfazEasyWMS().SalidasPorProducto(Lista))
        Assert.Equal(3, Lineas.Length)
        Assert.StartsWith("AW2S1" & Space(46) & "100000    ", Lineas(0))
        Assert.StartsWith("/0000000001W2P1" & Space(46) & Space(50) & "000000300000", Lineas(1))
        Assert.StartsWith("/0000000002W2P2" & Space(46) & Space(50) & "000000400000", Lineas(2))
    End Sub

    ' WS-05 SalidasPorPallet: a pallet taken out of the automated warehouse to its exit
    ' (TraspasoComun, state "A") goes out as an order of that pallet (as SSCC) with no status asked;
    ' state "Q" asks for BRK.
    <Fact>
    Public Sub SalidasPorPallet()
        If EnOtroDominio() Then Return
        Dim Interfaz As New InterfazEasyWMS
        Dim Lineas As String() = Subido("SOR09", Function() Interfaz.SalidasPorPallet(5, Nothing, Nothing, "W2P1", "A", "W2T1"))
        Assert.Equal(2, Lineas.Length)
        Assert.StartsWith("ASCode", Lineas(0))
        Assert.Equal("/0000000001W2P1" & Space(46) & Space(50) & "000000500000", Lineas(1).Substring(0, 123))
        Assert.Contains("00002T1", Lineas(1))
        Assert.DoesNotContain("BRK", Lineas(1))
        Lineas = Subido("SOR09", Function() Interfaz.SalidasPorPallet(5, Nothing, Nothing, "W2P1", "Q", "W2T1"))
        Assert.Contains("BRK", Lineas(1))
    End Sub

    ' WS-05 CST05: a quality change of a pallet in the automated warehouse (ControlCalidad_Class)
    ' goes out as one record of its product and pallet (as SSCC) with the new status.
    <Fact>
    Public Sub CambioDeCalidad()
        If EnOtroDominio() Then Return
        Dim Lineas As String() = Subido("CST05", Function() New InterfazEasyWMS().CambioCalidad("W2P1", "W2T1", "Q", "X"))
        Assert.Equal(1, Lineas.Length)
        Assert.StartsWith("100000    W2P1 ", Lineas(0))
        Assert.Contains("LORMETIX    00002T1 ", Lineas(0))
        Assert.Contains(" QTY         A", Lineas(0))
    End Sub

    ' WS-05 PST04: the stock request asks for its fixed product with request type "T".
    <Fact>
    Public Sub PeticionDeExistencias()
        If EnOtroDominio() Then Return
        Dim Lineas As String() = Subido("PST04", Function() New InterfazEasyWMS().PeticionContrasteStock())
        Assert.Equal(1, Lineas.Length)
        Assert.StartsWith("100000    014-141-701E ", Lineas(0))
        Assert.Contains("LORMETIX ", Lineas(0))
        Assert.Contains("000000000000T", Lineas(0))
    End Sub
End Class
