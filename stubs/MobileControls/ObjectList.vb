' Stands in for ASP.NET's mobile controls (ObjectList, its items, commands and events), which Mono lacks.
Imports System.Collections
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace System.Web.UI.MobileControls

    ' One row of an ObjectList: its field values as text, by position or field name.
    Public Class ObjectListItem
        Private _fields As String()
        Private _values As String()

        Friend Sub New(ByVal fields As String(), ByVal values As String())
            _fields = fields
            _values = values
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As String
            Get
                Return _values(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal field As String) As String
            Get
                Return _values(Array.FindIndex(_fields, Function(f) String.Equals(f, field, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property
    End Class

    Public Class ObjectListCommand
        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal text As String)
            Me.Name = name
            Me.Text = text
        End Sub

        Public Property Name() As String
        Public Property Text() As String
    End Class

    Public Class ObjectListCommandCollection
        Inherits ObjectModel.Collection(Of ObjectListCommand)

        ' The position of the command with this name (any case), or -1.
        Public Overloads Function IndexOf(ByVal name As String) As Integer
            For i As Integer = 0 To Count - 1
                If String.Equals(Item(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class ObjectListCommandEventArgs
        Inherits CommandEventArgs

        Private _item As ObjectListItem
        Private _source As Object

        Public Sub New(ByVal item As ObjectListItem, ByVal commandSource As Object, ByVal originalArgs As CommandEventArgs)
            MyBase.New(originalArgs)
            _item = item
            _source = commandSource
        End Sub

        Public ReadOnly Property ListItem() As ObjectListItem
            Get
                Return _item
            End Get
        End Property

        Public ReadOnly Property CommandSource() As Object
            Get
                Return _source
            End Get
        End Property
    End Class

    Public Class ObjectListShowCommandsEventArgs
        Inherits EventArgs

        Private _item As ObjectListItem
        Private _commands As ObjectListCommandCollection

        Public Sub New(ByVal item As ObjectListItem, ByVal commands As ObjectListCommandCollection)
            _item = item
            _commands = commands
        End Sub

        Public ReadOnly Property ListItem() As ObjectListItem
            Get
                Return _item
            End Get
        End Property

        Public ReadOnly Property Commands() As ObjectListCommandCollection
            Get
                Return _commands
            End Get
        End Property
    End Class

    ' A <Field> declared in an ObjectList's markup: the data column it shows.
    Public Class ObjectListField
        Inherits Control

        ''' <summary>
        ''' Only DataField is kept. ASP.NET's ObjectListField also has Title, DataFormatString and
        ''' Visible, and this stub neither holds nor applies any of them.
        ''' </summary>
        Public Property DataField() As String
    End Class

    Public Class ObjectListControlBuilder
        Inherits ControlBuilder

        Public Overrides Function GetChildControlType(ByVal tagName As String, ByVal attribs As IDictionary) As Type
            If String.Equals(tagName, "Field", StringComparison.OrdinalIgnoreCase) Then Return GetType(ObjectListField)
            Return MyBase.GetChildControlType(tagName, attribs)
        End Function

        Public Overrides Function AllowWhitespaceLiterals() As Boolean
            Return False
        End Function
    End Class

    Public Delegate Sub ObjectListCommandEventHandler(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
    Public Delegate Sub ObjectListShowCommandsEventHandler(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)

    ' A list of data rows. Each row shows its LabelField (default the first field) as a button; choosing a row
    ' raises ShowItemCommands and shows the row's fields with the Commands, each raising ItemCommand.
    ' The fields are the declared <Field>s in their order, then (AutoGenerateFields) the data's other columns.
    <ControlBuilder(GetType(ObjectListControlBuilder))>
    <ParseChildren(False)>
    Public Class ObjectList
        Inherits MobileControl
        Implements IPostBackDataHandler

        Private _commands As New ObjectListCommandCollection
        Private _fields As String() = New String() {}
        Private _declared As New List(Of ObjectListField)
        Private _rows As New ArrayList  ' of String()
        Private _posted As String

        Public Event ItemCommand As ObjectListCommandEventHandler
        Public Event ShowItemCommands As ObjectListShowCommandsEventHandler

        Public Property DataSource() As Object

        Public Property AutoGenerateFields() As Boolean = True

        Protected Overrides Sub AddParsedSubObject(ByVal obj As Object)
            If TypeOf obj Is ObjectListField Then
                _declared.Add(CType(obj, ObjectListField))
            ElseIf Not TypeOf obj Is LiteralControl Then
                MyBase.AddParsedSubObject(obj)
            End If
        End Sub

        Public ReadOnly Property Commands() As ObjectListCommandCollection
            Get
                Return _commands
            End Get
        End Property

        Public Property LabelField() As String
            Get
                Return CStr(ViewState("LabelField"))
            End Get
            Set(ByVal value As String)
                ViewState("LabelField") = value
            End Set
        End Property

        Public Property MoreText() As String
            Get
                Return If(CStr(ViewState("MoreText")), "More")
            End Get
            Set(ByVal value As String)
                ViewState("MoreText") = value
            End Set
        End Property

        Public Property BackCommandText() As String
            Get
                Return If(CStr(ViewState("BackCommandText")), "Back")
            End Get
            Set(ByVal value As String)
                ViewState("BackCommandText") = value
            End Set
        End Property

        ' The row whose details are shown, -1 in the list view.
        Public Property SelectedIndex() As Integer
            Get
                Return CInt(If(ViewState("SelectedIndex"), -1))
            End Get
            Set(ByVal value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        Private Function RowItem(ByVal i As Integer) As ObjectListItem
            Return New ObjectListItem(_fields, CType(_rows(i), String()))
        End Function

        ' Sets the fields from the declared ones and (AutoGenerateFields) the data's other columns.
        Private Function FieldColumns(ByVal columns As String()) As String()
            Dim cols As List(Of String) = (From f As ObjectListField In _declared Select f.DataField).ToList()
            If AutoGenerateFields Then cols.AddRange(From c In columns Where Not cols.Contains(c))
            _fields = cols.ToArray()
            Return _fields
        End Function

        ''' <summary>
        ''' Unlike ASP.NET's ObjectList, binding here raises no ItemDataBind event and reads no
        ''' DataMember. A DataSet always gives its first table, and each value is kept only as its
        ''' Convert.ToString text.
        ''' </summary>
        Protected Overrides Sub OnDataBinding(ByVal e As EventArgs)
            MyBase.OnDataBinding(e)
            _rows.Clear()
            SelectedIndex = -1
            Dim src As Object = DataSource
            If TypeOf src Is DataSet Then src = CType(src, DataSet).Tables(0)
            If TypeOf src Is DataTable Then
                Dim t As DataTable = CType(src, DataTable)
                Dim cols As String() = FieldColumns((From c As DataColumn In t.Columns Select c.ColumnName).ToArray())
                For Each r As DataRow In t.Rows
                    _rows.Add((From c In cols Select Convert.ToString(r(c))).ToArray())
                Next
            ElseIf src IsNot Nothing Then
                Dim props As PropertyDescriptorCollection = Nothing
                Dim cols As String() = Nothing
                For Each o As Object In CType(src, IEnumerable)
                    If props Is Nothing Then
                        props = TypeDescriptor.GetProperties(o)
                        cols = FieldColumns((From p As PropertyDescriptor In props Select p.Name).ToArray())
                    End If
                    _rows.Add((From c In cols Select Convert.ToString(props(c).GetValue(o))).ToArray())
                Next
            End If
        End Sub

        ''' <summary>
        ''' Row and command choices arrive here as posted data. ASP.NET's ObjectList takes them as
        ''' post-back events through IPostBackEventHandler instead.
        ''' </summary>
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            _posted = postCollection(postDataKey)
            Return _posted IsNot Nothing
        End Function

        ' Posted values: "s<row>" shows a row, "c<row>:<command>" runs a command on it, "b" goes back to the list.
        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            Dim i As Integer
            If _posted.StartsWith("s") AndAlso Integer.TryParse(_posted.Substring(1), i) AndAlso i < _rows.Count Then
                SelectedIndex = i
                RaiseEvent ShowItemCommands(Me, New ObjectListShowCommandsEventArgs(RowItem(i), _commands))
            ElseIf _posted.StartsWith("c") Then
                Dim k As Integer = _posted.IndexOf(":"c)
                If k > 1 AndAlso Integer.TryParse(_posted.Substring(1, k - 1), i) AndAlso i < _rows.Count Then
                    SelectedIndex = -1
                    Dim name As String = _posted.Substring(k + 1)
                    RaiseEvent ItemCommand(Me, New ObjectListCommandEventArgs(RowItem(i), Me, New CommandEventArgs(name, Nothing)))
                End If
            Else
                SelectedIndex = -1
            End If
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Return New Triplet(MyBase.SaveViewState(), _fields, _rows)
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            Dim t As Triplet = CType(savedState, Triplet)
            MyBase.LoadViewState(t.First)
            _fields = CType(t.Second, String())
            _rows = CType(t.Third, ArrayList)
        End Sub

        ''' <summary>
        ''' Writes fixed HTML buttons itself, so the markup need not match ASP.NET's. ASP.NET's
        ''' mobile controls render through a device adapter chosen for the requesting browser.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div id=""" & ClientID & """>")
            Dim sel As Integer = SelectedIndex
            If sel >= 0 AndAlso sel < _rows.Count Then
                Dim values As String() = CType(_rows(sel), String())
                writer.Write("<table>")
                For f As Integer = 0 To _fields.Length - 1
                    writer.Write("<tr><td>" & Encode(_fields(f)) & "</td><td>" & Encode(values(f)) & "</td></tr>")
                Next
                writer.Write("</table>")
                For Each c As ObjectListCommand In _commands
                    writer.Write("<button type=""submit"" name=""" & UniqueID & """ value=""c" & sel & ":" & Encode(c.Name) & """>" & Encode(c.Text) & "</button><br />")
                Next
                writer.Write("<button type=""submit"" name=""" & UniqueID & """ value=""b"">" & Encode(BackCommandText) & "</button>")
            Else
                Dim labelIndex As Integer = Math.Max(0, Array.FindIndex(_fields, Function(f) String.Equals(f, LabelField, StringComparison.OrdinalIgnoreCase)))
                For i As Integer = 0 To _rows.Count - 1
                    Dim values As String() = CType(_rows(i), String())
                    Dim label As String = If(labelIndex < values.Length, values(labelIndex), "")
                    writer.Write("<button type=""submit"" name=""" & UniqueID & """ value=""s" & i & """>" & Encode(label) & "</button> ")
                    writer.Write("<button type=""submit"" name=""" & UniqueID & """ value=""s" & i & """>" & Encode(MoreText) & "</button><br />")
                Next
            End If
            writer.Write("</div>")
        End Sub
    End Class

End Namespace
