Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.DirectoryServices
Imports System.Configuration

Partial Class passwords_auth_ad
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ' The ticks since this page's last refused logon, kept in its view state.
    Public Property Counter As Integer
        Get
            ' CInt turns a missing view state entry (Nothing) into 0, so the count starts at zero
            ' before the first refused logon sets it.
            Return CInt(ViewState("Counter"))
        End Get
        Set(value As Integer)
            ' View state carries the value through each timer postback, so the count survives
            ' between ticks without using the session.
            ViewState("Counter") = value
        End Set
    End Property


    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Setup runs only on the first request; postbacks from the logon button or the timer keep
        ' the controls as they are.
        If Not Page.IsPostBack Then
            Passwordstate.Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()

            ' When this session flag is set, the user name is prefilled from the server's logon
            ' identity, lower-cased to match how AuthenticateAD lower-cases the typed name.
            If Session("AutoPopManualUserID") = True Then
                UserID.Text = LCase(HttpContext.Current.Request.ServerVariables("LOGON_USER"))
            End If
            DescriptionLabel.Text = "Please authenticate to gain access to this Password List."

            QueryPasswordListOptions()

            If Session("DialogLogoFileName").ToString <> "" Then Logo.Attributes("src") = "/images/logos/" & Session("DialogLogoFileName").ToString

            ' Focus goes to the password box when the user name is already filled, otherwise to
            ' the user name box.
            If UserID.Text <> "" Then
                Password.Focus()
            Else
                UserID.Focus()
            End If

        End If
    End Sub


    Protected Sub LogonButton_Click(sender As Object, e As EventArgs) Handles LogonButton.Click
        AuthenticatePasswordList()

        ' AuthenticatePasswordList sets or clears this per-list session flag, keyed by the list
        ' ID. The redirect keeps the current query string so the list view gets the same
        ' parameters.
        If Session("PasswordListAuthenticated_" & Session("PasswordListID")) = True Then
            Response.Redirect("/passwords/shared/viewpasswords.aspx?" & Request.QueryString.ToString)
        End If

    End Sub


    Sub QueryPasswordListOptions()
        Dim dt As DataTable
        Dim row As DataRow

        dt = Passwordstate.PasswordList.QueryPasswordListAccess(New String() {Session("PasswordListID")})

        ' If there are no rows, the title and image keep their markup defaults. If there are
        ' several, each pass overwrites them, so the last row decides.
        If dt.Rows.Count = 0 Then
            'Do Nothing
        Else
            For Each row In dt.Rows
                TitleLabel.Text = HttpUtility.HtmlEncode(row.Item("PasswordList").ToString)
                If row.Item("ImageFileName").ToString <> "" Then
                    TitleImage.ImageUrl = "~/images/lookupimages/" & row.Item("ImageFileName").ToString
                Else
                    TitleImage.ImageUrl = "~/images/bullet_key.png"
                End If
            Next
        End If
        dt.Dispose()

    End Sub

    Sub AuthenticateAD()
        Dim SQL As String = ""
        Dim Status As Boolean = False
        Dim strMessage As String = ""
        Dim strUserDomainUser As String = LCase(UserID.Text)
        Dim strADDomain As String = ""
        Dim strFQDN As String = ""

        ' A name such as "corp\jsmith" splits into domain "corp" and user "jsmith". A plain
        ' "jsmith" becomes {"", "jsmith"}, so the domain lookup runs with an empty NetBIOS name.
        Dim strUserDomain() As String = strUserDomainUser.Split("\")
        If strUserDomain.Length = 1 Then strUserDomain = {"", strUserDomainUser}
        Dim strUserDomain_User As String = strUserDomain(1)
        Dim strUserDomain_Domain As String = strUserDomain(0)
        Dim strUserDomain_Full As String = ""

        Dim connection As New OleDb.OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        connection.Open()
        SQL = "SELECT * FROM [ADDomains] WHERE (ADDomainNetBIOS = ?) ORDER BY DefaultDomain ASC"
        Dim oleDbCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, connection)

        oleDbCommand.Parameters.AddWithValue("@ADDomainNetBIOS", strUserDomain_Domain)
        Dim oleDbDataReader As OleDb.OleDbDataReader = oleDbCommand.ExecuteReader()

        ' Every matching row overwrites both values. With the DefaultDomain ASC ordering, the last
        ' row read, the one with the highest DefaultDomain value, is the one used.
        If oleDbDataReader.HasRows Then
            While oleDbDataReader.Read()
                strADDomain = oleDbDataReader("ADDomainLDAP")
                strFQDN = oleDbDataReader("FQDN")
            End While
        End If

        oleDbDataReader.Dispose()
        oleDbCommand.Dispose()
        connection.Dispose()


        strUserDomain_Full = "LDAP://" & strFQDN

        ' Only a found LDAP value opens this branch, but the bind path itself is built from the
        ' FQDN column.
        If strADDomain <> "" Then

            Dim entry As New DirectoryEntry(strUserDomain_Full, LCase(UserID.Text), Password.Text, AuthenticationTypes.Secure)

            Try
                ' Reading NativeObject forces a bind with the supplied credentials. A wrong
                ' password throws here, and the Catch below turns it into a failed login.
                Dim obj As Object = entry.NativeObject   ' We need to access the domain to see if we get an error

                Dim search As New DirectorySearcher(entry)

                ' Backslash is escaped first. If it were escaped later, it would double the
                ' backslashes added by the other escapes. Escaping keeps characters such as * or (
                ' from changing the SAMAccountName filter.
                Dim strFilterUser As String = strUserDomain_User.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(Chr(0), "\00")
                search.Filter = "(SAMAccountName=" & strFilterUser & ")"
                search.PropertiesToLoad.Add("cn")
                Dim result As SearchResult = search.FindOne()
                search.Dispose()

                ' A bind that succeeds but finds no account with that name still counts as a
                ' failure.
                If (result Is Nothing) Then
                    Status = False
                    strMessage = "Login failed - please check user name or password"
                Else
                    Status = True
                    Session("LoginFailureCount") = 0
                End If

            Catch er As Exception
                Status = False
                strMessage = "Login failed - please check user name or password"
            End Try
            entry.Dispose()

            If Status Then
                Session("PasswordListAuthenticated_" & Session("PasswordListID")) = True

            Else
                Session("PasswordListAuthenticated_" & Session("PasswordListID")) = False
                StatusLabel.Text = "Status: Incorrect UserName or Password"
                StatusLabel.ForeColor = Color.Red

                ' The timer restores the "Awaiting Login" status after six ticks, counted from
                ' zero again here.
                Timer1.Enabled = True
                Counter = 0

                Passwordstate.Authenticate.SendFailedLoginAttemptAlert(LCase(UserID.Text), "Active Directory")
            End If

        Else
            ' When no domain row matched, the session flag is left as it was, no timer is started
            ' and no failed-login alert is sent.
            Status = False
            strMessage = "Login failed - error querying Active Directory"
            StatusLabel.Text = HttpUtility.HtmlEncode(strMessage)

        End If
    End Sub

    Sub AuthenticatePasswordList()

        AuthenticateAD()

        ' An audit entry is written for both outcomes, using the list title set in
        ' QueryPasswordListOptions and the user's name from the session.
        If Session("PasswordListAuthenticated_" & Session("PasswordListID")) = True Then
            Passwordstate.Audit.AddAuditing("Password List Authentication", HttpContext.Current.Session("FirstName") & " " & HttpContext.Current.Session("Surname") & " (" & HttpContext.Current.Session("UserID") & ") successfully authenticated (Active Directory Authentication) to the Password List called '" & TitleLabel.Text & "'.", CInt(Session("PasswordListID")), 0)
        Else
            Passwordstate.Audit.AddAuditing("Password List Authentication", HttpContext.Current.Session("FirstName") & " " & HttpContext.Current.Session("Surname") & " (" & HttpContext.Current.Session("UserID") & ") failed to authenticate (Active Directory Authentication) to the Password List called '" & TitleLabel.Text & "'.", CInt(Session("PasswordListID")), 0)
        End If


    End Sub

    Protected Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Counter = Counter + 1

        ' On the sixth tick after a refusal, the status resets, the timer stops and the counter
        ' goes back to zero for the next failure.
        If Counter = 6 Then
            StatusLabel.Text = "Status: Awaiting Login"
            StatusLabel.ForeColor = Color.FromArgb(119, 119, 119)
            Timer1.Enabled = False
            Counter = 0

            Password.Focus()
        End If
    End Sub

End Class
