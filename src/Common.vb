Imports System.Web
Imports System.Configuration

Namespace Passwordstate

    ''' <summary>
    ''' On a session's first request, signs it in by looking up the lowercased Windows logon name in
    ''' [Users], and ends unknown names with a 403. On every call it then stores the requested
    ''' PasswordListID in the session. Audit.AddAuditing later reads the UserID this stores.
    ''' </summary>
    Public Class Common

        ' Signs a new session in as the Windows user from its [Users] row, and keeps the Password List asked for.
        Public Shared Sub QuerySessionStatus(url As String)
            Dim Session As SessionState.HttpSessionState = HttpContext.Current.Session
            ' The name is lowercased so that "CORP\Tester" finds the row stored as 'corp\tester'.
            Dim strLogonUser As String = LCase(HttpContext.Current.Request.ServerVariables("LOGON_USER"))

            ' Only a session without a UserID queries the database; later requests reuse the
            ' stored names.
            If Session("UserID") Is Nothing Then
                Dim connection As New OleDb.OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
                connection.Open()
                Dim oleDbCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT * FROM [Users] WHERE (UserID = ?)", connection)
                oleDbCommand.Parameters.AddWithValue("@UserID", strLogonUser)
                Dim oleDbDataReader As OleDb.OleDbDataReader = oleDbCommand.ExecuteReader()

                ' Every matching row is copied, so with duplicates the last one wins; with no
                ' match, UserID stays Nothing.
                While oleDbDataReader.Read()
                    Session("UserID") = oleDbDataReader("UserID")
                    Session("FirstName") = oleDbDataReader("FirstName")
                    Session("Surname") = oleDbDataReader("Surname")
                End While

                oleDbDataReader.Dispose()
                oleDbCommand.Dispose()
                connection.Dispose()

                ' Response.End stops the request here, so an unknown user gets neither the
                ' settings below nor the PasswordListID.
                If Session("UserID") Is Nothing Then
                    HttpContext.Current.Response.StatusCode = 403
                    HttpContext.Current.Response.Write(HttpUtility.HtmlEncode("Access to " & url & " is denied."))
                    HttpContext.Current.Response.End()
                End If

                ' The setting must hold a value CBool accepts, such as True or False.
                Session("AutoPopManualUserID") = CBool(ConfigurationManager.AppSettings("AutoPopManualUserID"))
                Session("DialogLogoFileName") = ConfigurationManager.AppSettings("DialogLogoFileName")
            End If

            ' This runs on every call, so each request overwrites the list ID; with no query value
            ' it stores Nothing.
            Session("PasswordListID") = HttpContext.Current.Request.QueryString("PasswordListID")
        End Sub

        ''' <summary>
        ''' The setting goes into the style element unescaped.
        ''' </summary>
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">" & ConfigurationManager.AppSettings("CSSStyling") & "</style>"
        End Function

    End Class

End Namespace
