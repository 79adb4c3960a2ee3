Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports MultiLangServices

''' <summary>
''' Keeps the whole text of one resource header in memory and edits it with regex replaces and
''' inserts. The file is written back only by SaveAsync or Dispose, and only when mDirty is set.
''' </summary>
Public Class clsResH
    Implements IDisposable

    ''' <summary>
    ''' The value is either hex (0x...) or decimal with no leading zero. A bare "0" does not match,
    ''' so it leaves the highest ID as passed in.
    ''' </summary>
    Private mRegExNextResource As New Regex("#define\s+_APS_NEXT_RESOURCE_VALUE\s+(?<value>(0(x|X)[0-9a-fA-F]+)|([1-9][0-9]*))")
    Private mRegExNextControl As New Regex("#define\s+_APS_NEXT_CONTROL_VALUE\s+(?<value>(0(x|X)[0-9a-fA-F]+)|([1-9][0-9]*))")
    ''' <summary>
    ''' In Multiline mode "^" matches at every line start. Matching from an offset gives the start
    ''' of the next line, which is used as the point to insert after a #define.
    ''' </summary>
    Private mRegExNextLine As New Regex("^", RegexOptions.Multiline)

    Private mResHPath As String = Nothing
    Private mFullText As String = Nothing
    Private mHighestIDName As String = "" '# used for finding insertion point if HighestID was found in an earlier scan
    Private mHighestIDValue As Integer = -1
    Private mHighestControlIDName As String = ""
    Private mHighestControlIDValue As Integer = -1
    Private mIsReadOnly As Boolean = False
    Private mDirty As Boolean = False

    Public Sub Dispose() Implements IDisposable.Dispose
        '# https://docs.microsoft.com/en-us/dotnet/standard/garbage-collection/implementing-dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    '# HighestIDName is the symbol name for the ID with the highest value
    Public Sub New(ResHPath As String, HighestIDName As String, HighestIDValue As Integer, HighestControlIDName As String, HighestControlIDValue As Integer)

        Me.mResHPath = ResHPath
        Me.mFullText = Nothing

        Me.mHighestIDName = HighestIDName
        Me.mHighestIDValue = HighestIDValue
        Me.mHighestControlIDName = HighestControlIDName
        Me.mHighestControlIDValue = HighestControlIDValue

        ' With an empty path or a missing file, mFullText stays Nothing. The edit methods then
        ' change nothing on disk, though the ID counters still advance.
        If ResHPath.Length > 0 AndAlso System.IO.File.Exists(ResHPath) Then
            '# must save possibly open tab contents before reading file
            Call SaveFileIfOpen(ResHPath)
            Dim f As StreamReader
            Dim mt As Match
            Try
                '# do NOT use UTF8 encoding if the file reads better using the default (ANSI) encoding
                f = New StreamReader(ResHPath, System.Text.Encoding.Default, True)
            Catch ex As Exception
                Log("Failed to open file {0}", ResHPath)
                f = Nothing
            End Try
            If f IsNot Nothing Then
                mFullText = f.ReadToEnd()
                f.Close()
                f.Dispose()
                f = Nothing
                mt = mRegExNextResource.Match(mFullText)
                If mt.Success Then
                    Dim val = mt.Groups("value").Value
                    Dim v As Integer
                    If val.ToLower.StartsWith("0x") Then
                        v = Integer.Parse(val.Substring(2), Globalization.NumberStyles.HexNumber)
                    Else
                        v = Integer.Parse(val)
                    End If
                    ' _APS_NEXT_RESOURCE_VALUE is the next free value, so the highest value in use
                    ' is one less. For example, 0x66 = 102 gives highest 101. Max keeps a higher
                    ' value the caller already knew.
                    mHighestIDValue = Math.Max(mHighestIDValue, v - 1)
                End If

                mt = mRegExNextControl.Match(mFullText)
                If mt.Success Then
                    Dim val = mt.Groups("value").Value
                    Dim v As Integer
                    If val.ToLower.StartsWith("0x") Then
                        v = Integer.Parse(val.Substring(2), Globalization.NumberStyles.HexNumber)
                    Else
                        v = Integer.Parse(val)
                    End If
                    mHighestControlIDValue = Math.Max(mHighestControlIDValue, v - 1)
                End If
            End If
        End If

    End Sub

    Public Sub AdjustNextResourceValue(IDValue As Integer)
        ' The marker only moves upward. For example, IDValue 150 sets the next value to 151, while
        ' a value at or below the current highest leaves it unchanged.
        If mFullText IsNot Nothing AndAlso IDValue > mHighestIDValue Then
            mHighestIDValue = IDValue
            mFullText = mRegExNextResource.Replace(mFullText, String.Format("#define _APS_NEXT_RESOURCE_VALUE        {0}", IDValue + 1))
        End If
    End Sub

    Public Sub NewStringID(Symbol As String, IDValue As Integer)
        Dim mt As Match = Nothing
        If mFullText IsNot Nothing Then
            AdjustNextResourceValue(IDValue)
            '# find insertion point
            Dim p = 0
            ' Only ID-prefixed symbols with decimal values are considered. Hex values and names
            ' containing "(" are skipped.
            Dim mc = System.Text.RegularExpressions.Regex.Matches(mFullText, "#define\s+(?<name>ID[^\s\(]+)\s+(?<value>[0-9]+)")
            For Each mt In mc
                ' The new line goes before the first define with a larger value, which keeps a
                ' sorted file sorted. For example, with 101 and 103 present, 102 goes before 103.
                If Integer.Parse(mt.Groups("value").Value) > IDValue Then
                    p = mt.Index
                    Exit For
                End If
            Next
            ' When no larger value is found, the line is appended after the last ID define. When
            ' there are no ID defines at all, it goes at the start of the text.
            If p = 0 AndAlso mt IsNot Nothing AndAlso mc.Count > 0 Then
                '# insert at end of last line
                mt = mRegExNextLine.Match(mFullText, mt.Index + mt.Length)
                p = mt.Index
            End If
            ' {0,-31} pads the symbol to 31 characters so the values line up in a column.
            Dim NewText = String.Format("#define {0,-31} {1}", Symbol, IDValue) & vbCrLf
            mFullText = mFullText.Insert(p, NewText)
            mDirty = True
        End If
    End Sub

    Public Function SymbolExists(Symbol As String) As Boolean
        ' Symbol is used directly as part of the pattern, and only decimal-valued defines count as
        ' existing.
        If mFullText Is Nothing Then Return False
        Dim mtSymExists = System.Text.RegularExpressions.Regex.Match(mFullText, String.Format("#define\s+{0}\s+[0-9]+", Symbol))
        Return mtSymExists.Success
    End Function

    Public Sub NewResourceIDWithSymbol(Symbol As String, ByRef IDValue As String)
        '# assume entries are sorted in ascending order
        IDValue = mHighestIDValue + 1
        If mFullText IsNot Nothing Then
            mFullText = mRegExNextResource.Replace(mFullText, String.Format("#define _APS_NEXT_RESOURCE_VALUE        {0}", IDValue + 1))
            Dim mt As Match
            Dim p = 0
            mt = System.Text.RegularExpressions.Regex.Match(mFullText, "#define\s+" & mHighestIDName & "\s+")
            If mt.Success Then
                '# previously located highest ID still exists, insert after that
                '# NOTE: A scan to the end of the file is NOT performed to see whether other IDs
                '#       assigned by other developers have since been added above this highest ID.
                '#       In that case, (ideally) a scan should be done for the next greater sym/ID
                '#       and then add to just above that.
                mt = mRegExNextLine.Match(mFullText, mt.Index + mt.Length)
                p = mt.Index
            Else
                Dim mc = System.Text.RegularExpressions.Regex.Matches(mFullText, "#define\s+(?<name>ID[^\s\(]+)\s+(?<value>[0-9]+)")
                '# find insertion point
                For Each mt In mc
                    If Integer.Parse(mt.Groups("value").Value) > IDValue Then
                        p = mt.Index
                        Exit For
                    End If
                Next
                If p = 0 AndAlso mc.Count > 0 Then
                    '# insert at end of last line
                    mt = mRegExNextLine.Match(mFullText, mt.Index + mt.Length)
                    p = mt.Index
                End If
            End If
            Dim NewText = String.Format("#define {0,-31} {1}", Symbol, IDValue) & vbCrLf
            mFullText = mFullText.Insert(p, NewText)
            mDirty = True
        End If
        ' These are updated even without file text, so repeated calls still hand out increasing
        ' values.
        mHighestIDValue = IDValue
        mHighestIDName = Symbol
    End Sub

    Public Sub NewResourceIDWithPrefix(Prefix As String, ByRef Symbol As String, ByRef IDValue As String)
        '# assume entries are sorted in ascending order
        IDValue = mHighestIDValue + 1
        ' For example, prefix "IDS_" with value 102 gives the symbol "IDS_102".
        Symbol = Prefix & IDValue.ToString()
        NewResourceIDWithSymbol(Symbol, IDValue)
    End Sub

    Public Sub NewControlID(Symbol As String, ByRef IDValue As String)
        '# similar to the function above, but is for control IDs
        '# assume entries are sorted in ascending order
        IDValue = mHighestControlIDValue + 1
        If mFullText IsNot Nothing Then
            mFullText = mRegExNextControl.Replace(mFullText, String.Format("#define _APS_NEXT_CONTROL_VALUE         {0}", IDValue + 1))
            Dim mt As Match
            Dim p = 0
            mt = System.Text.RegularExpressions.Regex.Match(mFullText, "#define\s+" & mHighestControlIDName & "\s+")
            If mt.Success Then
                '# previously located highest ID still exists, insert after that
                '# NOTE: A scan to the end of the file is NOT performed to see whether other IDs
                '#       assigned by other developers have since been added above this highest ID.
                '#       In that case, (ideally) a scan should be done for the next greater sym/ID
                '#       and then add to just above that.
                mt = mRegExNextLine.Match(mFullText, mt.Index + mt.Length)
                p = mt.Index
            Else
                Dim mc = Regex.Matches(mFullText, "#define\s+(?<name>ID[^\s\(]+)\s+(?<value>[0-9]+)")
                '# find insertion point
                For Each mt In mc
                    If Integer.Parse(mt.Groups("value").Value) > IDValue Then
                        p = mt.Index
                        Exit For
                    End If
                Next
                If p = 0 AndAlso mc.Count > 0 Then
                    '# insert at end of last line
                    mt = mRegExNextLine.Match(mFullText, mt.Index + mt.Length)
                    p = mt.Index
                End If
            End If
            Dim NewText = String.Format("#define {0,-31} {1}", Symbol, IDValue) & vbCrLf
            mFullText = mFullText.Insert(p, NewText)
            mDirty = True
        End If
        mHighestControlIDValue = IDValue
        mHighestControlIDName = Symbol
    End Sub

    Public Sub NewControlID(Prefix As String, ByRef Symbol As String, ByRef IDValue As String)
        '# similar to the function above, but is for control IDs
        '# assume entries are sorted in ascending order
        IDValue = mHighestControlIDValue + 1
        Symbol = Prefix & IDValue.ToString()
        NewControlID(Symbol, IDValue)
    End Sub

    Public Sub ChangeResourcePrefix(OldPrefix As String, NewPrefix As String)
        If mFullText IsNot Nothing Then
            ' This is a plain, case-sensitive text replace. It only touches "#define" followed by
            ' exactly one space and then OldPrefix, and it also applies to _APS_ lines if they
            ' start with that prefix.
            mFullText = mFullText.Replace(String.Format("#define {0}", OldPrefix), String.Format("#define {0}", NewPrefix))
            mDirty = True
        End If
    End Sub

    Public Sub RenameSymbol(OldName As String, NewName As String, IDValue As Integer)
        If mFullText IsNot Nothing Then
            ' "." also matches CR, so .*$ eats the CR of a CRLF line and stops before the LF.
            ' Appending vbCr restores the CRLF ending.
            Dim ReplText = String.Format("#define {0,-31} {1}", NewName, IDValue) & vbCr
            Dim reWholeLineOld = New Regex(String.Format("#define\s+{0}(?!\S).*$", OldName), RegexOptions.Multiline)
            mFullText = reWholeLineOld.Replace(mFullText, ReplText)
            mDirty = True
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            '# https://docs.microsoft.com/en-us/dotnet/standard/garbage-collection/implementing-dispose
            '# code to dispose the managed state (managed objects) can be added here 
            If mDirty Then
                ' Dispose waits for the save, so the file is written and any error is thrown before
                ' it returns. mFullText is cleared only after the save has finished.
                Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.Run(Async Function()
                             '# Note: await this in case Disposed() gets called in a situation that needs sequential processing
                             Await SaveAsync()
                             mFullText = Nothing
                         End Function)
            Else
                mFullText = Nothing
            End If
        End If
        ' This is set on every call, so a second Dispose does nothing.
        Me.disposedValue = True
    End Sub

