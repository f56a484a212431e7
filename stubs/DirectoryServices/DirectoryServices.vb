' Stands in for System.DirectoryServices (DirectoryEntry, DirectorySearcher), whose Mono version has
' no DirectorySearcher.Tombstone. Only what frmMain calls; Novell.Directory.Ldap does the LDAP work.
Namespace System.DirectoryServices

    <Flags>
    Public Enum AuthenticationTypes
        Secure = 1
        FastBind = 32
    End Enum

    Public Enum SearchScope
        Base = 0
        OneLevel = 1
        Subtree = 2
    End Enum

    Friend Module Ldap
        Private ReadOnly Bound As New Dictionary(Of String, LdapConnection)
        Friend Const ShowDeletedOid As String = "1.2.840.113556.1.4.417"

        ' Port 389, simple bind. On Windows the logged-on domain user binds; here, where no name is
        ' given, that user's name and password come from the environment. One connection per server
        ' and user is kept for the process, as ADSI keeps its own: Novell's Disconnect races with
        ' the connection's reader thread (a NullReferenceException, or Mono aborting).
        Function Bind(host As String, user As String, password As String) As LdapConnection
            If String.IsNullOrEmpty(user) Then
                user = Environment.GetEnvironmentVariable("NORREDEX_LDAP_USER")
                password = Environment.GetEnvironmentVariable("NORREDEX_LDAP_PASSWORD")
            End If
            SyncLock Bound
                Dim c As LdapConnection = Nothing
                If Not Bound.TryGetValue(host & vbLf & user, c) Then
                    c = New LdapConnection()
                    c.Connect(host, 389)
                    c.Bind(3, user, password)
                    Bound(host & vbLf & user) = c
                End If
                Return c
            End SyncLock
        End Function

        ' The entries found, all attributes; search references are passed over.
        Function Find(c As LdapConnection, base As String, scope As SearchScope, filter As String, Optional showDeleted As Boolean = False) As List(Of LdapEntry)
            Dim cons As New LdapSearchConstraints() With {.MaxResults = 0}
            If showDeleted Then cons.setControls(New LdapControl(ShowDeletedOid, True, Nothing))
            Dim res As LdapSearchResults = c.Search(base, scope, filter, Nothing, False, cons)
            Dim found As New List(Of LdapEntry)
            While res.hasMore()
                Try
                    found.Add(res.next())
                Catch ex As LdapReferralException
                End Try
            End While
            Return found
        End Function
    End Module

    ' Values by attribute name, in any case. GeneralizedTime values (such as whenCreated) are
    ' DateTime in UTC, as on Windows; the rest are strings.
    Public Class ResultPropertyCollection
        Inherits Dictionary(Of String, Object())

        Friend Sub New(e As LdapEntry)
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            For Each a As LdapAttribute In e.getAttributeSet()
                Me(a.Name) = Array.ConvertAll(Of String, Object)(a.StringValueArray, AddressOf Value)
            Next
        End Sub

        Public Function Contains(propertyName As String) As Boolean
            Return ContainsKey(propertyName)
        End Function

        Private Shared Function Value(s As String) As Object
            Dim d As Date
            If Date.TryParseExact(s, "yyyyMMddHHmmss'.0Z'", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal, d) Then Return d
            Return s
        End Function
    End Class

    Public Class DirectoryEntry
        Implements IDisposable
        Friend Host, Dn, User, Password As String
        Private props As ResultPropertyCollection

        Public Sub New(path As String)
            Me.New(path, Nothing, Nothing, AuthenticationTypes.Secure)
        End Sub

        ' "" is the current user's domain (the machine's DNS domain), "LDAP://host/RootDSE" the root
        ' DSE of host, "LDAP://host/dn" an object. Nothing is sent until a value is read.
        Public Sub New(path As String, username As String, password As String, authenticationType As AuthenticationTypes)
            User = username
            Me.Password = password
            If path = "" Then
                Host = NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().DomainName
            Else
                Dim p As String = path.Substring(7)
                Host = p.Substring(0, p.IndexOf("/"))
                Dn = p.Substring(Host.Length + 1)
                If Dn.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) Then Dn = ""
            End If
        End Sub

        ' Binds; the domain's DN is its root DSE's defaultNamingContext.
        Friend Function Connect() As LdapConnection
            Dim c As LdapConnection = Bind(Host, User, Password)
            If Dn Is Nothing Then Dn = Find(c, "", SearchScope.Base, "(objectClass=*)")(0).getAttribute("defaultNamingContext").StringValue
            Return c
        End Function

        Public ReadOnly Property Properties As ResultPropertyCollection
            Get
                If props Is Nothing Then props = New ResultPropertyCollection(Find(Connect(), Dn, SearchScope.Base, "(objectClass=*)")(0))
                Return props
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' PageSize and CacheResults are only kept: all results come from one search, without paging.
    Public Class DirectorySearcher
        Inherits ComponentModel.Component
        Public Property SearchRoot As DirectoryEntry
        Public Property PageSize As Integer
        Public Property Tombstone As Boolean
        Public Property Filter As String = "(objectClass=*)"
        Public Property SearchScope As SearchScope = SearchScope.Subtree
        Public Property CacheResults As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(searchRoot As DirectoryEntry)
            Me.SearchRoot = searchRoot
        End Sub

        Public Function FindAll() As SearchResultCollection
            Dim results As New SearchResultCollection()
            For Each e As LdapEntry In Find(SearchRoot.Connect(), SearchRoot.Dn, SearchScope, Filter, Tombstone)
                results.Add(New SearchResult(e, SearchRoot))
            Next
            Return results
        End Function

        Public Function FindOne() As SearchResult
            Dim results As SearchResultCollection = FindAll()
            Return If(results.Count = 0, Nothing, results(0))
        End Function
    End Class

    Public Class SearchResultCollection
        Inherits List(Of SearchResult)
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SearchResult
        Private ReadOnly path As String, root As DirectoryEntry
        Public ReadOnly Property Properties As ResultPropertyCollection

        Friend Sub New(e As LdapEntry, root As DirectoryEntry)
            Properties = New ResultPropertyCollection(e)
            path = "LDAP://" & root.Host & "/" & e.DN
            Me.root = root
        End Sub

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return New DirectoryEntry(path, root.User, root.Password, AuthenticationTypes.Secure)
        End Function
    End Class
End Namespace
