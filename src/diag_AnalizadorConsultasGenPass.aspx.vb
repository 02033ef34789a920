Option Explicit On
Imports System.Data.SqlClient

Imports System.Web.Security
Public Class diag_AnalizadorConsultasGenPass
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No debe eliminarse ni moverse.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método
    'No debe eliminarse ni moverse.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub GeneraPassword()
        Dim sPassword As String
        Dim dHoy As Date = ConvierteFecha(CStr(Date.Today))
        Dim iDia As Integer = DatePart(DateInterval.Day, dHoy)
        Dim iMes As Integer = DatePart(DateInterval.Month, dHoy)
        Dim iAno As Integer = DatePart(DateInterval.Year, dHoy)

        sPassword = CStr(iDia) & CStr(iMes) & CStr(iAno)
        sPassword = FormsAuthentication.HashPasswordForStoringInConfigFile(CStr(sPassword), "MD5")
        txtPassword.Text = sPassword

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then

        Else

        End If

    End Sub


    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        GeneraPassword()
    End Sub
End Class