#End Region

    Public Async Function SaveAsync() As Task
        If mFullText IsNot Nothing AndAlso mDirty Then
            If Not mIsReadOnly Then
                With Me
                    ' Once checkout reports the file as read-only, later saves skip both checkout
                    ' and writing, and mDirty stays set.
                    .mIsReadOnly = Await CheckOutAndCheckReadOnlyAsync(.mResHPath)
                End With
            End If
            If Not mIsReadOnly Then
                Dim f As StreamWriter
                Try
                    ' The file is always written as UTF-16 with a BOM, whatever encoding it was
                    ' read with. BOM detection picks this up on the next read.
                    f = New StreamWriter(mResHPath, False, System.Text.Encoding.Unicode)
                Catch ex As Exception
                    Log("Failed to open output file {0}", mResHPath)
                    f = Nothing
                End Try
                If f Is Nothing Then
                    Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1416, "Failed to open resource file {0}{1}{0}in order to update the resources"), vbCrLf, mResHPath), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                If f IsNot Nothing Then
                    f.Write(mFullText)
                    f.Close()
                    f.Dispose()
                    f = Nothing
                End If
                ' This is cleared even when the file could not be opened, so a later SaveAsync or
                ' Dispose will not try to write it again.
                mDirty = False
            End If
        End If
    End Function

End Class
