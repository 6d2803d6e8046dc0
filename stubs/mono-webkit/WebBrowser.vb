''' <summary>
''' Stand-in for the browser engine behind the WebBrowser control (Internet Explorer on Windows).
''' Mono's WinForms loads it with MONO_BROWSER_ENGINE=webkit. It keeps one HTML document, raises
''' the load events when the page is replaced, and shows the page plainly in the control's window.
''' </summary>
Public Class WebBrowser
    Inherits EngineBase

    Private ReadOnly page As New Document(Me)
    Private loaded As Boolean

    Public Overrides Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
        Control.FromHandle(handle).Controls.Add(New PageView(page) With {.Dock = DockStyle.Fill})
        loaded = True
        Return True
    End Function

    Friend Sub LoadStarting()
        OnLoadStarted(New LoadStartedEventArgs("about:blank", ""))
    End Sub

    Friend Sub LoadDone()
        OnLoadFinished(New LoadFinishedEventArgs("about:blank"))
    End Sub

    Public Overrides ReadOnly Property Document As IDocument
        Get
            Return page
        End Get
    End Property

    Public Overrides ReadOnly Property Initialized As Boolean
        Get
            Return loaded
        End Get
    End Property

    Public Overrides Sub Render(html As String)
        page.Replace(html)
    End Sub

    Public Overrides Sub Render(html As String, uri As String, contentType As String)
        page.Replace(html)
    End Sub

    Public Overrides Sub Render(data As Byte())
        page.Replace(Text.Encoding.UTF8.GetString(data))
    End Sub

    Public Overrides Sub ExecuteScript(script As String)
        Throw New NotSupportedException()
    End Sub

    ' The control's focus and size changes: the page view follows them by itself.
    Public Overrides Sub Activate()
    End Sub
    Public Overrides Sub Deactivate()
    End Sub
    Public Overrides Sub FocusIn(focus As FocusOption)
    End Sub
    Public Overrides Sub FocusOut()
    End Sub
    Public Overrides Sub Resize(width As Integer, height As Integer)
    End Sub
    Public Overrides Sub Shutdown()
    End Sub

    Public Overrides ReadOnly Property Navigation As INavigation = New PageNavigation(Me)

    Public Overrides ReadOnly Property Window As IWindow
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Property Offline As Boolean
End Class

''' <summary>
''' The page comes from text, not from an address: there is no history. A reload (which Mono's
''' WinForms asks for whenever the control is disabled or enabled, as a modal dialog does) keeps
''' the page as it is, with what was checked or typed, and raises the load events again.
''' </summary>
Friend Class PageNavigation
    Implements INavigation

    Private ReadOnly browser As WebBrowser

    Friend Sub New(browser As WebBrowser)
        Me.browser = browser
    End Sub

    Public Sub Reload() Implements INavigation.Reload
        browser.LoadStarting()
        browser.LoadDone()
    End Sub
    Public Sub Reload([option] As ReloadOption) Implements INavigation.Reload
        Reload()
    End Sub
    Public Sub [Stop]() Implements INavigation.Stop
    End Sub

    Public Function Back() As Boolean Implements INavigation.Back
        Return False
    End Function
    Public Function Forward() As Boolean Implements INavigation.Forward
        Return False
    End Function

    Public Sub Go(index As Integer) Implements INavigation.Go
        Throw New NotSupportedException()
    End Sub
    Public Sub Go(index As Integer, relative As Boolean) Implements INavigation.Go
        Throw New NotSupportedException()
    End Sub
    Public Sub Go(url As String) Implements INavigation.Go
        Throw New NotSupportedException()
    End Sub
    Public Sub Go(url As String, flags As LoadFlags) Implements INavigation.Go
        Throw New NotSupportedException()
    End Sub
    Public Sub Home() Implements INavigation.Home
        Throw New NotSupportedException()
    End Sub

    Public ReadOnly Property CanGoBack As Boolean Implements INavigation.CanGoBack
    Public ReadOnly Property CanGoForward As Boolean Implements INavigation.CanGoForward
    Public ReadOnly Property HistoryCount As Integer Implements INavigation.HistoryCount
End Class
