' Stands in for ASP.NET's mobile controls (List, SelectionList, MobileListItem and their events), which Mono lacks.
Imports System.Collections
Imports System.Collections.Specialized
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace System.Web.UI.MobileControls

    Public Class MobileListItem
        Private _value As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub

        Public Sub New(ByVal text As String, ByVal value As String)
            Me.Text = text
            _value = value
        End Sub

        Public Property Text() As String

        ' The text when no value was given.
        Public Property Value() As String
            Get
                Return If(_value, Text)
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property

        Public Property Selected() As Boolean
    End Class

    Public Class MobileListItemCollection
        Inherits ObjectModel.Collection(Of MobileListItem)

        Public Overloads Sub Add(ByVal text As String)
            Add(New MobileListItem(text))
        End Sub

        ' Items as text/value pairs, for view state.
        Friend Function Save() As ArrayList
            Dim a As New ArrayList
            For Each it As MobileListItem In Me
                a.Add(New Pair(it.Text, it.Value))
            Next
            Return a
        End Function

        Friend Sub Load(ByVal a As ArrayList)
            Clear()
            For Each p As Pair In a
                Add(New MobileListItem(CStr(p.First), CStr(p.Second)))
            Next
        End Sub

        ' Items from a data source (a DataSet's first table, a DataTable or DataView, or any list).
        Friend Sub Fill(ByVal source As Object, ByVal textField As String, ByVal valueField As String)
            Clear()
            For Each o As Object In DataRows(source)
                Dim t As String = FieldText(o, textField)
                Add(New MobileListItem(t, If(String.IsNullOrEmpty(valueField), t, FieldText(o, valueField))))
            Next
        End Sub

        Friend Shared Function DataRows(ByVal source As Object) As IEnumerable
            ' A DataSet always yields its first table here; ASP.NET's mobile lists can pick
            ' another table through DataMember, which this stub lacks.
            If TypeOf source Is DataSet Then source = CType(source, DataSet).Tables(0)
            If TypeOf source Is DataTable Then source = CType(source, DataTable).DefaultView
            If source Is Nothing Then Return New ArrayList
            Return CType(source, IEnumerable)
        End Function

        Friend Shared Function FieldText(ByVal row As Object, ByVal field As String) As String
            If String.IsNullOrEmpty(field) Then Return Convert.ToString(row)
            Return Convert.ToString(DataBinder.GetPropertyValue(row, field))
        End Function
    End Class

    Public Class ListCommandEventArgs
        Inherits CommandEventArgs

        Private _item As MobileListItem
        Private _source As Object

        Public Sub New(ByVal item As MobileListItem, ByVal commandSource As Object)
            MyBase.New(item.Value, item)
            _item = item
            _source = commandSource
        End Sub

        Public ReadOnly Property ListItem() As MobileListItem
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

    Public Delegate Sub ListCommandEventHandler(ByVal sender As Object, ByVal e As ListCommandEventArgs)

    ' A list of items, each a button raising ItemCommand.
    Public Class List
        Inherits MobileControl
        Implements IPostBackDataHandler

        Private _items As New MobileListItemCollection
        Private _chosen As Integer = -1

        Public Event ItemCommand As ListCommandEventHandler

        Public ReadOnly Property Items() As MobileListItemCollection
            Get
                Return _items
            End Get
        End Property

        Public Property DataSource() As Object
        Public Property DataTextField() As String
        Public Property DataValueField() As String

        Protected Overrides Sub OnDataBinding(ByVal e As EventArgs)
            MyBase.OnDataBinding(e)
            If DataSource IsNot Nothing Then _items.Fill(DataSource, DataTextField, DataValueField)
        End Sub

        Protected Overridable Sub OnItemCommand(ByVal e As ListCommandEventArgs)
            RaiseEvent ItemCommand(Me, e)
        End Sub

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Return Integer.TryParse(postCollection(postDataKey), _chosen) AndAlso _chosen >= 0 AndAlso _chosen < _items.Count
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            OnItemCommand(New ListCommandEventArgs(_items(_chosen), Me))
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Return New Pair(MyBase.SaveViewState(), _items.Save())
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            Dim p As Pair = CType(savedState, Pair)
            MyBase.LoadViewState(p.First)
            _items.Load(CType(p.Second, ArrayList))
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div id=""" & ClientID & """>")
            For i As Integer = 0 To _items.Count - 1
                writer.Write("<button type=""submit"" name=""" & UniqueID & """ value=""" & i & """>" & Encode(_items(i).Text) & "</button><br />")
            Next
            writer.Write("</div>")
        End Sub
    End Class

    ' A drop-down list; Selection is the item chosen in the last postback.
    Public Class SelectionList
        Inherits MobileControl
        Implements IPostBackDataHandler

        ''' <summary>
        ''' This stub has no DataSource, so its items come only from Items; ASP.NET's SelectionList
        ''' can also be data-bound.
        ''' </summary>
        Private _items As New MobileListItemCollection

        Public ReadOnly Property Items() As MobileListItemCollection
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Kept only in view state: unlike in ASP.NET's SelectionList, setting it never changes any
        ''' item's Selected flag.
        ''' </summary>
        Public Property SelectedIndex() As Integer
            Get
                Return CInt(If(ViewState("SelectedIndex"), -1))
            End Get
            Set(ByVal value As Integer)
                ViewState("SelectedIndex") = value
            End Set
        End Property

        Public ReadOnly Property Selection() As MobileListItem
            Get
                If SelectedIndex < 0 OrElse SelectedIndex >= _items.Count Then Return Nothing
                Return _items(SelectedIndex)
            End Get
        End Property

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim i As Integer
            If Integer.TryParse(postCollection(postDataKey), i) Then SelectedIndex = i
            ' Always False, so RaisePostDataChangedEvent never runs and there is no change event;
            ' ASP.NET's SelectionList raises SelectedIndexChanged when the posted choice differs.
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Return New Pair(MyBase.SaveViewState(), _items.Save())
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            Dim p As Pair = CType(savedState, Pair)
            MyBase.LoadViewState(p.First)
            _items.Load(CType(p.Second, ArrayList))
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<select name=""" & UniqueID & """ id=""" & ClientID & """>")
            For i As Integer = 0 To _items.Count - 1
                writer.Write("<option value=""" & i & """" & If(i = SelectedIndex, " selected=""selected""", "") & ">" & Encode(_items(i).Text) & "</option>")
            Next
            writer.Write("</select>")
            WriteBreak(writer)
        End Sub
    End Class

End Namespace
