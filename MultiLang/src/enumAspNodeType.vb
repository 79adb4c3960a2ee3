''' <summary>
''' Node kinds of the ASP.NET page tree built from HtmlStringInfo items.
''' </summary>
Public Enum enumAspNodeType
    None
    Component
    AspTag
    AspChildTag
    AspAttribute
    InferredAttribute
    Template
    Text
    ''' <summary>A code block &lt;% ... %&gt;.</summary>
    Script
    ''' <summary>&lt;%= ... %&gt;</summary>
    ScriptEquals
    ''' <summary>&lt;%# ... %&gt;</summary>
    ScriptHash
End Enum
