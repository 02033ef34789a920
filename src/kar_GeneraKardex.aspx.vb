' Generates the kardex for one warehouse of the session's company and helps choose the period it
' covers. Page_Load checks access on every request, sending unauthorised users to an error page,
' and fills in the company only on the first load. cmdPeriodos runs DatosFechaKardex, which
' suggests start and end dates and times from stored periods and reports any problem through the
' _Err and _ErrorStr fields. cmdAceptar resolves the warehouse name, runs
' GeneraKardex_Class.CalculaKardex, and stamps the start and end times of that run on the page.
Option Explicit On
Imports System.Web.UI

Public Class kar_GeneraKardex : Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lbMensResultado As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHoraInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHoraFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtHoraInicio As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtHoraFin As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtFechaInicio As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFin As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPeriodos As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Error state passed from DatosFechaKardex to cmdPeriodos_ServerClick. Any nonzero value means
    ''' failure. A new page instance is built for each request, so these start at 0 and Nothing.
    ''' </summary>
    Private _Err As Integer
    Private _ErrorStr As String

#Region "Buscar datos de fechas"
    Private Sub DatosFechaKardex()
        Dim oFechaKardex As FechaKardex_Class = New FechaKardex_Class
        Dim dsFechaKardex As DataSet
        Dim dtFechaKardex As DataTable

        'Condiciones para la busqueda
        If txtIDBodega.Text = vbNullString Then
            ' Returns before any query runs, leaving the suggested date fields unchanged.
            _Err = 1
            _ErrorStr = "Seleccione una bodega"
            Exit Sub
        End If
        oFechaKardex.IDBodega = CLng(txtIDBodega.Text)
        oFechaKardex.IDCompania = CLng(CStr(Session("Cia")))
        'Datos para el ordenamiento
        oFechaKardex.CampoOrdena = "FechaInicial,FechaFinal"
        oFechaKardex.TipoOrdena = "ASC"

        dsFechaKardex = oFechaKardex.SeleccionaBuscaGeneral()
        If Not oFechaKardex.Err Then
            dtFechaKardex = dsFechaKardex.Tables(0)
            Dim dtFechaInicial As Date
            Dim dtFechaFinal As Date

            If dtFechaKardex.Rows.Count > 0 Then
                ' Rows are sorted ascending, so the last row is the most recent period,
                ' and its FechaFinal becomes the suggested start.
                dtFechaInicial = CDate(dtFechaKardex.Rows(dtFechaKardex.Rows.Count - 1).Item("FechaFinal"))
                dtFechaFinal = Date.Now

                ' Assigning False to the Integer field stores 0, which cmdPeriodos_ServerClick
                ' reads as success.
                _Err = False
                _ErrorStr = Nothing
            Else
                ' When the warehouse has no stored periods, the suggested range covers the last
                ' year up to now.
                dtFechaInicial = DateAdd(DateInterval.Year, -1, Date.Now)
                dtFechaFinal = Date.Now

                _Err = False
                _ErrorStr = Nothing
            End If

            ' Builds dd/MM/yyyy with zero padding, so day 5 and month 3 give "05/03/" followed by
            ' the four-digit year.
            txtFechaInicial.Text = Format(Day(dtFechaInicial), "00") & "/" & Format(Month(dtFechaInicial), "00") & "/" & Format(Year(dtFechaInicial), "0000")
            txtFechaFinal.Text = Format(Day(dtFechaFinal), "00") & "/" & Format(Month(dtFechaFinal), "00") & "/" & Format(Year(dtFechaFinal), "0000")

            ' Hour returns 0 to 23, so times are in 24-hour hh:mm:ss form. For example, 9 hours, 7
            ' minutes and 3 seconds gives "09:07:03".
            txtHoraInicial.Text = Format(Hour(dtFechaInicial), "00") & ":" & Format(Minute(dtFechaInicial), "00") & ":" & Format(Second(dtFechaInicial), "00")
            txtHoraFinal.Text = Format(Hour(dtFechaFinal), "00") & ":" & Format(Minute(dtFechaFinal), "00") & ":" & Format(Second(dtFechaFinal), "00")
        Else
            ' Any nonzero error from the query makes cmdPeriodos_ServerClick show ErrorStr.
            _Err = oFechaKardex.Err
            _ErrorStr = oFechaKardex.ErrorStr
        End If
        oFechaKardex = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim oSeg As New Seguridad_Class

        If Me.Page.IsPostBack = True Then
            oSeg.EliminaCookie(Me.Page)
        End If

        ' If validation fails, Response.Redirect ends the request, so the company fields below are
        ' never filled.
        If Not oSeg.Valida(User.Identity.Name, Session("Rol"), _
                       1, _
                       2, _
                       33, _
                       5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            oSeg = Nothing
        End If

        ' Runs only on the first load. On postbacks the text boxes keep the values that were
        ' posted back.
        If Not Page.IsPostBack Then
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        End If
    End Sub

#Region "Generar Kardex"

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim oKardex As GeneraKardex_Class = New GeneraKardex_Class
        Dim dtHoraInicio As DateTime
        Dim dtHoraTermino As DateTime

        ' The warehouse ID is required. Its name is looked up again on every run, so the name
        ' shown always matches the ID being processed.
        If txtIDBodega.Text <> vbNullString Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        Else
            Common_Class.DisplayError(Me, "Seleccione una bodega", False)
            Exit Sub
        End If

        ' The start time is taken before CalculaKardex, so the start and end fields together show
        ' how long the run took.
        dtHoraInicio = Date.Now
        txtFechaInicio.Text = Format(Day(dtHoraInicio), "00") & "/" & Format(Month(dtHoraInicio), "00") & "/" & Format(Year(dtHoraInicio), "0000")
        txtHoraInicio.Text = Format(Hour(dtHoraInicio), "00") & ":" & Format(Minute(dtHoraInicio), "00") & ":" & Format(Second(dtHoraInicio), "00")


        oKardex.CalculaKardex(CLng(txtIDBodega.Text), CLng(CStr(Session("Cia"))))

        If Not oKardex.Err Then
            ' The end time is written only on success. After a failure, the end fields keep
            ' whatever they held before.
            dtHoraTermino = Date.Now
            txtFechaFin.Text = Format(Day(dtHoraTermino), "00") & "/" & Format(Month(dtHoraTermino), "00") & "/" & Format(Year(dtHoraTermino), "0000")
            txtHoraFin.Text = Format(Hour(dtHoraTermino), "00") & ":" & Format(Minute(dtHoraTermino), "00") & ":" & Format(Second(dtHoraTermino), "00")

            Common_Class.DisplayMsg(Me, "Genera kardex", "Kardex generado con exito", False)
        Else
            Common_Class.DisplayError(Me, oKardex.ErrorStr, False)
        End If
        oKardex = Nothing
    End Sub
#End Region

    Private Sub cmdPeriodos_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPeriodos.ServerClick
        DatosFechaKardex()
        ' Shows an error only when DatosFechaKardex left _Err nonzero. On success, the filled date
        ' fields are the only result.
        If _Err <> 0 Then
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If
    End Sub
End Class
