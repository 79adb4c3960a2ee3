Imports MultiLangBase
Imports MultiLangOnline

''' <summary>
''' Encapsulates all the text editing of a new clsLanguageGridRow... code was getting unmanageable
''' </summary>
Public Class clsLanguageGridRowEditText

    ''' <summary>
    ''' Both branches do the same steps in this order. The old text object is replaced inside the
    ''' code item using OriginalText, and only then is the new text stored on the row. The result is
    ''' always ModifiedOk.
    ''' </summary>
    Shared Function EditText(Node As clsLanguageGridRow, strText As String) As ModifyTextOutput
        Dim vbNode = Node.VBCodeItem

        ' Is compares references, not string contents. It tests whether the row still holds the
        ' very same string object.
        If Node.OriginalText Is Node.Text Then
            'Because we are assigning a new MyString to a reference object
            '   the contents of the OBJECT are not replaced but simply reference pointers
            '   thus object contained in the paren list are not modified
            ' we have to go through Text and replace this objText reference by the newer one containing
            '    the changes
            vbNode.ReplaceCodeObject(Node.OriginalText, strText)
            Node.Text = strText
            Return ModifyTextOutput.ModifiedOk
        Else
            'CAREFUL:::  objNodeAdded could be the same as objText
            ' we have to go through Text and replace this objText reference by the newer one containing
            '    the changes
            vbNode.ReplaceCodeObject(Node.OriginalText, strText)
            Node.Text = strText
            Return ModifyTextOutput.ModifiedOk
        End If
    End Function

    ''' <summary>
    ''' Same steps as EditText. The result is set here and never changed, so it is always
    ''' ModifiedOk.
    ''' </summary>
    Shared Function enumerateAffectedNodes(node As clsLanguageGridRow, strText As String) As ModifyTextOutput
        Dim vbNode = node.VBCodeItem
        enumerateAffectedNodes = ModifyTextOutput.ModifiedOk

        If node.OriginalText Is node.Text Then
            'Because we are assigning a new MyString to a reference object
            '   the contents of the OBJECT are not replaced but simply reference pointers
            '   thus object contained in the paren list are not modified
            ' we have to go through Text and replace this objText reference the newer one containing
            '    the changes
            vbNode.ReplaceCodeObject(node.OriginalText, strText)
            node.Text = strText
        Else
            'CAREFUL:::  objNodeAdded could be the same as objText
            'we could have changed heading EXCLAMATION EXCLAMATION EXCLAMATION
            ' change the heading even if objText was replaced by a NEW text object
            ' we have to go through Text and replace this objText reference by the newer one containing
            '    the changes
            vbNode.ReplaceCodeObject(node.OriginalText, strText)
            node.Text = strText
        End If
    End Function


End Class
