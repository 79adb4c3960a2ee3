Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports MultiLangCommon.IOUtil
Imports MultiLangCommon.J
Imports MultiLangServices
Imports MultiLangUtil.Util
Imports MultiLangCodeParser.Cpp.CPPToken.TokenType
Imports MultiLang.StringsFile.Block
Imports MultiLang.EnvDTE
Imports MultiLangProject.VSPROJECTITEMTYPE

Partial Public Class clsRcFile


  '''******************************************************************************************************************************
  ''' <summary>Change resource prefix</summary>
  '''******************************************************************************************************************************
  Public Async Function ChangeResourcePrefixAsync(OldPrefix As String, NewPrefix As String) As Task
    Using rh As New clsResH(mFileContainingNext, mHighestResourceIDName, mHighestResourceIDValue, mHighestControlIDName, mHighestControlIDValue)
      rh.ChangeResourcePrefix(OldPrefix, NewPrefix)
      Await rh.SaveAsync
    End Using

    ' now update the mResourceHSymbols:
    ' possibility of duplicates (if NewPrefix exists already)
    Dim dups As List(Of String) =
      (From vv As String In mResourceHSymbols.Keys Where vv.StartsWith(OldPrefix)).ToList
    ' The matching keys are copied to a list first because the dictionary cannot be changed while
    ' its Keys are being enumerated. If the renamed key is already present, its value is replaced.
    For Each s As String In dups
      Dim key = NewPrefix & s.Substring(OldPrefix.Length)
      Dim value As Integer = mResourceHSymbols(s)
      mResourceHSymbols.Remove(s)
      mResourceHSymbols(key) = value
    Next s

  End Function

  Private Async Function AppendResourcesForSingleLanguageRcFileAsync(RcFileName As String, IetfTag As String, sw As StreamWriter) As Task

    CloseRc(RcFileName)

    DetectConditionalCompilation(RcFileName)
    Dim sr As StreamReader
    Try
      ' A byte order mark overrides Encoding.Default, the ANSI code page.
      sr = New StreamReader(RcFileName, Encoding.Default, True)
    Catch ex As Exception
      Log("Failed to open input file {0}", RcFileName)
      sr = Nothing
    End Try
    If sr Is Nothing Then
      Await ErrorMessageService.ShowMessageAsync(String.Format(MLString.ml_string(1656, "Failed to open file{0}{1}"), vbCrLf, RcFileName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End If
    ' If the file cannot be opened, nothing is written to sw.
    If Not (sr Is Nothing) Then
      Dim l As Integer = 0 'track the current line in the stream
      Dim iblk As Integer = 0
      Dim tag As System.Globalization.CultureInfo = Nothing
      Dim copy_this_block As Boolean = False
      Dim sline As String
      Do
        sline = sr.ReadLine
        l += 1
        If Not (sline Is Nothing) Then

          'before copying the line see if we are at the start of another block
          Dim niblk As Integer = iblk + 1
          ' Line numbers are 1-based, and the index moves at most one block per line. Block 0 is
          ' never selected, so lines before mBlockList(1).Line are never copied.
          If niblk < mBlockList.Count AndAlso l >= mBlockList(niblk).Line Then
            iblk = niblk
            tag = mBlockList(iblk).ci
            ' A block without a culture is skipped. The match is an exact, case-sensitive
            ' comparison of the culture name, such as "en-US".
            copy_this_block = Not (tag Is Nothing) AndAlso tag.Name = IetfTag
          End If

          If copy_this_block Then sw.WriteLine(sline)

        End If
      Loop Until sline Is Nothing

      sr.Close()
      sr.Dispose()
      sr = Nothing
    End If
  End Function

End Class
