' Shared helpers for the web pages: expiry codes become dates, dates become text or SQL literals,
' delimited strings are split and rebuilt, and stored locations, warehouse permissions and master
' labels are read or written. The `strConnDB` setting picks which database class the factory
' functions create, while `strDB` picks the dialect used by the SQL-fragment builders. So the two
' settings must name matching engines for the fragments to fit the connection. The decimal count
' is held in `nDECIMALES`. It stays 2 until `InicializaDecimales` loads the configured value.
' `ObtieneCaducidad` uses `FirstDateOfWeek`, and the date validators depend on `ConvierteFecha`
' throwing on dates that can't be parsed.
Imports System.Configuration
Imports Microsoft.VisualBasic
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Exception

Module General_Module
    Public BITACORAASIGNAUBICACION As Object = 10
    Public Const SISTEMA = 1
    ''' <summary>
    ''' Stays 2 until InicializaDecimales replaces it with the configured value.
    ''' </summary>
    Public nDECIMALES As Integer = 2
    Public Const ERRORDB = - 1
    Public Const HAY_REGISTROS = 1
    Public Const NO_HAY_REGISTROS = 0
    Public Const TAREA_SURTIDO = 5

    Public Const COMPLETO = 1
    Public Const INCOMPLETO = 2

    Public BITACORASURTIDO As Object = 20

    ''' <summary>
    ''' Holds the unit IDs that AgregaUnidadTiempo accepts: 1 minutes, 2 hours, 3 days.
    ''' </summary>
    Private Enum UnidadTiempo
        Minuto = 1
        Hora = 2
        Dia = 3
    End Enum

    Private Enum Recolector
        Siga = 0
        Alto = 1
    End Enum

    ''' <summary>
    ''' Result of Usuario_Class.LogIn, as the login pages read it: 1 signed in, -1 password
    ''' expired, 0 rejected.
    ''' </summary>
    Public Enum Login_Enum
        Ok = 1
        CaducoPassword = -1
        [Error] = 0
    End Enum

    ' kernel32's Sleep, which the host (Mono on Linux) lacks: the same pause through the framework.
    Public Sub Sleep(ByVal dwMilliseconds As Long)
        ' CInt throws OverflowException for values above Int32.MaxValue milliseconds.
        System.Threading.Thread.Sleep(CInt(dwMilliseconds))
    End Sub


    ''' <summary>
    ''' Chooses the parse by the length of valor. Three characters are a two-digit week plus the
    ''' last digit of the year, moved forward by the product's shelf-life days. Four characters are
    ''' a week plus a two-digit year. Five are a two-digit year plus a day of the year. Any other
    ''' length comes back unchanged. The Date results are assigned to a String, so the text follows
    ''' the current culture. Any exception returns Nothing.
    ''' </summary>
    Public Function ObtieneCaducidad(ByVal valor As String, ByVal IDProducto As String) As String
        Dim sCaducidadFinal As String = Nothing
        Dim dc As Date
        Dim sCaducidadAño As String = Nothing
        Dim iCaducidadDia As Integer = 0
        Dim iCaducidadSemana As Integer = 0
        Dim dCaducidad As Date
        Dim query As String = Nothing
        Dim clsDB As New DBNew_Class
        Dim iDiasCaducidad As Integer = 0

        Try
            Select Case valor.Length
                Case 3
                    'Es una fecha AñoSemana-JulianoAño(3 digitos)
                    If IDProducto <> Nothing Then
                        'Buscar caducidad del producto
                        query = "Select C.DiasCaducidad From Producto P"
                        query = query & " Inner Join Caducidad C on P.IDCaducidad = C.IDCaducidad"
                        query = query & " Where P.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
                        ' If the first value can't be converted to Integer, the exception reaches
                        ' the Catch and the method returns Nothing.
                        iDiasCaducidad = clsDB.ObtienePrimerDato(query)
                    End If

                    iCaducidadSemana = CInt(valor.Substring(0, 2))
                    sCaducidadAño = valor.Substring(2, 1)
                    Dim año As Integer = CInt(Date.Today.Year)
                    ' añoCad is the last digit of the current year, e.g. 2024 gives 4.
                    Dim añoCad As Integer = CInt(año.ToString.Substring(3, 1))
                    Dim añosistema As String = Date.Now.Today.ToString("yyyyMMdd")
                    ' The digit string is compared to the number as a number. With today in 2024,
                    ' "153" has digit 3 ≤ 4, so year "202"&"3" = 2023 is used. "157" has 7 > 4, so
                    ' 2027 - 10 = 2017 is used. A digit above the current one is taken as the
                    ' previous decade.
                    If sCaducidadAño <= añoCad Then
                        dc = FirstDateOfWeek(CInt(añosistema.Substring(0, 3) & sCaducidadAño), iCaducidadSemana)
                        sCaducidadFinal = dc.AddDays(iDiasCaducidad)
                    Else
                        dc = FirstDateOfWeek(CInt(añosistema.Substring(0, 3) & sCaducidadAño) - 10, iCaducidadSemana)
                        sCaducidadFinal = dc.AddDays(iDiasCaducidad)
                    End If
                Case 4 'Es una fecha AñoSemana-Año(4 digitos)
                    iCaducidadSemana = CInt(valor.Substring(0, 2))
                    sCaducidadAño = valor.Substring(2, 2)
                    dc = FirstDateOfWeek(CInt("20" & sCaducidadAño), iCaducidadSemana)
                    sCaducidadFinal = dc.AddDays(0)
                    dCaducidad = CDate(sCaducidadFinal)
                    ' Only when no product is given, a week whose computed date falls in a
                    ' different year than the code's year makes the result Nothing.
                    If IDProducto = Nothing AndAlso dCaducidad.Year <> CInt("20" & sCaducidadAño) Then
                        sCaducidadFinal = Nothing
                    End If

                Case 5 'Es Julian Año(5 digitos)
                    sCaducidadAño = valor.Substring(0, 2)
                    iCaducidadDia = CInt(valor.Substring(2, 3))
                    Dim SDate As New Date(CInt("20" & sCaducidadAño), 1, 1)
                    ' The day number is 1-based, so "24032" gives 1 Jan 2024 + 31 = 1 Feb 2024.
                    SDate = SDate.AddDays(iCaducidadDia - 1)
                    sCaducidadFinal = SDate.ToShortDateString
                    dCaducidad = CDate(sCaducidadFinal)
                    ' A day number past the year's end rolls into the next year. "23366" gives 1
                    ' Jan 2024, so the result becomes Nothing.
                    If dCaducidad.Year <> CInt("20" & sCaducidadAño) Then
                        sCaducidadFinal = Nothing
                    End If

                Case Else
                    'Es una fecha dia/mes/año(12/07/2009)
                    sCaducidadFinal = valor
            End Select
        Catch ex As Exception
            sCaducidadFinal = Nothing
        End Try

        Return sCaducidadFinal
    End Function


    ''' <summary>
    ''' Returns the last day (start + 6) of week weekOfYear, by the current culture's first day of
    ''' week and week rule. For example, take a Sunday-first culture using the FirstDay rule and the
    ''' year 2024. Jan 1 is a Monday, so daysToAdd = 0 - 1 and the base is 31 Dec 2023. Week 15
    ''' becomes 14 steps: 31 Dec + 98 = 7 Apr, plus 6 gives Sat 13 Apr 2024.
    ''' </summary>
    Public Function FirstDateOfWeek(ByVal year As Integer, ByVal weekOfYear As Integer) As Date
        ' January 1 of the given year
        Dim startOfYear As New Date(year, 1, 1)

        ' Saturday=6, Sunday=0, Monday=1, ... Friday=5
        Dim daysToAdd As Integer = (CInt(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) - CInt(startOfYear.DayOfWeek))

        ' The offset from the first day of the year or from the calculated first day of week of the year
        Dim firstDayOfWeekOfYear As Date = startOfYear.AddDays(daysToAdd)

        ' Get the current culture settings and
        ' extract the CultureInfo object that linked them
        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

        ' Use the Calendar object inside the CultureInfo
        ' to get the week of the year for the DateTime argument
        ' passed to the method.
        Dim currentWeek As Integer = ci.Calendar.GetWeekOfYear(startOfYear, ci.DateTimeFormat.CalendarWeekRule, ci.DateTimeFormat.FirstDayOfWeek)

        ' When Jan 1 sits in week 1, the base week is week 1 itself, so one fewer 7-day step is
        ' taken. Under rules that put Jan 1 in the prior year's last week, no step is removed.
        If currentWeek <= 1 Then
            weekOfYear -= 1
        End If

        Return firstDayOfWeekOfYear.AddDays(weekOfYear * 7).AddDays(6)
    End Function

    ''' <summary>
    ''' Creates the database class named by strConnDB. Only the SQL class gets the connection-string
    ''' key. A value other than SQL, ODBC or OLE leaves the Select with no match, and the function
    ''' returns Nothing.
    ''' </summary>
    Public Function TipoDB(Optional ByVal _paramConfig As String = "strConnSQL") As Object
        Select Case ConfigurationSettings.AppSettings.GetValues("strConnDB").GetValue(0)
            Case "SQL"
                Return New DBSql_Class(_paramConfig)
            Case "ODBC"
                Return New DBOdbc_Class
            Case "OLE"
                Return New DBOle_Class
        End Select
    End Function

    ''' <summary>
    ''' Same selection as TipoDB, for the transaction-capable classes. An unmatched setting returns
    ''' Nothing.
    ''' </summary>
    Public Function TipoTransaccionDB(Optional ByVal _paramConfig As String = "strConnSQL") As Object
        Select Case ConfigurationSettings.AppSettings.GetValues("strConnDB").GetValue(0)
            Case "SQL"
                Return New DBSQLTransaccion_Class(_paramConfig)
            Case "ODBC"
                Return New DBOdbcTransaccion_Class
            Case "OLE"
                Return New DBOleTransaccion_Class
        End Select
    End Function


    ''' <summary>
    ''' Late-bound through CObj. Only the SQL branch opens the connection it returns. ODBC and OLE
    ''' connections are returned as their classes produce them.
    ''' </summary>
    Public Function TipoConexionDB() As Object
        Select Case ConfigurationSettings.AppSettings.GetValues("strConnDB").GetValue(0)
            Case "SQL"
                TipoConexionDB = CObj(New DBSql_Class()).ConectaSqlDB
                TipoConexionDB.Open()
            Case "ODBC"
                TipoConexionDB = CObj(New DBOdbc_Class()).ConectaOdbcDB
            Case "OLE"
                TipoConexionDB = CObj(New DBOle_Class()).ConectaOleDB
        End Select
    End Function
    Public Function ObtieneNombreDB(Optional ByVal _paramConfig As String = "strConnSQL") As String
        Dim sConexionCadena As String = ConfigurationSettings.AppSettings.GetValues(_paramConfig).GetValue(0)
        Dim sIniCatalog As String = "Initial Catalog="
        ' Takes the text before the first ";" and drops the 16 characters of "Initial Catalog=".
        ' So the connection string must begin with that key. "Initial Catalog=Almacen;Data
        ' Source=x" yields "Almacen". Only the local copy is shortened by the ByRef call.
        Return Mid(ObtieneSubCadena(sConexionCadena, ";"), sIniCatalog.Length + 1)
    End Function

    Public Function NumeroDecimales() As Integer
        Return ConfiguracionSistema_Class.ValorNumeroDecimales(SISTEMA)
    End Function

    Public Sub InicializaDecimales()
        ' Must run before code reads nDECIMALES if the configured count is wanted instead of the
        ' default 2.
        nDECIMALES = NumeroDecimales()
    End Sub

    Public Function ConvierteFecha(ByVal fechaStr As String) As Date
        Dim fechaStr1 As String = "12/31/2000"
        Dim fechaStr2 As String
        Dim fechaStr3 As String
        Dim dato1 As String
        Dim dato2 As String
        Dim dato3 As String


        fechaStr3 = fechaStr
        ' Without a "/", InStr gives 0 and Mid receives length -1. The ArgumentException is
        ' outside the Try and reaches the caller.
        dato1 = Mid(fechaStr3, 1, InStr(fechaStr3, "/") - 1)
        fechaStr3 = Mid(fechaStr3, InStr(fechaStr3, "/") + 1)
        dato2 = Mid(fechaStr3, 1, InStr(fechaStr3, "/") - 1)
        dato3 = Mid(fechaStr3, InStr(fechaStr3, "/") + 1)
        fechaStr2 = dato2 & "/" & dato1 & "/" & dato3
        fechaStr = dato1 & "/" & dato2 & "/" & dato3
        Try
            Dim dPrueba As Date = CDate(fechaStr1)
            ConvierteFecha = CDate(fechaStr2)
        Catch FECHAEX As System.Exception
            ' A failure here is thrown from inside the Catch, so an unparsable date propagates to
            ' the caller. esFecha relies on this.
            ConvierteFecha = CDate(fechaStr)
        End Try
    End Function

    ''' <summary>
    ''' No zero padding: 5 Mar 2024 gives "5/3/2024".
    ''' </summary>
    Public Function ConvierteFecha(ByVal fechaDate As Date) As String
        Dim sDay, sMonth, sYear As String


        sDay = DatePart(DateInterval.Day, fechaDate)
        sMonth = DatePart(DateInterval.Month, fechaDate)
        sYear = DatePart(DateInterval.Year, fechaDate)

        ConvierteFecha = sDay & "/" & sMonth & "/" & sYear
    End Function

    Public Function ConvierteFechaHora(ByVal fechaDate As Date) As String
        Dim sDay, sMonth, sYear As String
        Dim sHour, sMinute, sSecond As String


        sDay = DatePart(DateInterval.Day, fechaDate)
        sMonth = DatePart(DateInterval.Month, fechaDate)
        sYear = DatePart(DateInterval.Year, fechaDate)
        sHour = DatePart(DateInterval.Hour, fechaDate)
        sMinute = DatePart(DateInterval.Minute, fechaDate)
        sSecond = DatePart(DateInterval.Second, fechaDate)

        ' Unpadded as well: 5 Mar 2024 9:07:03 gives "5/3/2024 9:7:3".
        ConvierteFechaHora = sDay & "/" & sMonth & "/" & sYear & " " & sHour & ":" & sMinute & ":" & sSecond
    End Function

    Public Function FormateaFecha(ByVal Fecha As Date) As String
        Dim sCadenaFecha As String
        ' Uses strDB, not strConnDB. For SQL the result is a quoted literal such as '20240305'. An
        ' engine with no branch returns the uninitialized string, Nothing.
        Select Case ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
            Case "SQL"
                sCadenaFecha = "'" & Format(Year(Fecha), "0000")
                sCadenaFecha = sCadenaFecha & Format(Month(Fecha), "00")
                sCadenaFecha = sCadenaFecha & Format(Microsoft.VisualBasic.Day(Fecha), "00") & "'"
            Case "ORA"
                sCadenaFecha = "TO_DATE('" & Format(Year(Fecha), "0000") & "/"
                sCadenaFecha = sCadenaFecha & Format(Month(Fecha), "00") & "/"
                sCadenaFecha = sCadenaFecha & Format(Microsoft.VisualBasic.Day(Fecha), "00")
                sCadenaFecha = sCadenaFecha & "','YYYY/MM/DD')"
            Case "DB2"
        End Select
        Return sCadenaFecha
    End Function

    Public Function FormateaFechaHora(ByVal Fecha As Date) As String
        Dim sCadenaFecha As String
        Select Case ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
            Case "SQL"
                ' The SQL branch yields a literal such as '20240305 09:07:03'.
                sCadenaFecha = "'" & Format(Year(Fecha), "0000")
                sCadenaFecha = sCadenaFecha & Format(Month(Fecha), "00")
                sCadenaFecha = sCadenaFecha & Format(Microsoft.VisualBasic.Day(Fecha), "00") & " "
                sCadenaFecha = sCadenaFecha & Format(Hour(Fecha), "00") & ":"
                sCadenaFecha = sCadenaFecha & Format(Microsoft.VisualBasic.Minute(Fecha), "00") & ":"
                sCadenaFecha = sCadenaFecha & Format(Microsoft.VisualBasic.Second(Fecha), "00") & "'"
            Case "ORA"
                sCadenaFecha = "TO_DATE('" & Format(Year(Fecha), "0000") & "/"
                sCadenaFecha = sCadenaFecha & Format(Month(Fecha), "00") & "/"
                sCadenaFecha = sCadenaFecha & Format(Microsoft.VisualBasic.Day(Fecha), "00") & " "
                sCadenaFecha = sCadenaFecha & Format(Hour(Fecha), "00") & ":"
                sCadenaFecha = sCadenaFecha & Format(Minute(Fecha), "00")
                sCadenaFecha = sCadenaFecha & Format(Second(Fecha), "00")
                sCadenaFecha = sCadenaFecha & "','YYYY/MM/DD HH24:MI:SS')"
            Case "DB2"
        End Select
        Return sCadenaFecha
    End Function
    Public Function FormatoYYYYMMDD(ByVal Fecha As Date) As String
        Return Year(Fecha) & Format(Month(Fecha), "00") & Format(Microsoft.VisualBasic.Day(Fecha), "00")
    End Function
    Public Function FormatoYYYYMM(ByVal Fecha As Date) As String
        ' The day is fixed at 00, e.g. "20240300". FormatoYYYY likewise gives "20240000". The year
        ' is not padded.
        Return Year(Fecha) & Format(Month(Fecha), "00") & "00"
    End Function
    Public Function FormatoYYYY(ByVal Fecha As Date) As String
        Return Year(Fecha) & "0000"
    End Function

    Public Function FormatoDDMMYY(ByVal Fecha As Date) As String
        ' Format with "00" pads but never truncates, so the year keeps all four digits: 5 Mar 2024
        ' gives "05032024".
        Return Format(Microsoft.VisualBasic.Day(Fecha), "00") & Format(Month(Fecha), "00") & Format(Year(Fecha), "00")
    End Function

    Public Function NombreMes(ByVal iMes As Integer) As String
        ' lngSQL "Esp" selects Spanish abbreviations, and any other value selects English. A month
        ' outside 1–12 returns Nothing.
        If ConfigurationSettings.AppSettings.GetValues("lngSQL").GetValue(0) = "Esp" Then
            Select Case iMes
                Case 1
                    NombreMes = "Ene"
                Case 2
                    NombreMes = "Feb"
                Case 3
                    NombreMes = "Mar"
                Case 4
                    NombreMes = "Abr"
                Case 5
                    NombreMes = "May"
                Case 6
                    NombreMes = "Jun"
                Case 7
                    NombreMes = "Jul"
                Case 8
                    NombreMes = "Ago"
                Case 9
                    NombreMes = "Sep"
                Case 10
                    NombreMes = "Oct"
                Case 11
                    NombreMes = "Nov"
                Case 12
                    NombreMes = "Dic"
            End Select
        Else
            Select Case iMes
                Case 1
                    NombreMes = "Jan"
                Case 2
                    NombreMes = "Feb"
                Case 3
                    NombreMes = "Mar"
                Case 4
                    NombreMes = "Apr"
                Case 5
                    NombreMes = "May"
                Case 6
                    NombreMes = "Jun"
                Case 7
                    NombreMes = "Jul"
                Case 8
                    NombreMes = "Aug"
                Case 9
                    NombreMes = "Sep"
                Case 10
                    NombreMes = "Oct"
                Case 11
                    NombreMes = "Nov"
                Case 12
                    NombreMes = "Dec"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Puts the separator only between two present parts. ("a","b",",") gives "a,b", and
    ''' (Nothing,"b",",") gives "b". When both are Nothing, the result is the separator alone.
    ''' </summary>
    Public Function ConcatenaCadena(ByVal Cadena1 As String, ByVal Cadena2 As String, ByVal Separador As String) As String

        If Cadena1 = Nothing And Cadena2 <> Nothing Then
            Cadena1 = Cadena2
        ElseIf Cadena1 <> Nothing And Cadena2 = Nothing Then
            Cadena1 = Cadena1
        Else
            Cadena1 = Cadena1 & Separador & Cadena2
        End If

        Return Cadena1
    End Function


    Public Function FtoCampoCantidad(ByVal NombreCampo As String) As String
        Dim sCadenaFormatoCampo As String
        ' Wraps the column so NULL reads as 0, with the null function of the strDB engine.
        ' NombreCampo is inserted as given.
        Select Case ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
            Case "SQL"
                sCadenaFormatoCampo = " ISNULL(" & NombreCampo & ",0)"
            Case "ORA"
                sCadenaFormatoCampo = " NVL(" & NombreCampo & ",0)"
            Case "DB2"
                sCadenaFormatoCampo = " VALUE(" & NombreCampo & ",0)"
        End Select
        Return sCadenaFormatoCampo
    End Function

    Public Function FtoCampoString(ByVal NombreCampo As String) As String
        Dim sCadenaFormatoCampo As String
        Select Case ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
            Case "SQL"
                sCadenaFormatoCampo = " ISNULL(" & NombreCampo & ",'')"
            Case "ORA"
                sCadenaFormatoCampo = " NVL(" & NombreCampo & ",'')"
            Case "DB2"
                sCadenaFormatoCampo = " VALUE(" & NombreCampo & ",'')"
        End Select
        Return sCadenaFormatoCampo
    End Function

    ''' <summary>
    ''' Checks the day/month/year shape. A "/" must be present, day and month must be numeric, month
    ''' must be 1–12 and the day must fit a fixed table where February allows 29. ConvierteFecha
    ''' must then parse it. "31/04/2024" fails the table. "29/02/2023" passes the table but
    ''' ConvierteFecha throws, so the result is False.
    ''' </summary>
    Public Function esFecha(ByVal Fecha As String) As Boolean
        Dim tvDia As String
        Dim tvMes As String
        Dim tvYear As String
        Dim tvBandera As String

        If InStr(Fecha, "/") > 0 Then
            Try
                tvBandera = Fecha
                tvDia = Mid(tvBandera, 1, InStr(tvBandera, "/") - 1)
                tvBandera = Mid(tvBandera, InStr(tvBandera, "/") + 1)
                tvMes = Mid(tvBandera, 1, InStr(tvBandera, "/") - 1)
                tvBandera = Mid(tvBandera, InStr(tvBandera, "/") + 1)
                tvYear = tvBandera
                esFecha = True
            Catch FECHAEX As System.Exception
                esFecha = False
            End Try
            If esFecha = True Then
                ' AndAlso stops at a non-numeric part, so the string-to-number comparisons after
                ' it only run on numeric text.
                If IsNumeric(tvDia) AndAlso IsNumeric(tvMes) AndAlso tvDia > 0 AndAlso tvDia < 32 Then
                    If tvMes > 0 AndAlso tvMes < 13 Then
                        Select Case tvMes
                            Case 1, 3, 5, 7, 8, 10, 12
                                If tvDia > 0 AndAlso tvDia <= 31 Then
                                    esFecha = True
                                Else
                                    esFecha = False
                                End If
                            Case 2
                                If tvDia > 0 AndAlso tvDia <= 29 Then
                                    esFecha = True
                                Else
                                    esFecha = False
                                End If
                            Case 4, 6, 9, 11
                                If tvDia > 0 AndAlso tvDia <= 30 Then
                                    esFecha = True
                                Else
                                    esFecha = False
                                End If
                        End Select
                    Else
                        esFecha = False
                    End If
                Else
                    esFecha = False
                End If
            End If
        Else
            esFecha = False
        End If

        If esFecha = True Then
            Try
                ' The result is discarded. Only whether the call throws matters here.
                ConvierteFecha(Fecha)
            Catch FECHAEX As System.Exception
                esFecha = False
            End Try
        End If

    End Function


    ''' <summary>
    ''' Repeats esFecha, also requires a numeric year, then tries day-first and month-first parses.
    ''' IsDate on ConvierteFecha's Date result is always true. That call runs only after esFecha has
    ''' already shown it won't throw.
    ''' </summary>
    Public Function ValidaFecha(ByVal Fecha As String) As Boolean
        Dim tvDia As String
        Dim tvMes As String
        Dim tvYear As String
        Dim tvBandera As String


        If esFecha(Fecha) = True AndAlso IsDate(ConvierteFecha(Fecha)) = True Then

            If InStr(Fecha, "/") > 0 Then
                tvBandera = Fecha
                tvDia = Mid(tvBandera, 1, InStr(tvBandera, "/") - 1)
                tvBandera = Mid(tvBandera, InStr(tvBandera, "/") + 1)
                tvMes = Mid(tvBandera, 1, InStr(tvBandera, "/") - 1)
                tvBandera = Mid(tvBandera, InStr(tvBandera, "/") + 1)
                tvYear = tvBandera

                If IsNumeric(tvDia) And IsNumeric(tvMes) And IsNumeric(tvYear) Then
                    Try
                        ' The fixed day-first probe throws in month-first cultures, so those go
                        ' straight to the month/day/year attempt.
                        Dim dPrueba As Date = CDate("31/12/2000")
                        dPrueba = CDate(tvDia & "/" & tvMes & "/" & tvYear)
                        ValidaFecha = True
                    Catch FECHAEX As System.Exception
                        Try
                            Dim dPrueba2 As Date = CDate(tvMes & "/" & tvDia & "/" & tvYear)
                            ValidaFecha = True
                        Catch FECHAEX2 As System.Exception
                            ValidaFecha = False
                        End Try
                    End Try
                Else
                    ValidaFecha = False
                End If
            Else
                ValidaFecha = False
            End If
        Else
            ValidaFecha = False
        End If
    End Function

    ''' <summary>
    ''' Returns the old-style outer-join marker for the strDB engine: "*" as in "*=" for SQL Server,
    ''' or "(+)" for Oracle.
    ''' </summary>
    Public Function CadenaOuter() As String


        Select Case ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
            Case "SQL"
                CadenaOuter = "*"
            Case "ORA"
                CadenaOuter = "(+)"
            Case "DB2"
                CadenaOuter = "Falta definir"
        End Select
        Return CadenaOuter
    End Function

    ''' <summary>
    ''' (" S ","S","N") gives "S". On a mismatch the trimmed ValorF is returned.
    ''' </summary>
    Public Function SSi(ByVal CampoTexto As String, ByVal ValorV As String, ByVal ValorF As String) As String
        If Trim(CampoTexto) = ValorV Then
            SSi = ValorV
        Else
            SSi = Trim(ValorF)
        End If
    End Function


    ''' <summary>
    ''' Loads the location by warehouse and ID, and saves it unblocked only if the load did not set
    ''' Err. A failed load is ignored without notice.
    ''' </summary>
    Public Sub LiberaUbicacion(ByVal _IDBodega As Long, ByVal _IDUbicacion As Long)
        Dim clsUbicacion As New Ubicacion_Class
        clsUbicacion.IDBodega = _IDBodega
        clsUbicacion.IDUbicacion = _IDUbicacion
        clsUbicacion.SeleccionaProceso()
        If Not clsUbicacion.Err Then
            clsUbicacion.IDBloqueo = 1 '1=DESBLOQUEADO
            clsUbicacion.Modifica()
        End If
    End Sub

    Public Sub LiberaEstadoUbicacion(ByVal _IDBodega As Long, ByVal _IDUbicacion As Long)
        Dim clsUbicacion As New Ubicacion_Class
        clsUbicacion.IDBodega = _IDBodega
        clsUbicacion.IDUbicacion = _IDUbicacion
        clsUbicacion.SeleccionaProceso()
        If Not clsUbicacion.Err Then
            clsUbicacion.IDBloqueo = 1 '1=DESBLOQUEADO
            ' Unlike LiberaUbicacion, this also resets the location's state before saving.
            clsUbicacion.IDEstadoUbicacion = 1 '1=DISPONIBLE
            clsUbicacion.Modifica()
        End If
    End Sub

    ''' <summary>
    ''' Replaces every occurrence of _charOri in place, one per recursive call, and searches from
    ''' the start each time. "a-b-c" with "-" → "/" gives "a/b/c". _charNew must not contain
    ''' _charOri, or the recursion never ends.
    ''' </summary>
    Public Sub CambiaCaracter(ByRef _cadena As String, ByVal _charOri As String, ByVal _charNew As String)
        If InStr(_cadena, _charOri) <> 0 Then
            Dim strPos As Integer = InStr(_cadena, _charOri)
            _cadena = Mid(_cadena, 1, strPos - 1) & _charNew & Mid(_cadena, strPos + Len(_charOri))
            CambiaCaracter(_cadena, _charOri, _charNew)
        End If
    End Sub

    ''' <summary>
    ''' Removes each occurrence of CadenaBusca and expects a one-character search string, since each
    ''' match advances the position by one. "1,2,3" with "," gives "123": pieces "1" and "2" are
    ''' taken at each match, then "3" after the last. With no match, the input comes back trimmed.
    ''' The pieces are not trimmed.
    ''' </summary>
    Public Function BuscaEliminaCadena(ByVal CadenaBusca As String, ByVal Cadena As String) As String
        Dim CadenaE As String
        Dim PosActual As Integer = 0
        Dim PosAnterior As Integer
        Dim PosFinal As Integer = 0

        PosFinal = Cadena.IndexOf(CadenaBusca, PosActual)
        If PosFinal = -1 Then
            BuscaEliminaCadena = Cadena.Trim
            Exit Function
        End If
        While PosFinal >= 0
            PosFinal = Cadena.IndexOf(CadenaBusca, PosActual)
            If PosFinal >= 0 Then
                CadenaE = Cadena.Substring(PosActual, PosFinal - PosActual)
                BuscaEliminaCadena = BuscaEliminaCadena + CadenaE
                PosAnterior = PosFinal
                PosActual = PosFinal + 1
            Else
                PosFinal = Cadena.Length
                PosActual = PosAnterior + 1
                CadenaE = Cadena.Substring(PosActual, PosFinal - PosActual)
                BuscaEliminaCadena = BuscaEliminaCadena + CadenaE

                Exit While
            End If
        End While
    End Function


    ''' <summary>
    ''' Pops the first token and shortens the ByRef Cadena past the one-character delimiter.
    ''' "10,20,30" returns "10" and leaves "20,30". The last token comes back trimmed and sets
    ''' Cadena to Nothing, which lets callers loop until Nothing. A Nothing Cadena throws
    ''' NullReferenceException.
    ''' </summary>
    Public Function ObtieneSubCadena(ByRef Cadena As String, ByVal Delimitador As String) As String
        'Cuando se pasa una cadena de numeros separados por comas
        'Y se quiere obtener el primer eleemnto de la cadena
        Dim PosInicio As Integer = 0
        Dim PosFin As Integer = 0
        Dim SubCadena As String
        PosFin = Cadena.IndexOf(Delimitador, PosInicio)
        If PosFin = -1 Then
            SubCadena = Cadena.Trim
            Cadena = Nothing
        Else
            SubCadena = Cadena.Substring(PosInicio, PosFin - PosInicio)
            Cadena = Cadena.Substring(PosFin + 1, Cadena.Length - PosFin - 1)
        End If
        Return SubCadena
    End Function

    Public Function AgregaHoraAFecha(ByVal dFechaFin As Date,
                                     ByVal Horas As Integer,
                                     ByVal Minutos As Integer,
                                     ByVal Segundos As Integer) As Date
        Dim dFechaFinCotizada = dFechaFin
        ' Hours, minutes and seconds are added in turn, and negative amounts subtract.
        dFechaFinCotizada = DateAdd(DateInterval.Hour, Horas, dFechaFinCotizada)
        dFechaFinCotizada = DateAdd(DateInterval.Minute, Minutos, dFechaFinCotizada)
        dFechaFinCotizada = DateAdd(DateInterval.Second, Segundos, dFechaFinCotizada)
        AgregaHoraAFecha = dFechaFinCotizada
    End Function

    ''' <summary>
    ''' Writes only the ByRef output that matches the unit, leaving the other two as the caller
    ''' passed them. An unknown unit ID changes nothing.
    ''' </summary>
    Public Sub AgregaUnidadTiempo(ByVal IDUnidadTiempo As Integer, ByVal Tiempo As Integer, ByRef Minutos As Integer, ByRef Horas As Integer, ByRef Dias As Integer)
        Select Case IDUnidadTiempo
            Case UnidadTiempo.Minuto
                Minutos = Tiempo
            Case UnidadTiempo.Hora
                Horas = Tiempo
            Case UnidadTiempo.Dia
                Dias = Tiempo
        End Select
    End Sub

    Public Function AgregaDiaAFecha(ByVal dFechaFin As Date,
                                    ByVal Dias As Integer) As Date
        Dim dFechaFinCotizada = dFechaFin
        dFechaFinCotizada = DateAdd(DateInterval.Day, Dias, dFechaFinCotizada)
        AgregaDiaAFecha = dFechaFinCotizada
    End Function

    Public Function RestaDiaAFecha(ByVal dFechaFin As Date,
                                   ByVal Dias As Integer) As Date
        Dim dFechaFinCotizada = dFechaFin
        ' Negates the count so the same DateAdd moves the date backwards.
        Dias = Dias * -1
        dFechaFinCotizada = DateAdd(DateInterval.Day, Dias, dFechaFinCotizada)
        RestaDiaAFecha = dFechaFinCotizada
    End Function

    Public Function ObtieneHora(ByVal dFechaHora As Date) As String
        Dim iHora, iMinuto, iSegundo As Integer
        Dim HoraCadena As String
        Dim MinutoCadena As String
        Dim SegundoCadena As String


        ' DatePart gives 0–23, and values below 10 get a leading "0", so 9:07:03 becomes
        ' "09:07:03".
        iHora = DatePart(DateInterval.Hour, dFechaHora)
        If iHora < 10 Then
            HoraCadena = ConcatenaCadena("0", iHora, "")
        Else
            HoraCadena = iHora
        End If

        iMinuto = DatePart(DateInterval.Minute, dFechaHora)
        If iMinuto < 10 Then
            MinutoCadena = ConcatenaCadena("0", iMinuto, "")
        Else
            MinutoCadena = iMinuto
        End If

        iSegundo = DatePart(DateInterval.Second, dFechaHora)
        If iSegundo < 10 Then
            SegundoCadena = ConcatenaCadena("0", iSegundo, "")
        Else
            SegundoCadena = iSegundo
        End If

        ObtieneHora = ConcatenaCadena(ConcatenaCadena(HoraCadena, MinutoCadena, ":"), SegundoCadena, ":")

    End Function

    ''' <summary>
    ''' Returns Nothing when access is granted. If the warehouse can't be loaded, the warehouse
    ''' class's error text is returned. If the user–warehouse–company record fails to load, a fixed
    ''' message is returned. Callers test for Nothing.
    ''' </summary>
    Public Function ValidaPermisoBodega(ByVal IDBodega As Long, ByVal IDCompania As Long, ByVal IDUsuario As String) As String

        Dim clsBodega As New Bodega_Class
        Dim clsUsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        ValidaPermisoBodega = Nothing
        clsBodega.IDBodega = IDBodega
        clsBodega.SeleccionaProceso()
        If Not clsBodega.Err Then
            clsUsuarioBodegaCompania.IDBodega = IDBodega
            clsUsuarioBodegaCompania.IDCompania = IDCompania
            clsUsuarioBodegaCompania.IDUsuario = IDUsuario
            clsUsuarioBodegaCompania.SeleccionaProceso()
            If clsUsuarioBodegaCompania.Err Then
                ValidaPermisoBodega = "El usuario no tiene permisos para la bodega indicada"
            End If
        Else
            ValidaPermisoBodega = clsBodega.ErrorStr
        End If
    End Function

    ''' <summary>
    ''' Splits on commas with the same loop as BuscaEliminaCadena and adds each trimmed piece to the
    ''' late-bound list's Items. "a, b,c" adds "a", "b" and "c". Text with no comma becomes a single
    ''' item.
    ''' </summary>
    Public Sub ComboBusqueda(ByVal Cadena As String, ByRef ddlBusqueda As Object)
        Dim CadenaE As String
        Dim PosActual As Integer = 0
        Dim PosAnterior As Integer
        Dim PosFinal As Integer = 0

        PosFinal = Cadena.IndexOf(",", PosActual)
        If PosFinal = -1 Then
            ddlBusqueda.Items.Add(Cadena.Trim)
            Exit Sub
        End If
        While PosFinal >= 0
            PosFinal = Cadena.IndexOf(",", PosActual)
            If PosFinal >= 0 Then

                CadenaE = Cadena.Substring(PosActual, PosFinal - PosActual)
                ddlBusqueda.Items.Add(CadenaE.Trim)
                PosAnterior = PosFinal
                PosActual = PosFinal + 1
            Else
                PosFinal = Cadena.Length
                PosActual = PosAnterior + 1
                CadenaE = Cadena.Substring(PosActual, PosFinal - PosActual)
                ddlBusqueda.Items.Add(CadenaE.Trim)
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Reads fixed positions dd/mm/yyyy. "05/03/2024" parses, but "5/3/2024" makes Mid return "5/",
    ''' the conversion throws, and the invalid-date message is set. DateDiff counts day boundaries
    ''' from now: on 1 Mar 2024, "31/03/2024" gives 30, which fails a minimum of 45. The return
    ''' value is a Boolean.
    ''' </summary>
    Public Function ValidaDiasCaducidad(ByVal sFechaCaducidad As String, ByVal iDiasCaducidad As Integer, ByRef msgError As String)
        Dim ValidoDiasCaducidad As Boolean = False

        Try
            Dim Dia As Integer = Mid(sFechaCaducidad, 1, 2)
            Dim Mes As Integer = Mid(sFechaCaducidad, 4, 2)
            Dim Anio As Integer = CInt(Mid(sFechaCaducidad, 7, 4))
            Dim fechafin As Date = New Date(Anio, Mes, Dia)
            Dim totdays As Integer = DateDiff(DateInterval.Day, Now, fechafin)
            If totdays >= iDiasCaducidad Then
                ValidoDiasCaducidad = True
            Else
                msgError = "El producto caduca en " & totdays.ToString & " dias. Solo se puede recibir si caducara en mas de " & iDiasCaducidad.ToString & " dias"
            End If
        Catch ex As Exception
            msgError = "La fecha de caducidad indicada no es valida"
        End Try

        Return ValidoDiasCaducidad
    End Function

    Public Function ObtieneLote(ByRef LoteProveedor As String) As String
        ObtieneLote = Nothing
        Try
            ' With no "|", Split gives the whole string as element 0. A Nothing input throws, and
            ' the Catch returns Nothing.
            ObtieneLote = LoteProveedor.Split("|")(0)
        Catch ex As Exception
            ObtieneLote = LoteProveedor
        End Try
    End Function

    Public Function ObtieneMarca(ByRef LoteProveedor As String) As String
        ObtieneMarca = Nothing
        Try
            ' "L123|M9" gives "M9". Without a "|", index 1 is out of range and the Catch returns
            ' the whole string.
            ObtieneMarca = LoteProveedor.Split("|")(1)
        Catch ex As Exception
            ObtieneMarca = LoteProveedor
        End Try
    End Function

    ''' <summary>
    ''' Copies the header checkbox state to every row. Each row's last cell must hold an
    ''' HtmlInputCheckBox as its second control. Otherwise the cast or the index throws. No value is
    ''' returned.
    ''' </summary>
    Public Function SeleccionaChkBoxGrid(ByRef _DataGrid As System.Web.UI.WebControls.DataGrid,
                                         ByRef _CheckBox As System.Web.UI.WebControls.CheckBox)
        Dim dgItem As System.Web.UI.WebControls.DataGridItem
        Dim lCicloGrid As Long
        For lCicloGrid = 0 To _DataGrid.Items.Count - 1
            dgItem = _DataGrid.Items.Item(lCicloGrid)
            CType(dgItem.Cells(_DataGrid.Columns.Count - 1).Controls(1), Web.UI.HtmlControls.HtmlInputCheckBox).Checked = _CheckBox.Checked
        Next
    End Function

    Public Function ObtieneIDUnidadProductoCMR(ByRef _IDUnidadMedida As String) As Long
        Dim clsDB As New DBNew_Class
        Dim sCantidad As String
        sCantidad = clsDB.ObtienePrimerDato("SELECT IDUnidadProducto FROM UnidadProducto(NOLOCK)WHERE IDUnidadMedidaIngreso='" & Replace(_IDUnidadMedida, "'", "''") & "'")
        ' A missing row or non-numeric value gives -1. The ByRef argument is not modified.
        If IsNumeric(sCantidad) Then
            Return CLng(sCantidad)
        End If
        Return -1
    End Function


    ''' <summary>
    ''' Sends a single T-SQL batch that, inside a transaction, inserts a CargaEmbarque row for each
    ''' RegistroSurtido row with this master label and state 5 or 7. The destination comes from the
    ''' joined DocumentoSalida. The first returned value is 'EXITO' after a successful run,
    ''' including when no rows match, or the server's error message after a rollback.
    ''' </summary>
    Public Function InsertaEtiquetaMaestraCarga(ByRef _EtiquetaMaestra As String)
        Dim sQuery As String
        Dim clsDB As New DBNew_Class
        Dim sRespuesta As String
        sQuery = "  BEGIN TRY" & vbCrLf
        sQuery = sQuery & " BEGIN TRAN" & vbCrLf
        sQuery = sQuery & "    INSERT INTO CargaEmbarque(IDBodega,EtiquetaMaestra,IDDestino,IDEstadoCarga,FechaHora)" & vbCrLf
        sQuery = sQuery & "    SELECT RS.IDBodega,RS.EtiquetaMaestra,DS.IDDestino,1,GETDATE()" & vbCrLf
        sQuery = sQuery & "    FROM RegistroSurtido RS(NOLOCK)" & vbCrLf
        sQuery = sQuery & "    " & vbTab & "INNER JOIN DocumentoSalida DS(NOLOCK)ON DS.IDDocumentoSalida=RS.IDDocumentoSalida AND DS.IDCompania=RS.IDCompania" & vbCrLf
        sQuery = sQuery & "    WHERE RS.EtiquetaMaestra='" & Replace(_EtiquetaMaestra, "'", "''") & "'" & vbCrLf
        sQuery = sQuery & "        AND RS.IDEstadoRegistroSurtido IN (5,7)" & vbCrLf
        sQuery = sQuery & " " & vbTab & vbTab & "SELECT 'EXITO'" & vbCrLf
        sQuery = sQuery & " " & vbTab & "COMMIT " & vbCrLf
        sQuery = sQuery & " END TRY" & vbCrLf
        sQuery = sQuery & " BEGIN CATCH " & vbCrLf
        ' The message is selected before ROLLBACK, so it is the first value ObtienePrimerDato
        ' reads.
        sQuery = sQuery & "    SELECT error_message()" & vbCrLf
        sQuery = sQuery & "    ROLLBACK TRAN" & vbCrLf
        sQuery = sQuery & " END CATCH" & vbCrLf
        sRespuesta = clsDB.ObtienePrimerDato(sQuery)
        Return sRespuesta
    End Function


End Module
