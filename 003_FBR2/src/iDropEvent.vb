' Handles a drop from a family browser tree into a Revit document. The dropped item's object type
' decides the action: place an existing system type, copy a type or view in from another project
' file, open a file with its associated program, or load an .rfa family and one of its types.
' Execute is the entry point and reads tempFamily, typeName and related public fields, which must
' be set first. LoadRevitFamily loads inside a transaction, then either swaps the type of selected
' family instances or leaves the chosen symbol in sharedVars.fs with famDropped2014 set, for other
' code to place. The class also answers Revit's family-overwrite prompts, and has
' window-enumeration callbacks that a timer uses to press OK on a "Duplicate Types" dialog.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.IO
Imports System.Threading

Public Class iDropEvent
	Implements IDropHandler
	Implements IFamilyLoadOptions

	''' <summary>
	''' Catalog entry being dropped; nearly every branch of Execute and LoadRevitFamily reads its
	''' name, paths, object type or element id, so it must be assigned before a drop.
	''' </summary>
	Public tempFamily As cl_Family
	''' <summary>
	''' Requested type name, copied into tempFamily.FamilyTypeName when Execute starts and compared
	''' with the family name to choose between a whole-family load and a single-symbol load.
	''' </summary>
	Public typeName As String
	Public sharedFamName As String
	Public sTI As Integer

	''' <summary>
	''' Drives timer1_Tick, which polls for the duplicate-types dialog; EnumChildProc stops it and
	''' sets it to Nothing once OK has been clicked.
	''' </summary>
	Private timer1 As System.Windows.Forms.Timer
	Private timer_interval As Integer = 300
	''' <summary>
	''' Counts ticks so that polling stops after 300 attempts.
	''' </summary>
	Private timer_attempts As Integer
	Private tempalteDOc As Document = Nothing
	''' <summary>
	''' Paths of documents that cleanupTemplateDocs closes without saving.
	''' </summary>
	Private tempDocs() As String = Nothing
	Dim counter As Integer = 0
	''' <summary>
	''' Lets LoadRevitFamily retry itself once: the first failure raises it to 1, so any later
	''' failure is only logged.
	''' </summary>
	Dim tryAgain As Integer = 0
	Public CPFamInsert As Boolean = False
	''' <summary>
	''' When True, selected instances keep their type and the loaded symbol is only handed to
	''' sharedVars for placement.
	''' </summary>
	Public ctrlKeyPressed As Boolean = False
	Public currentDoc As Document

	''' <summary>
	''' Returning True tells Revit to go on loading over a family already in the project;
	''' overwriteParameterValues is left as Revit passed it.
	''' </summary>
	Public Function OnFamilyFound(familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnFamilyFound
		Return True
	End Function

	''' <summary>
	''' Same answer for shared nested families: the load continues, and source and
	''' overwriteParameterValues are left unchanged.
	''' </summary>
	Public Function OnSharedFamilyFound(sharedFamily As Family, familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnSharedFamilyFound
		Return True
	End Function

	Private Function getSysfamID(doc As Document) As ElementId

		' The OR of type and non-type filters lets every element through, so the
		' WhereElementIsElementType call below is what limits the scan to types.
		Dim filter As ElementFilter = New LogicalOrFilter(New ElementIsElementTypeFilter(False), New ElementIsElementTypeFilter(True))
		Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
		collector.WherePasses(filter)
		collector.WhereElementIsElementType()
		Dim foundFam As ElementId = Nothing
		For Each curElType As Element In collector.ToElements
			Try
				' A type matches when its category name equals sysFamCat and its name equals
				' FamilyName with doubled single quotes turned into a double quote, e.g. a stored
				' Door 36'' matches a type named Door 36". Elements whose Category access throws
				' are skipped by the empty Catch, and Nothing is returned when no type matches.
				If curElType.Category.Name = tempFamily.sysFamCat Then
					If curElType.Name = tempFamily.FamilyName.Replace("''", """") Then
						foundFam = curElType.Id
						Exit For
					End If
				End If
			Catch ex As Exception
			End Try
		Next
		Return foundFam

	End Function

	''' <summary>
	''' Starts the suppressDialogs.exe helper from the DLL folder, passing the items as one argument
	''' string with a space before each, e.g. {"A","B"} gives " A B". Returns silently if the helper
	''' file is absent. Any copy already running is killed first, so sharedVars.killProcess refers
	''' to the one started here.
	''' </summary>
	Public Sub autoCloseDialog(lst As List(Of String))

		If File.Exists(sharedVars.DLLrunningPath & "\suppressDialogs.exe") = False Then Return
		Dim paramString As String = ""
		For Each pT As String In lst
			paramString = paramString & " " & pT
		Next
		Dim psi As New System.Diagnostics.ProcessStartInfo(sharedVars.DLLrunningPath & "\suppressDialogs.exe", paramString)
		psi.UseShellExecute = False
		psi.CreateNoWindow = True
		psi.WindowStyle = ProcessWindowStyle.Hidden
		psi.WorkingDirectory = "C:\Program Files\Dortedex\Masterkey"
		killSuppressProcess()
		sharedVars.killProcess = New System.Diagnostics.Process()
		sharedVars.killProcess.StartInfo = psi
		sharedVars.killProcess.Start()

	End Sub

	''' <summary>
	''' Kills every process whose name contains "suppressDialogs"; a Kill that throws is ignored and
	''' the loop goes on.
	''' </summary>
	Public Sub killSuppressProcess()

		Dim processlist As Process()
		processlist = Process.GetProcesses
		For Each p As Process In processlist
			If p.ProcessName.Contains("suppressDialogs") Then
				Try
					p.Kill()
				Catch ex As Exception

				End Try
			End If
		Next

	End Sub

	' Autodesk.Revit.UI.IDropHandler.Execute
	Sub Execute(ByVal document As Autodesk.Revit.UI.UIDocument, ByVal data As Object) Implements Autodesk.Revit.UI.IDropHandler.Execute

		Try
			' usingFB is True only while a loadable family is being loaded (see the last branch)
			' and False otherwise.
			sharedVars.usingFB = False
			tempFamily.FamilyTypeName = typeName
			' System families and group views reuse a matching type already in the document.
			' Otherwise the source project is opened, the element with id NonRFAEleID is copied
			' in, and the same name and category search runs again to find the pasted type.
			If tempFamily.ObjectType = "System Family" Or tempFamily.ObjectType = "GroupView" Then
				Dim nfm As ElementId = getSysfamID(document.Document)
				If nfm IsNot Nothing Then
					Dim expectedFamType As Element = sharedVars.shareduiApp.ActiveUIDocument.Document.GetElement(nfm)
					' PostRequestForElementTypePlacement starts interactive placement of the type
					' once the current command returns.
					document.PostRequestForElementTypePlacement(expectedFamType)
				Else
					Dim importDOc As Document = document.Document.Application.OpenDocumentFile(tempFamily.FamilyPathName)
					Dim elementsIdsToCopy As ICollection(Of ElementId) = New List(Of ElementId)()
					' NonRFAEleID holds the element's id in the source project as text, converted
					' to Int32 here.
					nfm = New ElementId(Convert.ToInt32(tempFamily.NonRFAEleID))
					elementsIdsToCopy.Add(nfm)

					Dim cpOptions As CopyPasteOptions = New CopyPasteOptions()
					cpOptions.SetDuplicateTypeNamesHandler(New copypasteHandler())

					Dim t As Transaction = New Transaction(document.Document, "Copy Paste")
					Try
						t.Start()
						ElementTransformUtils.CopyElements(importDOc, elementsIdsToCopy, document.Document, Nothing, cpOptions)
						t.Commit()
					Finally
						' If Commit was not reached, the still-started transaction is rolled back,
						' so the document is not left with an open transaction.
						If t.GetStatus() = TransactionStatus.Started Then t.RollBack()
						' The source project is closed without saving once the copy has finished.
						importDOc.Close(False)
					End Try

					nfm = getSysfamID(document.Document)
					Dim expectedFamType As Element = sharedVars.shareduiApp.ActiveUIDocument.Document.GetElement(nfm)
					document.PostRequestForElementTypePlacement(expectedFamType)
				End If
			ElseIf tempFamily.ObjectType = "DraftingView" Then
				insertViews(tempFamily.FamilyName, tempFamily.FamilyPathName, tempFamily.NonRFAEleID, tempFamily.ObjectType, document.Document)

			ElseIf tempFamily.ObjectType = "Schedule" Then
				insertViews(tempFamily.FamilyName, tempFamily.FamilyPathName, tempFamily.NonRFAEleID, tempFamily.ObjectType, document.Document)

			ElseIf tempFamily.ObjectType = "Other" Then
				' Items of type "Other" are only opened by path through Process.Start; nothing is
				' loaded into the model.
				Process.Start(tempFamily.FamilyPathName)


			Else
				sharedVars.usingFB = True
				currentDoc = document.Document
				Dim sn As DevComponents.AdvTree.Node = sharedVars.selectedNodeVar
				' The tree node's family is only used to check for a Family or FamilyType object
				' type; the load itself works from tempFamily and typeName.
				Dim selectedFamily As cl_Family = sn.Tag
				If selectedFamily.ObjectType = "Family" Then
					LoadRevitFamily()

				ElseIf selectedFamily.ObjectType = "FamilyType" Then
					LoadRevitFamily()
				End If
				sharedVars.usingFB = False
			End If

		Catch ex As Exception
			' Any failure in the drop is shown to the user with its stack trace instead of
			' reaching Revit.
			MsgBox(ex.Message.ToString & vbCrLf & ex.StackTrace.ToString)
		End Try


	End Sub

	''' <summary>
	''' Records a load on a background worker through SharedCode.worker_DoWork. The document path
	''' and a new GUID are read on the calling thread first, so the worker receives plain strings.
	''' famType False logs "Family Load", True logs "Family Type Load".
	''' </summary>
	Private Sub WriteActivity(ByVal tmpFamCl As cl_Family, famType As Boolean)
		Dim activityID As String = System.Guid.NewGuid().ToString()
		Dim docPathName As String = sharedVars.shareduiApp.ActiveUIDocument.Document.PathName
		Dim typeOfAction As String = ""
		If famType = False Then
			typeOfAction = "Family Load"
		Else
			typeOfAction = "Family Type Load"
		End If
		Dim backgroundWorker As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
		AddHandler backgroundWorker.DoWork, Function(sender, e) SharedCode.worker_DoWork(tmpFamCl, typeOfAction, activityID, docPathName)
		backgroundWorker.RunWorkerAsync()
	End Sub

	''' <summary>
	''' Runs in three stages. First it checks whether the family and requested type already exist.
	''' If not, it loads them in Tx and resolves fs by name, falling back to the family's first
	''' symbol. At endLine it reports title blocks and profiles, retypes selected family instances,
	''' or hands fs to sharedVars for placement.
	''' </summary>
	Private Sub LoadRevitFamily()
		Try

			Dim isFamLoaded As Boolean = False
			Dim isFamTypeLoaded As Boolean = False
			Dim fs As FamilySymbol = Nothing
			Dim familyInstanceMoved As Boolean = False
			Dim Tx As Transaction = New Transaction(currentDoc, "Family Browser Insert")
			Dim collector As FilteredElementCollector = New FilteredElementCollector(currentDoc)
			collector.OfClass(GetType(Family))
			' The extension is removed so the name can be compared with Family.Name in the
			' document.
			tempFamily.FamilyName = tempFamily.FamilyName.Replace(".rfa", "")
			SharedCode.Logger("1 -> " & tempFamily.FamilyName & vbCrLf &
			 "2 -> " & tempFamily.FamilyCatalogPathName & vbCrLf &
			 "3 -> " & tempFamily.FamilyHasMultipleTypes.ToString & vbCrLf &
			 "4 -> " & typeName, True, True)

			For Each f As Family In collector
				Dim n As String = f.Name
				If n = tempFamily.FamilyName Then
					isFamLoaded = True

					' With no catalog file and a single-type family, any existing symbol satisfies
					' the request, so the first one is taken. Names here are compared exactly,
					' while later lookups ignore case and trailing spaces.
					If File.Exists(tempFamily.FamilyCatalogPathName) = False And tempFamily.FamilyHasMultipleTypes = False Then
						For Each ID As ElementId In f.GetFamilySymbolIds
							Dim fsx As FamilySymbol = TryCast(currentDoc.GetElement(ID), FamilySymbol)
							fs = fsx
							isFamTypeLoaded = True
							Exit For
						Next
						Exit For
					End If

					For Each ID As ElementId In f.GetFamilySymbolIds
						Dim fsx As FamilySymbol = TryCast(currentDoc.GetElement(ID), FamilySymbol)
						If fsx.Name = typeName Then
							isFamTypeLoaded = True
							fs = fsx
							Exit For
						End If
					Next
					Exit For
				End If
			Next
			Try
				' Loading happens only when the family is absent, or present without the requested
				' type.
				If isFamLoaded = False Or (isFamLoaded = True And isFamTypeLoaded = False) Then
					Tx.Start()
					' A type name equal to the family name, ignoring case and trailing spaces,
					' means the whole family is wanted, e.g. family "Desk" with type "desk " loads
					' the full .rfa. Any other name loads just that symbol through
					' LoadFamilySymbol.
					If tempFamily.FamilyName.ToLower.TrimEnd = typeName.ToLower.TrimEnd Then
						Dim famSymbol As FamilySymbol = isFamilyLoaded(tempFamily, typeName)
						If famSymbol Is Nothing Then
							Dim loadedFamily As Family = Nothing
							currentDoc.LoadFamily(tempFamily.FamilyPathName, Me, loadedFamily)
							WriteActivity(tempFamily, False)
							' After a full load of a family with more than one type, a
							' type-selection form opened at the cursor supplies fs. The
							' transaction is committed and the name lookup below is skipped
							' through GoTo endLine.
							Dim tmpFamilypOIN As Family = countFamilyTypes(tempFamily, typeName)
							If tmpFamilypOIN IsNot Nothing Then
								Dim pnt As System.Drawing.Point = System.Windows.Forms.Cursor.Position
								Dim tmpSel As New frm_TypeSel
								tmpSel.frm_Location = pnt
								tmpSel.selFam = tmpFamilypOIN
								fs = tmpSel.getSelection(True)
								familyInstanceMoved = True
								Tx.Commit()
								GoTo endLine
							End If
						End If
					Else
						Dim InsertfamilySymbolToBePlaced As FamilySymbol = Nothing
						currentDoc.LoadFamilySymbol(tempFamily.FamilyPathName, typeName, Me, InsertfamilySymbolToBePlaced)

						If InsertfamilySymbolToBePlaced IsNot Nothing Then
							WriteActivity(tempFamily, True)
						End If
					End If

					' After the commit the family is found again by name and its symbols are
					' matched to typeName ignoring case. If none matches, the first symbol of the
					' family is used.
					Tx.Commit()
					Dim collector1 As FilteredElementCollector = New FilteredElementCollector(currentDoc)
					collector1.OfClass(GetType(Family))
					Dim foundFamID As ElementId = Nothing
					For Each x As Family In collector1
						If x.Name.ToLower.TrimEnd = tempFamily.FamilyName.ToLower.TrimEnd Then
							foundFamID = x.Id
							Exit For
						End If
					Next
					Dim myfilter As Autodesk.Revit.DB.ElementFilter = New Autodesk.Revit.DB.FamilySymbolFilter(foundFamID)
					Dim Collector2 As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(currentDoc)
					Collector2.WherePasses(myfilter)
					For Each z As FamilySymbol In Collector2
						If z.Name.ToLower = typeName.ToLower Then
							fs = z
							Exit For
						End If
					Next

					If fs Is Nothing Then
						For Each z As FamilySymbol In Collector2
							fs = z
							Exit For
						Next
					End If
				End If
			Catch ex As Exception
				' A failure rolls back an open Tx and is logged; execution still reaches endLine
				' with whatever fs holds.
				If Tx.GetStatus() = TransactionStatus.Started Then Tx.RollBack()
				SharedCode.Logger("1" & ex.Message.ToString & vbCrLf & ex.StackTrace.ToString & vbCrLf & " load Revit family" & vbCrLf & "Family Path Name -> " & tempFamily.FamilyPathName & vbCrLf & "Family Type Name -> " & typeName, True, True)
			End Try

endLine:
			Dim newEles As List(Of Element) = Nothing

			' Title blocks and profiles are not placed here; the user is only told whether the
			' type was already present or has just been loaded.
			If fs.Category.Name = "Title Blocks" Or fs.Category.Name = "Profiles" Then
				If isFamLoaded = True And isFamTypeLoaded = True Then
					MsgBox(fs.Name & " has been already Loaded")
				Else
					MsgBox(fs.Name & " has been loaded into Project")
				End If

			Else
				' Without Ctrl, each selected FamilyInstance gets fs as its type in one
				' transaction and the selection is cleared. If the assignment fails, nothing is
				' selected, or Ctrl is held, fs goes to sharedVars.fs with famDropped2014 set
				' instead.
				Dim ele As New ElementSet
				For Each id2 As ElementId In sharedVars.shareduiApp.ActiveUIDocument.Selection.GetElementIds
					ele.Insert(currentDoc.GetElement(id2))
				Next

				If ele IsNot Nothing Then
					If ctrlKeyPressed = False Then
						Dim newFamily As Family = Nothing
						If ele.Size > 0 Then
							Tx.Start()
							Try
								For Each el As Element In ele
									If TypeOf (el) Is FamilyInstance Then
										Dim tmpFam As FamilyInstance = TryCast(el, FamilyInstance)
										Try
											tmpFam.Symbol = fs
											sharedVars.shareduiApp.ActiveUIDocument.Selection.GetElementIds().Clear()
											sharedVars.shareduiApp.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId)())
										Catch ex As Exception
											sharedVars.fs = fs
											sharedVars.shareduiApp.ActiveUIDocument.Selection.GetElementIds().Clear()
											sharedVars.shareduiApp.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId)())
											sharedVars.famDropped2014 = True
										End Try
									End If
								Next
								Tx.Commit()
							Catch ex As Exception
								sharedVars.fs = fs
								sharedVars.shareduiApp.ActiveUIDocument.Selection.GetElementIds().Clear()
								sharedVars.shareduiApp.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId)())
								sharedVars.famDropped2014 = True
								' Committing even after a failure keeps type changes already made
								' to earlier instances.
								Tx.Commit()
							End Try

						Else
							sharedVars.fs = fs
							sharedVars.shareduiApp.ActiveUIDocument.Selection.GetElementIds().Clear()
							sharedVars.shareduiApp.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId)())
							sharedVars.famDropped2014 = True
						End If
					Else
						sharedVars.fs = fs
						sharedVars.famDropped2014 = True
					End If
				Else
					sharedVars.fs = fs
					sharedVars.famDropped2014 = True
				End If
			End If
		Catch ex As Exception
			' The first unhandled failure reruns the whole method once; a second one is only
			' logged.
			If tryAgain = 0 Then
				tryAgain += 1
				LoadRevitFamily()
			Else
				SharedCode.Logger("2" & ex.Message.ToString & vbCrLf & ex.StackTrace.ToString & vbCrLf & " load Revit family", True, True)
			End If
		End Try
	End Sub

	''' <summary>
	''' Returns the family's symbol named typeName, comparing family names ignoring case and
	''' trailing spaces, or Nothing when none is found. When the catalog file is missing, the
	''' family's first symbol is returned whatever typeName is. On an exception a message is shown
	''' and the function returns Nothing.
	''' </summary>
	Private Function isFamilyLoaded(tempFamily As cl_Family, typeName As String)
		Try
			Dim isFamLoaded As Boolean = False
			Dim isFamTypeLoaded As Boolean = False
			Dim fs As FamilySymbol = Nothing
			Dim Tx As Transaction = New Transaction(currentDoc, "Test")
			Dim collector1 As FilteredElementCollector = New FilteredElementCollector(currentDoc)
			collector1.OfClass(GetType(Family))
			For Each f As Family In collector1
				Dim n As String = f.Name
				If n.ToLower.TrimEnd = tempFamily.FamilyName.ToLower.TrimEnd Then
					isFamLoaded = True

					If File.Exists(tempFamily.FamilyCatalogPathName) = False Then
						For Each ID As ElementId In f.GetFamilySymbolIds
							Dim fsx As FamilySymbol = TryCast(currentDoc.GetElement(ID), FamilySymbol)
							fs = fsx
							Exit For
						Next
						Exit For
					End If

					For Each ID As ElementId In f.GetFamilySymbolIds
						Dim fsx As FamilySymbol = TryCast(currentDoc.GetElement(ID), FamilySymbol)
						If fsx.Name = typeName Then
							isFamTypeLoaded = True
							fs = fsx
							Exit For
						End If
					Next
					Exit For
				End If
			Next
			Return fs
		Catch ex As Exception
			MsgBox(ex.Message.ToString & "Is Family Loaded")
		End Try
	End Function

	' Some convenience functions to retrieve elements from a given document.

	Private Function GetElements(ByVal doc As Document) As FilteredElementCollector
		' Collects every non-type element of the document.
		Dim collector_actual As FilteredElementCollector = New FilteredElementCollector(doc)
		Return collector_actual.WhereElementIsNotElementType()
	End Function

	Private Function GetElementCount(ByVal doc As Document) As Integer
		Return GetElements(doc).ToElements().Count
	End Function

	''' <summary>
	''' Returns the elements that come after the first n in collector order, e.g. n = 3 over 5
	''' elements gives the 4th and 5th. This lets a count taken earlier with GetElementCount
	''' separate elements added since then.
	''' </summary>
	Private Function GetElementsAfter(ByVal n As Integer, ByVal doc As Document) As List(Of Element)
		Try
			Dim elements As List(Of Element) = New List(Of Element)()
			Dim collector_elements_after As FilteredElementCollector = GetElements(doc)

			' Skip elements 0..n-1 and copy the rest to the 
			' elements list:

			Dim i As Integer = 0
			For Each [element] As Element In collector_elements_after
				i += 1
				' i is raised before the test, so elements 1 to n are skipped.
				If n < i Then elements.Add([element])
			Next

			Return elements
		Catch ex As Exception
			MsgBox(ex.Message.ToString() & "Get ElementsAfter")
		End Try
	End Function

	''' <summary>
	''' Returns the loaded family only when it holds more than one type, e.g. 3 symbols returns the
	''' family and 1 returns Nothing. LoadRevitFamily opens its type-selection form only in the
	''' first case.
	''' </summary>
	Private Function countFamilyTypes(tempFamily As cl_Family, ByVal familyName As String)
		Try
			Dim i As Integer = 0
			Dim fsf As FamilySymbol = isFamilyLoaded(tempFamily, familyName)

			Dim fam As Family = Nothing
			If fsf IsNot Nothing Then
				fam = fsf.Family
				For Each ID As ElementId In fam.GetFamilySymbolIds
					i = i + 1
				Next
			End If
			If i > 1 Then
				Return fam
			Else
				Return Nothing
			End If
		Catch ex As Exception
			MsgBox(ex.Message.ToString() & "Count FamTypes")
		End Try
	End Function
	''' <summary>
	''' EnumWindows callback: returning True continues the enumeration. Only a top-level window
	''' titled exactly "Duplicate Types" has its child windows searched, and then the enumeration
	''' stops.
	''' </summary>
	Public Function EnumWindowsProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean
		Dim className As New System.Text.StringBuilder(256)
		Dim ret As Integer = User32.GetWindowText(hwnd, className, className.Capacity)
		Dim wndText As String = className.ToString()
		If wndText.Length = 0 Then
			Return True
		End If

		Select Case wndText
			Case "Duplicate Types"
				Exit Select
			Case Else
				Return True
		End Select
		Dim _lParam As Integer = 0
		User32.EnumChildWindows(hwnd, New User32.EnumWindowsProc(AddressOf EnumChildProc), _lParam)
		Return False
	End Function

	''' <summary>
	''' Finds the child window whose text is "OK" and clicks it by sending a pressed state plus
	''' left-button down and up. It then stops the timer and returns False to end the child
	''' enumeration.
	''' </summary>
	Public Function EnumChildProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean
		Dim className As New System.Text.StringBuilder(256)
		Dim ret As Integer = User32.GetWindowText(hwnd, className, className.Capacity)
		Dim wndText As String = className.ToString()
		If wndText.Length = 0 Then
			Return True
		End If

		Select Case wndText
			Case "OK"
				Exit Select
			Case Else
				Return True
		End Select

		User32.SendMessage(hwnd, User32.BM_SETSTATE, 1, 0)
		User32.SendMessage(hwnd, User32.WM_LBUTTONDOWN, 0, 0)
		User32.SendMessage(hwnd, User32.WM_LBUTTONUP, 0, 0)
		User32.SendMessage(hwnd, User32.BM_SETSTATE, 1, 0)

		timer1.Stop()
		timer1 = Nothing

		Return False
	End Function

	Public Sub timer1_Tick(ByVal sender As Object, ByVal e As EventArgs)
		Try

			' Each tick scans all top-level windows until 300 ticks have passed, after which the
			' timer is stopped.
			If timer_attempts < 300 Then
				User32.EnumWindows(AddressOf EnumWindowsProc, 0)
			Else
				timer1.Stop()
			End If
			timer_attempts += 1
			System.Diagnostics.Debug.Print(timer_attempts.ToString())
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Copies the view with id viewID from the project file projectName into doc. Callers pass
	''' drafting views and schedules.
	''' </summary>
	Private Sub insertViews(viewName As String, projectName As String, viewID As String, viewType As String, doc As Document)

		Try

			Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(View))
			Dim ItemsToDelete As IEnumerable(Of Element) = collector.Select(Function(vp) DirectCast(vp, View)).Where(Function(vp) vp.Name = viewName).Select(Function(vp) vp)

			Dim t As Transaction = New Transaction(doc, "Import View")
			' Existing views with the requested name get "-bak" appended, each in its own
			' transaction, so the copied view can keep the name.
			If ItemsToDelete.Count > 0 Then
				For Each vd In ItemsToDelete
					Dim tmpView As View = TryCast(doc.GetElement(vd.Id), View)
					t.Start()
					tmpView.Name &= "-bak"
					t.Commit()
				Next
			End If

			' Get the template file to import from.
			Dim wasCopied As Boolean = False

			tempalteDOc = doc.Application.OpenDocumentFile(projectName)

			Dim eids As ElementId = New ElementId(Convert.ToInt32(viewID))
			Dim elementTemplateView As Autodesk.Revit.DB.View = Nothing

			Dim elementsIdsToCopy As ICollection(Of ElementId) = New List(Of ElementId)
			' For any type other than "DrawingSheet" the source view is read first, since its name
			' and id are needed after the copy.
			If viewType = "DrawingSheet" Then
			Else
				elementTemplateView = TryCast(tempalteDOc.GetElement(eids), Autodesk.Revit.DB.View)

			End If


			elementsIdsToCopy.Add(eids)


			' Copy the template view into the current document
			Dim cpOptions As CopyPasteOptions = New CopyPasteOptions()
			cpOptions.SetDuplicateTypeNamesHandler(New copypasteHandler())

			t.Start()

			ElementTransformUtils.CopyElements(tempalteDOc, elementsIdsToCopy, doc, Nothing, cpOptions)
			t.Commit()

			Dim viewDelete As Autodesk.Revit.DB.View = Nothing

			Dim collectView As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.View))
			For Each v_x As Autodesk.Revit.DB.View In collectView
				' The pasted view is found in doc by the source view's name.
				If v_x.Name = elementTemplateView.Name Then
					viewDelete = v_x
					Exit For
				End If
			Next


			Dim copyCollector As FilteredElementCollector = New FilteredElementCollector(tempalteDOc, elementTemplateView.Id)
			If viewType <> "Schedule" Then
				t.Start()
				' For views other than schedules, the elements owned by the source view are copied
				' view-to-view into the pasted view.
				ElementTransformUtils.CopyElements(elementTemplateView, copyCollector.ToElementIds(), viewDelete, Nothing, cpOptions)
				t.Commit()

				t.Start()
				' The pasted view is given a "-tmp" suffix in its own transaction before it is
				' renamed.
				viewDelete.Name &= "-tmp"
				t.Commit()
				Dim newtempcollectView As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.View))
				' The copied view is given the original name back.
				Dim newviewDelete As Autodesk.Revit.DB.View = viewDelete

				'rename view
				t.Start()
				newviewDelete.Name = elementTemplateView.Name
				t.Commit()
			End If


			tempalteDOc.Close(False)
			tempalteDOc = Nothing
			MsgBox("Your selected View " & viewName & " has been imported sucessfully.")

			' The pasted view is deleted only when its name still ends in "-tmp" at this point.
			If viewType <> "Schedule" AndAlso viewDelete.Name.EndsWith("-tmp") Then
				t.Start()
				doc.Delete(viewDelete.Id)
				t.Commit()
			End If

		Catch ex As Exception
			' On failure the source project is closed without saving if still open, then the
			' message and stack trace are shown.
			If tempalteDOc IsNot Nothing Then
				tempalteDOc.Close(False)
				tempalteDOc = Nothing
			End If
			MsgBox(ex.Message.ToString)
			MsgBox(ex.StackTrace.ToString)
		End Try

	End Sub

	''' <summary>
	''' Closes without saving each open document whose path is listed in tempDocs; any error ends
	''' the cleanup without a message.
	''' </summary>
	Private Sub cleanupTemplateDocs()
		Try
			For Each nDoc As String In tempDocs
				For Each x As Document In currentDoc.Application.Documents
					If x.PathName = nDoc Then
						x.Close(False)
						Exit For
					End If
				Next

			Next
		Catch ex As Exception
		End Try
	End Sub
End Class
