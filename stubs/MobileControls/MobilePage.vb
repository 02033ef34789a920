' Stands in for ASP.NET's mobile controls (System.Web.UI.MobileControls.MobilePage), which Mono lacks.
' The page renders one HTML form holding the active mobile Form; the other Forms keep their state but are not shown.
' Markup: <%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
'   <mobile:Form id="frmX" runat="server"><mobile:Panel id="PanelX" runat="server">
'     <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
'       <mobile:TextBox id="txtX" runat="server" /> <mobile:Command id="cmdX" runat="server" OnClick="cmdX_Click" Text="Aceptar" />
'     </ContentTemplate></Choice></mobile:DeviceSpecific></mobile:Panel></mobile:Form>
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace System.Web.UI.MobileControls

    Public Class MobilePage
        Inherits Page

        Private _htmlForm As HtmlForm
        Private _activated As Boolean

        ' Every control of the markup goes into one server-side HTML form, so view state and postbacks work.
        Protected Overrides Sub AddParsedSubObject(ByVal obj As Object)
            If _htmlForm Is Nothing Then
                _htmlForm = New HtmlForm()
                _htmlForm.ID = "MobilePageForm"
                Controls.Add(_htmlForm)
            End If
            _htmlForm.Controls.Add(CType(obj, Control))
        End Sub

        Private Function Forms() As List(Of Form)
            Dim lst As New List(Of Form)
            If _htmlForm IsNot Nothing Then
                For Each c As Control In _htmlForm.Controls
                    If TypeOf c Is Form Then lst.Add(CType(c, Form))
                Next
            End If
            Return lst
        End Function

        ' The form shown: the one set last (kept in view state), else the first Form of the page.
        Public Property ActiveForm() As Form
            Get
                Dim id As String = CStr(ViewState("ActiveForm"))
                Dim lst As List(Of Form) = Forms()
                For Each f As Form In lst
                    If f.ID = id Then Return f
                Next
                If lst.Count > 0 Then Return lst(0)
                Return Nothing
            End Get
            Set(ByVal value As Form)
                Dim old As Form = ActiveForm
                ViewState("ActiveForm") = value.ID
                If old IsNot value Then
                    If old IsNot Nothing Then old.RaiseDeactivate()
                    _activated = True
                    value.RaiseActivate()
                End If
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' On the first request the form shown (the first, unless Load chose another) is activated.
            Dim f As Form = ActiveForm
            If Not IsPostBack AndAlso Not _activated AndAlso f IsNot Nothing Then
                ViewState("ActiveForm") = f.ID
                _activated = True
                f.RaiseActivate()
            End If
        End Sub

        Public Sub RedirectToMobilePage(ByVal url As String)
            Response.Redirect(url)
        End Sub

        Public Sub RedirectToMobilePage(ByVal url As String, ByVal endResponse As Boolean)
            Response.Redirect(url, endResponse)
        End Sub

        ' Called when a postback's view state can't be restored.
        Protected Overridable Sub OnViewStateExpire(ByVal e As EventArgs)
            Throw New HttpException("The page's view state has expired.")
        End Sub

        Protected Overrides Function LoadPageStateFromPersistenceMedium() As Object
            Try
                Return MyBase.LoadPageStateFromPersistenceMedium()
            Catch ex As Exception When Not TypeOf ex Is Threading.ThreadAbortException
                OnViewStateExpire(EventArgs.Empty)
                Return Nothing
            End Try
        End Function

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim f As Form = ActiveForm
            writer.Write("<!DOCTYPE html>" & vbLf & "<html><head><meta name=""viewport"" content=""width=device-width"" /><title>")
            If f IsNot Nothing Then writer.Write(HttpUtility.HtmlEncode(f.Title))
            writer.Write("</title></head><body>")
            MyBase.Render(writer)
            writer.Write("</body></html>")
        End Sub

    End Class

End Namespace
