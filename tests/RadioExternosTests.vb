Imports System.Configuration
Imports System.IO
Imports Xunit

' RF jobs with an outside need (HOSTS.md): each test signs in as the RF user, walks the page's forms
' with its own rows, and checks what the label spool folder (H12) or the interface tables (H2) received.
Public Class RadioExternosTests
    Inherits PruebaEnSitio

    Private Const Entrada As String = "/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx"
    ' The tests' own RF user, a copy of the seeded OPERADOR (same role, warehouse and password), so that
    ' its RF variables are its own.
    Private Const Operador As String = "G7OPERADOR"
    Private Const QuitaOperador As String = "Delete From Usuario Where IDUsuario = 'G7OPERADOR'; Delete From UsuarioRol Where IDUsuario = 'G7OPERADOR';" &
        " Delete From UsuarioBodegaCompania Where IDUsuario = 'G7OPERADOR'; Delete From PermisoBodega Where IDUsuario = 'G7OPERADOR';" &
        " Delete From VariablesRF Where IDUsuario = 'G7OPERADOR'; Delete From Sesion Where IDUsuario = 'G7OPERADOR'"

    ' The RF user, new and with no task pending, signs in at ra_Index2.
    Private Shared Function FirmaRF() As Navegador
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(QuitaOperador)
        DB.EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Select 'G7OPERADOR', 1, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'OPERADOR';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Select 'G7OPERADOR', IDRol From UsuarioRol Where IDUsuario = 'OPERADOR';" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('G7OPERADOR', 1, 1, 'NO');" &
            " Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('G7OPERADOR', 1)")
        Dim N As New Navegador("")
        N.Abre(Entrada)
        N.Llena(N.Nombre("txtIDUsuario"), "g7operador").Llena(N.Nombre("txtPassword"), "Lorsanix2024")
        Return N.Clic(N.Nombre("cmdAceptaDatos"))
    End Function

    ' RF-24 ra_ConsultaEtiquetaEmpaque: the packing labels scanned for a shipment, on closing, go to the
    ' label spool folder as the shipment's packing list.
    <Fact>
    Public Sub ConsultaEtiquetaEmpaqueDejaLaListaDeEmpaqueEnLaCola()
        If EnOtroDominio() Then Return
        Dim Archivo As String = ConfigurationSettings.AppSettings("strRutaEtiqueta") & "Empaque00.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From RegistroSurtido Where IDEmbarque = 'G7EMB24'; Delete From EtiquetaEmpaque Where IDEmbarque = 'G7EMB24'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            DB.EjecutaQuery("Insert Into RegistroSurtido (IDEmbarque, IDBodega, IDCompania, EtiquetaMaestra, CantidadSurtida) Values ('G7EMB24', 1, 1, 'G7EE24', 8);" &
                " Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, CantidadEmpaque) Values ('G7EE24', 1, 'G7EMB24', 8)")
            Dim N As Navegador = FirmaRF()
            N.Abre("/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaEmpaque.aspx")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDEmbarque"), "G7EMB24").Clic(N.Nombre("cmdAceptaEmbarque"))
            N.Llena(N.Nombre("txtEtiquetaEmpaque"), "G7EE24").Clic(N.Nombre("cmdAceptarEtiquetaEmpaque"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            N.Clic(N.Nombre("cmdCerrarEtiquetaEmpaque"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Dim Lista As String = File.ReadAllText(Archivo)
            Assert.Contains(" Embarque:G7EMB24", Lista)
            Assert.Contains(" G7EE24" & Space(11) & " " & "8".PadLeft(30), Lista)
            Assert.Contains(" TOTAL EMPAQUES : 1", Lista)
        Finally
            DB.EjecutaQuery(Limpia & ";" & QuitaOperador)
            File.Delete(Archivo)
        End Try
    End Sub

    ' RF-20 ra_CargaEmbarque: a master label of the destination, loaded, is sent to the interface DB (H2)
    ' as a DetalleCargaExportacion row of the destination's load, pending export.
    <Fact>
    Public Sub CargaEmbarqueExportaLaEtiquetaCargada()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From CargaEmbarque Where IDDestino = 'G7D20'; Delete From Destino Where IDDestino = 'G7D20';" &
            " Delete From Zona Where IDZona = 9720; Delete From DetalleCargaExportacion Where IDCarga = 'G7CAR20'"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre) Values (9720, 'Zona G7');" &
                " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('G7D20', 1, 4, 3, 9720, 'Tienda G7', 'Tienda G7');" &
                " Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, IDBodega, IDDestino, IDEmbarque) Values ('G7EM20A', 2, 1, 'G7D20', 'G7CAR20');" &
                " Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, IDBodega, IDDestino) Values ('G7EM20B', 1, 1, 'G7D20');" &
                " Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, IDBodega, IDDestino) Values ('G7EM20C', 1, 1, 'G7D20')")
            Dim N As Navegador = FirmaRF()
            N.Abre("/LORSANIX/Radio/Carga/ra_CargaEmbarque.aspx")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDDestino"), "G7D20").Clic(N.Nombre("cmdAceptaDestino"))
            Assert.Contains("Tienda G7", N.Texto)
            N.Llena(N.Nombre("txtEtiquetaMaestra"), "G7EM20B").Clic(N.Nombre("cmdAceptaEtiqueta"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("G7EM20C", N.Texto)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleCargaExportacion Where IDCarga = 'G7CAR20' And EtiquetaMaestra = 'G7EM20B' And IDEstadoInterfaz = 1 And DateTime Is Not Null"))
            Assert.Equal("G7CAR20", DB.ObtienePrimerDato("Select IDEmbarque From CargaEmbarque Where EtiquetaMaestra = 'G7EM20B' And IDEstadoCarga = 2 And IDUsuario = 'G7OPERADOR'"))
        Finally
            DB.EjecutaQuery(Limpia & ";" & QuitaOperador)
        End Try
    End Sub
End Class
