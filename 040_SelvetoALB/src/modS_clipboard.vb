''' <summary>
''' Puts drawings and list contents on the Windows clipboard. PutEnhMetafileOnClipboard takes the
''' native handle out of a .NET Metafile, copies it with GDI and hands the copy to the clipboard
''' through the user32 calls, opening, emptying and closing the clipboard in that order.
''' CopyListviewTextToClipboard builds tab-separated text with a header row and one row per item,
''' then uses the managed clipboard.
''' </summary>
Module modS_Clipboard
	' *************************************************************************************
	' MODUUL modS_Clipboard.BAS
	'
	' DESCRIPTION: Copy/?verf?ring av olika symboliska objekt till clipboard
	'              Minns dock att konvertera dem till statisk bild innan, tex metafile.
	' *************************************************************************************

	Private Declare Function OpenClipboard Lib "user32" (ByVal hWnd As IntPtr) As Boolean
	Private Declare Function EmptyClipboard Lib "user32"() As Boolean
	Private Declare Function SetClipboardData Lib "user32" (ByVal uFormat As Integer, ByVal hWnd As IntPtr) As IntPtr
	Private Declare Function CloseClipboard Lib "user32" () As Boolean
	Private Declare Function CopyEnhMetaFile Lib "gdi32" Alias "CopyEnhMetaFileA" (ByVal hemfSrc As IntPtr, ByVal hNULL As IntPtr) As IntPtr
	Private Declare Function DeleteEnhMetaFile Lib "gdi32"(ByVal hemfSrc As IntPtr) As Boolean

	Public Function PutEnhMetafileOnClipboard(ByVal hWnd As IntPtr, ByVal mf As System.Drawing.Imaging.Metafile) As Boolean

		My.Computer.Clipboard.Clear()

		PutEnhMetafileOnClipboard = False

		Const CF_METAFILE As Integer = 14

		Dim hMF As IntPtr = mf.GetHenhmetafile()

		If Not hMF.Equals(New IntPtr(0)) Then

			Dim hEMF, hEMF2 As IntPtr
			' The clipboard gets a GDI copy, so the handle taken from the Metafile can be freed
			' below whatever happens.
			hEMF = CopyEnhMetaFile(hMF, New IntPtr(0))

			If Not hEMF.Equals(New IntPtr(0)) Then

				If OpenClipboard(hWnd) Then

					If EmptyClipboard() Then
						hEMF2 = SetClipboardData(CF_METAFILE, hEMF)
						' Success means SetClipboardData handed back the same handle it was given.
						PutEnhMetafileOnClipboard = hEMF2.Equals(hEMF)
					End If
					CloseClipboard()
				End If
				' The clipboard owns the copy only once it has been placed there, so on any
				' failure the copy is deleted here.
				If Not PutEnhMetafileOnClipboard Then
					DeleteEnhMetaFile(hEMF)
				End If
			End If

			DeleteEnhMetaFile(hMF)
		End If

	End Function

	Public Function CopyListviewTextToClipboard(ByRef oLvItem As System.Windows.Forms.ListView)

		My.Computer.Clipboard.Clear()

		Dim RowStr As String

		Dim iCol As Integer
		For iCol = 0 To oLvItem.Columns.Count - 1			' Columns
			' Columns of zero width are left out of the header, and the item loop below skips the
			' same columns, so header and data stay aligned.
			If oLvItem.Columns(iCol).Width > 0 Then
				RowStr = RowStr & oLvItem.Columns(iCol).Text & vbTab
			End If
		Next iCol
		RowStr = RowStr & vbNewLine

		Dim lvItem As System.Windows.Forms.ListViewItem
		For	Each lvItem In oLvItem.Items				' Rows

			Dim iSubItem As Integer
			' Each subitem index is checked against the column with that index.
			For iSubItem = 0 To lvItem.SubItems.Count - 1
				' Columns
				If oLvItem.Columns(iSubItem).Width > 0 Then
					RowStr = RowStr & lvItem.SubItems(iSubItem).Text & vbTab
				End If
			Next iSubItem

			RowStr = RowStr & vbNewLine

		Next

		My.Computer.Clipboard.SetText(RowStr)

	End Function

End Module
