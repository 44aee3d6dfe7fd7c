' Stand-in for System.DirectoryServices, whose DirectoryEntry.NativeObject Mono leaves unimplemented:
' the page's bind and search go to Mono's own LDAP client, Novell.Directory.Ldap.
' AuthenticationTypes.Secure becomes a simple bind with the user name and password as typed.
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices

    Public Enum AuthenticationTypes
        Secure = 1
    End Enum

    Public Class DirectoryEntry
        Inherits ComponentModel.Component
        Private ReadOnly Path, Username, Password As String
        Private Connection As LdapConnection

        Public Sub New(path As String, username As String, password As String, authenticationType As AuthenticationTypes)
            Me.Path = path
            Me.Username = username
            Me.Password = password
        End Sub

        ' Binds to the host (and port) of the LDAP:// path; where the controller refuses, closes the connection and throws.
        Public ReadOnly Property NativeObject As Object
            Get
                If Connection Is Nothing Then
                    Dim server As New Uri(Path)
                    Dim ldap As New LdapConnection()
                    Try
                        ldap.Connect(server.Host, server.Port)
                        ldap.Bind(Username, Password)
                    Catch
                        ldap.Disconnect()
                        Throw
                    End Try
                    Connection = ldap
                End If
                Return Connection
            End Get
        End Property

        ' Closes the connection that NativeObject bound.
        Protected Overrides Sub Dispose(disposing As Boolean)
            If Connection IsNot Nothing Then Connection.Disconnect()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class DirectorySearcher
        Inherits ComponentModel.Component
        Private ReadOnly SearchRoot As DirectoryEntry
        Public Filter As String
        Public ReadOnly PropertiesToLoad As New List(Of String)

        Public Sub New(searchRoot As DirectoryEntry)
            Me.SearchRoot = searchRoot
        End Sub

        ' The first entry that the filter finds in the subtree of the controller's default naming context.
        Public Function FindOne() As SearchResult
            Dim ldap As LdapConnection = SearchRoot.NativeObject
            Dim namingContext As String = ldap.Read("", {"defaultNamingContext"}).getAttribute("defaultNamingContext").StringValue
            Dim results As LdapSearchResults = ldap.Search(namingContext, LdapConnection.SCOPE_SUB, Filter, PropertiesToLoad.ToArray(), False)
            While results.hasMore()
                Try
                    results.next()
                    Return New SearchResult()
                Catch reference As LdapReferralException
                    ' A continuation reference to another partition: no entry of this one.
                End Try
            End While
            Return Nothing
        End Function
    End Class

    ' What FindOne found: the page asks only whether there is one.
    Public Class SearchResult
    End Class

End Namespace
