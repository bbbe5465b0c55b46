' Uses the bad-passwords page of the site that .ci/run starts, as a browser does; each test puts the data file back.
Public Class PageTests
    Implements IDisposable

    ''' <summary>
    ''' Takes the port from the PORT environment variable, or 8080 when it is not set.
    ''' </summary>
    Shared ReadOnly Url As String = $"http://127.0.0.1:{If(Environment.GetEnvironmentVariable("PORT"), "8080")}/admin/badpasswords/default.aspx"
    ''' <summary>
    ''' Climbs from the test binaries' folder to the site's data file, so the test output must sit
    ''' four folders below the repository root.
    ''' </summary>
    Shared ReadOnly DataFile As String = Path.Combine(AppContext.BaseDirectory, "../../../../src/App_Data/BadPasswords.xml")
    ''' <summary>
    ''' The data file's expected contents in file order; with 12 entries, the default page size of
    ''' 10 gives two pages.
    ''' </summary>
    Shared ReadOnly Passwords As String() = {"123456", "password", "qwerty", "letmein", "dragon", "monkey", "football", "iloveyou", "master", "welcome", "sunshine", "abc123"}
    ''' <summary>
    ''' Captured before the test runs, so that Dispose can write the file back; xUnit creates a new
    ''' instance for each test and disposes it afterwards.
    ''' </summary>
    ReadOnly Saved As Byte() = File.ReadAllBytes(DataFile)
    ReadOnly Client As New HttpClient
    ''' <summary>
    ''' Each test starts from a fresh GET, whose hidden fields the first Post sends back.
    ''' </summary>
    Dim Html As String = Client.GetStringAsync(Url).Result
    Dim Response As HttpResponseMessage

    Public Sub Dispose() Implements IDisposable.Dispose
        File.WriteAllBytes(DataFile, Saved)
    End Sub

    ' Posts the page back as __doPostBack(target, argument) does, with more fields as name, value pairs.
    Private Function Post(target As String, argument As String, ParamArray fields As String()) As String
        Dim form As New MultipartFormDataContent From {{New StringContent(target), "__EVENTTARGET"}, {New StringContent(argument), "__EVENTARGUMENT"}}
        ' The view state and event validation are copied from the last response, so successive
        ' posts carry on from one another as a browser's would.
        For Each hidden As Match In Regex.Matches(Html, "name=""(__VIEWSTATE|__EVENTVALIDATION)"" id=""\w+"" value=""([^""]*)""")
            form.Add(New StringContent(hidden.Groups(2).Value), hidden.Groups(1).Value)
        Next
        For i = 0 To fields.Length - 1 Step 2
            ' The upload field is sent as a file part with a file name, so the server treats it as
            ' an uploaded file.
            If fields(i) = "ImportFileUpload" Then form.Add(New StringContent(fields(i + 1)), fields(i), "upload.csv") Else form.Add(New StringContent(fields(i + 1)), fields(i))
        Next
        Response = Client.PostAsync(Url, form).Result
        Html = Response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Private Function Rows() As String()
        ' Only cells written exactly as <td> are matched, so the pager's <td colspan=...> cell is
        ' left out.
        Return Regex.Matches(Html, "<td>\s*([^<]*?)\s*</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared Function Csv(list As IEnumerable(Of String)) As String
        Return """Password""" & vbCrLf & String.Concat(list.Select(Function(p) """" & p.Replace("""", """""") & """" & vbCrLf))
    End Function

    <Fact>
    Public Sub OpenShowsFirstPageOfDataFile()
        Assert.Equal(Passwords.Take(10), Rows())
    End Sub

    <Fact>
    Public Sub PagerMovesToSecondPage()
        Post("RadGrid1", "Page$1")
        Assert.Equal(Passwords.Skip(10), Rows())
    End Sub

    <Fact>
    Public Sub DeleteRemovesRowFromList()
        ' Finds the postback call of the menu in the second grid row, i1, which shows "password";
        ' the second group is the index of the menu item being clicked.
        Dim menu = Regex.Match(Html, "'(RadGrid1\$i1\$RadMenu1)','(\d+)'")
        Post(menu.Groups(1).Value, menu.Groups(2).Value)
        Assert.Equal(Passwords.Where(Function(p) p <> "password").Take(10), Rows())
    End Sub

    <Fact>
    Public Sub AddPutsTrimmedPasswordOnListAndShowsIt()
        Post("AddButton", "", "BadPasswordTextBox", "  new one ")
        ' After the add, the grid moves to the last page: 13 rows at 10 a page leave three rows on
        ' page two.
        Assert.Equal({"sunshine", "abc123", "new one"}, Rows())
    End Sub

    <Fact>
    Public Sub AddOfBlankOrListedPasswordAddsNothing()
        Post("AddButton", "", "BadPasswordTextBox", "   ")
        Post("AddButton", "", "BadPasswordTextBox", " qwerty")
        ' The export shows the file's full contents, so an unchanged CSV proves that neither add
        ' wrote anything.
        Assert.Equal(Csv(Passwords), Post("ExportButton", ""))
    End Sub

    <Fact>
    Public Sub ExportDownloadsEveryPasswordAsCsv()
        Assert.Equal(Csv(Passwords), Post("ExportButton", ""))
        Assert.Equal("attachment; filename=BadPasswords.csv", Response.Content.Headers.ContentDisposition.ToString())
    End Sub

    <Fact>
    Public Sub ImportAddsPasswordsOfExportedFileNotOnList()
        ' Covers an unquoted header, a bare LF line ending, a blank line, a listed password padded
        ' with spaces, a quoted comma and doubled quotes.
        Post("ImportButton", "", "ImportFileUpload", "Password" & vbLf & """new,one""" & vbCrLf & vbCrLf & " qwerty " & vbCrLf & """say """"hi""""""")
        Assert.Equal(Csv(Passwords.Concat({"new,one", "say ""hi"""})), Post("ExportButton", ""))
    End Sub

    <Fact>
    Public Sub ResetToRecordsShowsThatManyRowsFromFirstPage()
        Post("RadGrid1", "Page$1")
        ' The argument is the index of the combo item the browser would post.
        Post("GridActionsComboBox", "2") ' Reset to 10 Records
        Assert.Equal(Passwords.Take(10), Rows())
        Post("GridActionsComboBox", "7") ' Reset to All Records
        Assert.Equal(Passwords, Rows())
        ' With paging off, no pager row is rendered.
        Assert.DoesNotContain("Page 1 of", Html)
    End Sub

    <Fact>
    Public Sub SaveGridLayoutKeepsPageSizeForNextVisit()
        Post("GridActionsComboBox", "3") ' Reset to 20 Records
        Post("GridActionsComboBox", "1") ' Save Grid Layout
        ' HttpClient keeps cookies by default, so this GET sends the saved size of 20, which fits
        ' all 12 rows on one page.
        Html = Client.GetStringAsync(Url).Result
        Assert.Equal(Passwords, Rows())
    End Sub

    <Fact>
    Public Sub PasswordHeaderSortsOneWayThenTheOther()
        Post("RadGrid1", "Sort$BadPassword")
        Assert.Equal(Passwords.OrderBy(Function(p) p).Take(10), Rows())
        Post("RadGrid1", "Sort$BadPassword")
        Assert.Equal(Passwords.OrderByDescending(Function(p) p).Take(10), Rows())
    End Sub

    <Fact>
    Public Sub FilterKeepsPasswordsContainingTextInAnyCase()
        ' An uppercase O must keep the passwords that contain a lowercase o, so the grid must
        ' compare without regard to case; the six matches fit on one page.
        Post("RadGrid1", "Page$0", "RadGrid1$BadPassword", "O")
        Assert.Equal(Passwords.Where(Function(p) p.Contains("o")), Rows())
    End Sub
End Class
