''' <summary>
''' Indexes into the tool window's node image list (ilToolbar). A resource file node gets the
''' closed folder (87), as in ProjectInfoExtensions.
''' </summary>
Public Enum GridImage
    Resources = 87
End Enum
