''' <summary>
''' Form of a named-resource reference built by PrefixNamespaceForNamedResources: short, long
''' (with the namespace), or as the project setting says.
''' </summary>
Public Enum GetResource
    UseSetting
    ForceShort
    ForceLong
End Enum
