' Lets the user review the biometric records collected by the wizard, then edit, remove, export or
' add to them before matching or enrollment continues. OnTemplateItemsAdd fills one ListView from
' the WizardData finger, palm, face, iris and voice lists, and stores each record in its item's
' Tag. Selection, removal, editing and saving all read the record back from that Tag. PageOpened
' hooks the wizard's Next and Settings events and PageClosed unhooks them, so wizard_ClickNext
' runs only while this page is shown. wizard_ClickNext validates the input and writes the template
' id, the built template and the duplicate-check flag back into WizardData.
Imports System.IO
Imports Neurotec.Gui
Imports Neurotec.Plugins
Imports Neurotec.Samples.FingerPlugin
Imports Neurotec.Samples.Fingers
Imports Neurotec.Samples.Palms
Imports Neurotec.Samples.Faces
Imports Neurotec.Samples.Irises
Imports Neurotec.Samples.Voices
Imports Neurotec.Samples.Matching
Imports Neurotec.Biometrics
Imports Neurotec.Biometrics.Gui
Imports Neurotec.Images
Imports Neurotec.Licensing
Imports Neurotec.Samples.LatentFingerprints
Imports Neurotec.Samples.Common

Public Partial Class SummaryPage
    Inherits WizardPage
#Region "Private fields"
    ''' <summary>
    ''' The item, record and view for the current selection. listView_SelectedIndexChanged sets
    ''' them, and the remove, edit, save-image and zoom handlers read them.
    ''' </summary>
    Private _selected As ListViewItem
    Private _selectedRecord As AbstractBiometricRecord
    Private _selectedView As Object
    ''' <summary>
    ''' One group per modality. ClickNext counts the items in each group to decide whether palms are
    ''' being combined with other modalities.
    ''' </summary>
    Private ReadOnly _fingersGroup As ListViewGroup
    Private ReadOnly _palmsGroup As ListViewGroup
    Private ReadOnly _facesGroup As ListViewGroup
    Private ReadOnly _irisesGroup As ListViewGroup
    Private ReadOnly _voicesGroup As ListViewGroup
#End Region

#Region "constructors"
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' The page keeps its own wizard reference, and every page-navigation call and event hook
        ' below goes through it.
        _wizard = New WizardForm()

        'fingers group
        _fingersGroup = New ListViewGroup("Fingers", "Fingers")
        ' Groups are added in this order, so the list shows fingers, palms, faces, irises and then
        ' voices.
        listView.Groups.Add(_fingersGroup)

        'palms group
        _palmsGroup = New ListViewGroup("Palms", "Palms")
        listView.Groups.Add(_palmsGroup)

        'faces group
        _facesGroup = New ListViewGroup("Faces", "Faces")
        listView.Groups.Add(_facesGroup)

        'irises group
        _irisesGroup = New ListViewGroup("Irises", "Irises")
        listView.Groups.Add(_irisesGroup)

        'voices group
        _voicesGroup = New ListViewGroup("Voices", "Voices")
        listView.Groups.Add(_voicesGroup)

        ' The checkbox is disabled only when the local database is in use and none of the five
        ' matching components is activated; otherwise it stays enabled. For example, if only face
        ' matching is activated, the checkbox is still enabled.
        If Not NLicense.IsComponentActivated("Biometrics.FingerMatching") AndAlso Not NLicense.IsComponentActivated("Biometrics.FaceMatching") AndAlso Not NLicense.IsComponentActivated("Biometrics.IrisMatching") AndAlso Not NLicense.IsComponentActivated("Biometrics.PalmMatching") AndAlso Not NLicense.IsComponentActivated("Biometrics.VoiceMatching") AndAlso WizardData.UseLocalDb Then
            chbCheckForDuplicates.Enabled = False
        Else
            chbCheckForDuplicates.Enabled = True
        End If

        'Save image filter
        saveImageDialog.Filter = NImages.GetSaveFileFilterString()

    End Sub
