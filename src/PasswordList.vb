Imports System.Configuration

Namespace Passwordstate

    ''' <summary>
    ''' Loads the [PasswordLists] rows for a set of IDs into a new three-column DataTable. The query
    ''' uses one bound placeholder per ID rather than joining the IDs into the SQL.
    ''' </summary>
    Public Class PasswordList

        ' The [PasswordLists] rows with the given IDs.
        Public Shared Function QueryPasswordListAccess(passwordListIDs As String()) As DataTable
            Dim dt As New DataTable
            ' Columns.Add with only a name makes String columns, so the values read below are
            ' stored as strings.
            dt.Columns.Add("PasswordListID")
            dt.Columns.Add("PasswordList")
            dt.Columns.Add("ImageFileName")

            Dim connection As New OleDb.OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            connection.Open()
            ' The placeholder count equals the array length, e.g. three IDs give "IN (?, ?, ?)".
            Dim SQL As String = "SELECT * FROM [PasswordLists] WHERE PasswordListID IN (" & String.Join(", ", Enumerable.Repeat("?", passwordListIDs.Length)) & ")"
            Dim oleDbCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, connection)
            ' Parameters bind in array order to the placeholders; a duplicate ID adds a
            ' placeholder but still yields one row.
            For Each passwordListID As String In passwordListIDs
                oleDbCommand.Parameters.AddWithValue("@PasswordListID", passwordListID)
            Next
            Dim oleDbDataReader As OleDb.OleDbDataReader = oleDbCommand.ExecuteReader()

            ' Rows arrive in the database's order, not the order of the IDs passed in.
            While oleDbDataReader.Read()
                dt.Rows.Add(oleDbDataReader("PasswordListID"), oleDbDataReader("PasswordList"), oleDbDataReader("ImageFileName"))
            End While

            oleDbDataReader.Dispose()
            oleDbCommand.Dispose()
            connection.Dispose()
            Return dt
        End Function

    End Class

End Namespace
