' Resolves identifiers found in source code to named resource strings, using a map from namespace
' name to a token-to-ResourceString dictionary. Candidate namespaces come from a using list, which
' holds the root namespace plus optional project imports, and from an alias map. The
' token-and-buffer overload first tries the bare token against every listed namespace. If that
' fails and a dot follows, it reads further tokens from the code buffer and grows a dotted
' namespace, retrying the namespace overload at each step. Both constructors replace a Nothing
' resource map with an empty one.
Imports MultiLangCommon
Imports MultiLangBase
Imports MultiLangProject

Friend Class clsNamedResources
    Private mNamespaceResMap As Dictionary(Of String, Dictionary(Of String, ResourceString))
    Private mAliasMap As Dictionary(Of String, String)
    Private mUsingList As List(Of String)

    Public Sub New(NamespaceResMap As Dictionary(Of String, Dictionary(Of String, ResourceString)), AliasMap As Dictionary(Of String, String), UsingList As List(Of String))
        mNamespaceResMap = NamespaceResMap
        mAliasMap = AliasMap
        mUsingList = UsingList
        If mNamespaceResMap Is Nothing Then mNamespaceResMap = New Dictionary(Of String, Dictionary(Of String, ResourceString))
    End Sub
    Public Sub New(MLProject As ProjectInfoEx, UseProjectImports As Boolean)
        mNamespaceResMap = MLProject.NamespaceResourceMap
        ' The alias map and using list start empty here; only the root namespace and project
        ' imports are added below.
        mAliasMap = New Dictionary(Of String, String)
        mUsingList = New List(Of String)

        If mNamespaceResMap Is Nothing Then mNamespaceResMap = New Dictionary(Of String, Dictionary(Of String, ResourceString))
        Dim Rootnamespace As String = MLProject.RootNamespace
        ' Added first, so the root namespace is searched before any project import, and the first
        ' match wins.
        If Rootnamespace.HasContent Then mUsingList.Add(Rootnamespace)
        If UseProjectImports = True Then AddProjectImports(MLProject)
    End Sub
    Public Sub AddProjectImports(MLProject As ProjectInfoEx)
        Dim [Imports] As VSLangProj.Imports = MLProject.ProjectImports
        If [Imports] IsNot Nothing Then
            For Each NSpace In [Imports]
                ' Each import entry is converted with CStr and appended in project order.
                mUsingList.Add(CStr(NSpace))
            Next
        End If
    End Sub
    Public ReadOnly Property NamespaceResMap As Dictionary(Of String, Dictionary(Of String, ResourceString))
        Get
            Return mNamespaceResMap
        End Get
    End Property

    Public ReadOnly Property AliasMap As Dictionary(Of String, String)
        Get
            Return mAliasMap
        End Get
    End Property
    Public ReadOnly Property UsingList As List(Of String)
        Get
            Return mUsingList
        End Get
    End Property

    ''' <summary>
    ''' Chooses one of three lookups: an empty namespace searches every using entry, a namespace
    ''' that is a key is looked up directly, and anything else is tried with each using entry as a
    ''' prefix.
    ''' </summary>
    Function CheckForNamedResource(NSpace As String, Token As String) As ResourceString
        Dim NamedRes As ResourceString = Nothing
        If String.IsNullOrEmpty(NSpace) Then
            '
            '   Try the "Imports" or "using" next.  These will be namespace names
            '
            For Each InList In mUsingList
                If mNamespaceResMap.ContainsKey(InList) Then
                    Dim ThisResourceDict As Dictionary(Of String, ResourceString) = mNamespaceResMap(InList)
                    If ThisResourceDict.ContainsKey(Token) Then
                        Log("Detected {0}.{1} = ""{2}""", InList, Token, ThisResourceDict(Token).Text)
                        NSpace = InList
                        NamedRes = ThisResourceDict(Token)
                        Exit For
                    End If
                End If
            Next
        ElseIf mNamespaceResMap.ContainsKey(NSpace) Then
            Dim ThisResourceDict As Dictionary(Of String, ResourceString) = mNamespaceResMap(NSpace)
            If ThisResourceDict.ContainsKey(Token) Then
                Log("Detected {0}.{1} = ""{2}""", NSpace, Token, ThisResourceDict(Token).Text)
                NamedRes = ThisResourceDict(Token)
            End If
        Else
            '
            '       If we have a root namespace, then try rootnamespace + <whateever namespace was specified in code
            '
            For Each InList In mUsingList
                Dim FullNSToCheck As String = InList & "." & NSpace
                If mNamespaceResMap.ContainsKey(FullNSToCheck) Then
                    Dim ThisResourceDict As Dictionary(Of String, ResourceString) = mNamespaceResMap(FullNSToCheck)
                    If ThisResourceDict.ContainsKey(Token) Then
                        Log("Detected {0}.{1} = ""{2}""", FullNSToCheck, Token, ThisResourceDict(Token).Text)
                        NSpace = FullNSToCheck
                        NamedRes = ThisResourceDict(Token)
                        Exit For
                    End If
                End If
            Next
        End If
        Return NamedRes
    End Function
    Function CheckForNamedResource(Token As String, CodeBuf As MyCodeBuffer) As ResourceString
        Dim NamedRes As ResourceString = Nothing
        ' Starts as Nothing so that the first call takes the using-list search path.
        Dim Namespace_Renamed As String = Nothing

        NamedRes = CheckForNamedResource(Namespace_Renamed, Token)

        ' Only when the bare token fails and CodeBuf.CheckNextChar reports a '.' is the token
        ' treated as the start of a dotted namespace.
        If NamedRes Is Nothing AndAlso CodeBuf.CheckNextChar("."c) Then
            '
            '       This could be a compound namespace
            '
            If mAliasMap.ContainsKey(Token) Then Token = mAliasMap(Token)

            Do
                If String.IsNullOrEmpty(Namespace_Renamed) Then
                    Namespace_Renamed = Token
                Else
                    Namespace_Renamed = Namespace_Renamed + "." + Token
                End If

                ' On each pass the previous token is folded into the namespace and a new token is
                ' read from the buffer; the loop ends on a match or when no further '.' is
                ' reported, returning Nothing if nothing matched.
                Token = CodeBuf.ExtractAlphaNumericToken
                NamedRes = CheckForNamedResource(Namespace_Renamed, Token)
            Loop While NamedRes Is Nothing AndAlso CodeBuf.CheckNextChar("."c)
        End If
        Return NamedRes
    End Function
End Class
