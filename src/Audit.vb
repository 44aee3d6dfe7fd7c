Imports System.Web
Imports System.Configuration

Namespace Passwordstate

    ''' <summary>
    ''' Writes one row to the [Auditing] table per call, stamped with the session's UserID and the
    ''' server's local time. Each call opens its own connection, runs the insert, then disposes the
    ''' command and the connection.
    ''' </summary>
    Public Class Audit

        ' Records an activity of the session's user.
        Public Shared Sub AddAuditing(activity As String, description As String, passwordListID As Integer, passwordID As Integer)
            Dim connection As New OleDb.OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            connection.Open()
            ' The six ? placeholders bind by position, so the AddWithValue calls below must keep
            ' this column order; the @ names match nothing in the SQL.
            Dim SQL As String = "INSERT INTO [Auditing] (UserID, ActivityType, Description, PasswordListID, PasswordID, AuditDateTime) VALUES (?, ?, ?, ?, ?, ?)"
            Dim oleDbCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, connection)
            ' The user ID comes from the session that Common.QuerySessionStatus signs in, not from
            ' a parameter.
            oleDbCommand.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
            oleDbCommand.Parameters.AddWithValue("@ActivityType", activity)
            oleDbCommand.Parameters.AddWithValue("@Description", description)
            oleDbCommand.Parameters.AddWithValue("@PasswordListID", passwordListID)
            oleDbCommand.Parameters.AddWithValue("@PasswordID", passwordID)
            oleDbCommand.Parameters.AddWithValue("@AuditDateTime", Now)
            oleDbCommand.ExecuteNonQuery()

            oleDbCommand.Dispose()
            connection.Dispose()
        End Sub

    End Class

End Namespace
