Imports Neurotec.Samples

''' <summary>
''' The start's scenarios and the wizard's page-list rules.
''' </summary>
Public Class WizardTests
	Implements IDisposable

	''' <summary>
	''' Each answer is No, so the close and cancel questions keep the wizard open until a test
	''' installs a handler that answers Yes.
	''' </summary>
	Private ReadOnly _messages As List(Of String) = CaptureMessages(DialogResult.No)

	Public Sub Dispose() Implements IDisposable.Dispose
		' Dispose removes the message handler and clears WizardData, so no captured state carries
		' over to the next test.
		Utilities.MessageHandler = Nothing
		WizardData.ClearData()
	End Sub

	<Theory()> _
	<InlineData(WizardScenario.Enroll, "Enrollment: ", "SelectModalityPage,SummaryPage,EnrollmentResultsPage")> _
	<InlineData(WizardScenario.Identify, "Matching: ", "SelectModalityPage,SummaryPage,MatchingProgressPage,ResultsPage")> _
	<InlineData(WizardScenario.Verify, "Verification: ", "SelectModalityPage,SummaryPage,ResultsPage")> _
	Public Sub EachScenarioOpensOnTheModalityPageWithoutLicences(ByVal scenario As WizardScenario, ByVal prefix As String, ByVal pages As String)
		' The scenario's pages are compared by type name, in order, against the row given to the
		' theory.
		Using wizard As WizardForm = MainForm.CreateWizard(scenario)
			Dim names As New List(Of String)()
			For i As Integer = 0 To wizard.PageCount - 1
				names.Add(wizard.GetPage(i).GetType().Name)
			Next
			Assert.Equal(pages, String.Join(",", names))

			wizard.ShowPage(0, False)
			Dim page As SelectModalityPage = CType(wizard.GetCurrentPage(), SelectModalityPage)
			Assert.StartsWith(prefix, wizard.Text)
			' No licences are present, so all five modality boxes must be disabled and must say so
			' in their text.
			For Each box As String In New String() {"chbFingerprints", "chbFaces", "chbIrises", "chbPalms", "chbVoice"}
				Dim checkBox As CheckBox = GetField(Of CheckBox)(page, box)
				Assert.False(checkBox.Enabled)
				Assert.EndsWith("(No license present)", checkBox.Text)
			Next
		End Using
	End Sub

	<Fact()> _
	Public Sub SwitchingTheTemplateSourceKeepsUnlicensedModalitiesDisabled()
		Using wizard As WizardForm = MainForm.CreateWizard(WizardScenario.Enroll)
			wizard.ShowPage(0, False)
			Dim page As SelectModalityPage = CType(wizard.GetCurrentPage(), SelectModalityPage)
			' Switching to rBtnLoad and back to rBtnEnrollNew runs both branches. Neither may
			' enable an unlicensed box.
			GetField(Of RadioButton)(page, "rBtnLoad").Checked = True
			GetField(Of RadioButton)(page, "rBtnEnrollNew").Checked = True
			For Each box As String In New String() {"chbFingerprints", "chbFaces", "chbIrises", "chbPalms", "chbVoice"}
				Assert.False(GetField(Of CheckBox)(page, box).Enabled)
			Next
		End Using
	End Sub

	<Fact()> _
	Public Sub PageInsertedAtTheShownOneKeepsItShown()
		Using wizard As WizardForm = MainForm.CreateWizard(WizardScenario.Identify)
			wizard.ShowPage(0, False)
			Dim shown As WizardPage = wizard.GetCurrentPage()
			' Inserting at index 0 moves the shown page to index 1, so CurrentPageNumber must
			' follow it from 0 to 1.
			wizard.InsertPage(0, New Matching.MatchingProgressPage())
			Assert.Same(shown, wizard.GetCurrentPage())
			Assert.Equal(1, wizard.CurrentPageNumber)
		End Using
	End Sub

	<Fact()> _
	Public Sub NextWithoutAModalityIsRefused()
		Using wizard As WizardForm = MainForm.CreateWizard(WizardScenario.Enroll)
			wizard.ShowPage(0, False)
			wizard.Show()
			Click(GetField(Of Button)(wizard, "btnNext"))
			Assert.Contains("Please select at least one biometrics type", _messages)
			' Next is refused: the message is shown and the wizard stays on page 0.
			Assert.Equal(0, wizard.CurrentPageNumber)
			' Yes is set before Using disposes the wizard, so any exit question asked then does
			' not get No.
			Utilities.MessageHandler = Function(text, caption, buttons) DialogResult.Yes
		End Using
	End Sub

	<Fact()> _
	Public Sub ClosingAsksAndStaysOnNo()
		Using wizard As WizardForm = MainForm.CreateWizard(WizardScenario.Identify)
			wizard.ShowPage(0, False)
			wizard.Show()
			' The first Close is answered No and the wizard stays visible. After the handler
			' changes to Yes, the second Close hides it.
			wizard.Close()
			Assert.Contains("Exit wizard?", _messages)
			Assert.True(wizard.Visible)
			Utilities.MessageHandler = Function(text, caption, buttons) DialogResult.Yes
			wizard.Close()
			Assert.False(wizard.Visible)
		End Using
	End Sub

	<Fact()> _
	Public Sub CancelAsksOnceAndAddThenCancelReturnsToTheSummary()
		Dim earlier As Fingers.FingerRecord = LocalDatabaseTests.NewFinger(1)
		Dim pages As New List(Of Integer)()
		Dim fingers As New List(Of Integer)()
		Using wizard As WizardForm = MainForm.CreateWizard(WizardScenario.Enroll)
			Dim cancel As Button = GetField(Of Button)(wizard, "btnCancel")
			' The Tick handler runs while wizard.Start is under way. It stops the timer first, so
			' its steps run only once.
			Dim timer As New Timer() With {.Interval = 100}
			AddHandler timer.Tick, Sub()
									   timer.Stop()
									   Click(cancel)
									   pages.Add(wizard.CurrentPageNumber)
									   WizardData.NewFingers.Add(earlier)
									   wizard.ShowPage(1, False)
									   Click(GetField(Of Button)(wizard.GetCurrentPage(), "btnAdd"))
									   WizardData.NewFingers.Add(LocalDatabaseTests.NewFinger(2))
									   ' The new handler still records into _messages, so every
									   ' exit question is counted, but it answers Yes.
									   Utilities.MessageHandler = Function(text, caption, buttons)
																	  _messages.Add(text)
																	  Return DialogResult.Yes
																  End Function
									   Click(cancel)
									   pages.Add(wizard.CurrentPageNumber)
									   fingers.Add(WizardData.Fingers.Count)
									   fingers.Add(WizardData.NewFingers.Count)
									   If wizard.Visible Then Click(cancel)
								   End Sub
			timer.Start()
			wizard.Start()
			timer.Dispose()
		End Using
		' Three questions are expected: the first Cancel answered No, the Cancel after Add, and
		' the final Cancel while the wizard is still visible.
		Assert.Equal(New String() {"Exit wizard?", "Exit wizard?", "Exit wizard?"}, _messages.ToArray())
		Assert.Equal(New Integer() {0, 1}, pages.ToArray())
		' After the second Cancel, the page is 1, Fingers holds one finger and NewFingers is
		' empty.
		Assert.Equal(New Integer() {1, 0}, fingers.ToArray())
	End Sub

	<Fact()> _
	Public Sub PageListRules()
		Using wizard As WizardForm = MainForm.CreateWizard(WizardScenario.Verify)
			Assert.Throws(Of InvalidOperationException)(Sub() wizard.ShowPrev())
			' Page 2 is the last page in Verify, and there Cancel reads Close. Removing the shown
			' page is refused.
			wizard.ShowPage(2, False)
			Assert.Equal("Close", GetField(Of Button)(wizard, "btnCancel").Text)
			Assert.Throws(Of InvalidOperationException)(Sub() wizard.RemovePage(2))
			' Inserting after SelectModalityPage moves ResultsPage from index 2 to 3. Removing the
			' page by name moves it back to 2.
			Assert.True(wizard.InsertAfterPage("SelectModalityPage", New Matching.MatchingProgressPage()))
			Assert.Equal(3, wizard.CurrentPageNumber)
			wizard.RemovePage("MatchingProgressPage")
			Assert.Equal(2, wizard.CurrentPageNumber)
			' An unknown page name gives False rather than an exception. ShowNext on the last page
			' throws.
			Assert.False(wizard.InsertAfterPage("NoSuchPage", New ResultsPage()))
			Assert.Throws(Of InvalidOperationException)(Sub() wizard.ShowNext())
		End Using
	End Sub

	<Fact()> _
	Public Sub LogoDoubleClickOpensTheAboutBox()
		Using wizard As WizardForm = MainForm.CreateWizard(WizardScenario.Enroll)
			wizard.ShowPage(0, False)
			wizard.Show()
			Dim seen As String = Nothing
			' Every 200 ms the timer closes any modal form other than the wizard and records its
			' title. The list is copied first, because closing a form changes
			' Application.OpenForms during the loop.
			Dim timer As New Timer() With {.Interval = 200}
			AddHandler timer.Tick, Sub()
									   For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
										   If form IsNot wizard AndAlso form.Modal Then
											   seen = form.Text
											   form.Close()
										   End If
									   Next
								   End Sub
			timer.Start()
			' CallMethod raises the protected OnDoubleClick, just as Click raises OnClick.
			CallMethod(GetField(Of PictureBox)(wizard, "pbLogo"), "OnDoubleClick", EventArgs.Empty)
			timer.Stop()
			Assert.NotNull(seen)
			Utilities.MessageHandler = Function(text, caption, buttons) DialogResult.Yes
		End Using
	End Sub
End Class
