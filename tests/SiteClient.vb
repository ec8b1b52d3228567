Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the running site as a browser does: signs in through the stand-in, opens the page and
''' posts its form back with some fields changed and an event target.
''' </summary>
Public Class SiteClient
    Public Const BaseUrl As String = "http://127.0.0.1:8080/"
    Private ReadOnly _http As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(BaseUrl)}

    ''' <summary>The last page that came back.</summary>
    Public Property Html As String

    Public Function Send(url As String, Optional form As Dictionary(Of String, String) = Nothing) As String
        Dim response = If(form Is Nothing, _http.GetAsync(url), _http.PostAsync(url, New FormUrlEncodedContent(form))).Result
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Public Function SignIn(Optional hospital As String = "H01", Optional outlet As String = "T01") As String
        Send("SignIn.aspx", New Dictionary(Of String, String) From {{"user", "tester"}, {"hospital", hospital}, {"outlet", outlet}})
        Return Html
    End Function

    ''' <summary>
    ''' Posts the form of the last page back, with the changes applied (Nothing takes a field out,
    ''' as an unchecked box) and __EVENTTARGET set to the control that fires.
    ''' </summary>
    Public Function PostBack(target As String, Optional changes As Dictionary(Of String, String) = Nothing) As String
        Dim form = Fields(Html)
        For Each change In If(changes, New Dictionary(Of String, String))
            If change.Value Is Nothing Then form.Remove(change.Key) Else form(change.Key) = change.Value
        Next
        form("__EVENTTARGET") = target
        Return Send("TheatreParameter.aspx", form)
    End Function

    ''' <summary>What a browser would post: the inputs, the checked boxes and each list's choice.</summary>
    Public Shared Function Fields(page As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(page, "<input ([^>]*)>")
            Dim attributes = Regex.Matches(input.Groups(1).Value, "(\w+)=""([^""]*)""").Cast(Of Match)().
                ToDictionary(Function(m) m.Groups(1).Value.ToLower(), Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
            Dim type = If(attributes.ContainsKey("type"), attributes("type"), "text")
            If Not attributes.ContainsKey("name") OrElse {"button", "submit", "image"}.Contains(type) Then Continue For
            If type = "checkbox" AndAlso Not attributes.ContainsKey("checked") Then Continue For
            result(attributes("name")) = If(attributes.ContainsKey("value"), attributes("value"), "on")
        Next
        For Each list As Match In Regex.Matches(page, "<select name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim options = Regex.Matches(list.Groups(2).Value, "<option( selected=""selected"")? value=""([^""]*)"">").Cast(Of Match)().ToList()
            Dim chosen = If(options.FirstOrDefault(Function(o) o.Groups(1).Success), options.FirstOrDefault())
            result(list.Groups(1).Value) = If(chosen Is Nothing, "", WebUtility.HtmlDecode(chosen.Groups(2).Value))
        Next
        Return result
    End Function

    Public Function Value(name As String) As String
        Return Fields(Html)(name)
    End Function

    ''' <summary>The texts of a list's options, in order.</summary>
    Public Function Options(name As String) As List(Of String)
        Dim list = Regex.Match(Html, "<select name=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        Return Regex.Matches(list.Groups(1).Value, "<option[^>]*>([^<]*)</option>").Cast(Of Match)().
            Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToList()
    End Function

    ''' <summary>The messages the page sends through ShowError, as "title: message".</summary>
    Public Function Messages() As List(Of String)
        Return Regex.Matches(Html, "ShowError\('(\w+)',\s*'([^']*)'\)").Cast(Of Match)().
            Select(Function(m) m.Groups(1).Value & ": " & m.Groups(2).Value.Trim()).ToList()
    End Function

    ''' <summary>The values of the hidden fields named name in the repeater's rows, in order.</summary>
    Public Function RowValues(repeater As String, name As String) As List(Of String)
        Return Fields(Html).Where(Function(f) Regex.IsMatch(f.Key, "^" & repeater & "\$ctl\d+\$" & name & "$")).Select(Function(f) f.Value).ToList()
    End Function
End Class

''' <summary>The site's PostgreSQL database, reached with psql as web.config names it.</summary>
Public Module Database
    Public ReadOnly Root As String = FindRoot()

    Private Function FindRoot() As String
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(folder, "db", "theatre.sql"))
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return folder
    End Function

    ''' <summary>Loads the schema and sample data afresh.</summary>
    Public Sub Reset()
        Psql("-f", Path.Combine(Root, "db", "theatre.sql"))
    End Sub

    ''' <summary>Runs SQL; returns its rows, one a line, columns split by "|".</summary>
    Public Function Query(sql As String) As String
        Return Psql("-c", sql)
    End Function

    Private Function Psql(ParamArray arguments() As String) As String
        Dim start As New ProcessStartInfo("psql", "-h 127.0.0.1 -U theatre -d theatre -q -tA -v ON_ERROR_STOP=1 " &
            String.Join(" ", arguments.Select(Function(a) """" & a.Replace("""", "\""") & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        start.EnvironmentVariables("PGPASSWORD") = "theatre"
        start.EnvironmentVariables("PGOPTIONS") = "--client-min-messages=warning"
        Using process = System.Diagnostics.Process.Start(start)
            Dim output = process.StandardOutput.ReadToEnd()
            Dim errors = process.StandardError.ReadToEnd()
            process.WaitForExit()
            If process.ExitCode <> 0 Then Throw New InvalidOperationException(errors)
            Return output.Trim()
        End Using
    End Function
End Module
