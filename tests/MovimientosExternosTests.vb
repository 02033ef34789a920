Imports System.Configuration
Imports System.IO
Imports Xunit

' Movement, container and inventory jobs with an outside need (HOSTS.md H2 interface tables, H12 label
' spool), each run through its page as a user clicks it. Rows in the key range 9400-9499 / 'D7...',
' warehouse 9400 where the page lets the user pick it; each test removes its rows after.
Public Class MovimientosExternosTests
    Inherits PruebaEnSitio

    Private ReadOnly Etiquetas As String = ConfigurationSettings.AppSettings("strRutaEtiqueta")

    ' Label template 9400+n of the given type: one line per (Campo, Valor) pair.
    Private Shared Function Plantilla(ByVal IDEtiqueta As Integer, ByVal IDTipoEtiqueta As Integer, ByVal ParamArray Lineas As String()) As String
        Dim Sql As String = " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (" & IDEtiqueta & ", 'Prueba D7', " & IDTipoEtiqueta & ", '.txt');"
        For i As Integer = 0 To Lineas.Length - 1 Step 2
            Sql &= " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (" & IDEtiqueta & ", " & (i \ 2 + 1) & ", " &
                If(Lineas(i) Is Nothing, "NULL", "'" & Lineas(i) & "'") & ", 'SI', '" & Lineas(i + 1) & "');"
        Next
        Return Sql
    End Function

    ' Warehouse 9400 of company 1, with a sequence period that numbers 'D7' + n, and an office user
    ' D7ADMIN in ADMIN's role (one open session per user: other runs signing in as ADMIN don't end it).
    Private Shared Function Bodega() As String
        Return " Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Select 'D7ADMIN', IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno From Usuario Where IDUsuario = 'ADMIN';" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('D7ADMIN', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('D7ADMIN', 9400);" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('D7ADMIN', 9400, 1, 'SI');" &
            " Insert Into Bodega (IDBodega, NMonico, Nombre, RazonSocial) Values (9400, 'BD7', 'Bodega D7', 'Bodega D7'); Insert Into BodegaCompania (IDBodega, IDCompania) Values (9400, 1);" &
            " Insert Into PeriodoSecuencia (IDPeriodoSecuencia, IDClasePeriodoSecuencia, Nombre, DiasPeriodo) Values (9400, 8, 'Prefijo D7', 0);"
    End Function

    Private Shared Function BorraBodega() As String
        Return " Delete From Usuario Where IDUsuario = 'D7ADMIN'; Delete From UsuarioRol Where IDUsuario = 'D7ADMIN'; Delete From PermisoBodega Where IDUsuario = 'D7ADMIN';" &
            " Delete From UsuarioBodegaCompania Where IDUsuario = 'D7ADMIN'; Delete From Sesion Where IDUsuario = 'D7ADMIN';" &
            " Delete From Bodega Where IDBodega = 9400; Delete From BodegaCompania Where IDBodega = 9400; Delete From PeriodoSecuencia Where IDPeriodoSecuencia = 9400;" &
            " Delete From Etiqueta Where IDEtiqueta Between 9400 And 9499; Delete From DetalleEtiqueta Where IDEtiqueta Between 9400 And 9499;"
    End Function

    ' MOV-11 con_EtiquetaContenedor (H12): two new containers of warehouse 9400 take 'D7' numbers from
    ' the container sequence, are stored, and their labels go to the spool folder in one file.
    <Fact>
    Public Sub EtiquetaContenedorDejaLasEtiquetasEnLaCola()
        If EnOtroDominio() Then Return
        Dim Archivo As String = Etiquetas & "D7ADMINContenedor94000.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From SecuenciaContenedor Where IDBodega = 9400; Delete From ConfiguracionContenedor Where IDBodega = 9400;" &
            " Delete From Contenedor Where IDBodega = 9400;" & BorraBodega()
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            DB.EjecutaQuery(Bodega() & " Insert Into SecuenciaContenedor (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9400, 1, 9400, 0, '2024-01-01', 'D7', 0);" &
                " Insert Into ConfiguracionContenedor (IDBodega, IDCompania, IDTipoContenedor, IDEtiqueta, MezclarOrigen, MezclarDestino, MezclarEstadoCalidad, AsociaArmadoCompleto) Values (9400, 1, 1, 9400, 'NO', 'NO', 'NO', 'NO');" &
                Plantilla(9400, 7, Nothing, "^XA", "IDContenedor", "^FD", "NombreTipoContenedor", "^FT"))
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            N.Abre("/LORSANIX/Contenedor/con_EtiquetaContenedor.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "9400").Llena(N.Nombre("txtIDTipoContenedor"), "1").Llena(N.Nombre("txtNumeroEtiquetas"), "2").Clic(N.Nombre("cmdAceptar"))
            File.WriteAllText("/tmp/d7_" & N.Pagina.Replace("/", "_") & ".html", N.Html & N.ErrorServidor) : Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Generacion de etiqueta de contenedor completado con exito", N.Html)
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From Contenedor Where IDBodega = 9400 And IDContenedor In ('D71', 'D72')"))
            Assert.Equal("^XA" & vbCrLf & "^FDD71" & vbCrLf & "^FTTarima" & vbCrLf & "^XA" & vbCrLf & "^FDD72" & vbCrLf & "^FTTarima" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub

    ' INV-05 inv_EtiquetaInventarioInicial (H12): count labels of warehouse 9400 carry the next pallet
    ' numbers of its pallet sequence and go to the spool folder.
    <Fact>
    Public Sub EtiquetaInventarioInicialDejaLasEtiquetasEnLaCola()
        If EnOtroDominio() Then Return
        Dim Archivo As String = Etiquetas & "D7ADMINInventario94010.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From SecuenciaConjunto Where IDBodega = 9400; Delete From ConfiguracionInventarioEtiq Where IDBodega = 9400;" & BorraBodega()
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            DB.EjecutaQuery(Bodega() & " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9400, 1, 9400, 40, '2024-01-01', 'D7', 0);" &
                " Insert Into ConfiguracionInventarioEtiq (IDBodega, IDCompania, IDTipoInventario, IDEtiqueta) Values (9400, 1, 1, 9401);" &
                Plantilla(9401, 1, "IDConjunto", "^FD", "NombreTipoInventario", "^FT"))
            Dim N As Navegador = Navegador.Firmado("D7ADMIN")
            N.Abre("/LORSANIX/Inventario/inv_EtiquetaInventarioInicial.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "9400").Llena(N.Nombre("txtNumeroEtiquetas"), "2").Clic(N.Nombre("cmdAceptar"))
            File.WriteAllText("/tmp/d7_" & N.Pagina.Replace("/", "_") & ".html", N.Html & N.ErrorServidor) : Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Generacion de etiqueta de inventario inicial completado con exito", N.Html)
            Assert.Equal("^FDD741" & vbCrLf & "^FTInicial" & vbCrLf & "^FDD742" & vbCrLf & "^FTInicial" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
End Class
