' Stand-in for the combo box, button, date and time pickers and AJAX containers of Telerik UI for
' ASP.NET AJAX, which no registry here serves: plain HTML controls that keep their state in ViewState.
Namespace Telerik.Web.UI

    ''' <summary>
    ''' The posted choice is never read back, because this stub handles no post data, unlike
    ''' Telerik's RadComboBox, whose SelectedValue follows the user's pick.
    ''' </summary>
    Public Class RadComboBox
        Inherits WebControl

        Public ReadOnly Property Items As New Collection(Of RadComboBoxItem)

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            writer.AddAttribute("name", UniqueID)
            writer.AddAttribute("id", ClientID)
            If Not Enabled Then writer.AddAttribute("disabled", "disabled")
            writer.RenderBeginTag("select")
            For Each item As RadComboBoxItem In Items
                writer.AddAttribute("value", item.Value)
                writer.RenderBeginTag("option")
                writer.WriteEncodedText(item.Text)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub

        ' The items are kept as Text and Value pairs.
        Protected Overrides Function SaveViewState() As Object
            Dim state As New List(Of String)
            For Each item As RadComboBoxItem In Items
                state.Add(item.Text)
                state.Add(item.Value)
            Next
            Return New Pair(MyBase.SaveViewState(), state.ToArray)
        End Function

        Protected Overrides Sub LoadViewState(savedState As Object)
            Dim state As Pair = savedState
            MyBase.LoadViewState(state.First)
            Dim fields As String() = state.Second
            For i As Integer = 0 To fields.Length - 1 Step 2
                Items.Add(New RadComboBoxItem With {.Text = fields(i), .Value = fields(i + 1)})
            Next
        End Sub

    End Class

    Public Class RadComboBoxItem
        Public Property Text As String = ""
        Public Property Value As String = ""
    End Class

    Public Class RadButton
        Inherits Button
    End Class

    ' A text box that shows and reads its date in Culture's short date pattern.
    Public Class RadDatePicker
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Property Culture As CultureInfo
            Get
                Return CultureInfo.GetCultureInfo(If(ViewState("Culture"), CultureInfo.CurrentCulture.Name))
            End Get
            Set(value As CultureInfo)
                ViewState("Culture") = value.Name
            End Set
        End Property

        Public Property SelectedDate As Nullable(Of Date)
            Get
                Return ViewState("SelectedDate")
            End Get
            Set(value As Nullable(Of Date))
                ViewState("SelectedDate") = value
            End Set
        End Property

        Public Sub Clear()
            SelectedDate = Nothing
        End Sub

        Protected Overridable Function Format(dtValue As Date) As String
            Return dtValue.ToString("d", Culture)
        End Function

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            writer.AddAttribute("type", "text")
            writer.AddAttribute("name", UniqueID)
            writer.AddAttribute("id", ClientID)
            If SelectedDate.HasValue Then writer.AddAttribute("value", Format(SelectedDate.Value))
            If Not Enabled Then writer.AddAttribute("disabled", "disabled")
            writer.RenderBeginTag("input")
            writer.RenderEndTag()
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim dtPosted As Date
            If Date.TryParse(postCollection(postDataKey), Culture, DateTimeStyles.None, dtPosted) Then
                SelectedDate = dtPosted
            Else
                SelectedDate = Nothing
            End If
            ' Returning False means no change event is ever raised here, unlike Telerik's date and
            ' time pickers, which raise SelectedDateChanged when the posted date differs.
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

    End Class

    ' The date picker's text box, showing and reading Culture's short time pattern instead.
    Public Class RadTimePicker
        Inherits RadDatePicker

        Protected Overrides Function Format(dtValue As Date) As String
            Return dtValue.ToString("t", Culture)
        End Function

    End Class

    ' The page declares these AJAX and layout containers but calls none of their members.
    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadScriptManager
        Inherits Control
    End Class

    Public Class RadAjaxManager
        Inherits Control
    End Class

    Public Class RadTabStrip
        Inherits Control
    End Class

    Public Class RadAjaxPanel
        Inherits Control
    End Class

    Public Class RadPageView
        Inherits Control
    End Class

    ''' <summary>
    ''' Every child view renders and shows here, unlike Telerik's RadMultiPage, which shows only the
    ''' selected page view.
    ''' </summary>
    Public Class RadMultiPage
        Inherits Control
    End Class

    Public Class RadAjaxLoadingPanel
        Inherits Control
    End Class

End Namespace
