Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports Xunit

' The EasyWMS outgoing messages besides the product master (container receipt CON05, outbound
' orders SOR09 by product and by pallet, quality change CST05, stock request PST04), each built by
' InterfazEasyWMS and uploaded as a fixed-width file to the FTP stand-in's folder: CON05 and the pallet
' order sent by Traspaso_Class on a LORMETIX pallet's moves, CST05 by mi_ControlCalidad, the order by
' product with the list Rep_InventarioSugerido builds, PST04 (no caller) as the web method. Company,
' warehouse and pallet 2200/'W2...', user W2USR; each test removes the file it uploaded.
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

    ' CON05: the web method refuses a pallet in the approved state ("A") with its message and
    ' uploads no file.
    <Fact>
    Public Sub RecepcionDeContenedorAprobadoRechazada()
        If EnOtroDominio() Then Return
        Dim Antes As New List(Of String)(Directory.GetFiles(Ftp, "CON05*"))
        Assert.Equal("3 : No se puede traspasar pallets con estado de calidad Aprobado", New InterfazEasyWMS().Entradas("W2T1", "W2P1", 7, "A"))
        Assert.Empty(Directory.GetFiles(Ftp, "CON05*").Except(Antes))
    End Sub

    ' SalidasPorProducto: the products chosen in Rep_InventarioSugerido go out as one order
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

    ' PST04: the stock request asks for its fixed product with request type "T".
    <Fact>
    Public Sub PeticionDeExistencias()
        If EnOtroDominio() Then Return
        Dim Lineas As String() = Subido("PST04", Function() New InterfazEasyWMS().PeticionContrasteStock())
        Assert.Equal(1, Lineas.Length)
        Assert.StartsWith("100000    014-141-701E ", Lineas(0))
        Assert.Contains("LORMETIX ", Lineas(0))
        Assert.Contains("000000000000T", Lineas(0))
    End Sub

    ' Company 2200 of subproject LORMETIX (a copy of company 1's configuration) owning pallet W2T1 of
    ' the pallet fixture of warehouse 2200, with the automated warehouse's locations 100000 (inside),
    ' 100001 (entry) and 100003 (exit) copied from the fixture's location.
    Private Shared ReadOnly Lormetix As String =
        " Insert Into Compania (IDCompania, NMonico, Nombre, RazonSocial) Values (2200, 'W2', 'Compania W2', 'Compania W2');" &
        " Insert Into ConfiguracionCompania (IDCompania, IDTipoCubicacionEmbarque, IDTipoCubicacionEmpaque, AsignaExistencias, AsignaSustitutos, EmpacaConjunto, EmpacaCaja, EmpacaPieza, ValidaArmado," &
        " ValidaCapacidadUbicacion, ConsolidadoSurtido, IDEtiquetaProducto, MultipleEmpaque, EmpacaFraccion, EdicionTraspaso, VinculadoTMS, TipoRotacion, EmpaqueMultipleDoctoSalida, SolicitaEstacionOrigen," &
        " SolicitaTipoEmpaque, RellenaPS, ActualizaCamposProductoInterfaz, longitudconjunto, vistavisible, IDSubProyecto)" &
        " Select 2200, IDTipoCubicacionEmbarque, IDTipoCubicacionEmpaque, AsignaExistencias, AsignaSustitutos, EmpacaConjunto, EmpacaCaja, EmpacaPieza, ValidaArmado," &
        " ValidaCapacidadUbicacion, ConsolidadoSurtido, IDEtiquetaProducto, MultipleEmpaque, EmpacaFraccion, EdicionTraspaso, VinculadoTMS, TipoRotacion, EmpaqueMultipleDoctoSalida, SolicitaEstacionOrigen," &
        " SolicitaTipoEmpaque, RellenaPS, ActualizaCamposProductoInterfaz, longitudconjunto, vistavisible, 'LORMETIX' From ConfiguracionCompania Where IDCompania = 1;" &
        " Insert Into BodegaCompania (IDBodega, IDCompania) Values (2200, 2200);" &
        " Update Conjunto Set IDCompania = 2200 Where IDConjunto = 'W2T1'; Update DocumentoIngreso Set IDCompania = 2200 Where IDDocumentoIngreso = 'W2DI1'; Update Producto Set IDCompania = 2200 Where IDCompania = 1 And IDProducto = 'W2P1';" &
        " Update CriterioSurtido Set IDCompania = 2200 Where IDCompania = 1 And IDProducto = 'W2P1'; Update InventarioBodega Set IDCompania = 2200 Where IDBodega = 2200;" &
        " Update SecuenciaMovimientoInterno Set IDCompania = 2200 Where IDBodega = 2200; Update UsuarioBodegaCompania Set IDCompania = 2200 Where IDUsuario = 'W2USR';" &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Select IDBodega, U.IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, 1, PosX, PosY, Capacidad, Concat('W2-', U.IDUbicacion)" &
        " From Ubicacion, (Select 100000 As IDUbicacion Union Select 100001 Union Select 100003) U Where Ubicacion.IDBodega = 2200 And Ubicacion.IDUbicacion = 2200;" &
        DatosMovimiento.Almacenaje(2200, 2200, "W2", "A", "ME")
    Private Shared ReadOnly SinLormetix As String = DatosMovimiento.BorraAlmacenaje(2200) &
        " Delete From ConjuntoTarea Where IDBodega = 2200; Delete From Compania Where IDCompania = 2200; Delete From ConfiguracionCompania Where IDCompania = 2200; Delete From BodegaCompania Where IDCompania = 2200;" &
        " Delete From Producto Where IDCompania = 2200 And IDProducto = 'W2P1'; Delete From CriterioSurtido Where IDCompania = 2200 And IDProducto = 'W2P1';"

    ' CON05 and SalidasPorPallet as the program sends them: a LORMETIX pallet moved
    ' (Traspaso_Class, as ra_Traspasos moves it) into the entry 100001 takes state "ME" and goes out
    ' as a container receipt of its 6 pieces; moved on into 100000 it sends nothing; moved out of
    ' 100000 to 100002 it is sent to the exit 100003, takes state "A" and goes out as an order of the
    ' pallet with its 6 pieces.
    <Fact>
    Public Sub TraspasoAlAlmacenAutomatico()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(2200, "W2", "W2USR", Lormetix, SinLormetix, Sub(DB, N)
            Dim Traspaso As New Traspaso_Class
            Dim Lineas As String() = Subido("CON05", Function()
                                                        Traspaso.TraspasoInterno("W2T1", "W2USR", 2200, 100001, 1)
                                                        Return If(Traspaso.Err, Traspaso.ErrorStr, "1")
                                                    End Function)
            Assert.StartsWith("APALLET    00002T1 ", Lineas(0))
            Assert.StartsWith("/W2P1" & Space(46) & "UN        000000600000LORMETIX    ", Lineas(1))
            Assert.Equal("REC", Lineas(1).Substring(1 + 50 + 10 + 12 + 12 + 50 + 50 + 12 + 14 + 20, 3))
            Assert.Equal("100001 ME", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', IDEstadoCalidad) From Conjunto Where IDConjunto = 'W2T1'"))
            Traspaso = New Traspaso_Class
            Traspaso.TraspasoInterno("W2T1", "W2USR", 2200, 100000, 1)
            Assert.Equal("", Traspaso.ErrorStr & "")
            Traspaso = New Traspaso_Class
            Lineas = Subido("SOR09", Function()
                                         Traspaso.TraspasoInterno("W2T1", "W2USR", 2200, 100002, 1)
                                         Return If(Traspaso.Err, Traspaso.ErrorStr, "1")
                                     End Function)
            Assert.StartsWith("/0000000001W2P1" & Space(46) & Space(50) & "000000600000", Lineas(1))
            Assert.Contains("00002T1", Lineas(1))
            Assert.DoesNotContain("BRK", Lineas(1))
            Assert.Equal("100003 A", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', IDEstadoCalidad) From Conjunto Where IDConjunto = 'W2T1'"))
        End Sub)
    End Sub
    ' A LORMETIX pallet moved straight into the automated warehouse (100000) from anywhere but
    ' its entry is refused with its message; moved into an occupied entry (100001) it is refused
    ' too. Either way it stays where it was and no receipt is sent.
    <Fact>
    Public Sub TraspasoAlAlmacenAutomaticoRechazado()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(2200, "W2", "W2USR", Lormetix & " Update Ubicacion Set IDEstadoUbicacion = 2 Where IDBodega = 2200 And IDUbicacion = 100001;", SinLormetix, Sub(DB, N)
            Dim Antes As New List(Of String)(Directory.GetFiles(Ftp))
            Dim Traspaso As New Traspaso_Class
            Traspaso.TraspasoInterno("W2T1", "W2USR", 2200, 100000, 1)
            Assert.Equal("No es posible realizar un traspaso directo a  la  ubicacion 100000", Traspaso.ErrorStr)
            Traspaso = New Traspaso_Class
            Traspaso.TraspasoInterno("W2T1", "W2USR", 2200, 100001, 1)
            Assert.Equal("La ubicacion destino se encuentra ocupada", Traspaso.ErrorStr)
            Assert.Equal("2200 A", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', IDEstadoCalidad) From Conjunto Where IDConjunto = 'W2T1'"))
            Assert.Empty(Directory.GetFiles(Ftp).Except(Antes))
        End Sub)
    End Sub
    ' CST05 as the program sends it: from the menu's quality control (mi_ControlCalidad), the
    ' whole LORMETIX pallet W2T1 in the automated warehouse (100000) sent to quarantine goes out as a
    ' quality change of its product and pallet (as SSCC) with status QTY.
    <Fact>
    Public Sub CambioDeCalidadEnElAlmacenAutomatico()
        If EnOtroDominio() Then Return
        DatosMovimiento.ConTarima(2200, "W2", "W2USR", Lormetix & " Update Conjunto Set IDUbicacion = 100000 Where IDConjunto = 'W2T1';" &
                " Insert Into MotivoControlCalidad (IDMotivoControlCalidad, Nombre) Values (2200, 'Muestreo W2');",
                " Delete From MotivoControlCalidad Where IDMotivoControlCalidad = 2200;" & SinLormetix, Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Control de calidad")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDBodega"), "2200").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("W2T1", N.Texto)
            Dim Lineas As String() = Subido("CST05", Function()
                N.Llena(N.Nombre("chkAsig"), "on").Llena(N.Nombre("txtCantidadCalidad"), "6").Llena(N.Nombre("txtIDEstadoCalidad"), "Q") _
                    .Llena(N.Nombre("txtIDMotivoControlCalidad"), "2200").Llena(N.Nombre("ddlNivelImpresion"), "1").Clic(N.Nombre("cmdControlCalidad"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Control de calidad completado con exito", N.Html)
                Return "1"
            End Function)
            Assert.Equal(1, Lineas.Length)
            Assert.StartsWith("100000    W2P1 ", Lineas(0))
            Assert.Contains("LORMETIX    00002T1 ", Lineas(0))
            Assert.Contains(" QTY         A", Lineas(0))
            Assert.Equal("6 Q 100000", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDEstadoCalidad, ' ', IDUbicacion) From Conjunto Where IDConjunto = 'W2T1'"))
        End Sub)
    End Sub
End Class
