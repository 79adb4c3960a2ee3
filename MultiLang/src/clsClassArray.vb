' Collects the class and using code elements of one .vb, .cs or .h project item from the Visual
' Studio code model, and defines holders that pair a CLR namespace name with its assembly or
' metadata scope. Before reading FileCodeModel, clsClassArray opens the item's code view, or loads
' the item for web projects. It then recurses through namespaces and class members, so nested
' classes are gathered too. If nothing was collected and the file was not already open, the
' constructor closes it again at once; otherwise Dispose does so. FormControlPageClass then picks
' the first collected element that CodeElementFormOrControl classifies.
Option Explicit On
Option Strict On

Imports System.Diagnostics.CodeAnalysis
Imports EnvDTE
Imports EnvDTE80


Friend Class clsClassArray : Inherits ArrayList : Implements IDisposable

    ''' <summary>
    ''' When this is True, neither the constructor nor Dispose closes or unloads anything, so the
    ''' editor stays as it was before the scan.
    ''' </summary>
    Private mWasOpen As Boolean = False
    ''' <summary>
    ''' At most one of these is set by the constructor: the code window for ordinary project items,
    ''' or the loaded item for web projects.
    ''' </summary>
    Private mWnd As EnvDTE.Window = Nothing
    Private mWebItem As VsWebSite.VSWebProjectItem = Nothing

    Public Sub New(Pit As ProjectItem)
        MyBase.New()
        If Pit Is Nothing Then Exit Sub
        Dim Extension As String = Nothing
        ' If DotExtension throws, Extension becomes "", which fails the .vb/.cs/.h test below and
        ' leaves the list empty.
        Try
            Extension = DotExtension(Pit)
        Catch ex As Exception
            Extension = ""
        End Try
        If Extension <> ".vb" AndAlso Extension <> ".cs" AndAlso Extension <> ".h" Then Exit Sub
        ' Errors while opening are swallowed so that the scan still proceeds with whatever
        ' FileCodeModel offers.
        Try
            'Open the code-window for vb-file, to avoid strange errors while reading FileCodeModelObject.
            mWasOpen = Pit.IsOpen(EnvDTE.Constants.vsViewKindCode)
            If InWebProject(Pit) Then
                mWebItem = TryCast(Pit.Object, VsWebSite.VSWebProjectItem)
                If mWebItem IsNot Nothing Then
                    mWebItem.Load()
                End If
            Else
                mWnd = Pit.Open(EnvDTE.Constants.vsViewKindCode)
            End If
        Catch
        End Try
        ' Only a FileCodeModel2 is walked. An exception part way through is logged with the item
        ' name and ends the walk, but the elements already added are kept.
        If Pit.FileCodeModel IsNot Nothing AndAlso TypeOf Pit.FileCodeModel Is FileCodeModel2 Then
            Try
                For Each Ce As CodeElement In Pit.FileCodeModel.CodeElements
                    AddClassesRecursive(Ce)
                Next
            Catch ex As Exception
                Log("Exception fetching CodeElements from {0}", Pit.Name)
                Log(ex.GetType.ToString)
                Log(ex.Message)
                Log(ex.StackTrace)
            End Try
        End If
        ' Count = 0 means no class or using element was collected, so nothing needs the window
        ' opened above; it is closed without saving changes.
        If Count = 0 AndAlso Not mWasOpen Then
            'The file did not contain any classes, and it was not open before we opened the code-window.
            'Try to close it again
            If mWnd IsNot Nothing Then
                mWnd.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
                mWnd = Nothing
            End If
            If mWebItem IsNot Nothing Then
                mWebItem.Unload()
                mWebItem = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Undoes only what the constructor opened. A second call does nothing, because the fields are
    ''' cleared after closing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mWasOpen Then
            'Close code-window again
            If mWnd IsNot Nothing Then
                mWnd.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
                mWnd = Nothing
            End If
            If mWebItem IsNot Nothing Then
                mWebItem.Unload()
                mWebItem = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first element whose CodeElementFormOrControl result is not NoneOfThem and
    ''' reports that kind through ComponentType; if there is none, it returns Nothing and
    ''' NoneOfThem. Because classes are added before their members, an outer class is checked before
    ''' the classes nested in it.
    ''' </summary>
    Public Function FormControlPageClass(ByRef ComponentType As MultiLangCommon.enumFormOrControl) As CodeElement
        FormControlPageClass = Nothing
        ComponentType = MultiLangCommon.enumFormOrControl.NoneOfThem
        For Each Cls As CodeElement In Me
            Dim tp As MultiLangCommon.enumFormOrControl = CodeElementFormOrControl(Cls)
            If tp <> MultiLangCommon.enumFormOrControl.NoneOfThem Then
                FormControlPageClass = Cls
                ComponentType = tp
                Exit For
            End If
        Next Cls
    End Function

    ''' <summary>
    ''' Overload for callers that do not need the component kind.
    ''' </summary>
    Public Function FormControlPageClass() As CodeElement
        Dim Dummy_ComponentType As MultiLangCommon.enumFormOrControl = MultiLangCommon.enumFormOrControl.NoneOfThem
        Return FormControlPageClass(Dummy_ComponentType)
    End Function

    ''' <summary>
    ''' Depth-first walk that adds each class before visiting its members. It follows members of
    ''' both managed CodeClass and C++ VCCodeClass elements; namespaces contribute their contents
    ''' but are not added themselves.
    ''' </summary>
    Private Sub AddClassesRecursive(ce As CodeElement)
        Try
            Select Case ce.Kind
                Case vsCMElement.vsCMElementClass
                    Me.Add(ce)
                    If TypeOf ce Is CodeClass Then
                        Dim cc As CodeClass = DirectCast(ce, CodeClass)
                        If cc.Members IsNot Nothing Then
                            For Each ce2 As CodeElement In cc.Members
                                AddClassesRecursive(ce2)
                            Next ce2
                        End If
                    ElseIf TypeOf ce Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
                        Dim cc As Microsoft.VisualStudio.VCCodeModel.VCCodeClass = DirectCast(ce, Microsoft.VisualStudio.VCCodeModel.VCCodeClass)
                        If cc.Members IsNot Nothing Then
                            For Each ce2 As CodeElement In cc.Members
                                AddClassesRecursive(ce2)
                            Next ce2
                        End If
                    End If
                ' Using statements are added as well, so Count and For Each over the array include
                ' them, not only classes.
                Case vsCMElement.vsCMElementUsingStmt
                    Me.Add(ce)
                    If TypeOf ce Is CodeClass Then
                        Dim cc As CodeClass = DirectCast(ce, CodeClass)
                        If cc.Members IsNot Nothing Then
                            For Each ce2 As CodeElement In cc.Members
                                AddClassesRecursive(ce2)
                            Next ce2
                        End If
                    End If
                Case vsCMElement.vsCMElementNamespace
                    If TypeOf ce Is CodeNamespace Then
                        Dim cn As CodeNamespace = DirectCast(ce, CodeNamespace)
                        If cn.Members IsNot Nothing Then
                            For Each ce2 As CodeElement In cn.Members
                                AddClassesRecursive(ce2)
                            Next ce2
                        End If
                    ElseIf TypeOf ce Is Microsoft.VisualStudio.VCCodeModel.VCCodeNamespace Then
                        Dim cn As Microsoft.VisualStudio.VCCodeModel.VCCodeNamespace = DirectCast(ce, Microsoft.VisualStudio.VCCodeModel.VCCodeNamespace)
                        If cn.Members IsNot Nothing Then
                            For Each ce2 As CodeElement In cn.Members
                                AddClassesRecursive(ce2)
                            Next ce2
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' The catch covers one element only, so the parent's loop continues with its siblings;
            ' if reading Name also throws, the log shows an empty name.
            Dim ceName As String = ""
            Try
                ceName = ce.Name
            Catch
            End Try
            MultiLangServices.LoggingService.GetService().Log(ex.Message & " in clsClassArray.AddClassesRecursive. CodeElement = " & ceName)
        End Try
    End Sub

End Class


''' <summary>
''' Reads the assembly's types once in the constructor. Types is Nothing when the assembly is
''' Nothing or GetTypes throws, so callers must check for Nothing.
''' </summary>
Public Class clsClrNamespace

    Private mNameSpace As String
    Private mAssembly As Reflection.Assembly
    Private mTypeArray() As Type = Nothing

    Public Sub New(NamespaceParam As String, AssemblyParam As Reflection.Assembly)
        mNameSpace = NamespaceParam
        mAssembly = AssemblyParam
        If mAssembly Is Nothing Then
            mTypeArray = Nothing
        Else
            Try
                mTypeArray = AssemblyParam.GetTypes()
            Catch ex As Exception
                mTypeArray = Nothing
            End Try
        End If
    End Sub

    Public ReadOnly Property Name_Space() As String
        Get
            Return mNameSpace
        End Get
    End Property

    Public ReadOnly Property AssemblyObject() As Reflection.Assembly
        Get
            Return mAssembly
        End Get
    End Property

    Public ReadOnly Property Types() As Type()
        Get
            Return mTypeArray
        End Get
    End Property

End Class

''' <summary>
''' Metadata-scope counterpart of clsClrNamespace: it stores the namespace name and scope without
''' reading any types up front.
''' </summary>
Public Class clsClrNamespace2

    Private mNameSpace As String
    Private mScope As MetaDataUtilCLR.MetaDataScope

    Public Sub New(NamespaceParam As String, Scope As MetaDataUtilCLR.MetaDataScope)
        mNameSpace = NamespaceParam
        mScope = Scope
    End Sub

    Public ReadOnly Property Name_Space() As String
        Get
            Return mNameSpace
        End Get
    End Property

    Public ReadOnly Property Scope() As MetaDataUtilCLR.MetaDataScope
        Get
            Return mScope
        End Get
    End Property
End Class
