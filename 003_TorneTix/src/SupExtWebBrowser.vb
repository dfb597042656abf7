#Region "Namespaces"
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports adb = Autodesk.AutoCAD.DatabaseServices
Imports DS = DotNetSupp
Imports IO = System.IO
Imports spr = System.Text
Imports wng = System.Windows.Forms
#End Region

#Region "Diagnostics"
Imports System.Diagnostics
#End Region

Public Module SupExtWebBrowser

#Region "Private Variables"
	' Report settings
	Private RepDec As Integer = CInt(DS.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "RepDec", 3))
	''' <summary>
	''' Settings are read from the registry once, when the module first initializes; the setters
	''' below update both the registry and these fields. When no value is stored, the defaults are 3
	''' decimals, no commas, Arial, padding 2, no border and size 2.
	''' </summary>
	Private RepCom As Boolean = CBool(DS.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "RepCom", False))
	Private RepFnt As String = CStr(DS.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "RepFnt", "Arial"))
	Private RepPad As Integer = CInt(DS.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "RepPad", 2))
	Private RepBdr As Boolean = CBool(DS.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "RepBdr", False))
	Private RepSiz As Integer = CInt(DS.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "RepSiz", 2))
	''' <summary>
	''' One fixed temp file serves every browser. ReportGenerate and SendToBrowser both overwrite
	''' it, so a new report replaces the previous one on disk. GetTempPath ends in a separator, so
	''' plain concatenation gives a valid path.
	''' </summary>
	Private HtmFil As String = IO.Path.GetTempPath + "tempfile.htm"
#End Region

#Region "Web Browser Report Options"

