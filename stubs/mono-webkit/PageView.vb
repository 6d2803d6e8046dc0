' Stand-in browser engine (see WebBrowser.vb): shows the page plainly inside the WebBrowser
' control's window. Text, links, check boxes, text boxes and images flow left to right; each block
' element and table row starts a new line; table cells line up in columns.

''' <summary>One thing drawn on the page: a word, a check box, a text box or an image.</summary>
Friend Class Box
    Friend Bounds As Rectangle
    Friend Text As String
    Friend Font As Font
    ''' <summary>The a, input or img element that the box shows or belongs to.</summary>
    Friend Target As Element
End Class

Friend Class PageView
    Inherits Panel

    Private ReadOnly BlockTags As String() = {"html", "body", "div", "p", "tr", "table", "ul", "ol", "li", "h1", "h2", "h3", "h4", "h5", "h6", "hr", "form", "center", "pre", "blockquote"}
    Private ReadOnly page As Document
    Private boxes As New List(Of Box)
    Private dirtyLayout As Boolean = True
    Private typing As Element
    Private ReadOnly images As New Dictionary(Of String, Image)
    Private ReadOnly fonts As New Dictionary(Of String, Font)

    Friend Sub New(page As Document)
        Me.page = page
        page.View = Me
        AutoScroll = True
        DoubleBuffered = True
        BackColor = Color.White
        TabStop = True
    End Sub

    Friend Sub Dirty()
        dirtyLayout = True
        Invalidate()
    End Sub

    Friend Sub PageLoaded()
        typing = Nothing
        images.Clear()
        AutoScrollPosition = Point.Empty
        Dirty()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Dirty()
    End Sub

