''' <summary>The site, served by host/start on a free port with a fresh store, and stopped by its process id.</summary>
Public Class Site
    Implements IDisposable

    Public ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Public ReadOnly Address As String
    Private ReadOnly _start As Process

    Public Sub New()
        IO.File.Delete(IO.Path.Combine(Me.Root, "src", "App_Data", "Site.sqlite"))
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Me.Address = "http://127.0.0.1:" & port
        Dim info As New ProcessStartInfo("bash", "host/start") With {.WorkingDirectory = Me.Root, .UseShellExecute = False}
        info.EnvironmentVariables("PORT") = port.ToString()
        Me._start = Process.Start(info)
        For attempt = 1 To 180
            Try
                If Me.SignIn().GetAsync(Me.Address).Result.StatusCode <> HttpStatusCode.BadGateway Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(1000)
        Next
    End Sub

    ''' <summary>A client that keeps cookies and follows no redirect, signed in as user when one is given.</summary>
    Public Function SignIn(Optional user As String = Nothing) As HttpClient
        Dim client As New HttpClient(New HttpClientHandler() With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()})
        If user IsNot Nothing Then client.GetAsync(Me.Address & "/Obsalia/Login.aspx?user=" & user).Wait()
        Return client
    End Function

    ''' <summary>Runs SQL on the store with the sqlite3 CLI and returns what it prints.</summary>
    Public Function Sql(text As String) As String
        Dim info As New ProcessStartInfo("sqlite3", "src/App_Data/Site.sqlite") With {.WorkingDirectory = Me.Root, .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using sqlite = Process.Start(info)
            sqlite.StandardInput.Write(text)
            sqlite.StandardInput.Close()
            Return sqlite.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    ''' <summary>Puts user into the store with a profile that points at submission id of cart id + 100.</summary>
    Public Sub AddUser(user As String, id As Integer)
        Me.Sql(String.Format("INSERT INTO Users VALUES ('ID-{0}', '{0}'); INSERT INTO Profiles VALUES ('P-{0}', '{0}', '/', 0, '', '');" &
            "INSERT INTO ProfileData VALUES ('C-{0}', 'P-{0}', 'CartID', '{1}', NULL), ('S-{0}', 'P-{0}', 'SubmissionID', '{2}', NULL);", user, ProfileValue(id + 100), ProfileValue(id)))
    End Sub

    ''' <summary>Puts user's submission id of cart id + 100 into the store with values for the columns.</summary>
    Public Sub AddSubmission(user As String, id As Integer, columns As String, values As String)
        Me.Sql(String.Format("INSERT INTO Submissions (SubmissionID, CartID, UserID, {3}) VALUES ({0}, {1}, 'ID-{2}', {4});", id, id + 100, user, columns, values))
    End Sub

    ''' <summary>An Integer as Mono's profile provider stores it: base64 of its BinaryFormatter bytes.</summary>
    Private Shared Function ProfileValue(value As Integer) As String
        Using stream As New IO.MemoryStream()
            Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            formatter.Serialize(stream, value)
            Return Convert.ToBase64String(stream.ToArray())
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", Me._start.Id.ToString()).WaitForExit()
        Me._start.WaitForExit()
    End Sub

End Class
