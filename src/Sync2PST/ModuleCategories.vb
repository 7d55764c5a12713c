' Lists Outlook categories in a checklist for the sync settings. FillCategories calls
' GetCategories and falls back to the saved category names when nothing comes back. Each name is
' added checked unless it appears in Settings.SyncCetegoriesString. GetCategories picks its source
' by the shared OutlookVersion: below 12 it parses the registry MasterList; otherwise it opens a
' Redemption session and reads the category XML from a hidden calendar item, which Decode turns
' into text. Localized default names are returned when neither source exists, and errors in both
' methods go to ErrLog when it is set.
Imports JaldaRel.Helpers

Module ModuleCategories

	' funkcja wypełniająca ListBox'a
	' sprawdzająca zaznaczone kategorie
	Sub FillCategories(ByRef ListBox As CheckedListBox, ByRef Settings As Object)

		Dim arrCategories As New Collection
		Dim tmpCategory As String = ""

		Try
			arrCategories = GetCategories()
			' When no category can be read, the saved ones are listed, so OK keeps them.
			If arrCategories.Count = 0 Then
				' Settings is late-bound, so SyncCetegoriesString only has to enumerate strings
				' and answer Count, indexing and Contains at run time.
				For Each tmpCategory In Settings.SyncCetegoriesString
					arrCategories.Add(tmpCategory)
				Next
			End If
370:		ListBox.Items.Clear()

			If Settings.SyncCetegoriesString.Count > 0 Then
				If Settings.SyncCetegoriesString.Count = 1 Then
					If Settings.SyncCetegoriesString(0).ToString.ToLower = "tmp" Then
					End If
				End If
			End If

380:		For Each tmpCategory In arrCategories
390:			If Settings.SyncCetegoriesString.Contains(tmpCategory) Then
400:				ListBox.Items.Add(tmpCategory, False)
				Else
410:				ListBox.Items.Add(tmpCategory, True)
				End If
			Next
		Catch ex As Exception
			' A failure ends the filling, so the list keeps whatever items were added before it.
			If Not ErrLog Is Nothing Then Call ErrLog.Log(Err, ex.Message, "ModuleCategories_FillCategories()", "")
		End Try

	End Sub

	' funkcja pobierająca kategoria z Outlook'a
	Function GetCategories() As Collection
		Dim tmp As New Collection
		Dim tmpCategory As String = ""
		Dim objRDOFolder As Redemption.RDOFolder = Nothing
		Dim objSession As Redemption.RDOSession = Nothing
		Dim strXML As Object
		Dim configurationString As String = ""
		Dim xmlDoc As Xml.XmlDocument
		Dim m As Long = 0
		Dim msgFound As Object = Nothing
		Dim objHiddenItem As Object = Nothing

		Try
			' OutlookVersion is shared state: -1 means not yet known, so a session is opened to
			' learn it; once it is below 12, later calls go straight to the registry without a
			' session.
			If ((OutlookVersion = -1) Or (OutlookVersion >= 12)) Then
190:			objSession = New Redemption.RDOSession

200:			If Not objSession.LoggedOn Then
210:				objSession.Logon()
				End If

420:			OutlookVersion = objSession.OutlookVersion.Substring(0, objSession.OutlookVersion.IndexOf("."))

430:			If OutlookVersion < 12 Then
440:				If objSession.LoggedOn Then
450:					objSession.Logoff()
460:					objSession = Nothing
					End If
				End If
			End If

100:		If OutlookVersion < 12 Then
110:			Dim registryCategory As Byte() = Nothing

				' For version 11 the key read is
				' Software\Microsoft\Office\11.0\Outlook\Categories.
				If ReadRegistryValue(RegKeys.HKEY_CURRENT_USER, "Software\Microsoft\Office\" & OutlookVersion & ".0\Outlook\Categories", "MasterList", registryCategory) = True Then

					' The value is read as two-byte characters: only the first byte of each pair
					' is used, and a byte of 59 ends a name. Bytes 65,0,59,0,66,0 build "A" at
					' m=0, add it at m=2, build "B" at m=4 and stop at m=6.
					Do
120:					If registryCategory(m) = 59 Then
130:						tmp.Add(tmpCategory)
140:						tmpCategory = ""
						Else
150:						tmpCategory += Chr(registryCategory(m))
						End If

160:					m = m + 2
170:				Loop Until m > UBound(registryCategory)
					' The last name has no closing 59 byte, so it is added after the loop, as "B"
					' in the example above.
					If tmpCategory <> "" Then tmp.Add(tmpCategory)
				Else
180:				tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories1"))
					' These twenty localized names are returned whenever ReadRegistryValue does
					' not report success.
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories2"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories3"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories4"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories5"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories6"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories7"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories8"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories9"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories10"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories11"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories12"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories13"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories14"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories15"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories16"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories17"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories18"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories19"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories20"))
				End If
			Else
				'Nowa metoda dla outlook '2007
220:			objRDOFolder = objSession.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderCalendar)

230:			For Each objHiddenItem In objRDOFolder.HiddenItems
240:				If objHiddenItem.MessageClass.Equals("IPM.Configuration.CategoryList") Then
250:					msgFound = objHiddenItem
						' Only the first hidden item with the category list message class is used.
						Exit For
					End If
				Next

				' With no such item, six localized default names are returned; an item whose
				' property is empty yields an empty collection, which FillCategories replaces with
				' the saved names.
				If Not msgFound Is Nothing Then
260:				strXML = msgFound.Fields(&H7C080102)

270:				If strXML.Length > 0 Then
280:					configurationString = Decode(strXML)
					Else
						configurationString = ""
					End If

					If Not configurationString = "" Then
290:					xmlDoc = New System.Xml.XmlDocument
						' A null resolver stops LoadXml from fetching any external DTD or entity
						' that the stored XML might reference.
						xmlDoc.XmlResolver = Nothing
300:					xmlDoc.LoadXml(configurationString)

310:					Dim rdr As New Xml.XmlNodeReader(xmlDoc)

320:					While rdr.Read
330:						If rdr.Name = "category" Then
340:							tmp.Add(rdr.GetAttribute("name"))
							End If
						End While
					End If
				Else
345:				tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories21"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories22"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories23"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories24"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories25"))
					tmp.Add(LanguageHelper.GetString("ModuleCategories","CollectionCategories26"))
				End If

				' Dropping these references lets the forced collection in Finally release the COM
				' objects behind them.
				xmlDoc = Nothing
				strXML = Nothing
				msgFound = Nothing
			End If
		Catch ex As Exception
			If Not ErrLog Is Nothing Then Call ErrLog.Log(Err, ex.Message, "ModuleCategories_GetCategories()", "")
		Finally

			' objSession is Nothing on the registry path or if creation failed. The empty Catch
			' absorbs the resulting exception.
			Try
350:			If objSession.LoggedOn Then
360:				objSession.Logoff()
				End If
			Catch
			End Try

			' The folder is released before the session it came from.
			ReleaseComObject(objRDOFolder)
			objRDOFolder = Nothing

			ReleaseComObject(objSession)
			objSession = Nothing
			' The forced collection and finalizer wait make the remaining runtime wrappers, such
			' as the hidden items, let go of their COM objects before the method returns.
			GC.Collect()
			GC.WaitForPendingFinalizers()
		End Try

		Return tmp
	End Function

	' funkcja konwertująca binarne odczyty na tekst
	Private Function Decode(ByVal arr) As String
		' The list is UTF-8, so a letter of several bytes gives one character.
		Return System.Text.Encoding.UTF8.GetString(arr)
	End Function

End Module
