' Stands in for ASP.NET's mobile controls (Label, TextBox, Command, Link), which Mono lacks.
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI

Namespace System.Web.UI.MobileControls

    Public MustInherit Class TextControl
        Inherits MobileControl

        Public Property Text() As String
            Get
                Dim o As Object = ViewState("Text")
                If o Is Nothing Then Return ""
                Return CStr(o)
            End Get
            Set(ByVal value As String)
                ViewState("Text") = value
            End Set
        End Property

        ' Text written between the tags in markup.
        Protected Overrides Sub AddParsedSubObject(ByVal obj As Object)
            If TypeOf obj Is LiteralControl Then
                Text = CType(obj, LiteralControl).Text.Trim()
            Else
                MyBase.AddParsedSubObject(obj)
            End If
        End Sub
    End Class

    Public Class Label
        Inherits TextControl

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<span id=""" & ClientID & """>" & Encode(Text) & "</span>")
            WriteBreak(writer)
        End Sub
    End Class

    ' A text field; its value comes back with each postback.
    Public Class TextBox
        Inherits TextControl
        Implements IPostBackDataHandler

        Public Property Password() As Boolean
            Get
                Return CBool(If(ViewState("Password"), False))
            End Get
            Set(ByVal value As Boolean)
                ViewState("Password") = value
            End Set
        End Property

        Public Property Numeric() As Boolean
            Get
                Return CBool(If(ViewState("Numeric"), False))
            End Get
            Set(ByVal value As Boolean)
                ViewState("Numeric") = value
            End Set
        End Property

        Public Property MaxLength() As Integer
            Get
                Return CInt(If(ViewState("MaxLength"), 0))
            End Get
            Set(ByVal value As Integer)
                ViewState("MaxLength") = value
            End Set
        End Property

        ' Width in characters.
        Public Property Size() As Integer
            Get
                Return CInt(If(ViewState("Size"), 0))
            End Get
            Set(ByVal value As Integer)
                ViewState("Size") = value
            End Set
        End Property

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim v As String = postCollection(postDataKey)
            If v Is Nothing OrElse v = Text Then Return False
            Text = v
            Return True
        End Function

        ''' <summary>
        ''' Empty in this stub, and the class has no TextChanged event, so a changed posted value
        ''' only updates Text; ASP.NET's mobile TextBox raises TextChanged from this call.
        ''' </summary>
        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<input type=""" & If(Password, "password", "text") & """ name=""" & UniqueID & """ id=""" & ClientID & """")
            If Not Password Then writer.Write(" value=""" & Encode(Text) & """")
            If Numeric Then writer.Write(" inputmode=""numeric""")
            If MaxLength > 0 Then writer.Write(" maxlength=""" & MaxLength & """")
            If Size > 0 Then writer.Write(" size=""" & Size & """")
            writer.Write(" />")
            WriteBreak(writer)
        End Sub
    End Class

    ' A submit button raising Click.
    Public Class Command
        Inherits TextControl
        Implements IPostBackEventHandler

        Public Event Click As EventHandler

        Protected Overridable Sub OnClick(ByVal e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            ' Only Click is raised, and eventArgument is ignored; ASP.NET's mobile Command also
            ' raises ItemCommand with its CommandName and CommandArgument, which this stub lacks.
            OnClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<input type=""submit"" name=""" & UniqueID & """ id=""" & ClientID & """ value=""" & Encode(Text) & """ />")
            WriteBreak(writer)
        End Sub
    End Class

    ' A link; NavigateUrl "#formId" shows that Form of the page.
    Public Class Link
        Inherits TextControl
        Implements IPostBackDataHandler

        Public Property NavigateUrl() As String
            Get
                Return CStr(ViewState("NavigateUrl"))
            End Get
            Set(ByVal value As String)
                ViewState("NavigateUrl") = value
            End Set
        End Property

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Return postCollection(postDataKey) IsNot Nothing
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            Dim p As MobilePage = CType(Page, MobilePage)
            Dim f As Form = TryCast(p.FindControl(NavigateUrl.Substring(1)), Form)
            If f IsNot Nothing Then p.ActiveForm = f
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim url As String = If(NavigateUrl, "")
            If url.StartsWith("#") Then
                writer.Write("<button type=""submit"" name=""" & UniqueID & """ value=""1"">" & Encode(Text) & "</button>")
            Else
                writer.Write("<a id=""" & ClientID & """ href=""" & Encode(ResolveUrl(url)) & """>" & Encode(Text) & "</a>")
            End If
            WriteBreak(writer)
        End Sub
    End Class

End Namespace
