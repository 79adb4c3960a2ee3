Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Class clsOpenXmlUtil

#Region "Workbook Methods"

	''' <summary>
	''' With Open set: the workbook FileName opened for editing, or, when there is no such file
	''' yet, a new one with an empty workbook part. Without Open nothing is opened and the result
	''' is Nothing. A file in use by another application throws an IOException.
	''' </summary>
	Function OpenWorkbookFile(ByVal FileName As String, ByVal Open As Boolean) As SpreadsheetDocument
		If Not Open Then Return Nothing
		If IO.File.Exists(FileName) Then
			Return SpreadsheetDocument.Open(FileName, True, New OpenSettings With {.RelationshipErrorHandlerFactory = Function(package) New UriRelationshipErrorHandler()})
		End If
		Dim Doc As SpreadsheetDocument = SpreadsheetDocument.Create(FileName, SpreadsheetDocumentType.Workbook)
		Doc.AddWorkbookPart().Workbook = New Workbook(New Sheets())
		Return Doc
	End Function

#End Region

#Region "Stylesheet Methods"

	''' <summary>
	''' Index of the cell format with these settings in the stylesheet. A format, font, fill or
	''' border that the stylesheet does not hold yet is appended, so calling this again with the
	''' same settings (or on a workbook written before) gives the same index. Colours are RRGGBB;
	''' "" means no fill and the default font colour. WrapText lets long texts run over lines.
	''' </summary>
	Function FindCellFormat(ByVal ExlStyleSheet As Stylesheet, ByVal FontSize As Double, ByVal Bold As Boolean, ByVal Italic As Boolean,
							ByVal FillColour As String, ByVal FontColour As String,
							ByVal LeftBorder As BorderStyleValues, ByVal RightBorder As BorderStyleValues, ByVal TopBorder As BorderStyleValues,
							ByVal BottomBorder As BorderStyleValues, ByVal DiagonalBorder As BorderStyleValues,
							ByVal Horizontal As HorizontalAlignmentValues, ByVal Vertical As VerticalAlignmentValues,
							ByVal ApplyAlignment As Boolean, ByVal WrapText As Boolean) As Integer

		Dim NewFont As New Font()
		If Bold Then NewFont.Append(New Bold())
		If Italic Then NewFont.Append(New Italic())
		NewFont.Append(New FontSize() With {.Val = FontSize})
		If FontColour <> "" Then NewFont.Append(New Color() With {.Rgb = "FF" & FontColour})

		Dim NewFill As Fill
		If FillColour = "" Then
			NewFill = New Fill() With {.PatternFill = New PatternFill() With {.PatternType = PatternValues.None}}
		Else
			NewFill = New Fill() With {.PatternFill = New PatternFill(
				New ForegroundColor() With {.Rgb = "FF" & FillColour},
				New BackgroundColor() With {.Indexed = 64UI}) With {.PatternType = PatternValues.Solid}}
		End If

		Dim NewBorder As New Border(
			New DocumentFormat.OpenXml.Spreadsheet.LeftBorder() With {.Style = LeftBorder},
			New DocumentFormat.OpenXml.Spreadsheet.RightBorder() With {.Style = RightBorder},
			New DocumentFormat.OpenXml.Spreadsheet.TopBorder() With {.Style = TopBorder},
			New DocumentFormat.OpenXml.Spreadsheet.BottomBorder() With {.Style = BottomBorder},
			New DocumentFormat.OpenXml.Spreadsheet.DiagonalBorder() With {.Style = DiagonalBorder})

		Dim NewFormat As New CellFormat(New Alignment() With {.Horizontal = Horizontal, .Vertical = Vertical, .WrapText = WrapText}) With {
			.NumberFormatId = 0UI,
			.FontId = IndexOfOrAppend(ExlStyleSheet.Fonts, NewFont),
			.FillId = IndexOfOrAppend(ExlStyleSheet.Fills, NewFill),
			.BorderId = IndexOfOrAppend(ExlStyleSheet.Borders, NewBorder),
			.ApplyFont = True,
			.ApplyFill = FillColour <> "",
			.ApplyBorder = True,
			.ApplyAlignment = ApplyAlignment}

		Dim Index As UInteger = IndexOfOrAppend(ExlStyleSheet.CellFormats, NewFormat)
		ExlStyleSheet.Fonts.Count = CUInt(ExlStyleSheet.Fonts.ChildElements.Count)
		ExlStyleSheet.Fills.Count = CUInt(ExlStyleSheet.Fills.ChildElements.Count)
		ExlStyleSheet.Borders.Count = CUInt(ExlStyleSheet.Borders.ChildElements.Count)
		ExlStyleSheet.CellFormats.Count = CUInt(ExlStyleSheet.CellFormats.ChildElements.Count)
		Return CInt(Index)
	End Function

	''' <summary>
	''' Position of an element equal to Element (same XML) among the children of List, after
	''' appending Element if there is none.
	''' </summary>
	Private Function IndexOfOrAppend(ByVal List As OpenXmlCompositeElement, ByVal Element As OpenXmlElement) As UInteger
		Dim Index As UInteger = 0
		For Each Child As OpenXmlElement In List.ChildElements
			If Child.OuterXml = Element.OuterXml Then Return Index
			Index += 1UI
		Next
		List.Append(Element)
		Return Index
	End Function

#End Region

End Class
