' Stand-in for the browser engine's document object model: the nodes of one HTML page, with the
' element behaviour that browsex's code expects of Internet Explorer (see WebBrowser.vb).

''' <summary>A text node, and the base of elements and the document.</summary>
Friend Class Node
    Implements INode

    ''' <summary>
    ''' The stub's DOM starts here; comments mark only the places where it does less than the
    ''' engine's DOM or does something different.
    ''' </summary>
    Friend ReadOnly Doc As Document
    Friend ReadOnly Name As String
    Friend ParentNode As Node
    Friend ReadOnly Kids As New List(Of Node)
    Friend Text As String
    Private ReadOnly clickHandlers As New List(Of NodeEventHandler)

    Friend Sub New(doc As Document, name As String)
        Me.Doc = If(doc, TryCast(Me, Document))
        Me.Name = name
    End Sub

    Friend Sub SetKids(nodes As IEnumerable(Of Node))
        Kids.Clear()
        For Each n In nodes
            n.ParentNode = Me
            Kids.Add(n)
        Next
    End Sub

    Friend Function Descendants() As IEnumerable(Of Element)
        Return Kids.OfType(Of Element).SelectMany(Function(k) {k}.Concat(k.Descendants()))
    End Function

    Friend Function ElementsNamed(tag As String) As NodeList
        Return New NodeList(Descendants().Where(Function(e) e.Name.Equals(tag, StringComparison.OrdinalIgnoreCase)))
    End Function

    ''' <summary>
    ''' A listener that Mono hands back for removal targets another wrapper of the same element, one
    ''' that Equals the first, so removal matches on the method and an equal target.
    ''' </summary>
    Public Custom Event Click As NodeEventHandler Implements INode.Click
        AddHandler(value As NodeEventHandler)
            clickHandlers.Add(value)
        End AddHandler
        RemoveHandler(value As NodeEventHandler)
            Dim i = clickHandlers.FindIndex(Function(h) h.Method.Equals(value.Method) AndAlso Equals(h.Target, value.Target))
            If i >= 0 Then clickHandlers.RemoveAt(i)
        End RemoveHandler
        RaiseEvent(sender As Object, e As NodeEventArgs)
            For Each h In clickHandlers.ToArray()
                h(sender, e)
            Next
        End RaiseEvent
    End Event

    Public Sub FireEvent(eventName As String) Implements INode.FireEvent
        If eventName.Equals("click", StringComparison.OrdinalIgnoreCase) OrElse eventName.Equals("onclick", StringComparison.OrdinalIgnoreCase) Then
            RaiseEvent Click(Me, New NodeEventArgs(Me))
        End If
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean Implements INode.Equals
        Return MyBase.Equals(obj)
    End Function

    Public Overrides Function GetHashCode() As Integer Implements INode.GetHashCode
        Return MyBase.GetHashCode()
    End Function

    ''' <summary>
    ''' Unlike the DOM, where appending a node that already has a parent moves it, this leaves the
    ''' node in its old parent's Kids as well, so it then appears under both parents. The child must
    ''' also be one of this stub's Node objects, or the cast throws.
    ''' </summary>
    Public Function AppendChild(child As INode) As INode Implements INode.AppendChild
        Dim n = CType(child, Node)
        n.ParentNode = Me
        Kids.Add(n)
        Doc.Changed()
        Return n
    End Function

    ''' <summary>
    ''' Each read gives a fresh copy of the children. It does not follow later changes the way the
    ''' DOM's live childNodes list does.
    ''' </summary>
    Public ReadOnly Property ChildNodes As INodeList Implements INode.ChildNodes
        Get
            Return New NodeList(Kids)
        End Get
    End Property

    Public ReadOnly Property FirstChild As INode Implements INode.FirstChild
        Get
            Return Kids.FirstOrDefault()
        End Get
    End Property

    Public ReadOnly Property LastChild As INode Implements INode.LastChild
        Get
            Return Kids.LastOrDefault()
        End Get
    End Property

    Public ReadOnly Property Parent As INode Implements INode.Parent
        Get
            Return ParentNode
        End Get
    End Property

    Public ReadOnly Property Owner As IDocument Implements INode.Owner
        Get
            Return Doc
        End Get
    End Property

    Public ReadOnly Property LocalName As String Implements INode.LocalName
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property Type As NodeType Implements INode.Type
        Get
            Return If(Name = "#text", NodeType.Text, If(Me Is Doc, NodeType.Document, NodeType.Element))
        End Get
    End Property

    Public Property Value As String Implements INode.Value
        Get
            Return Text
        End Get
        Set(value As String)
            Text = value
            Doc.Changed()
        End Set
    End Property

    ''' <summary>
    ''' A node with no parent, such as one just made by CreateElement, throws here and in Previous.
    ''' The DOM gives Nothing for its siblings instead.
    ''' </summary>
    Public ReadOnly Property [Next] As INode Implements INode.Next
        Get
            Dim i = ParentNode.Kids.IndexOf(Me)
            Return If(i + 1 < ParentNode.Kids.Count, ParentNode.Kids(i + 1), Nothing)
        End Get
    End Property

    Public ReadOnly Property Previous As INode Implements INode.Previous
        Get
            Dim i = ParentNode.Kids.IndexOf(Me)
            Return If(i > 0, ParentNode.Kids(i - 1), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Here, attaching or detaching handlers by event name throws NotSupportedException, and so
    ''' does inserting, removing or replacing a child. The DOM supports all of these.
    ''' </summary>
    Public Sub AttachEventHandler(eventName As String, handler As [Delegate]) Implements INode.AttachEventHandler
        Throw New NotSupportedException()
    End Sub
    Public Sub AttachEventHandler(eventName As String, handler As EventHandler) Implements INode.AttachEventHandler
        Throw New NotSupportedException()
    End Sub
    Public Sub DetachEventHandler(eventName As String, handler As [Delegate]) Implements INode.DetachEventHandler
        Throw New NotSupportedException()
    End Sub
    Public Sub DetachEventHandler(eventName As String, handler As EventHandler) Implements INode.DetachEventHandler
        Throw New NotSupportedException()
    End Sub
    Public Function InsertBefore(newChild As INode, refChild As INode) As INode Implements INode.InsertBefore
        Throw New NotSupportedException()
    End Function
    Public Function RemoveChild(child As INode) As INode Implements INode.RemoveChild
        Throw New NotSupportedException()
    End Function
    Public Function ReplaceChild(newChild As INode, oldChild As INode) As INode Implements INode.ReplaceChild
        Throw New NotSupportedException()
    End Function

    Public ReadOnly Property AccessibleObject As IntPtr Implements INode.AccessibleObject
    Public ReadOnly Property Attributes As IAttributeCollection Implements INode.Attributes

    ''' <summary>
    ''' None of these events is ever raised here; only Click is, through FireEvent. A real page
    ''' fires mouse, key and focus events.
    ''' </summary>
    Public Event DoubleClick As NodeEventHandler Implements INode.DoubleClick
    Public Event KeyDown As NodeEventHandler Implements INode.KeyDown
    Public Event KeyPress As NodeEventHandler Implements INode.KeyPress
    Public Event KeyUp As NodeEventHandler Implements INode.KeyUp
    Public Event MouseDown As NodeEventHandler Implements INode.MouseDown
    Public Event MouseEnter As NodeEventHandler Implements INode.MouseEnter
    Public Event MouseLeave As NodeEventHandler Implements INode.MouseLeave
    Public Event MouseMove As NodeEventHandler Implements INode.MouseMove
    Public Event MouseOver As NodeEventHandler Implements INode.MouseOver
    Public Event MouseUp As NodeEventHandler Implements INode.MouseUp
    Public Event OnBlur As NodeEventHandler Implements INode.OnBlur
    Public Event OnFocus As NodeEventHandler Implements INode.OnFocus
End Class

''' <summary>An element. Attribute names are case-insensitive, as in Internet Explorer.</summary>
Friend Class Element
    Inherits Node
    Implements IElement

    Friend ReadOnly Attrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(doc As Document, name As String)
        MyBase.New(doc, name.ToLowerInvariant())
    End Sub

    Friend ReadOnly Property IsCheckBox As Boolean
        Get
            Return Name = "input" AndAlso GetAttribute("type").Equals("checkbox", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>CHECKED reads "True" or "False"; VALUE is what the user typed.</summary>
    Public Function GetAttribute(name As String) As String Implements IElement.GetAttribute
        If name.Equals("checked", StringComparison.OrdinalIgnoreCase) Then Return Attrs.ContainsKey("checked").ToString()
        Dim v As String = Nothing
        Return If(Attrs.TryGetValue(name, v), v, "")
    End Function

    ''' <summary>CHECKED set to "" (or "false") unchecks, any other value checks.</summary>
    Public Sub SetAttribute(name As String, value As String) Implements IElement.SetAttribute
        If name.Equals("checked", StringComparison.OrdinalIgnoreCase) AndAlso (String.IsNullOrEmpty(value) OrElse value.Equals("false", StringComparison.OrdinalIgnoreCase)) Then
            Attrs.Remove("checked")
        Else
            Attrs(name.ToLowerInvariant()) = If(value, "")
        End If
        Doc.Changed()
    End Sub

    Public Function HasAttribute(name As String) As Boolean Implements IElement.HasAttribute
        Return Attrs.ContainsKey(name)
    End Function

    Public Property Style As String Implements IElement.Style
        Get
            Return GetAttribute("style")
        End Get
        Set(value As String)
            SetAttribute("style", value)
        End Set
    End Property

    Public ReadOnly Property TagName As String Implements IElement.TagName
        Get
            Return Name.ToUpperInvariant()
        End Get
    End Property

    Public Function GetElementsByTagName(tag As String) As IElementCollection Implements IElement.GetElementsByTagName
        Return ElementsNamed(tag)
    End Function

    Public Property InnerHTML As String Implements IElement.InnerHTML
        Get
            Return String.Concat(Kids.Select(AddressOf Html.Write))
        End Get
        Set(value As String)
            SetKids(Html.Parse(Doc, value))
            Doc.Changed()
        End Set
    End Property

    Public Property OuterHTML As String Implements IElement.OuterHTML
        Get
            Return Html.Write(Me)
        End Get
        Set(value As String)
            ' For an element directly under the document, this stub reloads the whole page through
            ' Replace, with its load events. The DOM does not let the document element be replaced
            ' through outerHTML.
            If ParentNode Is Doc Then
                Doc.Replace(value)
            Else
                Dim i = ParentNode.Kids.IndexOf(Me)
                Dim nodes = Html.Parse(Doc, value)
                ParentNode.SetKids(ParentNode.Kids.Take(i).Concat(nodes).Concat(ParentNode.Kids.Skip(i + 1)).ToList())
                Doc.Changed()
            End If
        End Set
    End Property

    Public Property InnerText As String Implements IElement.InnerText
        Get
            Return Html.TextOf(Me)
        End Get
        Set(value As String)
            SetKids({New Node(Doc, "#text") With {.Text = value}})
            Doc.Changed()
        End Set
    End Property

    Public ReadOnly Property Children As IElementCollection Implements IElement.Children
        Get
            Return New NodeList(Kids.OfType(Of Element))
        End Get
    End Property

    Public ReadOnly Property All As IElementCollection Implements IElement.All
        Get
            Return New NodeList(Descendants())
        End Get
    End Property

    Public Overloads Function AppendChild(child As IElement) As IElement Implements IElement.AppendChild
        Return CType(MyBase.AppendChild(child), IElement)
    End Function

    Public Overrides Function GetHashCode() As Integer Implements IElement.GetHashCode
        Return MyBase.GetHashCode()
    End Function

    ''' <summary>
    ''' These do nothing here, whereas the engine moves focus or scrolls the element into view.
    ''' </summary>
    Public Sub Blur() Implements IElement.Blur
    End Sub
    Public Sub Focus() Implements IElement.Focus
    End Sub
    Public Sub ScrollIntoView(alignWithTop As Boolean) Implements IElement.ScrollIntoView
    End Sub

    ''' <summary>
    ''' These keep their default values. Sizes and offsets always read 0, where the engine reports
    ''' layout measurements, and Disabled is stored but has no effect on the drawn page.
    ''' </summary>
    Public ReadOnly Property ClientHeight As Integer Implements IElement.ClientHeight
    Public ReadOnly Property ClientWidth As Integer Implements IElement.ClientWidth
    Public ReadOnly Property ContentStream As Stream Implements IElement.ContentStream
    Public Property Disabled As Boolean Implements IElement.Disabled
    Public ReadOnly Property OffsetHeight As Integer Implements IElement.OffsetHeight
    Public ReadOnly Property OffsetLeft As Integer Implements IElement.OffsetLeft
    Public ReadOnly Property OffsetParent As IElement Implements IElement.OffsetParent
    Public ReadOnly Property OffsetTop As Integer Implements IElement.OffsetTop
    Public ReadOnly Property OffsetWidth As Integer Implements IElement.OffsetWidth
    Public Property OuterText As String Implements IElement.OuterText
    Public ReadOnly Property ScrollHeight As Integer Implements IElement.ScrollHeight
    Public Property ScrollLeft As Integer Implements IElement.ScrollLeft
    Public Property ScrollTop As Integer Implements IElement.ScrollTop
    Public ReadOnly Property ScrollWidth As Integer Implements IElement.ScrollWidth
    Public Property TabIndex As Integer Implements IElement.TabIndex
End Class

''' <summary>The page. It always holds an html element with a body.</summary>
Friend Class Document
    Inherits Node
    Implements IDocument

    Private ReadOnly browser As WebBrowser
    Friend View As PageView

    Friend Sub New(browser As WebBrowser)
        MyBase.New(Nothing, "#document")
        Me.browser = browser
        SetKids(Html.Page(Me, ""))
    End Sub

    ''' <summary>Replaces the whole page, between the engine's load events.</summary>
    Friend Sub Replace(text As String)
        browser.LoadStarting()
        SetKids(Html.Page(Me, text))
        If View IsNot Nothing Then View.PageLoaded()
        browser.LoadDone()
    End Sub

    Friend Sub Changed()
        If View IsNot Nothing Then View.Dirty()
    End Sub

    Public ReadOnly Property DocumentElement As IElement Implements IDocument.DocumentElement
        Get
            Return Kids.OfType(Of Element).FirstOrDefault()
        End Get
    End Property

    Public ReadOnly Property Body As IElement Implements IDocument.Body
        Get
            Return Descendants().FirstOrDefault(Function(e) e.Name = "body")
        End Get
    End Property

    Public Function GetElementById(id As String) As IElement Implements IDocument.GetElementById
        Return Descendants().FirstOrDefault(Function(e) e.GetAttribute("id") = id)
    End Function

    Public Function GetElementsByTagName(tag As String) As IElementCollection Implements IDocument.GetElementsByTagName
        Return ElementsNamed(tag)
    End Function

    Public Property Title As String Implements IDocument.Title
        Get
            Dim t = Descendants().FirstOrDefault(Function(e) e.Name = "title")
            Return If(t Is Nothing, "", Html.TextOf(t))
        End Get
        Set(value As String)
            ' Setting the title throws here, while the DOM changes the page title.
            Throw New NotSupportedException()
        End Set
    End Property

    Public ReadOnly Property Url As String Implements IDocument.Url
        Get
            ' This is always about:blank here, whatever text the page was loaded from.
            Return "about:blank"
        End Get
    End Property

    Public Overrides Function GetHashCode() As Integer Implements IDocument.GetHashCode
        Return MyBase.GetHashCode()
    End Function

    ''' <summary>
    ''' Of these five methods only CreateElement works. Creating attributes, finding the element at
    ''' a point, running script and writing to the document all throw NotSupportedException.
    ''' </summary>
    Public Function CreateAttribute(name As String) As IAttribute Implements IDocument.CreateAttribute
        Throw New NotSupportedException()
    End Function
    Public Function CreateElement(tagName As String) As IElement Implements IDocument.CreateElement
        Return New Element(Me, tagName)
    End Function
    Public Function GetElement(x As Integer, y As Integer) As IElement Implements IDocument.GetElement
        Throw New NotSupportedException()
    End Function
    Public Function InvokeScript(script As String) As String Implements IDocument.InvokeScript
        Throw New NotSupportedException()
    End Function
    Public Sub Write(text As String) Implements IDocument.Write
        Throw New NotSupportedException()
    End Sub

    ''' <summary>
    ''' These keep their defaults, so Forms, Links, Images and the other collections are Nothing
    ''' rather than the page's elements. LoadStopped is never raised.
    ''' </summary>
    Public ReadOnly Property Active As IElement Implements IDocument.Active
    Public Property ActiveLinkColor As String Implements IDocument.ActiveLinkColor
    Public ReadOnly Property Anchors As IElementCollection Implements IDocument.Anchors
    Public ReadOnly Property Applets As IElementCollection Implements IDocument.Applets
    Public Property BackColor As String Implements IDocument.BackColor
    Public Property Background As String Implements IDocument.Background
    Public Property Charset As String Implements IDocument.Charset
    Public Property Cookie As String Implements IDocument.Cookie
    Public ReadOnly Property DocType As IDocumentType Implements IDocument.DocType
    Public ReadOnly Property Domain As String Implements IDocument.Domain
    Public Property ForeColor As String Implements IDocument.ForeColor
    Public ReadOnly Property Forms As IElementCollection Implements IDocument.Forms
    Public ReadOnly Property Images As IElementCollection Implements IDocument.Images
    Public ReadOnly Property Implementation As IDOMImplementation Implements IDocument.Implementation
    Public Property LinkColor As String Implements IDocument.LinkColor
    Public ReadOnly Property Links As IElementCollection Implements IDocument.Links
    Public ReadOnly Property Stylesheets As IStylesheetList Implements IDocument.Stylesheets
    Public Property VisitedLinkColor As String Implements IDocument.VisitedLinkColor
    Public ReadOnly Property Window As IWindow Implements IDocument.Window
    Public Event LoadStopped As EventHandler Implements IDocument.LoadStopped
End Class

''' <summary>A list of nodes, as the DOM hands them out.</summary>
Friend Class NodeList
    Inherits ArrayList
    Implements IElementCollection

    Friend Sub New(nodes As IEnumerable(Of Node))
        MyBase.New(nodes.ToList())
    End Sub

    Private Property NodeItem(index As Integer) As INode Implements INodeList.Item
        Get
            Return CType(Me(index), INode)
        End Get
        Set(value As INode)
            Me(index) = value
        End Set
    End Property

    Private Property ElementItem(index As Integer) As IElement Implements IElementCollection.Item
        Get
            Return CType(Me(index), IElement)
        End Get
        Set(value As IElement)
            Me(index) = value
        End Set
    End Property

    Public Overrides Function GetHashCode() As Integer Implements INodeList.GetHashCode, IElementCollection.GetHashCode
        Return MyBase.GetHashCode()
    End Function
End Class