#Region "Set or Get Report"

	''' <summary>
	''' Set the report borders on or off for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	''' <param name="NewBoo">Desired value.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SetReportBorder(ByVal WrkWeb As wng.WebBrowser, ByVal NewBoo As Boolean)

		'save the status.
		DS.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "RepBdr", NewBoo)
		' The setting is module-wide: every browser shares it, and WrkWeb only serves as the
		' extension target. If the registry write throws, the field keeps its old value.
		RepBdr = NewBoo

	End Sub
	''' <summary>
	''' Get the current report borders status
	''' for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ReportBorder(ByVal WrkWeb As wng.WebBrowser) As Boolean

		'present the status to user.
		Return RepBdr

	End Function

	''' <summary>
	''' Set the report commas on or off for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	''' <param name="NewBoo">Desired value.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SetReportCommas(ByVal WrkWeb As wng.WebBrowser, ByVal NewBoo As Boolean)

		'save the status.
		DS.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "RepCom", NewBoo)
		RepCom = NewBoo

	End Sub
	''' <summary>
	''' Get the current comma status
	''' for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ReportCommas(ByVal WrkWeb As wng.WebBrowser) As Boolean

		'present the status to user.
		Return RepCom

	End Function

	''' <summary>
	''' Set the report decimals for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	''' <param name="NewInt">Desired value.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SetReportDecimals(ByVal WrkWeb As wng.WebBrowser, ByVal NewInt As Integer)

		'save the status.
		DS.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "RepDec", NewInt)
		' A new value takes effect on the next ReportGenerate; a page already shown keeps its old
		' format.
		RepDec = NewInt

	End Sub
	''' <summary>
	''' Get the current decimal setting
	''' for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ReportDecimals(ByVal WrkWeb As wng.WebBrowser) As Integer

		'present the status to user.
		Return RepDec

	End Function

	''' <summary>
	''' Set the report font for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	''' <param name="NewStr">Desired value.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SetReportFont(ByVal WrkWeb As wng.WebBrowser, ByVal NewStr As String)

		'save the status.
		DS.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "RepFnt", NewStr)
		RepFnt = NewStr

	End Sub
	''' <summary>
	''' Get the current font for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ReportFont(ByVal WrkWeb As wng.WebBrowser) As String

		'present the status to user.
		Return RepFnt

	End Function

#End Region

	''' <summary>
	''' Variable will receive a report
	''' ready to be presented inside
	''' the web control object.
	''' </summary>
	''' <param name="WrkWeb">Web object to use.</param>
	''' <param name="WrkTit">Variable will contain the title of the report.</param>
	''' <param name="WrkHdr">Variable will contain the header of the report.</param>
	''' <param name="WrkDat">Datatable will contains the data to process.</param>
	''' <param name="WrkFtr">Variable will contain the footer of the report.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub ReportGenerate(ByVal WrkWeb As wng.WebBrowser, ByVal WrkTit As String, ByVal WrkHdr As Dictionary(Of String, String), ByVal WrkDat As System.Data.DataTable, ByVal WrkFtr As Dictionary(Of String, String))

		'#####################################################################################################

		'Purpose: Take a datatable and the strings of the header and footer
		'and merge them all together for display on a web browser.

		'#####################################################################################################

		'Check if we actually have a datatable.
		If WrkDat IsNot Nothing Then

			'get the correct format
			Dim SepFmt As String = DS.GenFormat.FormatStr(RepDec, RepCom)
			' Every header, footer and data cell wraps its text in this font tag, so the font and
			' size settings apply to the whole report.
			Dim DegFnt As String = "<font face='" + RepFnt + "' size='" + RepSiz.ToString() + "'>"
			Dim DegEnd As String = "</font>"
			'to be inserted later into the html table for proper formatting
			Dim StrHTB As String = "<th>" + DegFnt + "&nbsp;"
			' The &nbsp; pairs pad cell text on both sides on top of cellpadding; multi-line text
			' cells strip them below.
			Dim EndHTB As String = "&nbsp;" + DegEnd + "</th>"
			Dim StrHTD As String = "<td>" + DegFnt + "&nbsp;"
			Dim EndHTD As String = "&nbsp;" + DegEnd + "</td>"

			'prepare a header/footer alike table composed of two columns without borders
			'create a stringbuilder.
			Dim StrBldr As New spr.StringBuilder(100000)

			'start the page
			StrBldr.Append("<html><body>")

			'add that title if possible
			If DS.GenStrings.IsValid(WrkTit) Then
				StrBldr.Append("<title>" + WrkTit + "</title>")
				StrBldr.Append(DegFnt + "<b>" + WrkTit + "</b>" + DegEnd + "<br><br>") 'bolded font and double line breaks
			End If

			'prepare a table if a header is sent
			If WrkHdr IsNot Nothing Then
				If WrkHdr.Count > 0 Then
					' CInt(True) is -1 in VB, so Abs turns the border flag into 1 or 0 for the
					' border attribute.
					StrBldr.Append("<table style='border-collapse: collapse' border='" + CStr(Math.Abs(CInt(RepBdr))) + "' bordercolor='#CCCCCC' cellpadding='" + RepPad.ToString() + "'>")

					'Go through the dictionary
					For Each WrkRow As KeyValuePair(Of String, String) In WrkHdr

						'start the row
						StrBldr.Append("<tr>")

						'Add the row. "Print"
						StrBldr.Append(StrHTD.Replace("<td>", "<td align='right'>") + WrkRow.Key + EndHTD)
						' Header values are bolded; footer values are not.
						StrBldr.Append(StrHTD + "<b>" + WrkRow.Value + "</b>" + EndHTD)

						'End the row
						StrBldr.Append("</tr>")
					Next

					'close the table
					StrBldr.Append("</table>")

					'add a spacer
					StrBldr.Append("<br>")
				End If
			End If

			'start the table
			StrBldr.Append("<table style='border-collapse: collapse' border='" + CStr(Math.Abs(CInt(RepBdr))) + "' bordercolor='#CCCCCC' cellpadding='" + RepPad.ToString() + "'>")

			'start the first row for the new data
			StrBldr.Append("<tr>")

			'write the header for the new data
			For DatCol As Integer = 0 To WrkDat.Columns.Count - 1
				' Spaces become &nbsp; so a column title never wraps across lines.
				Dim WrkHdrText As String = WrkDat.Columns.Item(DatCol).ColumnName.Replace(" ", "&nbsp;")
				StrBldr.Append(StrHTB + WrkHdrText + EndHTB)
			Next

			'close the row
			StrBldr.Append("</tr>")

			'write out the data
			For DatRow As Integer = 0 To WrkDat.Rows.Count - 1

				'create a new row
				StrBldr.Append("<tr>")

				'populate the row
				For DatCol As Integer = 0 To WrkDat.Columns.Count - 1
					' Null cells get a bare empty cell, without font or padding.
					If IsDBNull(WrkDat.Rows.Item(DatRow).Item(DatCol)) Then

						'enter a blank caption
						StrBldr.Append("<td></td>")
					Else
						' Every column type produces a cell. Doubles use the
						' decimal and comma format built from RepDec and RepCom.
						If WrkDat.Columns.Item(DatCol).DataType Is GetType(Double) Then

							'enter a right aligned double
							StrBldr.Append(StrHTD.Replace("<td>", "<td align='right' valign='top'>") + Format(WrkDat.Rows.Item(DatRow).Item(DatCol), SepFmt) + EndHTD)
						ElseIf WrkDat.Columns.Item(DatCol).DataType Is GetType(Integer) Then

							'entering an aligned integer
							StrBldr.Append(StrHTD.Replace("<td>", "<td align='right' valign='top'>") + WrkDat.Rows.Item(DatRow).Item(DatCol).ToString() + EndHTD)
						ElseIf WrkDat.Columns.Item(DatCol).DataType Is GetType(String) Then

							'enter text data with proper br and page options
							Dim WrkStr As String = WrkDat.Rows.Item(DatRow).Item(DatCol).ToString().Replace(ControlChars.CrLf, "<br>")
							' Only CrLf pairs were turned into <br>; a lone CR or LF stays as is
							' and renders as a space.
							If WrkStr.Contains("<br>") Then

								'multi line text drops the padding spaces
								StrBldr.Append(StrHTD.Replace("&nbsp;", "").Replace("<td>", "<td valign='top'>") + WrkStr + EndHTD.Replace("&nbsp;", ""))
							Else

								'single line text can remain plain
								StrBldr.Append(StrHTD.Replace("<td>", "<td valign='top'>") + WrkStr + EndHTD)
							End If
						Else

							'enter any other type as plain text
							StrBldr.Append(StrHTD.Replace("<td>", "<td valign='top'>") + WrkDat.Rows.Item(DatRow).Item(DatCol).ToString() + EndHTD)
						End If
					End If
				Next

				'close the row
				StrBldr.Append("</tr>")
			Next

			'close the table
			StrBldr.Append("</table>")

			'prepare a footer if a footer is sent
			If WrkFtr IsNot Nothing Then
				If WrkFtr.Count > 0 Then

					'add a spacer
					StrBldr.Append("<br>")
					StrBldr.Append("<table style='border-collapse: collapse' border='" + CStr(Math.Abs(CInt(RepBdr))) + "' bordercolor='#CCCCCC' cellpadding='" + RepPad.ToString() + "'>")

					'Go through the dictionary
					For Each WrkRow As KeyValuePair(Of String, String) In WrkFtr

						'start the row
						StrBldr.Append("<tr>")

						'Add the row. "Print"
						StrBldr.Append(StrHTD.Replace("<td>", "<td align='right'>") + WrkRow.Key + EndHTD)
						StrBldr.Append(StrHTD + WrkRow.Value + EndHTD)

						'End the row
						StrBldr.Append("</tr>")
					Next

					'close the table
					StrBldr.Append("</table>")
				End If
			End If

			'end the page
			StrBldr.Append("</body></html>")

			'now dump the content into the web browser if possible
			Using WrkWri As New System.IO.StreamWriter(HtmFil, False, System.Text.Encoding.Default)

				'write the file and close
				WrkWri.Write(StrBldr.ToString())
				WrkWri.Close()

			End Using

			'load the page into the web browser
			WrkWeb.Navigate(HtmFil)

			'wait and be patient ...
			' A browser with no page engine behind it (Mono's without one) stays Uninitialized and busy for good; it is not waited for.
			While WrkWeb.IsBusy AndAlso WrkWeb.ReadyState <> WebBrowserReadyState.Uninitialized
				' Navigate returns before the page loads. Pumping messages until IsBusy clears
				' makes DocumentText and Document hold the new report when this returns, and the
				' caller waits until then.
				DS.GenSystem.DoEvents()
			End While

			'need an extra one to let web page refresh
			DS.GenSystem.DoEvents()

		End If

	End Sub

	''' <summary>
	''' Function that will strip out the HTML
	''' tags for font format and will pass
	''' only bold and italic to a text string
	''' which will then be converted to RichTextFormat
	''' and exported back to the calling function.
	''' </summary>
	''' <param name="WrkWeb">Receive a HTML containing web browser to convert</param>
	''' <returns>RickText String</returns>
	'''<remarks>The HTML will contain the Page font size and name. All converted below will be with the default font size of the machine it is running.</remarks>
	<System.Runtime.CompilerServices.Extension()>
	Public Function RichText(ByVal WrkWeb As wng.WebBrowser) As String

		' One start position serves both bold and italic, so a closing tag measures from whichever
		' <b> or <i> came last.
		Dim FntPos As Integer = 0 'Start point of a bold or italic run

		'Get the web browser html and parse for specifics
		Dim HtmTxt As String = WrkWeb.DocumentText

		'Set the result to nothing
		Dim ResTxt As String = ""

		Dim TagStr As String = "" 'Tag collector
		Dim WrkHtm As String = "" 'Temporary html
		Dim TagSrt As Integer = 0 'Start point of the tag
		Dim TagEnd As Integer = 0 'End point of the tag
		Dim BckCnt As Integer = 0 'that is the search backward counter
		Dim LstPos As Boolean = False 'determine the end of the search
		Dim NewHtm As New Collection 'collection that will receive font tags set

		'Execute until the last tag has been processed
		Do

			'locate the next start tag starting at TagSrt
			TagSrt = HtmTxt.IndexOf("<", TagEnd)
			' The search starts at the previous '>', and the text between tags is cut out below
			' using BckCnt as its left edge.
			If TagSrt > -1 Then

				'define the tag
				TagEnd = HtmTxt.IndexOf(">", TagSrt)
				' The tag text keeps both angle brackets, e.g. <b>.
				TagStr = HtmTxt.Substring(TagSrt, TagEnd - TagSrt + 1)
			Else

				'if we are here the last tag must have been processed
				LstPos = True
			End If

			'place the html into the new html variable.
			'taking in account the preceding < block if any.
			If BckCnt + TagStr.Length < TagEnd Then

				'Add the item between the position before
				WrkHtm = HtmTxt.Substring(BckCnt + 1, TagSrt - BckCnt - 1)

				'add the content
				NewHtm.Add(WrkHtm)
			End If

			'Add the current tag
			NewHtm.Add(TagStr)

			'save the tag end into the backcnt variable and continue
			'searching from last < > tag pair until the tag string closes up
			BckCnt = TagEnd
		Loop Until LstPos

		'Now we have in NewHtm tags and content.
		If NewHtm.Count > 0 Then

			'Add all plain text together while keeping track of the formatting tags
			Dim TagLen As Integer
			Dim DegTxt As String = ""
			Dim Starts As Integer
			Dim Drapo As Collection = New Collection()
			Dim SlpPrn As Collection = New Collection()

			'check if we are dealing with a valid tag of font
			For Each WrkHtm In NewHtm
				' A lone <br> item becomes vbCr here, so it no longer looks like a tag and lands
				' in the plain text as a line break.
				WrkHtm = WrkHtm.Replace("<br>", vbCr)
				If WrkHtm.StartsWith("<") AndAlso WrkHtm.EndsWith(">") Then
					' Only bare p, b and i tags are recognized, in any letter case. Every other
					' tag, including ones with attributes such as font, td or a styled p, adds
					' nothing to the text.
					Select Case WrkHtm.ToUpper
						Case "<P>", "</P>" 'Paragraph
							Starts = DegTxt.Length
							If Starts > 0 Then
								' Collection.Add throws on a duplicate key, so a position that
								' already holds a mark is skipped; an opening and closing <p> at
								' the same spot give one break. Position 0 never gets a break.
								If SlpPrn.Contains(CStr(Starts)) = False Then
									SlpPrn.Add(Starts, CStr(Starts))
								End If
							End If
						Case "<B>" 'Bold
							FntPos = DegTxt.Length
						Case "</B>" 'Bold End Tag
							TagLen = DegTxt.Length - FntPos
							' Entries read "kind,start,length": a <b> at text position 10 closed
							' at 22 stores "Bold,10,12".
							Drapo.Add("Bold," + FntPos.ToString + "," + TagLen.ToString)
						Case "<I>" 'Italic
							FntPos = DegTxt.Length
						Case "</I>" 'Italic End Tag
							TagLen = DegTxt.Length - FntPos
							Drapo.Add("Italic," + FntPos.ToString + "," + TagLen.ToString)
					End Select
				Else

					'plain text is kept
					DegTxt += WrkHtm
				End If
			Next

			'Produce the RichtTextBox to work with.
			Dim WrkRTB As wng.RichTextBox = New wng.RichTextBox()
			WrkRTB.SuspendLayout()
			WrkRTB.Text = DegTxt

			'Handle the all valid tags one by one
			'Collection items look like this: Bold,10,12 this is a bold item that begins at character 10
			'and ends at character 22 but what we need is the lenght of the tag.
			For Each WrkStr As String In Drapo
				Dim ItmArr As String() = WrkStr.Split(","c)
				WrkRTB.SelectionStart = CInt(ItmArr(1))
				WrkRTB.SelectionLength = CInt(ItmArr(2))
				WrkHtm = DegTxt.Substring(WrkRTB.SelectionStart, WrkRTB.SelectionLength)
				Select Case ItmArr(0)
					Case "Bold"
						' The new font is built from the box's base font, not the current
						' selection. Text inside both a bold and an italic run ends up with
						' whichever run was applied last.
						Dim NewFnt As Drawing.Font = New Drawing.Font(WrkRTB.Font, Drawing.FontStyle.Bold)
						WrkRTB.SelectionFont = NewFnt

					Case "Italic"
						Dim NewFnt As Drawing.Font = New Drawing.Font(WrkRTB.Font, Drawing.FontStyle.Italic)
						WrkRTB.SelectionFont = NewFnt
				End Select
			Next

			'Add all paragraph marks that need to be added
			For PstCnt As Integer = SlpPrn.Count To 1 Step -1
				' Marks are inserted from the highest position down. Each insert shifts every
				' later character, so working upward would push the remaining stored positions off
				' target. This also has to run after the bold and italic pass for the same reason.
				WrkRTB.SelectionStart = CInt(SlpPrn.Item(PstCnt))
				WrkRTB.SelectionLength = 0
				WrkRTB.SelectedText = vbCrLf + vbCrLf
			Next

			WrkRTB.ResumeLayout()

			' The RTF carries the box's default font for all text; only bold, italic and paragraph
			' breaks come from the HTML.
			ResTxt = WrkRTB.Rtf
		End If

		'Return the results
		Return ResTxt

	End Function

	''' <summary>
	''' Set the report padding for the web browser
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	''' <param name="NewInt">Desired value.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SetReportPadding(ByVal WrkWeb As wng.WebBrowser, ByVal NewInt As Integer)

		'save the status.
		DS.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "RepPad", NewInt)
		RepPad = NewInt

	End Sub
	''' <summary>
	''' Get the current padding for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ReportPadding(ByVal WrkWeb As wng.WebBrowser) As Integer

		'present the status to user.
		Return RepPad

	End Function

	''' <summary>
	''' Set the report size for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	''' <param name="NewInt">Desired value.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SetReportSize(ByVal WrkWeb As wng.WebBrowser, ByVal NewInt As Integer)

		'save the status.
		DS.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "RepSiz", NewInt)
		' RepSiz goes into the HTML font size attribute, which uses a 1 to 7 scale, not points.
		RepSiz = NewInt

	End Sub
	''' <summary>
	''' Get the current font size for the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Function ReportSize(ByVal WrkWeb As wng.WebBrowser) As Integer

		'present the status to user.
		Return RepSiz

	End Function

	''' <summary>
	''' Save the web browser contents to a text file.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	''' <param name="FilNam">Filename to save to.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SaveAsFile(ByVal WrkWeb As wng.WebBrowser, ByVal FilNam As String)

		'#########################################################################################################

		'Purpose: exports the html of a webbrowser window to a file.

		'#########################################################################################################

		'Check if there is something to send
		If (DS.GenStrings.IsValid(WrkWeb.DocumentText)) Then

			'lets read the html code inside the web browser and read it in as a text file
			Dim HtmTxt As String = WrkWeb.DocumentText

			'create a file from the text.
			'overwrite a previous version if any
			System.IO.File.WriteAllText(FilNam, HtmTxt, System.Text.Encoding.UTF8)
		Else

			'Error message on empty string
			Beep()
		End If

	End Sub

	''' <summary>
	''' Sends the web browser contents
	''' into a standard browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SendToBrowser(ByVal WrkWeb As wng.WebBrowser)

		'Purpose: A Sub to open or replace  an internet browser by a document.

		'Send to browser
		'Check if there is something to send
		If (DS.GenStrings.IsValid(WrkWeb.DocumentText)) Then

			'generates a web issue with the degree sign. This patch should fix it
			Dim HtmTxt As String = WrkWeb.DocumentText.Replace("�", "&#176;")

			'overwrite a previous version if any
			System.IO.File.WriteAllText(HtmFil, HtmTxt, System.Text.Encoding.UTF8)

			'now show the result to the world
			Process.Start(HtmFil)
		Else

			'Error message on empty string
			Beep()
		End If

	End Sub

	''' <summary>
	''' Copies the web browser contents
	''' to general windows clipboard.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SendToClipboard(ByVal WrkWeb As wng.WebBrowser)

		'Purpose: A sub to copy web browser content
		'into the clipboard for re-use on a web page.

		'Check if there is something to send
		If (DS.GenStrings.IsValid(WrkWeb.DocumentText)) Then

			'with the new html code presented over, copy in clipboard
			WrkWeb.Document.ExecCommand("SelectAll", True, Nothing)
			' Copy acts on the selection SelectAll just made; Unselect then clears it so the page
			' is left unselected.
			WrkWeb.Document.ExecCommand("Copy", False, Nothing)
			WrkWeb.Document.ExecCommand("Unselect", False, Nothing)
		Else

			'Error message on empty string
			Beep()
		End If

	End Sub

	''' <summary>
	''' Sends the web browser contents
	''' into a spreadsheet.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SendToExcel(ByVal WrkWeb As wng.WebBrowser)

		'Purpose: transfer a webbrowser document to excel via the clipboard
		'this should end up with an open spreadsheet

		'Send a Shot to Excel
		'Check if there is something to send
		If (DS.GenStrings.IsValid(WrkWeb.DocumentText)) Then

			'make sure nothing can come in the way
			DS.GenExcelFunc.ExcelKillDead()

			'copy the content to the clipboard
			SendToClipboard(WrkWeb)

			'use a COM object
			Dim oexcel As Object = Nothing

			'link to excel.
			Try
				' GetObject with no path attaches to a running Excel and throws if none runs; only
				' then does the Catch start a new instance with a workbook. Finally runs on both
				' paths, and Paste takes whatever SendToClipboard just placed on the clipboard.
				oexcel = GetObject(, "Excel.Application")

			Catch ex As Exception
				oexcel = CreateObject("Excel.Application")
				'make sure its visible
				oexcel.Application.Visible = True
				oexcel.Workbooks.Add()

			Finally

				'go on to insert the HTM
				If (oexcel IsNot Nothing) Then

					'paste the web page on a spreadsheet
					oexcel.ActiveSheet.Paste()

					'set the width of all columns so they blend in completely
					oexcel.Selection.Columns.AutoFit()

					'to avoid error messages
					oexcel.Calculation = -4135
					' The loop below walks the pasted range, which is still the selection after
					' Paste.
					oexcel.ScreenUpdating = False

					'define the working area
					For Each rngActive As Object In oexcel.Selection

						'handle only the cells with items in them
						If (Not rngActive.Value Is Nothing) Then

							'trim the string and transform it back to an object
							rngActive.Value = rngActive.Value.ToString.Trim
						End If
					Next

					'optimize
					oexcel.Calculation = -4105
					oexcel.ScreenUpdating = True

				End If

				' Releasing the proxy, then collecting, waiting on finalizers and collecting again
				' lets the remaining COM references go, so Excel is not held open by this process.
				System.Runtime.InteropServices.Marshal.ReleaseComObject(oexcel)
				oexcel = Nothing

				'Up at last! .. need flush it non-responsive
				DS.GenSystem.DoEvents()

				'Cleanup COM object
				Call System.GC.Collect()                      ' Force garbage collection
				' The second collect picks up objects freed by the finalizers that just ran.
				Call System.GC.WaitForPendingFinalizers()     ' Wait for all finalizers to complete
				Call System.GC.Collect()                      ' Force garbage collection again.
			End Try

		Else

			'Error message on empty string
			Beep()
		End If

	End Sub

	''' <summary>
	''' Copies the web browser contents
	''' as MText into the active drawing.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SendToMtext(ByVal WrkWeb As wng.WebBrowser)

		'Purpose: Take a webbrowser output and send it 
		'rendered in Mtext in the active drawing

		'Send a report as Mtext
		'Check if there is something to send
		If (DS.GenStrings.IsValid(WrkWeb.DocumentText)) Then

			'set the active form
			Dim ActFrm As wng.Form = Nothing

			'hide it from the AutoCAD application if its active
			If WrkWeb.Parent IsNot Nothing Then

				'get the active form
				ActFrm = WrkWeb.FindForm

				'kill it if needed
				ActFrm.Hide()
				' Hiding and disabling the form hands input to the drawing so the point pick
				' works. Both are undone below under the same Parent test.
				ActFrm.Enabled = False
			End If

			'ok we can start working on the mtext insertion
			Dim InsMod As Boolean = False
			' Point3d is a structure, so Nothing here is the origin; it is used only after a
			' successful pick.
			Dim InsPnt As Point3d = Nothing
			Dim WrkDbs As Database = Nothing
			Dim Promp As PromptPointResult
			Dim AcTxtAtt As AttachmentPoint

			'determine the location of the notes
			Dim PicOpt As New PromptPointOptions(vbCrLf + "DS> Pick Upper Left Corner:")
			' A cancelled or failed pick leaves InsMod False, so nothing is drawn but the form
			' still comes back.
			Promp = SupExtEditor.ActEdt().GetPoint(PicOpt)
			If (Promp.Status = PromptStatus.OK) Then
				InsPnt = Promp.Value
				InsMod = True
			End If

			'ok it s time to process it
			If InsMod Then

				'get our database
				WrkDbs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

				'start the transaction
				Using AcTrns As Transaction = WrkDbs.TransactionManager.StartTransaction

					'open the block table and the current space
					Dim WrkTblBlk As BlockTable = CType(WrkDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
					' The text goes into whichever space is current, model or paper.
					Dim WrkTblRec As BlockTableRecord = CType(AcTrns.GetObject(WrkDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

					'get the mtext on
					Using AcMtext As New MText()
						AcMtext.SetDatabaseDefaults(WrkDbs)
						AcMtext.Location = InsPnt
						AcTxtAtt = AttachmentPoint.TopLeft
						'just a place holer for textheight and style as it inherits all from the drawing style
						AcMtext.Attachment = AcTxtAtt
						' Width 0 lays the text out without wrapping, so ActualWidth measures the
						' longest line. After the text is added, the width is set 5% wider, e.g.
						' 200 becomes 210.
						AcMtext.Width = 0.0
						' InnerText separates lines with CrLf; \P is the MText paragraph break.
						AcMtext.Contents = TextString(WrkWeb).Replace(vbCrLf, "\P")
						WrkTblRec.AppendEntity(AcMtext)
						AcTrns.AddNewlyCreatedDBObject(AcMtext, True)

						'enlarge it
						AcMtext.Width = AcMtext.ActualWidth * 1.05
					End Using

					AcTrns.Commit()

				End Using

			End If

			'Bring the form back if needed
			If WrkWeb.Parent IsNot Nothing Then

				'Add the new selected object to the list and show that you are ready
				ActFrm.Enabled = True
				' ActFrm is set only when Parent was non-null at the start, and this test matches
				' that one.
				ActFrm.Show()
			End If

		Else

			'Error message on empty string
			Beep()
		End If

	End Sub

	''' <summary>
	''' Sends the webbrowser contents
	''' into a desktop report.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub SendToWord(ByVal WrkWeb As wng.WebBrowser)

		'Purpose: transfer a webbrowser document to word via the clipboard
		'this should end up with an open word environment

		'Send a Shot to Word
		'Check if there is something to send
		If (DS.GenStrings.IsValid(WrkWeb.DocumentText)) Then

			'copy the content to the clipboard
			SendToClipboard(WrkWeb)

			'use a COM object
			Dim oapp As Object = Nothing

			'link to word.
			Try
				' This follows the same attach-or-create pattern as SendToExcel; a running Word
				' pastes into its active document at the current selection.
				oapp = GetObject(, "Word.Application")

			Catch ex As Exception
				oapp = CreateObject("Word.Application")
				'make sure its visible
				oapp.Application.Visible = True
				oapp.Documents.Add()

			Finally

				'go on to insert the HTM
				If (oapp IsNot Nothing) Then

					'paste the web page on the document
					oapp.Selection.Collapse(Direction:=1)
					' Paste inserts the clipboard contents placed there by SendToClipboard above.
					oapp.Selection.Paste()
				End If

				' The proxy is released and collection forced twice, as in SendToExcel, so no COM
				' reference keeps Word alive.
				System.Runtime.InteropServices.Marshal.ReleaseComObject(oapp)
				oapp = Nothing

				'Cleanup COM object
				Call System.GC.Collect()                      ' Force garbage collection
				Call System.GC.WaitForPendingFinalizers()     ' Wait for all finalizers to complete
				Call System.GC.Collect()                      ' Force garbage collection again.
			End Try
		Else

			'Error message on empty string
			Beep()
		End If

	End Sub

	''' <summary>
	''' Returns the text string of the web browser.
	''' </summary>
	''' <param name="WrkWeb">Web browser that will be handled.</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Function TextString(ByVal WrkWeb As wng.WebBrowser) As String

		'Purpose: read and export the content of a webbrowser as a
		'text file while removing the garbage 

		Return WrkWeb.Document.Body.InnerText

	End Function

	''' <summary>
	''' Creates the web header based
	''' on the title and font information
	''' </summary>
	''' <param name="TitTxt">Text set inside the title tag.</param>
	''' <param name="FntNam">Font name for the header text.</param>
	''' <param name="FntSiz">Font size for the header text.</param>
	''' <returns>String.</returns>
	<System.Runtime.CompilerServices.Extension()>
	Public Function WebHeader(ByVal TitTxt As String, Optional ByVal FntNam As String = "Arial", Optional ByVal FntSiz As Integer = 10) As String

		'Purpose: Export the html report from a web page
		'provide title and standard font application.

		'prepare the text.
		Dim HtmTxt As String = "<html>"

		'set the title once
		If TitTxt.Length > 0 Then HtmTxt += "<head><title>" + TitTxt + "</title></head>"

		'set the font and start the table structure 
		HtmTxt += ("<body " + "'" + "align=" + "'" + "center" + "'" + " style='font-family: " + FntNam + "; font-size: " + FntSiz.ToString + "pt;'>")
		' Body and div stay open here. WebFooter closes both, so the two are used as a pair around
		' the report body.
		HtmTxt += "<div align=" + "'" + "center" + "'" + ">"

		'return the html code
		Return HtmTxt

	End Function
	''' <summary>
	''' Creates the standard web footer
	''' </summary>
	Public Function WebFooter() As String

		'Purpose: close the html report started by the header.

		'prepare the text.
		Dim HtmTxt As String = "</div></body></html>"

		'return the html code
		Return HtmTxt

	End Function

#End Region

End Module
