' Stands in for ASP.NET's mobile controls (MobileControl, Panel, Form, DeviceSpecific, StyleSheet), which Mono lacks.
Imports System.Web
Imports System.Web.UI

Namespace System.Web.UI.MobileControls

    ' Base of the mobile controls: plain HTML, each control on its own line.
    Public MustInherit Class MobileControl
        Inherits Control

        Public Property BreakAfter() As Boolean
            Get
                Dim o As Object = ViewState("BreakAfter")
                Return o Is Nothing OrElse CBool(o)
            End Get
            Set(ByVal value As Boolean)
                ViewState("BreakAfter") = value
            End Set
        End Property

        Protected Sub WriteBreak(ByVal writer As HtmlTextWriter)
            If BreakAfter Then writer.Write("<br />")
        End Sub

        Protected Function Encode(ByVal s As String) As String
            Return HttpUtility.HtmlEncode(s)
        End Function
    End Class

    ' A group of controls; its Content holds the controls of the DeviceSpecific choice inside it.
    Public Class Panel
        Inherits MobileControl

        Private _content As TemplateContainer

        Public ReadOnly Property Content() As Panel
            Get
                EnsureContent()
                Return _content
            End Get
        End Property

        Private Sub EnsureContent()
            If _content IsNot Nothing Then Return
            If TypeOf Me Is TemplateContainer Then
                _content = CType(Me, TemplateContainer)
                Return
            End If
            _content = New TemplateContainer()
            For Each c As Control In Controls
                If TypeOf c Is DeviceSpecific Then
                    Dim ch As DeviceSpecificChoice = CType(c, DeviceSpecific).SelectedChoice
                    If ch IsNot Nothing AndAlso ch.ContentTemplate IsNot Nothing Then ch.ContentTemplate.InstantiateIn(_content)
                    Exit For
                End If
            Next
            Controls.Add(_content)
        End Sub

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            EnsureContent()
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div id=""" & ClientID & """>")
            RenderChildren(writer)
            writer.Write("</div>")
        End Sub
    End Class

    ' Holds the controls of a content template.
    Public Class TemplateContainer
        Inherits Panel
        Implements INamingContainer
    End Class

    ' One screen of a mobile page; only the page's ActiveForm is shown.
    Public Class Form
        Inherits Panel

        Public Event Activate As EventHandler
        Public Event Deactivate As EventHandler

        Private _header As Panel

        Public Property Title() As String
            Get
                Return CStr(ViewState("Title"))
            End Get
            Set(ByVal value As String)
                ViewState("Title") = value
            End Set
        End Property

        ' Controls shown above the form's own (e.g. a stylesheet link).
        Public ReadOnly Property Header() As Panel
            Get
                Return _header
            End Get
        End Property

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            _header = New Panel()
            Controls.AddAt(0, _header)
            MyBase.OnInit(e)
        End Sub

        Friend Sub RaiseActivate()
            OnActivate(EventArgs.Empty)
        End Sub

        Friend Sub RaiseDeactivate()
            OnDeactivate(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnActivate(ByVal e As EventArgs)
            RaiseEvent Activate(Me, e)
        End Sub

        Protected Overridable Sub OnDeactivate(ByVal e As EventArgs)
            RaiseEvent Deactivate(Me, e)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim p As MobilePage = TryCast(Page, MobilePage)
            If p IsNot Nothing AndAlso p.ActiveForm IsNot Me Then Return
            MyBase.Render(writer)
        End Sub
    End Class

    ' Holds the template choices of a Panel; renders nothing itself.
    <ControlBuilder(GetType(DeviceSpecificControlBuilder))>
    <ParseChildren(False)>
    Public Class DeviceSpecific
        Inherits Control

        ' All devices are served plain HTML: the first choice applies.
        Public ReadOnly Property SelectedChoice() As DeviceSpecificChoice
            Get
                For Each c As Control In Controls
                    If TypeOf c Is DeviceSpecificChoice Then Return CType(c, DeviceSpecificChoice)
                Next
                Return Nothing
            End Get
        End Property

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class DeviceSpecificControlBuilder
        Inherits ControlBuilder

        Public Overrides Function GetChildControlType(ByVal tagName As String, ByVal attribs As IDictionary) As Type
            If String.Equals(tagName, "Choice", StringComparison.OrdinalIgnoreCase) Then Return GetType(DeviceSpecificChoice)
            Return MyBase.GetChildControlType(tagName, attribs)
        End Function

        Public Overrides Function AllowWhitespaceLiterals() As Boolean
            Return False
        End Function
    End Class

    ' One <Choice> of a DeviceSpecific, holding a <ContentTemplate>.
    <ParseChildren(True)>
    Public Class DeviceSpecificChoice
        Inherits Control

        Public Property Filter() As String

        Public Property Xmlns() As String

        <PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(GetType(TemplateContainer))>
        Public Property ContentTemplate() As ITemplate
    End Class

    ' Styles are left to the site's CSS; a StyleSheet renders nothing.
    Public Class StyleSheet
        Inherits MobileControl

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        End Sub
    End Class

End Namespace
