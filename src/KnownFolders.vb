''' <summary>
''' Resolves a KnownFolder to the current user's folder of that name under the user's profile.
''' </summary>
Public Class KnownFolders
    Public Shared Function GetPath(knownFolder As KnownFolder) As String
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), knownFolder.ToString())
    End Function
End Class
