Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

' Starts the site with start.sh on a port of its own and a fresh database, and speaks HTTP to it as the
' browser does.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Four levels up from the test output folder is the folder that holds start.sh and src.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    Public Shared ReadOnly DataFolder As String = Path.Combine(Root, "src/App_Data")
    Public ReadOnly Address As String
    Private ReadOnly Server As Process

    Public Sub New()
        ' Deleting the database and the log makes the site start from a new database and a fresh
        ' log on every run.
        File.Delete(Path.Combine(DataFolder, "BloodBank.db"))
        File.Delete(Path.Combine(DataFolder, "ErrorLog.txt"))
        ' Binding to port 0 makes the operating system choose a free port, which is released again
        ' for the server to take.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Address = "http://127.0.0.1:" & port & "/BulkWholeBloodBag.aspx"
        Dim start As New ProcessStartInfo("bash", Path.Combine(Root, "start.sh"))
        ' start.sh receives the port through the PORT environment variable.
        start.Environment("PORT") = port.ToString()
        Server = Process.Start(start)
        Using client As New HttpClient()
            ' Polls once a second for up to 180 tries; a refused connection surfaces from Result
            ' as an AggregateException and just leads to another try, as does any status other
            ' than OK.
            For attempt As Integer = 1 To 180
                Try
                    If client.GetAsync(Address).Result.StatusCode = HttpStatusCode.OK Then Return
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(1000)
            Next
        End Using
        ' The server is stopped before the throw, so a failed start does not leave it running.
        Dispose()
        Throw New TimeoutException("The site did not answer at " & Address)
    End Sub

    ''' <summary>
    ''' Names and values alternate in the argument list; with pooling off, each call's connection
    ''' really closes when the call ends.
    ''' </summary>
    Public Sub Sql(ByVal text As String, ByVal ParamArray namesAndValues() As Object)
        Using con As New SqliteConnection("Data Source=" & Path.Combine(DataFolder, "BloodBank.db") & ";Pooling=False")
            con.Open()
            Using cmd As SqliteCommand = con.CreateCommand()
                cmd.CommandText = text
                For index As Integer = 0 To namesAndValues.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(namesAndValues(index), namesAndValues(index + 1))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' A browser of its own, so each test has its own session.
    Public Function NewBrowser() As HttpClient
        Return New HttpClient(New HttpClientHandler() With {.CookieContainer = New CookieContainer()})
    End Function

    ''' <summary>
    ''' The query is appended as given, for example ?tabtoshow=second, and a status other than OK
    ''' fails the test.
    ''' </summary>
    Public Function [Get](ByVal browser As HttpClient, Optional ByVal query As String = "") As String
        Dim response As HttpResponseMessage = browser.GetAsync(Address & query).Result
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ' Posts the form of the page last answered back, with its hidden fields and boxes as they are,
    ' changed by the given name/value pairs.
    Public Function PostBack(ByVal browser As HttpClient, ByVal page As String, ByVal ParamArray namesAndValues() As String) As String
        ' Only hidden and text inputs are carried over, so a button counts as clicked only when
        ' its name is passed in the pairs.
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(page, "<input[^>]*>")
            Dim name As Match = Regex.Match(input.Value, "name=""([^""]*)""")
            Dim type As Match = Regex.Match(input.Value, "type=""([^""]*)""")
            If name.Success AndAlso (type.Groups(1).Value = "hidden" OrElse type.Groups(1).Value = "text") Then
                ' An input without a value attribute is sent empty, because a failed match yields
                ' an empty group.
                fields(name.Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        For index As Integer = 0 To namesAndValues.Length - 1 Step 2
            ' The given pairs overwrite the page's values or add new fields, and a later pair wins
            ' over an earlier one.
            fields(namesAndValues(index)) = namesAndValues(index + 1)
        Next
        Dim response As HttpResponseMessage = browser.PostAsync(Address, New FormUrlEncodedContent(fields)).Result
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Killing the whole process tree also stops the server that bash started as a child.
        Server.Kill(True)
        Server.WaitForExit()
    End Sub
End Class