#Region "Layout"
    Private Class Flow
        Friend ReadOnly Left, Right As Integer
        Friend X, Y, LineHeight, Widest As Integer
        Friend ReadOnly Boxes As New List(Of Box)

        Friend Sub New(left As Integer, top As Integer, right As Integer)
            Me.Left = left
            Me.Right = right
            X = left
            Y = top
        End Sub

        Friend ReadOnly Property Bottom As Integer
            Get
                Return Y + LineHeight
            End Get
        End Property

        Friend Sub Break()
            If X > Left Then
                Y += LineHeight
                X = Left
                LineHeight = 0
            End If
        End Sub

        Friend Sub Place(b As Box, width As Integer, height As Integer)
            If X + width > Right AndAlso X > Left Then Break()
            b.Bounds = New Rectangle(X, Y, width, height)
            Boxes.Add(b)
            X += width
            LineHeight = Math.Max(LineHeight, height)
            Widest = Math.Max(Widest, X)
        End Sub
    End Class

    Private Sub EnsureLayout()
        If Not dirtyLayout Then Return
        dirtyLayout = False
        Dim f As New Flow(6, 6, Math.Max(ClientSize.Width - 6, 100))
        Walk(CType(page.DocumentElement, Element), f, Font, Nothing)
        boxes = f.Boxes
        AutoScrollMinSize = New Size(f.Widest + 6, f.Bottom + 6)
    End Sub

    Private Shared Function Hidden(el As Element) As Boolean
        Return Regex.IsMatch(el.GetAttribute("style"), "display\s*:\s*none", RegexOptions.IgnoreCase)
    End Function

    Private Function FontOf(baseFont As Font, size As Single, style As FontStyle) As Font
        Dim key = size & "/" & style
        If Not fonts.ContainsKey(key) Then fonts(key) = New Font(baseFont.FontFamily, size, style)
        Return fonts(key)
    End Function

    Private Sub Walk(n As Node, f As Flow, font As Font, link As Element)
        If n Is Nothing Then Return
        If n.Name = "#text" Then
            For Each word In Regex.Split(n.Text, "[\s\u00A0]+").Where(Function(w) w <> "")
                Dim size = TextRenderer.MeasureText(word & " ", font)
                f.Place(New Box With {.Text = word, .Font = font, .Target = link}, size.Width, size.Height)
            Next
            Return
        End If
        Dim el = CType(n, Element)
        If Hidden(el) Then Return
        ' Only display:none, display:block and a font-size given in points are read from style
        ' attributes. Other CSS and any style sheet are ignored, unlike in a real engine.
        Dim block = BlockTags.Contains(el.Name) OrElse Regex.IsMatch(el.GetAttribute("style"), "display\s*:\s*block", RegexOptions.IgnoreCase)
        If block Then f.Break()
        Select Case el.Name
            ' Script elements are skipped and never run.
            Case "head", "script", "style", "title"
                Return
            Case "br"
                If f.X = f.Left Then f.LineHeight = Math.Max(f.LineHeight, font.Height)
                f.X += 1
                f.Break()
            Case "input"
                If el.IsCheckBox Then
                    f.Place(New Box With {.Target = el}, 18, 16)
                Else
                    ' Every text input is drawn 220 pixels wide, whatever its size or width
                    ' attribute says.
                    f.Place(New Box With {.Target = el, .Font = font}, 220, font.Height + 6)
                End If
            Case "img"
                Dim img = ImageOf(el)
                Dim w As Integer
                If Not Integer.TryParse(el.GetAttribute("width"), w) Then w = If(img Is Nothing, 16, img.Width)
                Dim h = If(img Is Nothing OrElse img.Width = 0, w, CInt(img.Height * w / img.Width))
                f.Place(New Box With {.Target = el}, w + 4, h + 2)
            Case "table"
                Table(el, f, font)
                Return
            ' A link is only drawn as blue underlined text. Clicking it raises Click but does not
            ' follow its href.
            Case "a"
                link = el
            Case "b", "strong", "th"
                font = FontOf(font, font.SizeInPoints, FontStyle.Bold)
        End Select
        Dim m = Regex.Match(el.GetAttribute("style"), "font-size\s*:\s*([\d.]+)pt", RegexOptions.IgnoreCase)
        If m.Success Then font = FontOf(font, Single.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), font.Style)
        For Each k In el.Kids
            Walk(k, f, font, link)
        Next
        If block Then f.Break()
    End Sub

    ''' <summary>Each row on its own line, each column as wide as its widest cell.</summary>
    Private Sub Table(table As Element, f As Flow, font As Font)
        Dim rows = table.Descendants().Where(Function(r) r.Name = "tr" AndAlso Not Hidden(r)).ToList()
        Dim cells = rows.Select(Function(r) r.Kids.OfType(Of Element).Where(Function(c) (c.Name = "td" OrElse c.Name = "th") AndAlso Not Hidden(c)).ToList()).ToList()
        Dim widths As New List(Of Integer)
        For Each row In cells
            For i = 0 To row.Count - 1
                Dim measure As New Flow(0, 0, Integer.MaxValue \ 2)
                Walk(row(i), measure, font, Nothing)
                If widths.Count <= i Then widths.Add(0)
                widths(i) = Math.Max(widths(i), measure.Widest + 10)
            Next
        Next
        Dim y = f.Y
        For Each row In cells
            Dim x = f.Left, height = 0
            For i = 0 To row.Count - 1
                Dim cell As New Flow(x, y, x + widths(i))
                Walk(row(i), cell, font, Nothing)
                f.Boxes.AddRange(cell.Boxes)
                height = Math.Max(height, cell.Bottom - y)
                x += widths(i)
            Next
            f.Widest = Math.Max(f.Widest, x)
            y += height + 3
        Next
        f.Y = y
        f.X = f.Left
        f.LineHeight = 0
    End Sub

    ''' <summary>The image at the src path (backslashes allowed), or Nothing where it is missing.</summary>
    Private Function ImageOf(el As Element) As Image
        Dim src = el.GetAttribute("src").Replace("\"c, Path.DirectorySeparatorChar)
        If Not images.ContainsKey(src) Then
            ' src is read only as a local file path, so an image given by a web address is not
            ' shown.
            images(src) = If(File.Exists(src), Image.FromStream(New MemoryStream(File.ReadAllBytes(src))), Nothing)
        End If
        Return images(src)
    End Function
#End Region

#Region "Drawing and input"
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        EnsureLayout()
        Dim g = e.Graphics
        For Each b In boxes
            Dim r = b.Bounds
            r.Offset(AutoScrollPosition)
            If Not r.IntersectsWith(e.ClipRectangle) Then Continue For
            If b.Text IsNot Nothing Then
                Dim ink = If(b.Target Is Nothing, Color.Black, Color.Blue)
                Dim look = If(b.Target Is Nothing, b.Font, FontOf(b.Font, b.Font.SizeInPoints, b.Font.Style Or FontStyle.Underline))
                TextRenderer.DrawText(g, b.Text, look, r.Location, ink)
            ElseIf b.Target.Name = "img" Then
                Dim img = ImageOf(b.Target)
                If img IsNot Nothing Then g.DrawImage(img, r.X + 2, r.Y + 1, r.Width - 4, r.Height - 2)
            ElseIf b.Target.IsCheckBox Then
                ControlPaint.DrawCheckBox(g, r.X + 2, r.Y + 1, 14, 14, If(b.Target.HasAttribute("checked"), ButtonState.Checked, ButtonState.Normal))
            Else
                Dim field As New Rectangle(r.X + 2, r.Y + 1, r.Width - 4, r.Height - 2)
                g.FillRectangle(Brushes.White, field)
                g.DrawRectangle(If(b.Target Is typing, Pens.Blue, Pens.Gray), field)
                TextRenderer.DrawText(g, b.Target.GetAttribute("value") & If(b.Target Is typing, "|", ""), b.Font, New Point(field.X + 2, field.Y + 2), Color.Black)
            End If
        Next
    End Sub

    ''' <summary>A click raises the element's Click; a check box toggles first, a text box takes the keys.</summary>
    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Focus()
        EnsureLayout()
        Dim p = e.Location - New Size(AutoScrollPosition)
        Dim hit = boxes.FirstOrDefault(Function(b) b.Target IsNot Nothing AndAlso b.Bounds.Contains(p))
        typing = Nothing
        If hit IsNot Nothing Then
            Dim t = hit.Target
            If t.IsCheckBox Then
                t.SetAttribute("checked", If(t.HasAttribute("checked"), "", "TRUE"))
            ElseIf t.Name = "input" Then
                typing = t
            End If
            t.FireEvent("click")
        End If
        Invalidate()
    End Sub

    ''' <summary>While a text box takes the keys, letters are typed, not menu mnemonics.</summary>
    Protected Overrides Function IsInputChar(charCode As Char) As Boolean
        Return typing IsNot Nothing OrElse MyBase.IsInputChar(charCode)
    End Function

    ''' <summary>
    ''' Only Backspace and printable characters edit the value. There is no caret movement,
    ''' selection or pasting as in a real text box.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If typing Is Nothing Then Return
        Dim v = typing.GetAttribute("value")
        If e.KeyChar = ControlChars.Back Then
            If v.Length > 0 Then typing.SetAttribute("value", v.Substring(0, v.Length - 1))
        ElseIf Not Char.IsControl(e.KeyChar) Then
            typing.SetAttribute("value", v & e.KeyChar)
        End If
        e.Handled = True
    End Sub
#End Region
End Class
