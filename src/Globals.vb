''' <summary>
''' Values shared across the wizard and the parsers.
''' </summary>
Public Module Globals
    Public Property MyApp As String

    ''' <summary>
    ''' The folders that AddPathsToList sets when the wizard loads.
    ''' </summary>
    Public Class Paths
        Public Shared Property MyDocumentsPath As String
        Public Shared Property DownloadsPath As String
        Public Shared Property CybelioPath As String
        Public Shared Property MergePath As String
    End Class
End Module