#End Region


    ' finger template id changed
    Private Sub tbTemplateId_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbTemplateId.TextChanged
        ' Clears the red warning background that wizard_ClickNext sets when the id is empty.
        tbTemplateId.BackColor = SystemColors.Window
    End Sub

    Private Sub wizard_ClickSettings(ByVal sender As Object, ByVal e As EventArgs)
        ' Opens the settings form on its Matching group; it is reachable only while PageOpened has
        ' hooked this handler.
        SettingsForm.ShowSettingsForm(Me, SettingsForm.SettingsGroup.Matching, "")
    End Sub

    ' save template to file button click event handler
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Nothing is saved while the list is empty.
        If listView.Items.Count = 0 Then
            Return
        End If

        If saveFileDialog.ShowDialog() <> DialogResult.OK Then
            Return
        End If

        Try
            ' The saved template is built from all the records in WizardData, not only from the
            ' selected item.
            Dim template As NTemplate = WizardData.GetTemplateFromRecords()
            File.WriteAllBytes(saveFileDialog.FileName, template.Save().ToByteArray())

        Catch ex As Exception
            ' Errors from building or writing the template are shown to the user and not rethrown.
            Utilities.ShowError(ex)
        End Try
    End Sub

    ' fill list view with items from template
    Private Sub OnTemplateItemsAdd()

        ' Redraw is suspended while the list is rebuilt, and the Finally block resumes it even if
        ' a record fails to add.
        listView.BeginUpdate()
        listView.Items.Clear()
        Try
            For Each fingerRecord As FingerRecord In WizardData.Fingers
                ' The second argument is an image-list index: 0 for fingers and palms, 1 for
                ' faces, 2 for irises and 3 for voices. The Tag keeps the record so that other
                ' handlers can recover it.
                Dim lvi As ListViewItem = listView.Items.Add(New ListViewItem(fingerRecord.ToString(), 0, _fingersGroup))
                lvi.Tag = fingerRecord
            Next
            For Each palmRecord As PalmRecord In WizardData.Palms
                Dim lvi As ListViewItem = listView.Items.Add(New ListViewItem(palmRecord.ToString(), 0, _palmsGroup))
                lvi.Tag = palmRecord
            Next
            For Each faceRecord As FaceRecord In WizardData.Faces
                Dim lvi As ListViewItem = listView.Items.Add(New ListViewItem(faceRecord.ToString(), 1, _facesGroup))
                lvi.Tag = faceRecord
            Next
            For Each irisRecord As IrisRecord In WizardData.Irises
                Dim lvi As ListViewItem = listView.Items.Add(New ListViewItem(irisRecord.ToString(), 2, _irisesGroup))
                lvi.Tag = irisRecord
            Next
            For Each voiceRecord As VoiceRecord In WizardData.Voices
                Dim lvi As ListViewItem = listView.Items.Add(New ListViewItem(voiceRecord.ToString(), 3, _voicesGroup))
                lvi.Tag = voiceRecord
            Next
        Finally
            listView.EndUpdate()
        End Try

    End Sub

    ' remove selected item from template
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        'remove item from listview
        If (Not Utilities.ShowQuestion("Remove item?")) Then
            Return
        End If
        ' Picks which item to select after removal. Removing index 0 leaves the old second item at
        ' index 0, so 0 is kept when more items remain and -1 when the list becomes empty. For
        ' example, with three items, removing index 2 selects index 1.
        Dim index As Integer = _selected.Index
        Dim newIndex As Integer
        If index = 0 Then
            newIndex = CType(IIf(listView.Items.Count > 1, 0, -1), Integer)
        Else
            newIndex = index - 1
        End If
        Dim biometricRecord = TryCast(listView.Items(index).Tag, AbstractBiometricRecord)
        ' Palms are tested before fingers, and each record is removed from only one WizardData
        ' list, the first type that matches.
        If TypeOf biometricRecord Is Neurotec.Samples.Palms.PalmRecord Then
            WizardData.Palms.Remove(TryCast(biometricRecord, PalmRecord))
        ElseIf TypeOf biometricRecord Is Neurotec.Samples.Fingers.FingerRecord Then
            WizardData.Fingers.Remove(TryCast(biometricRecord, FingerRecord))
        ElseIf TypeOf biometricRecord Is Neurotec.Samples.Irises.IrisRecord Then
            WizardData.Irises.Remove(TryCast(biometricRecord, IrisRecord))
        ElseIf TypeOf biometricRecord Is Neurotec.Samples.Faces.FaceRecord Then
            WizardData.Faces.Remove(TryCast(biometricRecord, FaceRecord))
        ElseIf TypeOf biometricRecord Is Neurotec.Samples.Voices.VoiceRecord Then
            WizardData.Voices.Remove(TryCast(biometricRecord, VoiceRecord))
        End If
        ' The ListView item is removed after the WizardData list is updated, so the view and the
        ' data stay in step.
        listView.Items.RemoveAt(index)

        If newIndex <> -1 Then
            listView.Items(newIndex).Selected = True
        Else
            ' When nothing is left to select, the panel is cleared directly so the removed
            ' record's view does not remain.
            panelNView.Controls.Clear()
        End If

    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ' Stores this page's name in WizardData before going back to the first page.
        WizardData.CancelButtonWizardPage = Me.Name
        Dim currIndex As Integer = 1
        ' Repeatedly removes the page at position 1 while the current page number is above 1, and
        ' then shows page 0.
        While (currIndex < _wizard.CurrentPageNumber)
            _wizard.RemovePage(1)
        End While
        _wizard.ShowPage(0, False)
    End Sub

    Private Sub SummaryPage_PageClosed(ByVal page As WizardPage) Handles MyBase.PageClosed
        ' Removing the handlers here matters because PageOpened adds them again on every opening;
        ' without this step, one click would run the handler several times.
        RemoveHandler _wizard.ClickNext, New WizardForm.WizardButtonClickEvent(AddressOf wizard_ClickNext)
        RemoveHandler _wizard.ClickSettings, New EventHandler(AddressOf wizard_ClickSettings)
    End Sub

    Private Sub SummaryPage_PageOpened(ByVal page As WizardPage, ByVal canceled As Boolean) Handles MyBase.PageOpened
        If canceled Then
            ' A cancelled return throws away the newly captured templates, and a normal return
            ' merges them into the kept ones before the list is rebuilt.
            WizardData.ClearNewTemplates()
        Else
            WizardData.MoveNewTemplatesToTemplates()
        End If

        OnTemplateItemsAdd()

        ' The database browser applies only to Verify, and a template id is entered in every
        ' scenario except Identify.
        btnShowDatabase.Enabled = WizardData.Scenario = WizardScenario.Verify
        tbTemplateId.Enabled = WizardData.Scenario <> WizardScenario.Identify

        WizardData.CancelButtonWizardPage = ""

        ' show wizard cancel and next button
        AddHandler _wizard.ClickNext, New WizardForm.WizardButtonClickEvent(AddressOf wizard_ClickNext)
        AddHandler _wizard.ClickSettings, New EventHandler(AddressOf wizard_ClickSettings)
        _wizard.ButtonCancelEnabled = True
        _wizard.ButtonNextEnabled = True
        _wizard.ButtonPreviousEnabled = False
        _wizard.ButtonSettingsEnabled = True

        ' check duplicates checkbox
        chbCheckForDuplicates.Checked = WizardData.CheckForDuplicatesBeforeEnrollment
        ' Calling the handler directly makes sure the MatchingProgressPage insertion matches the
        ' Checked value, because assigning Checked above raises CheckedChanged only when the value
        ' actually changes.
        If WizardData.Scenario = WizardScenario.Enroll AndAlso chbCheckForDuplicates.Enabled Then
            chbCheckForDuplicates.Visible = True
            chbCheckForDuplicates_CheckedChanged(chbCheckForDuplicates, Nothing)
        Else
            chbCheckForDuplicates.Visible = False
        End If

        'reset previous tasks and results so we can continue
        WizardData.ClusterTask = Nothing
        WizardData.LocalMatchingResults = Nothing
    End Sub

    ' open fingerprint editor for selected fingerprint
    Private Sub btnFingerEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFingerEditor.Click
        ' Only items from the finger or palm groups can be edited; any other selection stops here
        ' with a message.
        If _selected.Group IsNot _palmsGroup AndAlso _selected.Group IsNot _fingersGroup Then
            Utilities.ShowInformation("Please select fingerprint or palmprint")
            Return
        End If

        Dim fingerRecord As FingerRecord = CType(_selectedRecord, FingerRecord)

        Dim editor As New LatentFingerprints.LatentFingerprintEditorForm()
        editor.FingerprintImage = fingerRecord.OriginalImage
        ' The editor is given the result of Clone() instead of the record's own template object,
        ' and the record is replaced only when the dialog returns OK.
        editor.Template = DirectCast(fingerRecord.Template.Clone(), NFRecord)
        editor.FingerprintPosition = fingerRecord.Template.Position
        editor.ImpressionType = fingerRecord.Template.ImpressionType
        editor.IsPalm = fingerRecord.IsPalm
        If editor.ShowDialog() = DialogResult.OK Then
            If fingerRecord.IsPalm Then
                ' The new record goes into the same slot of the palm or finger list that the old
                ' one held, so record order is kept. Both image arguments take the editor's image.
                Dim index As Integer = WizardData.Palms.IndexOf(TryCast(_selectedRecord, PalmRecord))
                _selectedRecord = New PalmRecord(editor.Template, editor.FingerprintImage, editor.FingerprintImage)
                WizardData.Palms(index) = TryCast(_selectedRecord, PalmRecord)
            Else
                Dim index As Integer = WizardData.Fingers.IndexOf(TryCast(_selectedRecord, FingerRecord))
                _selectedRecord = New FingerRecord(editor.Template, editor.FingerprintImage, editor.FingerprintImage)
                WizardData.Fingers(index) = TryCast(_selectedRecord, FingerRecord)
            End If

            ' update list view
            _selected.Tag = _selectedRecord
            ' update image
            ViewRecord(_selectedRecord)
        End If
    End Sub

    ''' <summary>
    ''' Setting cancel to True keeps the wizard on this page. The checks run in order, the template
    ''' id first, then an empty list, then mixing palms with other modalities, and the first one
    ''' that fails returns.
    ''' </summary>
    Private Sub wizard_ClickNext(ByVal sender As Object, ByVal e As EventArgs, ByRef cancel As Boolean)
        cancel = False

        'check template id for verification and enrollment
        If WizardData.Scenario = WizardScenario.Enroll OrElse WizardData.Scenario = WizardScenario.Verify Then
            ' In Enroll and Verify an empty id is marked red and focused. tbTemplateId_TextChanged
            ' clears the mark.
            If tbTemplateId.Text = "" Then
                tbTemplateId.BackColor = Color.Red
                tbTemplateId.Focus()
                cancel = True
                Return
            End If
        End If

        ' empty template
        If listView.Items.Count = 0 Then
            cancel = True
            Utilities.ShowInformation("Cann't proceed because template is empty")
            Return
        End If

        'check for palm to meet requirement for fusion
        If WizardData.Scenario <> WizardScenario.Enroll Then
            ' Outside Enroll, palms may not be combined with any other modality. For example, one
            ' palm and one face in Identify is blocked, while the same pair in Enroll is allowed.
            If _palmsGroup.Items.Count > 0 AndAlso (_fingersGroup.Items.Count > 0 Or _facesGroup.Items.Count > 0 Or _irisesGroup.Items.Count > 0 Or _voicesGroup.Items.Count > 0) Then
                'fusion is not supported for palm
                cancel = True
                Utilities.ShowError("Matching results fusion of palms and other modalities is not supported. Please remove palm records or other modalities records to proceed")
                Return
            End If
        End If

        ' WizardData is updated only after every check has passed.
        WizardData.TemplateId = tbTemplateId.Text
        WizardData.Template = WizardData.GetTemplateFromRecords()

        'check for duplicates
        WizardData.CheckForDuplicatesBeforeEnrollment = chbCheckForDuplicates.Checked

    End Sub

    ' listview selected index changed event handler
    Private Sub listView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listView.SelectedIndexChanged
        Dim selectedItems As ListView.SelectedListViewItemCollection = listView.SelectedItems
        If selectedItems.Count > 0 Then
            ' Only the first selected item is used.
            _selected = selectedItems(0)
            _selectedRecord = TryCast(_selected.Tag, AbstractBiometricRecord)

            ' if fingerprint add fingerprint editor button option
            If _selected.Group Is _fingersGroup Then
                Dim fingerRecord As FingerRecord = TryCast(_selected.Tag, FingerRecord)
                ' For a finger item, the editor button is enabled only when the record has both an
                ' image and a template.
                If fingerRecord.Image IsNot Nothing AndAlso fingerRecord.Template IsNot Nothing Then
                    btnFingerEditor.Enabled = True
                End If
            Else
                btnFingerEditor.Enabled = False
            End If

            ' A record with no image cannot be exported, so the save-image button follows Image.
            btnSaveImage.Enabled = _selectedRecord.Image IsNot Nothing

            ViewRecord(_selectedRecord)
        Else
            btnSaveImage.Enabled = False
            _selected = Nothing
            _selectedRecord = Nothing
            btnFingerEditor.Enabled = False
        End If

        ' The remove button is enabled only while an item is selected.
        btnRemove.Enabled = _selected IsNot Nothing
    End Sub

    ' show record view in panel
    Private Sub ViewRecord(ByVal record As AbstractBiometricRecord)

        ' The previous view is always cleared, so at most one record view is shown in the panel.
        panelNView.Controls.Clear()

        If record IsNot Nothing Then
            ' The view is kept in _selectedView so that zoomSlider_ZoomValueChanged can change its
            ' zoom later. The slider's current zoom is applied only when the view is an NView.
            _selectedView = record.CreateView(panelNView)
            Dim nView As NView = TryCast(_selectedView, NView)
            If nView IsNot Nothing Then
                nView.Zoom = zoomSlider.ZoomValue
            End If
        Else
            _selectedView = Nothing
        End If
    End Sub

    Private Sub chbCheckForDuplicates_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chbCheckForDuplicates.CheckedChanged
        If chbCheckForDuplicates.Checked Then
            ' The progress page is inserted directly after this page. ContainsPage stops a second
            ' copy from being inserted when the handler runs again.
            Dim index As Integer = PageNumber + 1
            If Not _wizard.ContainsPage("MatchingProgressPage") Then
                _wizard.InsertPage(index, New MatchingProgressPage())
            End If
        Else
            ' Unchecking removes the page only in Enroll.
            If WizardData.Scenario = WizardScenario.Enroll Then
                _wizard.RemovePage("MatchingProgressPage")
            End If
        End If
    End Sub

    Private Sub btnShowDatabase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowDatabase.Click
        Dim databaseForm As New LocalDatabaseBrowserForm()
        ' The id chosen in the browser replaces the text in the template id box when the dialog
        ' returns OK.
        databaseForm.ShowItems(WizardData.LocalDatabase)
        If databaseForm.ShowDialog(Me) = DialogResult.OK Then
            tbTemplateId.Text = databaseForm.GetSelectedDBID()
        End If
    End Sub

    Private Sub zoomSlider_ZoomValueChanged(ByVal sender As Object, ByVal e As ZoomEventArgs) Handles zoomSlider.ZoomValueChanged
        'Set current view property
        Dim nView As NView = TryCast(_selectedView, NView)
        ' Views that are not an NView ignore the zoom.
        If nView IsNot Nothing Then
            nView.Zoom = zoomSlider.ZoomValue
        End If
    End Sub

    Private Sub btnSaveImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveImage.Click
        If _selectedRecord Is Nothing Or _selectedRecord.Image Is Nothing Then
            Return
        End If
        ' The record's ToString text is offered as the default file name.
        saveImageDialog.FileName = _selectedRecord.ToString()
        If saveImageDialog.ShowDialog() = DialogResult.OK Then
            Try
                Dim image As NImage = _selectedRecord.Image
                ' For finger records, the original image is saved in preference to Image when one
                ' exists.
                If TypeOf _selectedRecord Is FingerRecord Then
                    Dim fingerRecord As FingerRecord
                    fingerRecord = TryCast(_selectedRecord, FingerRecord)
                    If fingerRecord.OriginalImage IsNot Nothing Then
                        image = fingerRecord.OriginalImage
                    End If
                End If
                ' Save errors are reported to the user and not rethrown.
                image.Save(saveImageDialog.FileName)
            Catch ex As Exception
                Utilities.ShowError(ex)
            End Try
        End If
    End Sub
End Class
