' Pre-processing strips ampersands and replaces each run of format specifiers, escapes or {n}
' placeholders, together with its surrounding whitespace, with a numbered marker; post-processing
' puts the original text back from the same saved matches.
Imports System.Text.RegularExpressions
Imports System.Text

Module modOnlineTranslation
    Dim RegExPreProcess As New Regex("(?<pre>\s*)(?<format>((['""]?%.*?[diufFeEgGxXoscpn%]['""]?)|(\\[abfnrtv])|({[0-9].*?}))+)(?<post>\s*)")
    Public Sub PreProcessOnlineTranslation(ByVal Node As clsLanguageGridRow)
        Node.TextForOnlineTranslation = PreProcessOnlineTranslation(Node.OriginalText, Node.EscapesForOnlineTranslation)
    End Sub

    Function PreProcessOnlineTranslation(ByVal OriginalString As String, ByRef Mats As MatchCollection) As String
        Dim SB As New StringBuilder(OriginalString)
        SB = SB.Replace("&", "")
        Mats = RegExPreProcess.Matches(SB.ToString)
        ' Replacing from the last match backwards keeps the indexes of earlier matches valid, and
        ' each marker's number is its match's position in Mats.
        For replIdx As Integer = Mats.Count - 1 To 0 Step -1
            Dim RegExMat As Match = Mats.Item(replIdx)
            SB.Remove(RegExMat.Index, RegExMat.Length)
            SB.Insert(RegExMat.Index, String.Format(" MX{0:D3} ", replIdx))
        Next
        Return SB.ToString
    End Function

    Function PostProcessOnlineTranslation(ByVal OriginalString As String, ByVal Mats As MatchCollection) As String
        If Mats.Count = 0 Then
            Return OriginalString
        End If
        Dim SB As New StringBuilder(OriginalString)
        For replIdx As Integer = 0 To Mats.Count - 1
            Dim RegExMat As Match = Mats.Item(replIdx)
            ' Markers are tried with both spaces, then one, then none, since translation may drop
            ' them; e.g. "Hello %s!" becomes "Hello MX000 !", and " MX000 " maps back to the match
            ' " %s".
            SB.Replace(String.Format(" MX{0:D3} ", replIdx), RegExMat.Value)
            SB.Replace(String.Format(" MX{0:D3}", replIdx), RegExMat.Value)
            SB.Replace(String.Format("MX{0:D3} ", replIdx), RegExMat.Value)
            SB.Replace(String.Format("MX{0:D3}", replIdx), RegExMat.Value)
        Next
        Return SB.ToString
    End Function

End Module
