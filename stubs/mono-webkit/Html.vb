' Stand-in browser engine (see WebBrowser.vb): reads HTML into nodes and writes nodes back as HTML.

Friend Module Html

    ''' <summary>
    ''' This list is shorter than HTML's void elements: source, track, wbr and embed are read here
    ''' as containers that stay open until their end tag or the end of the input.
    ''' </summary>
    Private ReadOnly VoidTags As String() = {"area", "base", "br", "col", "hr", "img", "input", "link", "meta", "param"}

    ''' <summary>A whole page: the html element, with a body around whatever is not in the head.</summary>
    Friend Function Page(doc As Document, text As String) As List(Of Node)
        Dim nodes = Parse(doc, text)
        Dim root = nodes.OfType(Of Element).FirstOrDefault(Function(e) e.Name = "html")
        If root Is Nothing Then
            root = New Element(doc, "html")
            root.SetKids(nodes)
        End If
        If Not root.Kids.OfType(Of Element).Any(Function(e) e.Name = "body") Then
            Dim body As New Element(doc, "body")
            body.SetKids(root.Kids.Where(Function(k) k.Name <> "head").ToList())
            root.SetKids(root.Kids.Where(Function(k) k.Name = "head").Concat({body}).ToList())
        End If
        Return New List(Of Node) From {root}
    End Function

    ''' <summary>
    ''' Elements, attributes (quoted or not) and text with entities. A td, th, tr, li, p or option
    ''' closes the open one of its kind; what is still open at the end is closed there.
    ''' </summary>
    Friend Function Parse(doc As Document, text As String) As List(Of Node)
        Dim top As New Element(doc, "#fragment")
        Dim open As New List(Of Element) From {top}
        Dim i = 0
        ' Text inside script and style is parsed as markup here, whereas an HTML parser reads it
        ' as raw text up to the closing tag.
        While i < text.Length
            Dim lt = text.IndexOf("<"c, i)
            If lt < 0 Then lt = text.Length
            If lt > i Then AddText(doc, open.Last(), text.Substring(i, lt - i))
            If lt >= text.Length Then Exit While
            Dim c = If(lt + 1 < text.Length, text(lt + 1), " "c)
            If String.CompareOrdinal(text, lt, "<!--", 0, 4) = 0 Then
                Dim e = text.IndexOf("-->", lt, StringComparison.Ordinal)
                i = If(e < 0, text.Length, e + 3)
            ElseIf c = "!"c OrElse c = "?"c Then
                Dim e = text.IndexOf(">"c, lt)
                i = If(e < 0, text.Length, e + 1)
            ElseIf c = "/"c Then
                Dim e = text.IndexOf(">"c, lt)
                If e < 0 Then e = text.Length
                Dim name = text.Substring(lt + 2, e - lt - 2).Trim().ToLowerInvariant()
                Dim at = open.FindLastIndex(Function(o) o.Name = name)
                If at > 0 Then open.RemoveRange(at, open.Count - at)
                i = e + 1
            ElseIf Char.IsLetter(c) Then
                i = ReadTag(doc, text, lt + 1, open)
            Else
                AddText(doc, open.Last(), "<")
                i = lt + 1
            End If
        End While
        For Each k In top.Kids
            k.ParentNode = Nothing
        Next
        Return top.Kids
    End Function

    Private Function ReadTag(doc As Document, text As String, start As Integer, open As List(Of Element)) As Integer
        Dim i = start
        While i < text.Length AndAlso (Char.IsLetterOrDigit(text(i)) OrElse text(i) = "-"c OrElse text(i) = ":"c)
            i += 1
        End While
        Dim el As New Element(doc, text.Substring(start, i - start))
        Dim selfClosed = False
        While i < text.Length AndAlso text(i) <> ">"c
            If Char.IsWhiteSpace(text(i)) Then
                i += 1
            ElseIf text(i) = "/"c Then
                selfClosed = True
                i += 1
            Else
                Dim n = i
                While i < text.Length AndAlso Not Char.IsWhiteSpace(text(i)) AndAlso "=>/".IndexOf(text(i)) < 0
                    i += 1
                End While
                Dim name = text.Substring(n, i - n).ToLowerInvariant()
                Dim value = ""
                While i < text.Length AndAlso Char.IsWhiteSpace(text(i))
                    i += 1
                End While
                If i < text.Length AndAlso text(i) = "="c Then
                    i += 1
                    While i < text.Length AndAlso Char.IsWhiteSpace(text(i))
                        i += 1
                    End While
                    If i < text.Length AndAlso (text(i) = """"c OrElse text(i) = "'"c) Then
                        Dim e = text.IndexOf(text(i), i + 1)
                        If e < 0 Then e = text.Length
                        value = text.Substring(i + 1, e - i - 1)
                        i = e + 1
                    Else
                        Dim v = i
                        While i < text.Length AndAlso Not Char.IsWhiteSpace(text(i)) AndAlso text(i) <> ">"c
                            i += 1
                        End While
                        value = text.Substring(v, i - v)
                    End If
                End If
                el.Attrs(name) = Decode(value)
                selfClosed = False
            End If
        End While
        Select Case el.Name
            Case "td", "th"
                If open.Last().Name = "td" OrElse open.Last().Name = "th" Then open.RemoveAt(open.Count - 1)
            Case "tr"
                While {"td", "th", "tr"}.Contains(open.Last().Name)
                    open.RemoveAt(open.Count - 1)
                End While
            Case "li", "p", "option"
                If open.Last().Name = el.Name Then open.RemoveAt(open.Count - 1)
        End Select
        el.ParentNode = open.Last()
        open.Last().Kids.Add(el)
        If Not selfClosed AndAlso Not VoidTags.Contains(el.Name) Then open.Add(el)
        Return i + 1
    End Function

    Private Sub AddText(doc As Document, parent As Element, raw As String)
        parent.Kids.Add(New Node(doc, "#text") With {.Text = Decode(raw), .ParentNode = parent})
    End Sub

    ''' <summary>Entities; &amp;nbsp is also taken without its semicolon.</summary>
    Private Function Decode(raw As String) As String
        Return Net.WebUtility.HtmlDecode(Regex.Replace(raw, "&nbsp(?![;\w])", "&nbsp;"))
    End Function

    Friend Function Write(n As Node) As String
        If n.Name = "#text" Then Return Net.WebUtility.HtmlEncode(n.Text)
        Dim el = CType(n, Element)
        Dim sb As New Text.StringBuilder("<" & el.Name)
        For Each a In el.Attrs
            sb.Append(" " & a.Key & "=""" & Net.WebUtility.HtmlEncode(a.Value) & """")
        Next
        sb.Append(">")
        If VoidTags.Contains(el.Name) Then Return sb.ToString()
        Return sb.Append(el.InnerHTML).Append("</" & el.Name & ">").ToString()
    End Function

    Friend Function TextOf(n As Node) As String
        Return If(n.Name = "#text", n.Text, String.Concat(n.Kids.Select(AddressOf TextOf)))
    End Function
End Module
