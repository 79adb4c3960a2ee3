Imports System.IO

Namespace Global.ResFileUtil

    ''' <summary>
    ''' Reads the string tables of a compiled Win32 resource file (.res). Set Filename, call
    ''' Import, then read Strings and Locales.
    ''' </summary>
    Public Class ResFile
        ''' <summary>
        ''' Resource type of a string table (RT_STRING).
        ''' </summary>
        Private Const RT_STRING As Integer = 6

        Private ReadOnly mStrings As New ResStringList
        Private ReadOnly mLocales As New List(Of UInt32)

        Public Property Filename As String

        Public ReadOnly Property Strings As ResStringList
            Get
                Return mStrings
            End Get
        End Property

        ''' <summary>
        ''' The language IDs of the string tables, in the order they first appear in the file.
        ''' </summary>
        Public ReadOnly Property Locales As List(Of UInt32)
            Get
                Return mLocales
            End Get
        End Property

        ''' <summary>
        ''' Reads every resource entry of the file and keeps the strings of its string tables.
        ''' Each entry is a header (data size, header size, type, name, and at its end data
        ''' version, memory flags, language, version and characteristics) followed by the data,
        ''' padded to a multiple of four bytes. A string table with block number N holds the
        ''' strings N*16-16 to N*16-1, each a 16-bit length and that many UTF-16 characters; an
        ''' empty one is absent.
        ''' </summary>
        Public Sub Import()
            mStrings.Clear()
            mLocales.Clear()
            Using br As New BinaryReader(File.OpenRead(Filename))
                Dim fs = br.BaseStream
                While fs.Length - fs.Position >= 16
                    Dim EntryStart = fs.Position
                    Dim DataSize = br.ReadUInt32()
                    Dim HeaderSize = br.ReadUInt32()
                    If HeaderSize < 16 Then
                        Exit While
                    End If
                    Dim TypeId = ReadNameOrOrdinal(br)
                    Dim NameId = ReadNameOrOrdinal(br)
                    fs.Position = EntryStart + HeaderSize - 10
                    Dim LanguageId As UInt32 = br.ReadUInt16()
                    Dim DataStart = EntryStart + HeaderSize
                    If TypeId = RT_STRING AndAlso NameId > 0 Then
                        fs.Position = DataStart
                        ReadStringTable(br, DataStart + DataSize, CUInt((NameId - 1) * 16), LanguageId)
                    End If
                    fs.Position = (DataStart + DataSize + 3) And Not 3L
                End While
            End Using
        End Sub

        Private Sub ReadStringTable(br As BinaryReader, DataEnd As Long, FirstId As UInt32, LanguageId As UInt32)
            For i As UInt32 = 0 To 15
                If br.BaseStream.Position + 2 > DataEnd Then
                    Exit For
                End If
                Dim Length = br.ReadUInt16()
                If Length > 0 Then
                    Dim StringText = System.Text.Encoding.Unicode.GetString(br.ReadBytes(Length * 2))
                    mStrings.Add(New ResString(FirstId + i, LanguageId, StringText))
                    If Not mLocales.Contains(LanguageId) Then
                        mLocales.Add(LanguageId)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads a type or name field: &amp;HFFFF and a 16-bit ordinal, or a zero-terminated UTF-16
        ''' name, which gives -1.
        ''' </summary>
        Private Shared Function ReadNameOrOrdinal(br As BinaryReader) As Integer
            Dim Result As Integer
            Dim First = br.ReadUInt16()
            If First = &HFFFF Then
                Result = br.ReadUInt16()
            Else
                Result = -1
                Dim c = First
                While c <> 0
                    c = br.ReadUInt16()
                End While
            End If
            Return Result
        End Function
    End Class

End Namespace
