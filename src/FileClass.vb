''' <summary>
''' One candidate file on the add-files page, as listed and checked by the user.
''' </summary>
Public Class FileClass
    Public Property FileDate As Date
    Public Property FileName As String
    Public Property FolderPath As String
    Public Property Selected As Boolean
    Public Property Duplicate As Boolean

    ''' <summary>
    ''' The path the parsers open, made from FolderPath and FileName.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Return IO.Path.Combine(FolderPath, FileName)
        End Get
    End Property
End Class
