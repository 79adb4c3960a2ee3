' Adds a generated attribute class, named and based as the caller asks, to the project's string
' module, creating that module first if it is missing. The module is opened through a text
' wrapper, and the class text is built by language and by whether the project uses resource files
' or ml_string calls. Visual Basic gets the class at the end of the file, while C# and C++ get it
' just inside the closing brace of the MultiLang namespace found via the code model. The file is
' then saved conditionally and the user is told to check that it compiles.
Imports MultiLangServices
Imports EnvDTE

Imports VSLangProj

Imports System.Data.SqlClient
Imports System.IO

Imports VB = Microsoft.VisualBasic

Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports System.Data.SqlServerCe
Imports EnvDTE80
Imports VSLangProj80
Imports System.CodeDom.Compiler
Imports System.CodeDom

Imports MultiLangBase
Imports MultiLangProjectDatabase
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLang.VBLanguageConverter
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio.Shell
Imports System.IO.IsolatedStorage
Imports System.Web.UI.Design
Imports DocumentFormat.OpenXml.Office2010.CustomUI
Imports System.Security.AccessControl
Imports System.Web.Razor.Parser
Imports Microsoft.VisualStudio.PlatformUI
Imports Microsoft.Win32
Imports System.Text
Imports System.Net
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualBasic.Logging
Imports MultiLangUtil
Imports Microsoft.VisualStudio.Text.Editor
Imports MultiLangOnline
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio.Shell.Interop

