''' <summary>
''' Lists known folder IDs.
''' </summary>
Public Enum KnownFolder
    ''' <summary>
    ''' Values count up from 0 in declaration order; inserting or reordering renumbers members.
    ''' </summary>
    Contacts
    Desktop
    Documents
    Downloads
    Favorites
    Links
    Music
    Pictures
    SavedGames
    SavedSearches
    Videos
End Enum
