' The forms' jobs through the real start, forms, Button1 handlers and My.Computer.Network download, against
' the image host stand-in on a free loopback port; each test works in a temporary folder of its own.
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Caption expected on every message box; each test checks that a click closes exactly one
    ''' form, captioned with this.
    ''' </summary>
    Const Title As String = "CharSet :: By Evnelor"
    ''' <summary>
    ''' Random temporary folder holding "work", the current directory during a test, and "hosts",
    ''' the image host's root; Dispose deletes it whole.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Field initializers run before the constructor body changes the current directory, so this
    ''' keeps the directory to restore.
    ''' </summary>
    Private ReadOnly previous As String = Environment.CurrentDirectory
    Private ReadOnly host As HttpListener

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(folder, "work"))
        Environment.CurrentDirectory = Path.Combine(folder, "work")
        ' Binding port 0 lets the system pick a free loopback port; the probe is stopped so the
        ' image host can listen on it.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        host = ImageHost.ImageHost.Start(port, Path.Combine(folder, "hosts"))
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port & "/")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Close()
        Environment.CurrentDirectory = previous
        ' Runs after the directory is restored, because the current directory lies inside folder.
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>Runs action while a timer closes every other open form; returns the forms it closed.</summary>
    Private Function Closing(ByVal keep As Form, ByVal action As Action) As List(Of Form)
        Dim closed As New List(Of Form)
        ' The tick closes every open form except keep every 200 ms; the list records each one it
        ' closed.
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        ' The copy is needed because closing a form changes
                                        ' Application.OpenForms during the loop.
                                        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            ' With keep Nothing, no form is spared, so a form
                                            ' started by Application.Run is closed too and the run
                                            ' returns.
                                            If open IsNot keep Then closed.Add(open) : open.Close()
                                        Next
                                    End Sub
            closer.Start()
            ' The action runs on this thread, so ticks only fire while it pumps messages, as a
            ' message box or Application.Run does.
            action()
        End Using
        Return closed
    End Function

    ''' <summary>Shows a new form of formType, clicks its button and returns the captions of the message boxes.</summary>
    Private Function Click(ByVal formType As Type) As List(Of String)
        Using form As Form = CType(Activator.CreateInstance(formType), Form)
            form.Show()
            ' The button is found by its name, Button1, and PerformClick runs its handler before
            ' returning.
            Dim boxes = Closing(form, Sub() CType(form.Controls("Button1"), Button).PerformClick())
            Return boxes.Select(Function(box) box.Text).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Writes bytes where Serve looks: "img15.hostingpics.net/pics/734490image22.png" becomes
    ''' folder\hosts\img15.hostingpics.net\pics\734490image22.png.
    ''' </summary>
    Private Sub Hold(ByVal url As String, ByVal bytes As Byte())
        Dim file As String = Path.Combine(folder, "hosts", url)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllBytes(file, bytes)
    End Sub

    <Theory>
    <InlineData("16", GetType(Form16))>
    <InlineData(Nothing, GetType(Form10))>
    Public Sub StartOpensTheFormNamedByTheArgument(ByVal argument As String, ByVal expected As Type)
        ' No argument gives an empty array, so Main falls back to "10" and Form10.
        Dim args As String() = If(argument Is Nothing, New String() {}, {argument})
        ' Calls the program's real Main; the timer closes the form it starts, so exactly that one
        ' form is expected.
        Dim opened = Closing(Nothing, Sub() GetType(Form10).Assembly.EntryPoint.Invoke(Nothing, {args}))
        Assert.Equal({expected}, opened.Select(Function(form) form.GetType()))
    End Sub

    <Theory>
    <InlineData(GetType(Form10), "www.petit-fichier.fr/2012/11/02/image-23/image-23.png", "C:\Downloads\$Charset_1.png")>
    <InlineData(GetType(Form11), "img15.hostingpics.net/pics/734490image22.png", "C:\Downloads\$Charset_2.png")>
    <InlineData(GetType(Form12), "img15.hostingpics.net/pics/150776image24.png", "C:\Downloads\$Charset_3.png")>
    <InlineData(GetType(Form16), "img15.hostingpics.net/pics/961637image18.png", "C:\Downloads\$Charset_7.png")>
    <InlineData(GetType(Form19), "img15.hostingpics.net/pics/961637image18.png", "C:\Downloads\$Charset_7.png")>
    <InlineData(GetType(Form20), "img15.hostingpics.net/pics/961637image18.png", "C:\Downloads\$Charset_7.png")>
    <InlineData(GetType(Form21), "img15.hostingpics.net/pics/961637image18.png", "C:\Downloads\$Charset_7.png")>
    <InlineData(GetType(Form24), "img15.hostingpics.net/pics/200169image10.png", "C:\Downloads\$Charset_15.png")>
    Public Sub ClickSavesTheHostedImageAtTheFormsPath(ByVal formType As Type, ByVal url As String, ByVal saved As String)
        ' A new GUID gives sixteen bytes that differ each run, so matching them shows this run's
        ' download wrote the file.
        Dim bytes As Byte() = Guid.NewGuid().ToByteArray()
        Hold(url, bytes)
        Assert.Equal({Title}, Click(formType))
        Assert.Equal(bytes, IO.File.ReadAllBytes(saved))
    End Sub

    <Fact>
    Public Sub ClickLeavesAnAlreadySavedFileAsItWas()
        Hold("img15.hostingpics.net/pics/734490image22.png", {1, 2, 3})
        ' The saved path is absolute, outside the temporary folder, so it is not removed by
        ' Dispose.
        IO.File.WriteAllBytes("C:\Downloads\$Charset_2.png", {9})
        Assert.Equal({Title}, Click(GetType(Form11)))
        Assert.Equal(New Byte() {9}, IO.File.ReadAllBytes("C:\Downloads\$Charset_2.png"))
    End Sub

    <Theory>
    <InlineData(GetType(Form10), "C:\Downloads\$Charset_1.png")>
    <InlineData(GetType(Form11), "C:\Downloads\$Charset_2.png")>
    <InlineData(GetType(Form12), "C:\Downloads\$Charset_3.png")>
    <InlineData(GetType(Form16), "C:\Downloads\$Charset_7.png")>
    <InlineData(GetType(Form19), "C:\Downloads\$Charset_7.png")>
    <InlineData(GetType(Form20), "C:\Downloads\$Charset_7.png")>
    <InlineData(GetType(Form21), "C:\Downloads\$Charset_7.png")>
    <InlineData(GetType(Form24), "C:\Downloads\$Charset_15.png")>
    Public Sub FailedDownloadIsToldInAMessageBoxAndSavesNothing(ByVal formType As Type, ByVal saved As String)
        ' Nothing is held for the URL, so the image host answers 404.
        Assert.Equal({Title}, Click(formType))
        Assert.False(IO.File.Exists(saved))
    End Sub
End Class
