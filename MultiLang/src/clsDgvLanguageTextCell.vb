Option Explicit On
Imports MultiLangServices
Imports MultiLangProjectDatabase
''' <summary>
'''  Translation text grid cell
''' </summary>
Public Class clsDgvLanguageTextCell
    Inherits DataGridViewTextBoxCell

    Private mIsFallBack As Boolean = False

    ''' <summary>True if the language of this column is actually in the Languages list of the project</summary>
    Private mLanguageInProject As Boolean = False
    Private mInternalUpdate As Boolean = False

    ''' <summary>
    ''' Both statuses start at tsUnknown, the enum's zero value.
    ''' </summary>
    Private mEditStatus As ITranslation.enumTranslationStatus = ITranslation.enumTranslationStatus.tsUnknown
    Private mNewEditStatus As ITranslation.enumTranslationStatus = ITranslation.enumTranslationStatus.tsUnknown

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property EditType As Type
        Get
            ' The custom editing control keeps Home, End and the arrow keys inside the text
            ' box while editing.
            Return GetType(cldDgvLanguageTextBoxEditingControl)
        End Get
    End Property

    ''' <summary>Set when language list is changed</summary>
    Friend Property LanguageInProject As Boolean
        Get
            Return mLanguageInProject
        End Get
        Set(value As Boolean)
            mLanguageInProject = value
        End Set
    End Property


    '''' <summary>Saved on start of edit, used in validation so that we can determine if the user did an edit.</summary>
    Friend Property EditStatus As ITranslation.enumTranslationStatus
        Get
            Return mEditStatus
        End Get
        Set(value As ITranslation.enumTranslationStatus)
            mEditStatus = value
        End Set
    End Property

    '''' <summary>Set on End of edit, used in validation so that we can determine if the user did an edit.</summary>
    Friend Property NewEditStatus As ITranslation.enumTranslationStatus
        Get
            Return mNewEditStatus
        End Get
        Set(value As ITranslation.enumTranslationStatus)
            mNewEditStatus = value
        End Set
    End Property


    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        TraceBufferService.GetService.Add($"clsDgvLanguageTextCell.Paint({rowIndex})")

        Dim bLanguageInProject As Boolean = False
        Dim oGridColumn As clsDgvLanguageTextColumn = TryCast(Me.OwningColumn, clsDgvLanguageTextColumn)
        ' DirectCast throws if the virtual node is of another type; a Nothing node passes and
        ' leads to hatched painting.
        Dim oSourceNode As clsLanguageGridRow = DirectCast(DataGridView.GetVirtualNode(rowIndex), clsLanguageGridRow)

        ' Membership is checked on every paint, by the column's IETF tag against the project's
        ' language list. A missing column or node counts as not in the project.
        If oGridColumn IsNot Nothing AndAlso oSourceNode IsNot Nothing Then
            bLanguageInProject = oSourceNode.MLProject.Languages.ExistsByIetfTag(oGridColumn.LanguageIetfTag)
        End If
        If bLanguageInProject Then
            'Use base class version
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        Else
            'Paint the cell as blank
            Using filledBrush As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.ForwardDiagonal, SystemColors.ControlDark, Color.White)
                ' Draw the filled rectangle.
                graphics.FillRectangle(filledBrush, cellBounds)
            End Using
            ' The border is still painted so the grid lines stay continuous across hatched
            ' cells.
            Call MyBase.PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
        End If
    End Sub


End Class
