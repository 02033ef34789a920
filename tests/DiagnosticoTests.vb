Imports Xunit

' DIA jobs: diagnostics, logs and interface tools, each reached from the system menu.
Public Class DiagnosticoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "U4USR"

    ' The analyser's run: the password pop-up (diag_AnalizadorConsultasPass) takes Password, then the
    ' analyser's form is posted with the analysis type and the statement, as cmdEjecuta does when
    ' the pop-up closes.
    Private Shared Sub Ejecuta(ByVal N As Navegador, ByVal Password As String, ByVal Tipo As String, ByVal Sentencia As String)
        N.Abre("/LORSANIX/Diagnostico/diag_AnalizadorConsultasPass.aspx")
        N.Llena(N.Nombre("txtPassword"), Password).Clic(N.Nombre("cmdAceptar"))
        N.Abre("/LORSANIX/Diagnostico/diag_AnalizadorConsultas.aspx")
        N.Llena(N.Nombre("rblTipoAnalisis"), Tipo).Llena(N.Nombre("txtSentenciaSQL"), Sentencia).Evento("")
    End Sub

    ' The password of the day, as diag_AnalizadorConsultasGenPass shows it.
    Private Shared Function PasswordDelDia(ByVal N As Navegador) As String
        N.DesdeMenu("men_IndexSistema", "Generar password del analizador de consultas")
        N.Clic(N.Nombre("cmdAceptar"))
        Return N.Valor("txtPassword")
    End Function

    ' DIA-01: with the day's generated password, a statement adds 12 rows, a query shows them
    ' sorted and in pages of 10.
    <Fact>
    Public Sub AnalizadorEjecutaYConsultaConElPasswordDelDia()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "Delete From TipoProcesoBitacora Where IDTipoProcesoBitacora Between 4600 And 4699", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                Dim Password As String = PasswordDelDia(N)
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal(32, Password.Length)
                Dim Valores As String = String.Join(", ", Enumerable.Range(1, 12).Select(Function(i) "(" & (4600 + i) & ", 'U4 proceso " & i.ToString("00") & "')"))
                Ejecuta(N, Password, "2", "Insert Into TipoProcesoBitacora (IDTipoProcesoBitacora, Nombre) Values " & Valores)
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Ejecucion de proceso completado con exito", N.Html)
                Assert.Equal("12", DB.ObtienePrimerDato("Select Count(*) From TipoProcesoBitacora Where IDTipoProcesoBitacora Between 4600 And 4699"))
                Ejecuta(N, Password, "1", "Select IDTipoProcesoBitacora, Nombre From TipoProcesoBitacora Where IDTipoProcesoBitacora Between 4600 And 4699")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("U4 proceso 12", N.Texto)
                N.Ordena("Nombre", "U4 proceso 01", "U4 proceso 12")
                N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
                Assert.Contains("U4 proceso 10", N.Texto)
                Assert.DoesNotContain("U4 proceso 11", N.Texto)
                N.LigaDelGrid("2")
                Assert.Contains("U4 proceso 11", N.Texto)
                Assert.DoesNotContain("U4 proceso 10", N.Texto)
            End Sub)
    End Sub

    ' DIA-01: a wrong password is refused and the analyser runs nothing; a statement that fails
    ' shows the database's error.
    <Fact>
    Public Sub AnalizadorRechazaPasswordErroneoYMuestraElError()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                Ejecuta(N, "U4MAL", "1", "Select IDUsuario, Nombre From Usuario Where IDUsuario = 'U4USR'")
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("<td>U4USR</td>", N.Html)
                N.Abre("/LORSANIX/Diagnostico/diag_AnalizadorConsultasPass.aspx")
                N.Llena(N.Nombre("txtPassword"), "U4MAL").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("El password es incorrecto", N.Html)
                Ejecuta(N, PasswordDelDia(N), "1", "Select IDUsuario, Nombre From U4TablaInexistente")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("U4TablaInexistente", N.Html)
                Assert.Contains("showErrorScript('Error'", N.Html)
            End Sub)
    End Sub

    ' DIA-02: the hand-held user's RF variables left by its sign-in are listed by user and sorted;
    ' Reiniciar removes them all.
    <Fact>
    Public Sub VariablesRFSeListanYSeReinician()
        If EnOtroDominio() Then Return
        DatosPrueba.CreaUsuario("U4RF", "OPERADOR")
        Try
        DatosPrueba.Corre(Usuario, "", "Insert Into VariablesRF (IDUsuario, NombreVariable, Valor) Values ('U4RF', 'U4Forma', 'U4 paso 1'), ('U4RF', 'U4Zeta', 'U4 paso 2')",
            Sub(DB)
                Dim RF As New Navegador("")
                RF.Abre("/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx")
                RF.Llena(RF.Nombre("txtIDUsuario"), "u4rf").Llena(RF.Nombre("txtPassword"), "Lorsanix2024").Clic(RF.Nombre("cmdAceptaDatos"))
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Variables de RF por usuario")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDUsuario"), "U4RF").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("U4 paso 2", N.Texto)
                Assert.Equal("Operador LORSANIX", N.Valor("txtNombreUsuario").Trim())
                Assert.Contains("Registros: " & DB.ObtienePrimerDato("Select Count(*) From VariablesRF Where IDUsuario = 'U4RF'"), N.Texto)
                N.Ordena("Valor", "U4 paso 1", "U4 paso 2")
                N.Clic(N.Nombre("cmdReiniciar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Reinicio de las variables de radio frecuencia completado con exito", N.Html)
                Assert.DoesNotContain("U4 paso", N.Texto)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From VariablesRF Where IDUsuario = 'U4RF'"))
            End Sub)
        Finally
            DatosPrueba.BorraUsuario("U4RF")
        End Try
    End Sub

    ' DIA-02: a user that does not exist shows the user's error and lists nothing.
    <Fact>
    Public Sub VariablesRFDeUsuarioInexistenteMuestraElError()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexSistema", "Variables de RF por usuario")
                N.Llena(N.Nombre("txtIDUsuario"), "U4NADIE").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Falta información en la entidad Usuario para el IDUsuario U4NADIE", N.Html)
                Assert.DoesNotContain("Registros:", N.Texto)
            End Sub)
    End Sub
End Class
