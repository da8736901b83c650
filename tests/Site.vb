' The site as start.sh serves it, on ports of its own, from a copy of src/ with its own database and the
' given appSettings; visitors drive the page as a browser does.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Four levels above the test binaries' folder; start.sh and src/ are both found from here.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
    ''' <summary>
    ''' A fresh random folder under the temp path, so each Site gets its own copy of src/ and its
    ''' own database.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _start As Process
    Public ReadOnly PageUrl As String

    Public Sub New(port As Integer, ParamArray settings As String())
        Run("cp", "-r " & Root & "/src " & _folder)
        ' Removes any copied database so the site starts from an empty App_Data/app.db.
        File.Delete(_folder & "/App_Data/app.db")
        Dim config As XDocument = XDocument.Load(_folder & "/web.config")
        For Each setting As String In settings
            Dim pair As String() = setting.Split("="c)
            ' Each setting is "key=value" and replaces the value of the first add element with
            ' that key, e.g. "Mode=Off" sets key "Mode" to "Off"; First throws if no add element
            ' has that key.
            config...<add>.First(Function(add) add.@key = pair(0)).@value = pair(1)
        Next
        config.Save(_folder & "/web.config")

        ' exec replaces bash with start.sh, so _start.Id is start.sh's own process, which Dispose
        ' kills; its output goes to start.log for the failure message.
        Dim start As New ProcessStartInfo("bash", "-c ""exec ./start.sh > '" & _folder & "/start.log' 2>&1""") With {.UseShellExecute = False, .WorkingDirectory = Root}
        start.EnvironmentVariables("SITE") = _folder
        start.EnvironmentVariables("PORT") = port.ToString()
        ' The FastCGI port is the HTTP port plus 1000, e.g. 8080 gives 9080.
        start.EnvironmentVariables("FCGI_PORT") = (port + 1000).ToString()
        _start = Process.Start(start)
        PageUrl = "http://127.0.0.1:" & port & "/admin/highavailability/default.aspx"
        ' Polls up to 240 times at 500 ms, about two minutes; a 502 or a refused connection (an
        ' AggregateException from .Result) means not ready yet.
        For attempt As Integer = 1 To 240
            Try
                If NewVisitor().Open().Status <> 502 Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(500)
        Next
        Throw New Exception("The site did not start: " & File.ReadAllText(_folder & "/start.log"))
    End Sub

    ' Runs SQL on the site's database and returns what sqlite3 prints.
    Public Function Sql(statement As String) As String
        Return Run("sqlite3", _folder & "/App_Data/app.db", statement).Trim()
    End Function

    ' A browser with a new session.
    Public Function NewVisitor() As Visitor
        Return New Visitor(PageUrl)
    End Function

    ''' <summary>
    ''' Feeds input to the command's standard input and returns its standard output; Sql passes the
    ''' statement this way, not as an argument.
    ''' </summary>
    Private Shared Function Run(command As String, arguments As String, Optional input As String = "") As String
        Dim info As New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using process As Process = Diagnostics.Process.Start(info)
            process.StandardInput.Write(input)
            ' Closing standard input gives the command end of input, so sqlite3 runs the statement
            ' and exits.
            process.StandardInput.Close()
            ' Reading all output before WaitForExit keeps a full pipe from blocking the child.
            Dim output As String = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return output
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Run("kill", _start.Id.ToString())
        _start.WaitForExit()
        Directory.Delete(_folder, True)
    End Sub

End Class

Public Class Visitor

    Private ReadOnly _url As String
    Private ReadOnly _client As HttpClient

    Public Sub New(url As String)
        _url = url
        ' Redirects are not followed, so a 302 keeps its Status and Location; each Visitor's own
        ' client keeps its own cookies.
        _client = New HttpClient(New HttpClientHandler() With {.AllowAutoRedirect = False})
    End Sub

    Public Function Open() As Answer
        Return New Answer(_client.GetAsync(_url).Result)
    End Function

    ' Posts the form of an answer back, with its hidden fields and the combo box's value, as __doPostBack does.
    Public Function PostBack(page As Answer, target As String, argument As String, Optional comboValue As String = Nothing) As Answer
        Dim form As New Dictionary(Of String, String)
        ' Only hidden inputs written with attributes in exactly this order are collected; their
        ' values are HTML-decoded back to what a browser would send.
        For Each field As Match In Regex.Matches(page.Html, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            form(field.Groups(1).Value) = WebUtility.HtmlDecode(field.Groups(2).Value)
        Next
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        ' A disabled select is left out, as a browser leaves it out; otherwise the given value is
        ' sent, or else the option currently marked selected.
        If Not page.ComboBoxDisabled Then form("GridActionsComboBox") = If(comboValue, Regex.Match(page.Html, "<option value=""([^""]*)"" selected").Groups(1).Value)
        Return New Answer(_client.PostAsync(_url, New FormUrlEncodedContent(form)).Result)
    End Function

    ' Clicks an item of a row's menu, past the page's confirm.
    Public Function ClickMenuItem(page As Answer, serverName As String, itemText As String) As Answer
        ' The postback target and argument are taken from the matching link's __doPostBack call,
        ' so posting them directly skips the confirm.
        Dim link As Match = Regex.Match(page.Row(serverName), "__doPostBack\('([^']*)','([^']*)'\); return false;"">" & itemText & "<")
        Return PostBack(page, link.Groups(1).Value, link.Groups(2).Value)
    End Function

    ' Chooses a grid layout action in the combo box, which posts back on change.
    Public Function ChooseGridAction(page As Answer, value As String) As Answer
        Return PostBack(page, "GridActionsComboBox", "", value)
    End Function

End Class

Public Class Answer

    Public ReadOnly Status As Integer
    Public ReadOnly Location As String
    Public ReadOnly Html As String

    Public Sub New(response As HttpResponseMessage)
        Status = response.StatusCode
        ' Empty when the response has no Location header.
        Location = If(response.Headers.Location?.ToString(), "")
        Html = response.Content.ReadAsStringAsync().Result
    End Sub

    ' The grid's rows, decoded.
    Public Function Rows() As List(Of String)
        ' Singleline lets .*? span lines, and the lazy match ends each row at its first </tr>.
        Return Regex.Matches(Html, "<tr id=""RadGrid1_i\d+"">.*?</tr>", RegexOptions.Singleline).Cast(Of Match).Select(Function(row) WebUtility.HtmlDecode(row.Value)).ToList()
    End Function

    Public Function Row(serverName As String) As String
        ' Single throws unless exactly one row has a cell whose whole text is the server name.
        Return Rows().Single(Function(text) text.Contains(">" & serverName & "</td>"))
    End Function

    Public Function ComboBoxDisabled() As Boolean
        Return Regex.IsMatch(Html, "<select name=""GridActionsComboBox""[^>]*disabled")
    End Function

End Class
