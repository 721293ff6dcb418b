Imports Xunit

''' <summary>
''' The program as its start joins it: Form1's default instance and the search window that its
''' button opens, with the search site's stand-in started and reached through the proxy setting,
''' as the README's start command does with http_proxy.
''' </summary>
Public Class Program
    Implements IDisposable

    Private ReadOnly searchSite As Process

    Public Sub New()
        Dim port As Integer = FreePort()
        searchSite = Process.Start(New ProcessStartInfo("mono", "SearchServer.exe " & port) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        searchSite.StandardOutput.ReadLine() 'listening
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & port)
    End Sub

    ''' <summary>A loopback port that nothing listens on.</summary>
    Public Shared Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>The default instances belong to the calling thread, as in the program.</summary>
    Public Shared ReadOnly Property Form1 As GEtScreen.Form1
        Get
            Return Global.GEtScreen.My.MyProject.Forms.Form1
        End Get
    End Property

    ''' <summary>
    ''' Opens a new search window with Form1's button, as a person would. The test host runs from
    ''' the SDK's folder, so the program's folder is set to the tests' one, beside GEtScreen.exe, or
    ''' to the one given.
    ''' </summary>
    Public Shared Function OpenSearchWindow(Optional ByVal startpath As String = Nothing) As GEtScreen.Form7
        Form1.startpath = If(startpath, AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar))
        Global.GEtScreen.My.MyProject.Forms.Form7 = Nothing
        Form1.Show()
        Form1.Button1.PerformClick()
        Return Global.GEtScreen.My.MyProject.Forms.Form7
    End Function

    Public Shared Sub Search(ByVal window As GEtScreen.Form7, ByVal text As String)
        window.TextBox1.Text = text
        window.Button1.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        searchSite.Kill()
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of Program)
End Class
