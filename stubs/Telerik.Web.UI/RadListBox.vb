' Stand-in for the list box of Telerik UI for ASP.NET AJAX, which no registry here serves: it
' renders a plain multi-select <select> and keeps its items in ViewState across postbacks.
Namespace Telerik.Web.UI

    Public Class RadListBox
        Inherits WebControl
        Implements IPostBackDataHandler

        Public ReadOnly Property Items As New RadListBoxItemCollection
        Public Property DataSourceID As String = ""
        Public Property DataTextField As String
        Public Property DataValueField As String

        Public ReadOnly Property SelectedItem As RadListBoxItem
            Get
                Return Items.FirstOrDefault(Function(item) item.Selected)
            End Get
        End Property

        Public Sub SortItems()
            Dim sorted As List(Of RadListBoxItem) = Items.OrderBy(Function(item) item.Text).ToList()
            Items.Clear()
            sorted.ForEach(AddressOf Items.Add)
        End Sub

        Public Sub ClearSelection()
            For Each item As RadListBoxItem In Items
                item.Selected = False
            Next
        End Sub

        ' The data source named in the markup fills the list on the first load; later loads take
        ' the items from ViewState.
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If Not Page.IsPostBack AndAlso DataSourceID <> "" Then
                Dim source As IDataSource = NamingContainer.FindControl(DataSourceID)
                source.GetView("").Select(DataSourceSelectArguments.Empty,
                    Sub(data)
                        For Each row As Object In data
                            Items.Add(New RadListBoxItem(DataBinder.GetPropertyValue(row, DataTextField).ToString, DataBinder.GetPropertyValue(row, DataValueField).ToString))
                        Next
                    End Sub)
            End If
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ' A list with nothing selected posts nothing, yet its selection must still be cleared.
            Page.RegisterRequiresPostBack(Me)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            writer.AddAttribute("name", UniqueID)
            writer.AddAttribute("id", ClientID)
            writer.AddAttribute("multiple", "multiple")
            writer.AddAttribute("size", "10")
            If Not Enabled Then writer.AddAttribute("disabled", "disabled")
            writer.RenderBeginTag("select")
            For i As Integer = 0 To Items.Count - 1
                writer.AddAttribute("value", i.ToString)
                writer.AddAttribute("title", Items(i).ToolTip)
                If Items(i).Selected Then writer.AddAttribute("selected", "selected")
                writer.RenderBeginTag("option")
                writer.WriteEncodedText(Items(i).Text)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim arrPosted As String() = If(postCollection.GetValues(postDataKey), New String() {})
            For i As Integer = 0 To Items.Count - 1
                Items(i).Selected = arrPosted.Contains(i.ToString)
            Next
            ' No SelectedIndexChanged event is raised here, since this returns False and the
            ' handler below is empty, unlike Telerik's RadListBox.
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        ' Each item is kept as Text, Value, ImageUrl, ToolTip, Selected, then its attributes as
        ' key and value pairs.
        Protected Overrides Function SaveViewState() As Object
            Dim state As New ArrayList
            For Each item As RadListBoxItem In Items
                Dim fields As New List(Of String) From {item.Text, item.Value, item.ImageUrl, item.ToolTip, item.Selected.ToString}
                For Each key As String In item.Attributes.Keys
                    fields.Add(key)
                    fields.Add(item.Attributes(key))
                Next
                state.Add(fields.ToArray)
            Next
            Return New Pair(MyBase.SaveViewState(), state)
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim state As Pair = savedState
            MyBase.LoadViewState(state.First)
            For Each fields As String() In state.Second
                Dim item As New RadListBoxItem(fields(0), fields(1)) With {.ImageUrl = fields(2), .ToolTip = fields(3), .Selected = CBool(fields(4))}
                For i As Integer = 5 To fields.Length - 1 Step 2
                    item.Attributes.Add(fields(i), fields(i + 1))
                Next
                Items.Add(item)
            Next
        End Sub

    End Class

    ' An item belongs to one list at a time: adding it to a list takes it out of the list that held it.
    Public Class RadListBoxItemCollection
        Inherits Collection(Of RadListBoxItem)

        Protected Overrides Sub InsertItem(index As Integer, item As RadListBoxItem)
            If item.Owner IsNot Nothing Then item.Owner.Remove(item)
            item.Owner = Me
            ' The index is ignored and the item always goes to the end, unlike Collection.Insert
            ' and Telerik's item collection, which place it at the index given.
            MyBase.InsertItem(Count, item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each item As RadListBoxItem In Me
                item.Owner = Nothing
            Next
            MyBase.ClearItems()
        End Sub

    End Class

    Public Class RadListBoxItem

        Friend Owner As RadListBoxItemCollection
        Private strValue As String

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Sub New(text As String, value As String)
            Me.Text = text
            Me.Value = value
        End Sub

        Public Property Text As String = ""
        Public Property ImageUrl As String = ""
        Public Property ToolTip As String = ""
        Public Property Selected As Boolean
        Public ReadOnly Property Attributes As New AttributeCollection(New StateBag)

        ' An item made from its text alone takes the text as its value.
        Public Property Value As String
            Get
                Return If(strValue, Text)
            End Get
            Set(value As String)
                strValue = value
            End Set
        End Property

    End Class

End Namespace
