Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Xunit

' Drives the site that ./test starts, as a browser signed in with a logon name does.
Public Class DialogTests
    ''' <summary>
    ''' Password List 901 is the list the shared constructor seeds.
    ''' </summary>
    Const DialogUrl As String = "http://127.0.0.1:8080/passwords/auth/ad.aspx?PasswordListID=901"
    ''' <summary>
    ''' The database and mail log paths resolve from the folder that holds the "start" file.
    ''' </summary>
    Shared ReadOnly Root As String = FindRoot(AppContext.BaseDirectory)

    ''' <summary>
    ''' Each call opens a new connection to the site's SQLite file, so the tests see rows the site
    ''' wrote.
    ''' </summary>
    Shared Function Database() As SqliteConnection
        Dim connection As New SqliteConnection("Data Source=" & Path.Combine(Root, "src/App_Data/passwords.db"))
        connection.Open()
        Return connection
    End Function

    ''' <summary>
    ''' INSERT OR REPLACE lets the seed run again against a database that already holds these keys.
    ''' It seeds a user, list 901 and an [ADDomains] row for the domain corp.
    ''' </summary>
    Shared Sub New()
        Using command As New SqliteCommand("INSERT OR REPLACE INTO [Users] VALUES ('corp\tester', 'Test', 'User');
                INSERT OR REPLACE INTO [PasswordLists] VALUES (901, 'Test Servers', NULL);
                INSERT OR REPLACE INTO [ADDomains] VALUES (901, 'corp', 'DC=corp,DC=example,DC=test', '127.0.0.1', 1);", Database())
            command.ExecuteNonQuery()
        End Using
    End Sub

    Shared Function FindRoot(folder As String) As String
        ' Walks up one folder at a time from the test output folder until it finds "start".
        Return If(File.Exists(Path.Combine(folder, "start")), folder, FindRoot(Path.GetDirectoryName(folder.TrimEnd("/"c))))
    End Function

    ''' <summary>
    ''' Audit rows persist across runs, so tests compare counts before and after a post. Rows are
    ''' matched on the full description the page builds.
    ''' </summary>
    Shared Function AuditCount(outcome As String) As Long
        Using command As New SqliteCommand("SELECT COUNT(*) FROM [Auditing] WHERE UserID = 'corp\tester' AND Description = $text", Database())
            command.Parameters.AddWithValue("$text", "Test User (corp\tester) " & outcome & " (Active Directory Authentication) to the Password List called 'Test Servers'.")
            Return CLng(command.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Matching from "alice'" on counts alerts for corp\alice whatever case the domain was typed
    ''' in.
    ''' </summary>
    Shared Function AlertCount() As Integer
        Return File.ReadAllLines(Path.Combine(Root, "run/mail.log")).Count(Function(line) line.Contains("alice' failed to authenticate (Active Directory Authentication) from 127.0.0.1"))
    End Function

    Class Browser
        ''' <summary>
        ''' Redirects are not followed, so a 302 and its Location header can be checked.
        ''' </summary>
        ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
        ''' <summary>
        ''' Hidden fields from the last page, such as view state, are replayed in the next post.
        ''' </summary>
        ReadOnly Fields As New Dictionary(Of String, String)
        Public Html As String

        Sub New(logonName As String)
            ' The logon name is sent as a Basic credential with an empty password, so each Browser
            ' is signed in under that name.
            Client.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Basic", Convert.ToBase64String(Encoding.UTF8.GetBytes(logonName & ":")))
            Client.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0")
        End Sub

        Function Open() As HttpResponseMessage
            Return Keep(Client.GetAsync(DialogUrl).Result)
        End Function

        Function PostBack(target As String, Optional userID As String = "", Optional password As String = "") As HttpResponseMessage
            ' The hidden fields are copied so each post starts from the last page. __EVENTTARGET
            ' names the control the postback is for, as __doPostBack sets it. UserID and Password
            ' are always sent, empty for timer ticks.
            Dim form As New Dictionary(Of String, String)(Fields)
            form("__EVENTTARGET") = target
            form("UserID") = userID
            form("Password") = password
            Return Keep(Client.PostAsync(DialogUrl, New FormUrlEncodedContent(form)).Result)
        End Function

        Function Keep(response As HttpResponseMessage) As HttpResponseMessage
            Html = response.Content.ReadAsStringAsync().Result
            ' Only hidden inputs written with attributes in the order name, id, value match.
            ' Values are decoded because the page HTML-encodes them.
            For Each field As Match In Regex.Matches(Html, "<input type=""hidden"" name=""(\w+)"" id=""\w+"" value=""([^""]*)""")
                Fields(field.Groups(1).Value) = WebUtility.HtmlDecode(field.Groups(2).Value)
            Next
            Return response
        End Function

        ReadOnly Property Status As String
            Get
                ' Gives an empty string when the page has no StatusLabel span.
                Return Regex.Match(Html, "<span id=""StatusLabel""[^>]*>([^<]*)<").Groups(1).Value
            End Get
        End Property
    End Class

    <Fact>
    Sub OpeningShowsTheDialogForTheSignedInUser()
        ' The mixed-case logon name shows the lowercasing: the UserID box holds corp\tester.
        Dim browser As New Browser("CORP\Tester")
        Assert.Equal(HttpStatusCode.OK, browser.Open().StatusCode)
        Assert.Contains("<style type=""text/css"">.stTitle", browser.Html)
        Assert.Contains("value=""corp\tester"" name=""UserID""", browser.Html)
        Assert.Contains("<span id=""TitleLabel"">Test Servers</span>", browser.Html)
        Assert.Contains("images/bullet_key.png", browser.Html)
        Assert.Contains("<img src=""/images/logos/dialog_logo.png"" id=""Logo""", browser.Html)
        Assert.Contains("WebForm_AutoFocus('Password')", browser.Html)
        Assert.Equal("Status: Awaiting Login", browser.Status)
    End Sub

    <Fact>
    Sub ALogonNameWithNoUserIsForbidden()
        ' A logon name with no [Users] row gets a 403.
        Assert.Equal(HttpStatusCode.Forbidden, New Browser("corp\nobody").Open().StatusCode)
    End Sub

    <Fact>
    Sub EnterInThePasswordPostsBackTheLogonButton()
        Dim browser As New Browser("corp\tester")
        browser.Open()
        ' Enter in the password box calls this function, which posts back LogonButton as PostBack
        ' does.
        Assert.Matches("function clickLogonButton\(\) \{\s*__doPostBack\('LogonButton',''\);", browser.Html)
    End Sub

    <Theory>
    <InlineData("nodomain\tester")>
    <InlineData("tester")>
    Sub ADomainWithNoRowFailsTheQuery(userID As String)
        ' Both a domain with no seeded row and a name with no domain end in a query error, and
        ' each still adds a failed audit row.
        Dim browser As New Browser("corp\tester")
        browser.Open()
        Dim audited As Long = AuditCount("failed to authenticate")
        browser.PostBack("LogonButton", userID, "secret")
        Assert.Equal("Login failed - error querying Active Directory", browser.Status)
        Assert.Equal(audited + 1, AuditCount("failed to authenticate"))
    End Sub

    <Fact>
    Sub TheRightPasswordOpensThePasswordList()
        Dim browser As New Browser("corp\tester")
        browser.Open()
        Dim audited As Long = AuditCount("successfully authenticated")
        ' An uppercase domain still authenticates; success redirects with a 302 to the list's view
        ' page.
        Dim response As HttpResponseMessage = browser.PostBack("LogonButton", "CORP\alice", "Corp-Pa55word")
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/passwords/shared/viewpasswords.aspx?PasswordListID=901", response.Headers.Location.OriginalString)
        Assert.Equal(audited + 1, AuditCount("successfully authenticated"))
    End Sub

    <Fact>
    Sub TheControllerRefusesAWrongPassword()
        Dim browser As New Browser("corp\tester")
        browser.Open()
        Dim audited As Long = AuditCount("failed to authenticate")
        Dim alerts As Integer = AlertCount()
        ' A wrong password shows a red status, enables Timer1 at 1000 ms, and adds one audit row
        ' and one alert mail.
        browser.PostBack("LogonButton", "corp\alice", "wrong")
        Assert.Equal("Status: Incorrect UserName or Password", browser.Status)
        Assert.Contains("color:Red;", browser.Html)
        Assert.Contains("{""enabled"":true,""interval"":1000,""uniqueID"":""Timer1""}", browser.Html)
        Assert.Equal(audited + 1, AuditCount("failed to authenticate"))
        Assert.Equal(alerts + 1, AlertCount())
    End Sub

    <Fact>
    Sub SixTicksBringBackAwaitingLogin()
        Dim browser As New Browser("corp\tester")
        browser.Open()
        browser.PostBack("LogonButton", "corp\alice", "wrong")
        ' Five ticks keep the failure message and the sixth restores Awaiting Login, so the tick
        ' count must survive postbacks.
        For tick As Integer = 1 To 5
            browser.PostBack("Timer1")
            Assert.Equal("Status: Incorrect UserName or Password", browser.Status)
        Next
        browser.PostBack("Timer1")
        Assert.Equal("Status: Awaiting Login", browser.Status)
    End Sub
End Class
