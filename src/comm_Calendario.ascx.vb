''' <summary>
''' Draws a month calendar into a fixed grid of 42 labels, six rows of seven days, for a year and
''' month picked from two drop-down lists. On the first request Page_Load fills both lists through
''' Common_Class and draws the current month. After that, a change in either list calls
''' Fecha_Change, which reads both lists and redraws. All drawing goes through LlenaMes, which finds
''' the weekday of the 1st and the month's length, then writes every label in turn and leaves cells
''' before the 1st and after the last day empty.
''' </summary>
Public Class comm_Calendario
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' The selected item's value is converted with CLng as the year and later narrowed with CInt
    ''' for DateSerial, so each value must be a whole number within Integer range.
    ''' </summary>
    Protected WithEvents ddlAno As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Only the position of the selected item is used, read as month = index + 1, so the list must
    ''' hold the months in order with January at index 0.
    ''' </summary>
    Protected WithEvents ddlMeses As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Label1 to Label42 form the grid row by row, and Label1 to Label7 are the first week from
    ''' Sunday to Saturday. Cell n shows n - x + 1, where x is the weekday number of the 1st, when
    ''' that value lies between 1 and the month's length; otherwise the cell is empty.
    ''' </summary>
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents Label15 As System.Web.UI.WebControls.Label
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As System.Web.UI.WebControls.Label
    Protected WithEvents Label20 As System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As System.Web.UI.WebControls.Label
    Protected WithEvents Label23 As System.Web.UI.WebControls.Label
    Protected WithEvents Label24 As System.Web.UI.WebControls.Label
    Protected WithEvents Label25 As System.Web.UI.WebControls.Label
    Protected WithEvents Label26 As System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As System.Web.UI.WebControls.Label
    Protected WithEvents Label30 As System.Web.UI.WebControls.Label
    Protected WithEvents Label31 As System.Web.UI.WebControls.Label
    Protected WithEvents Label32 As System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As System.Web.UI.WebControls.Label
    Protected WithEvents Label35 As System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As System.Web.UI.WebControls.Label
    Protected WithEvents Label40 As System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Metodos"

    Private Sub LlenaMes(ByVal Ano As Long, ByVal Mes As Integer)
        Dim inicio As Date
        Dim x As Integer
        Dim contador As Integer = 1
        Dim dias As Integer

        ' The first day of the month, whatever the culture's date order.
        inicio = DateSerial(CInt(Ano), Mes, 1)

        ' With the default first day of the week, DatePart numbers Sunday 1 through Saturday 7, so
        ' x is also the first-row cell that holds the 1st: a month starting on Wednesday gives x =
        ' 4 and puts day 1 in Label4.
        x = DatePart(DateInterval.Weekday, inicio)

        Select Case Mes
            Case 1, 3, 5, 7, 8, 10, 12
                dias = 31
            Case 2
                ' February gets 29 days in a leap year.
                If Date.IsLeapYear(CInt(Ano)) Then
                    dias = 29
                Else
                    dias = 28
                End If
            Case Else
                dias = 30
        End Select

        ' dias becomes one past the last day, so the later tests "contador + 1 < dias" accept day
        ' numbers up to and including the month's length. For a 30-day month dias is 31, so day 30
        ' is shown and 31 is not.
        dias = dias + 1

        'Primer Domingo
        If x = 1 Then
            ' Each of the seven If blocks matches one value of x. It blanks the x - 1 cells before
            ' the 1st and numbers the rest of the first row from 1. Afterwards contador holds the
            ' number written in Label7, which is 8 - x, and the rows below continue from it. The
            ' first row never goes past day 7, so it needs no month-length check.
            Me.Label1.Text = CStr(contador)
            contador += 1
            Me.Label2.Text = CStr(contador)
            contador += 1
            Me.Label3.Text = CStr(contador)
            contador += 1
            Me.Label4.Text = CStr(contador)
            contador += 1
            Me.Label5.Text = CStr(contador)
            contador += 1
            Me.Label6.Text = CStr(contador)
            contador += 1
            Me.Label7.Text = CStr(contador)
        End If

        'Primer Lunes
        If x = 2 Then
            ' Setting Text to Nothing renders an empty cell and replaces any number written when
            ' an earlier month was drawn.
            Me.Label1.Text = Nothing
            Me.Label2.Text = CStr(contador)
            contador += 1
            Me.Label3.Text = CStr(contador)
            contador += 1
            Me.Label4.Text = CStr(contador)
            contador += 1
            Me.Label5.Text = CStr(contador)
            contador += 1
            Me.Label6.Text = CStr(contador)
            contador += 1
            Me.Label7.Text = CStr(contador)
        End If

        'Primer Martes
        If x = 3 Then
            Me.Label1.Text = Nothing
            Me.Label2.Text = Nothing
            Me.Label3.Text = CStr(contador)
            contador += 1
            Me.Label4.Text = CStr(contador)
            contador += 1
            Me.Label5.Text = CStr(contador)
            contador += 1
            Me.Label6.Text = CStr(contador)
            contador += 1
            Me.Label7.Text = CStr(contador)
        End If

        'Primer Miércoles
        If x = 4 Then
            Me.Label1.Text = Nothing
            Me.Label2.Text = Nothing
            Me.Label3.Text = Nothing
            Me.Label4.Text = CStr(contador)
            contador += 1
            Me.Label5.Text = CStr(contador)
            contador += 1
            Me.Label6.Text = CStr(contador)
            contador += 1
            Me.Label7.Text = CStr(contador)
        End If

        'Primer Jueves
        If x = 5 Then
            Me.Label1.Text = Nothing
            Me.Label2.Text = Nothing
            Me.Label3.Text = Nothing
            Me.Label4.Text = Nothing
            Me.Label5.Text = CStr(contador)
            contador += 1
            Me.Label6.Text = CStr(contador)
            contador += 1
            Me.Label7.Text = CStr(contador)
        End If

        'Primer Viernes
        If x = 6 Then
            Me.Label1.Text = Nothing
            Me.Label2.Text = Nothing
            Me.Label3.Text = Nothing
            Me.Label4.Text = Nothing
            Me.Label5.Text = Nothing
            Me.Label6.Text = CStr(contador)
            contador += 1
            Me.Label7.Text = CStr(contador)
        End If

        'Primer Sábado
        If x = 7 Then
            Me.Label1.Text = Nothing
            Me.Label2.Text = Nothing
            Me.Label3.Text = Nothing
            Me.Label4.Text = Nothing
            Me.Label5.Text = Nothing
            Me.Label6.Text = Nothing
            Me.Label7.Text = CStr(contador)
        End If

        '2
        Me.Label8.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        ' From row two on, each label shows contador + 1, the day after the one last written, or
        ' an empty string once that passes the month's end, and contador then advances by one.
        ' Example: a 31-day month starting on Wednesday leaves contador at 4 after row one, so
        ' Label8 shows 5, Label34 shows 31, and Label35 onward stay empty because 32 < 32 is
        ' false.
        contador += 1
        ' IIf evaluates both branches and returns Object, so CStr turns either the Integer day or
        ' the empty string into the label text.
        Me.Label9.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label10.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label11.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label12.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label13.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label14.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))

        '3
        contador += 1
        ' Each row opens with the increment carried over from the row above, so contador still
        ' equals the last day written and Label15 continues directly after Label14.
        Me.Label15.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label16.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label17.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label18.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label19.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label20.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label21.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))

        '4
        contador += 1
        Me.Label22.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label23.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label24.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label25.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label26.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label27.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label28.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))

        '5
        contador += 1
        Me.Label29.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label30.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label31.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label32.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label33.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label34.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label35.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))

        '6
        contador += 1
        ' Row six is reached only by long months starting late in the week. A 31-day month
        ' starting on Saturday (x = 7) ends in Label37, the furthest any month reaches, so Label38
        ' to Label42 are always empty.
        Me.Label36.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label37.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label38.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label39.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label40.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label41.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
        contador += 1
        Me.Label42.Text = CStr(IIf(contador + 1 < dias, contador + 1, ""))
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On a postback the grid is not redrawn here; only Fecha_Change redraws it.
        If Not Page.IsPostBack Then
            Common_Class.LlenaComboAnos(Me.ddlAno, DatePart(DateInterval.Year, Now))
            Common_Class.LlenaComboMeses(Me.ddlMeses)
            ' On the first load the grid shows the current month from the server clock. The
            ' Integer from DatePart widens to Long for Ano, and LlenaMes narrows it back with
            ' CInt.
            LlenaMes(DatePart(DateInterval.Year, Now), DatePart(DateInterval.Month, Now))
        End If
    End Sub

#Region "Controles"

    ''' <summary>
    ''' One handler serves both lists, so changing either the year or the month redraws from the
    ''' current selection of both. The year list must have a selected item whose value converts with
    ''' CLng, otherwise the call throws before any label changes.
    ''' </summary>
    Private Sub Fecha_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlAno.SelectedIndexChanged, ddlMeses.SelectedIndexChanged
        LlenaMes(CLng(ddlAno.SelectedItem.Value), ddlMeses.SelectedIndex + 1)
    End Sub

#End Region


End Class
