Namespace Passwordstate

    Public Class ActiveDirectory

        ''' <summary>
        ''' The DNS name of the domain that an LDAP naming context names: "dc=corp,dc=example,dc=com"
        ''' gives "corp.example.com".
        ''' </summary>
        Public Shared Function GetDomainFQDN(ByVal LDAPQuery As String) As String
            Dim Labels As New List(Of String)
            For Each Part As String In LDAPQuery.Split(","c)
                If Part.Trim().StartsWith("dc=", StringComparison.OrdinalIgnoreCase) Then Labels.Add(Part.Trim().Substring(3))
            Next
            Return String.Join(".", Labels)
        End Function

    End Class

End Namespace