Partial Public Class ctlToolWindow
  Inherits System.Windows.Forms.UserControl


  ''' <summary>
  ''' NewName and BaseName are pasted verbatim into generated source, so they must already be valid
  ''' identifiers in the target language; nothing here checks them or whether a class of that name
  ''' already exists.
  ''' </summary>
  Private Async Function AddAttributeClassAsync _
  ( _
    MLProject As MultiLangProject.ProjectInfoEx, _
    NewName As String, _
    BaseName As String _
  ) As Task

    Dim pitModule As EnvDTE.ProjectItem

    ' The module is looked up, added only if absent, and then looked up again, so a failed add
    ' still leaves Nothing for the check below.
    pitModule = Await MLProject.GetPitAsync ( MLProject.MlStringModuleName() )
    If pitModule Is Nothing Then
      Await MLProject.AddMlStringModuleAsync()
      pitModule = Await MLProject.GetPitAsync ( MLProject.MlStringModuleName() )
    End If

    ' With no module found even after adding it, the method shows message 1389 and returns before
    ' opening or saving anything.
    If pitModule Is Nothing Then
      Await ErrorMessageService.ShowMessageAsync _
      ( _
        String.Format _
        ( _
          MLString.ml_string _
          ( _
            1389, _
            "Failed to find project item {0} in order to " _
              & "add the attribute class {1}" _
          ), _
          MLProject.MlStringModuleName(), _
          NewName _
        ), _
        MessageBoxButtons.OK, _
        MessageBoxIcon.Exclamation, _
        MessageBoxDefaultButton.Button1 _
      )
      Return
    End If

    Using ptwModule As New TextViewWrapper(pitModule, False)
      Select Case MLProject.ProgrammingLanguage
        Case enumProgrammingLanguage.clVisualBasic
          Dim EndOfDocumentEditPoint As EnvDTE.EditPoint
          Dim str As System.Text.StringBuilder

          ' The end of the document is used, so the class is appended after all existing content
          ' in the file.
          EndOfDocumentEditPoint = ptwModule.TextDoc.EndPoint.CreateEditPoint()

          ' In resource mode the constructor takes a resource name, and the string is read through
          ' My.Resources when the attribute is constructed.
          If MLProject.SourceCodeSupport <> enumSourceCodeSupport.MLString Then
            str = New System.Text.StringBuilder()
            str.AppendLine()
            str.AppendLine ( "Friend Class " & NewName )
            str.AppendLine ( "  Inherits " & BaseName )
            str.AppendLine ( "  Sub New ( ByVal ResourceName As String )" )
            str.AppendLine ( "    MyBase.New ( My.Resources.ResourceManager.GetString(ResourceName) )" )
            str.AppendLine ( "  End Sub" )
            str.AppendLine ( "End Class" )

            Await ptwModule.InsertAsync _
            ( _
              EndOfDocumentEditPoint, _
              str.ToString() _
            )
          Else
            ' In MLString mode the constructor takes an ID and fallback text and forwards both to
            ' ml_string, the same call pattern this method uses for its own messages.
            str = New System.Text.StringBuilder()
            str.AppendLine()
            str.AppendLine ( "Friend Class " & NewName )
            str.AppendLine ( "  Inherits " & BaseName )
            str.AppendLine ( "  Sub New ( ByVal StringID As Integer, ByVal text As String )" )
            str.AppendLine ( "    MyBase.New ( ml_string ( StringID, text ) )" )
            str.AppendLine ( "  End Sub" )
            str.AppendLine ( "End Class" )

            Await ptwModule.InsertAsync _
            ( _
              EndOfDocumentEditPoint, _
              str.ToString() _
            )
          End If

        Case enumProgrammingLanguage.clCSharp _
        , enumProgrammingLanguage.clCpp
          ' Without a code model the namespace cannot be located, so message 1044 is shown and the
          ' method returns without saving or showing the final message.
          If pitModule.FileCodeModel Is Nothing Then
            Await ErrorMessageService.ShowMessageAsync _
            ( _
              String.Format _
              ( _
                MLString.ml_string _
                ( _
                  1044, _
                  "Can't access code model for {0}. " _
                    & "Sometimes this means that the Build Action for " _
                    & "the project item is not set to Compile." _
                ), _
                MLProject.MlStringModuleName() _
              ), _
              MessageBoxButtons.OK, _
              MessageBoxIcon.None, _
              MessageBoxDefaultButton.Button1 _
            )
            Return
          Else
            Dim EndOfNamespaceEditPoint As EnvDTE.EditPoint
            ' The MultiLang namespace is taken from the file's code model, and its end point marks
            ' where the namespace's closing brace finishes.
            EndOfNamespaceEditPoint = RecursiveFindCodeElement ( "MultiLang", vsCMElement.vsCMElementNamespace, _
              pitModule.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0 _
              ).EndPoint.CreateEditPoint()

            ' The end point sits just after the closing brace, so stepping one character left puts
            ' the insertion before that brace and keeps the new class inside the namespace.
            EndOfNamespaceEditPoint.CharLeft ( 1 )

            If MLProject.SourceCodeSupport <> enumSourceCodeSupport.MLString Then
              Dim str As System.Text.StringBuilder
              str = New System.Text.StringBuilder()
              str.AppendLine()
              str.AppendLine ( "  internal class " & NewName & " : " & BaseName )
              str.AppendLine ( "  {" )
              str.AppendLine ( "    public " & NewName & "( string ResourceName )" )
              ' C# resources are reached through the generated class under the project's root
              ' namespace and Properties.Resources.
              str.AppendLine ( "      : base ( " & MLProject.RootNamespace() & ".Properties.Resources.ResourceManager.GetString(ResourceName) )" )
              str.AppendLine ( "    {" )
              str.AppendLine ( "    }" )
              str.AppendLine ( "  }" )
              Await ptwModule.InsertAsync _
              ( _
                EndOfNamespaceEditPoint, _
                str.ToString() _
              )
            Else
              Dim str As System.Text.StringBuilder
              str = New System.Text.StringBuilder()
              str.AppendLine()
              str.AppendLine ( "  internal class " & NewName & " : " & BaseName )
              str.AppendLine ( "  {" )
              str.AppendLine ( "    public " & NewName & "( int StringID, string Text )" )
              str.AppendLine ( "      : base ( ml.ml_string ( StringID, Text ) )" )
              str.AppendLine ( "    {" )
              str.AppendLine ( "    }" )
              str.AppendLine ( "  }" )
              Await ptwModule.InsertAsync _
              ( _
                EndOfNamespaceEditPoint, _
                str.ToString() _
              )
            End If
          End If
      End Select
      ' Saving runs after every language case, including a language that matches neither case and
      ' so inserts nothing.
      ptwModule.SaveConditional()
    End Using

    ' The format string places {1} before {0}, so the text reads with NewName first even though
    ' the module name is passed first. This message is shown whenever the method reaches this
    ' point, including when no case matched and nothing was inserted.
    Await ErrorMessageService.ShowMessageAsync _
    ( _
      String.Format _
      ( _
        MLString.ml_string _
        ( _
          1390, _
          "Attribute class {1} added to the file {0}. " _
            & "Please check that this code compiles correctly." _
        ), _
        MLProject.MlStringModuleName(), _
        NewName _
      ), _
      MessageBoxButtons.OK, _
      MessageBoxIcon.Asterisk, _
      MessageBoxDefaultButton.Button1 _
    )

  End Function
End Class
