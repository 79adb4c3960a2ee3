''' <summary>
''' Indexes into the tool window's node image list (ilToolbar) for component nodes. 87 is the
''' closed folder, as the grids set it for collapsed containers; the web page kinds use the HTML
''' file image (83).
''' </summary>
Public Enum enumNodeImage
    niWebFormAspx = 83
    niWebControlAscx = 83
    niWebMasterPageMaster = 83
    niClosedFolder = 87
End Enum
