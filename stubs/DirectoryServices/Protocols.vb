' Stands in for System.DirectoryServices.Protocols (LdapConnection sending a ModifyRequest), whose
' Mono version throws NotImplementedException from Bind and SendRequest. Only what frmMain calls;
' Novell.Directory.Ldap does the LDAP work.
Namespace System.DirectoryServices.Protocols

    Public Enum AuthType
        Negotiate = 2
    End Enum

    Public Enum DirectoryAttributeOperation
        Add = 0
        Delete = 1
        Replace = 2
    End Enum

    Public Class LdapDirectoryIdentifier
        Friend ReadOnly Server As String

        Public Sub New(server As String)
            Me.Server = server
        End Sub
    End Class

    Public Class LdapSessionOptions
        ''' <summary>
        ''' This property is never read by the connection, so setting it changes nothing on the
        ''' wire, unlike the library, where it sets the LDAP protocol version of the session.
        ''' </summary>
        Public Property ProtocolVersion As Integer = 3
    End Class

    Public Class DirectoryControl
        Public ReadOnly Property Type As String

        Public Sub New(type As String)
            Me.Type = type
        End Sub
    End Class

    Public Class ShowDeletedControl
        Inherits DirectoryControl

        Public Sub New()
            MyBase.New(Ldap.ShowDeletedOid)
        End Sub
    End Class

    ' The values are the list's items.
    Public Class DirectoryAttributeModification
        Inherits List(Of String)
        Public Property Name As String
        Public Property Operation As DirectoryAttributeOperation = DirectoryAttributeOperation.Replace
    End Class

    Public Class ModifyRequest
        Public Property DistinguishedName As String
        Public ReadOnly Property Modifications As DirectoryAttributeModification()
        Public ReadOnly Property Controls As New List(Of DirectoryControl)

        Public Sub New(distinguishedName As String, ParamArray modifications As DirectoryAttributeModification())
            Me.DistinguishedName = distinguishedName
            Me.Modifications = modifications
        End Sub
    End Class

    Public Class DirectoryResponse
    End Class

    Public Class DirectoryOperationException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class LdapConnection
        Implements IDisposable
        Private ReadOnly server As String, credential As NetworkCredential
        Private c As Novell.Directory.Ldap.LdapConnection
        Public ReadOnly Property SessionOptions As New LdapSessionOptions()

        ''' <summary>
        ''' The authType argument is ignored here, and Bind uses only the credential's user name and
        ''' password, whereas the library binds with the chosen authentication type.
        ''' </summary>
        Public Sub New(identifier As LdapDirectoryIdentifier, credential As NetworkCredential, authType As AuthType)
            server = identifier.Server
            Me.credential = credential
        End Sub

        ' An empty credential (the logged-on user's on Windows) binds as the environment's user.
        Public Sub Bind()
            c = Ldap.Bind(server, credential?.UserName, credential?.Password)
        End Sub

        ' Controls are sent critical; a refusal carries the server's message.
        Public Function SendRequest(request As ModifyRequest) As DirectoryResponse
            ' The connection is not bound automatically here, so calling SendRequest before Bind
            ' leaves c as Nothing, unlike the library, whose SendRequest binds first when AutoBind
            ' is on, as it is by default.
            Dim mods As LdapModification() = Array.ConvertAll(request.Modifications, Function(m) New LdapModification(m.Operation, New LdapAttribute(m.Name, m.ToArray())))
            Dim cons As New LdapConstraints()
            cons.setControls(request.Controls.ConvertAll(Function(d) New LdapControl(d.Type, True, Nothing)).ToArray())
            Try
                c.Modify(request.DistinguishedName, mods, cons)
            Catch e As LdapException
                Throw New DirectoryOperationException(e.LdapErrorMessage)
            End Try
            Return New DirectoryResponse()
        End Function

        ' The bound connection stays open for the next request (see Ldap.Bind).
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
