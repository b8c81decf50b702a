' Stand-in for System.DirectoryServices.ActiveDirectory.DirectoryContext and Domain.GetDomain,
' which Mono leaves unimplemented (NotImplementedException). Compiled into Quarelor when not
' building on Windows: a source type of the same full name is preferred over Mono's, so
' QuarelorResponseHandler.CheckGlobalSettings calls them as written. GetDomain succeeds when an
' LDAP directory answers at the context's name.
Namespace Global.System.DirectoryServices.ActiveDirectory

    Friend Class DirectoryContext
        Public ReadOnly ContextType As DirectoryContextType
        Public ReadOnly Name As String

        Public Sub New(ByVal contextType As DirectoryContextType, ByVal name As String)
            Me.ContextType = contextType
            Me.Name = name
        End Sub
    End Class

    Friend Class Domain
        Public ReadOnly Name As String

        Private Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Shared Function GetDomain(ByVal context As DirectoryContext) As Domain
            Try
                Dim searcher As New DirectorySearcher(New DirectoryEntry("LDAP://" & context.Name))
                searcher.SearchScope = SearchScope.OneLevel
                searcher.FindOne()
            Catch ex As Exception
                Throw New ActiveDirectoryObjectNotFoundException("No directory answers at " & context.Name & ": " & ex.Message, GetType(Domain), context.Name)
            End Try
            Return New Domain(context.Name)
        End Function
    End Class

End Namespace
