' Builds a catalogue of built-in activity definitions and filters it by product and license. Each
' definition is a clsActivity with a localized name, recording and collecting flags, a
' student-player visibility and a keyed set of audio sources. Initialize fills Items once, with
' one entry per activity type keyed by the type's string form. GetProductActivities then picks
' entries from Items by product ID, by the license flags on APPMODEL and by connection mode,
' copies them into a fresh list and appends custom activities through AddCustomActivities.
' Initialize must run first: a lookup of a missing key yields Nothing, which the final copy drops,
' and the returned lists share their clsActivity objects with Items.
Imports BrandPridelio

Public Class clsActivities
	''' <summary>
	''' Master table filled by Initialize, with the activity type constant as a string for the key
	''' and the clsActivity as the value. As a non-generic SortedList it orders keys as text, so a
	''' key "10" would sort before "9". Add throws on a key already present, so every type constant
	''' must be distinct and Initialize can run only once per instance.
	''' </summary>
	Friend Items As New SortedList

	'Key = ID, Value = clsActivitiy

	Public Sub New()

	End Sub
	''' <summary>
	''' Each block creates a clsActivity, sets its properties in a With block and adds it to Items
	''' under a.Type.ToString. NameKey is always assigned before Name because the Name line passes
	''' .NameKey to LOCAL.Text. Properties a block leaves out keep whatever clsActivity starts with,
	''' so SourceCombo or CollectStudentTrack can appear in some blocks and not others. Audio source
	''' values are read from AUDIOSOURCES.Items at call time, so that collection must already hold
	''' its entries.
	''' </summary>
	Public Sub Initialize()
		Dim a As New clsActivity

		'SELFACCESS
		With a
			.Type = clsActivity.ACT_SELFACCESS
			' Both branches assign 1, so the brand check does not change ModuleInfo here; the same
			' holds for every other brand check in this method except listening comprehension and
			' the AP exam, and several later entries assign ModuleInfo with no check at all.
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 1
			Else
				.ModuleInfo = 1
			End If
			.NameKey = "ACT_TYPE_SELFACCESS"
			.Name = LOCAL.Text(.NameKey, "Self-Access")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.SourceCombo = False
			.FreeCollectPossible = True
			.ClearSessionPossible = False
			' A literal 0 is assigned here rather than a named StudentPlayerVisibility member; the
			' tutoring, discussion and exam entries do the same.
			.StudentPlayerVisibleWhenActivityStarted = 0
		End With
		' GetProductActivities later looks this entry up with CStr of the same constant, so both
		' conversions must keep producing the same key string.
		Me.Items.Add(a.Type.ToString, a)

		'VOCAB TEST
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_VOCAB
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 1
			Else
				.ModuleInfo = 1
			End If
			.NameKey = "ACT_TYPE_VOCAB"
			.Name = LOCAL.Text(.NameKey, "Vocabulary test")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.SourceCombo = False
			.FreeCollectPossible = False
			.ClearSessionPossible = True
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_NOTPOSSIBLE
		End With
		Me.Items.Add(a.Type.ToString, a)

		'TUTORING
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_TUTORING
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 1
			Else
				.ModuleInfo = 1
			End If
			.NameKey = "ACT_TYPE_TUTORING"
			.Name = LOCAL.Text(.NameKey, "Tutoring")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = 0
			' AudioSources keys are slot strings "0", "1" and so on, and AudioSourceNoneKey must
			' name the slot that holds AUDIOSOURCETYPE_NONE: here NONE is added second, so the key
			' is "1", while entries that add NONE first use "0".
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT.ToString))
			.AudioSourceNoneKey = 1.ToString
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'LISTENING COMPREHENSION
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_LISTENING_COMP
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				' Apart from the AP exam, this is the only entry whose two brand branches assign
				' different ModuleInfo values: 2 for Pridelio and 1 otherwise.
				.ModuleInfo = 2
			Else
				.ModuleInfo = 1
			End If
			.NameKey = "ACT_TYPE_LISTENING_COMP"
			.Name = LOCAL.Text(.NameKey, "Listening comprehension")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(8.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(9.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'the discussion type
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_DISCUSSION
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 2
			Else
				.ModuleInfo = 2
			End If
			.NameKey = "ACT_TYPE_DISCUSSION"
			.Name = LOCAL.Text(.NameKey, "Discussion")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = False
			.CollectMasterTrack = True
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = 0
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(8.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(9.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'the model imitation
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_MODEL_IMIT
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 4
			Else
				.ModuleInfo = 4
			End If
			.NameKey = "ACT_TYPE_MODEL_IMIT"
			.Name = LOCAL.Text(.NameKey, "Model imitation")
			' Model imitation, reading practice and both interpreting entries are the only
			' built-ins that set RecordMasterTrack and RecordStudentTrack to True.
			.RecordMasterTrack = True
			.RecordStudentTrack = True
			.CollectStudentTrack = True
			.CollectMasterTrack = False
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT.ToString))
			.AudioSourceNoneKey = 1.ToString
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(8.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(9.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'the reading type
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_READING_PRACT
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 4
			Else
				.ModuleInfo = 4
			End If
			.NameKey = "ACT_TYPE_READING_PRACT"
			.Name = LOCAL.Text(.NameKey, "Reading practice")
			.RecordMasterTrack = True
			.RecordStudentTrack = True
			.CollectStudentTrack = True
			.CollectMasterTrack = False
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT.ToString))
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(8.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(9.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'the exam Type
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_EXAM
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 32
			Else
				.ModuleInfo = 32
			End If
			.NameKey = "ACT_TYPE_EXAM"
			.Name = LOCAL.Text(.NameKey, "Exam")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = 0
			' The exam list has slots "0" to "8" and no TUTOR_PC source, so one slot key maps to
			' different source types across activities: for example, key "2" is TUTOR_PLAYER here
			' but TUTOR_PC for listening comprehension.
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(8.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'Ap exam
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_APTEST
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				' This entry, like listening comprehension, gets a different ModuleInfo per brand:
				' 256 for Pridelio and -1 otherwise.
				.ModuleInfo = 256
			Else
				.ModuleInfo = -1
			End If
			.NameKey = "ACT_TYPE_APTEST"
			.Name = LOCAL.Text(.NameKey, "AP Exam")

			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = False
			.CollectMasterTrack = False
			.SourceCombo = True
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE
			' AP exam puts CD in slot "0" and NONE in slot "1", which matches the
			' AudioSourceNoneKey of "1" set after the adds; it is the only built-in entry that
			' sets SourceCombo to True.
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
			.AudioSourceNoneKey = 1.ToString
		End With
		Me.Items.Add(a.Type.ToString, a)

		'the roundtable discussion Type
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_ROUND_TABLE
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 2
			Else
				.ModuleInfo = 2
			End If
			.NameKey = "ACT_TYPE_ROUNDTABLE"
			.Name = LOCAL.Text(.NameKey, "Round table discussion")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = False
			.CollectMasterTrack = True
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE

			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(8.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(9.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))


		End With
		Me.Items.Add(a.Type.ToString, a)

		'the tem4 Type
		a = New clsActivity
		With a
			' TEM4 and TEM8 assign ModuleInfo without a brand check and offer only NONE, FILE,
			' EXTERNAL and TTS; neither product branch of GetProductActivities adds them, so they
			' appear only through the ProductID_All clone.
			.Type = clsActivity.ACT_TEM4
			.ModuleInfo = 4
			.NameKey = "ACT_TYPE_TEM4"
			.Name = LOCAL.Text(.NameKey, "TEM4 Oral test")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = False
			.CollectMasterTrack = False
			.FreeCollectPossible = False
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_NOTPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'the tem8 Type
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_TEM8
			.ModuleInfo = 4
			.NameKey = "ACT_TYPE_TEM8"
			.Name = LOCAL.Text(.NameKey, "TEM8 Oral test")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = False
			.CollectMasterTrack = False
			.FreeCollectPossible = False
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_NOTPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)


		'CONTENT EXERCISE
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_CONTENT_EXERCISE
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 1
			Else
				.ModuleInfo = 1
			End If
			.NameKey = "ACT_TYPE_EXERCISE"
			.Name = LOCAL.Text(.NameKey, "Content Exercise")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = True
			.CollectMasterTrack = False
			.FreeCollectPossible = True
			.SourceCombo = False
			.AutoPlay = False
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'TELEPHONE
		a = New clsActivity
		With a
			.Type = clsActivity.ACT_TELEPHONE
			.ModuleInfo = 4
			.NameKey = "ACT_TYPE_PHONE"
			.Name = LOCAL.Text(.NameKey, "Telephone")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = True
			.CollectMasterTrack = True
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			' Telephone's slot keys are "0", "1" and "3" to "9"; no slot "2" is added.
			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(8.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(9.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)


		'PRONOUNCIATION
		a = New clsActivity
		With a
			.NameKey = "ACT_TYPE_PRONOUNCIATION_ACTIVITY"
			.Type = clsActivity.ACT_PRONOUNCE
			.ModuleInfo = 4
			.Name = LOCAL.Text(.NameKey, "Pronounciation")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = False
			.CollectMasterTrack = False
			.FreeCollectPossible = True
			' Pronunciation is the only built-in entry that sets CollectOtherTypes.
			.CollectOtherTypes = True
			.SourceCombo = False
			.AutoPlay = False
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'the interpreting Type
		a = New clsActivity
		With a
			' Plain interpreting is added by neither product branch of GetProductActivities, only
			' through the ProductID_All clone, whereas the conference variant below has its own
			' license check.
			.Type = clsActivity.ACT_INTERPRETING
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 4
			Else
				.ModuleInfo = 4
			End If
			.NameKey = "ACT_TYPE_INTERPRETING"
			.Name = LOCAL.Text(.NameKey, "Interpreting")
			.RecordMasterTrack = True
			.RecordStudentTrack = True
			.CollectStudentTrack = True
			.CollectMasterTrack = False
			.FreeCollectPossible = True
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE

			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR.ToString))
			.AudioSources.Add(1.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSources.Add(2.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT.ToString))
			.AudioSourceNoneKey = 1.ToString

			.AudioSources.Add(3.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PC.ToString))
			.AudioSources.Add(4.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TUTOR_PLAYER.ToString))
			.AudioSources.Add(5.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_FILE.ToString))
			.AudioSources.Add(6.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_EXTERNAL.ToString))
			.AudioSources.Add(7.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString))
			.AudioSources.Add(8.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM.ToString))
			.AudioSources.Add(9.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_TTS.ToString))
		End With
		Me.Items.Add(a.Type.ToString, a)

		'the interpreting Type
		a = New clsActivity
		With a
			' Conference interpreting records and collects both tracks but offers only the NONE
			' source; GetProductActivities includes it only when InterpretingSTSLicenseAvailable
			' is set and always drops it in LAN mode.
			.Type = clsActivity.ACT_INTERPRETING_STS
			If BRAND.CurrentBrand.BrandID = BrandPridelio.CurrentBrand.BrandType.Pridelio Then
				.ModuleInfo = 4
			Else
				.ModuleInfo = 4
			End If
			.NameKey = "ACT_TYPE_INTERPRETING_STS"
			.Name = LOCAL.Text(.NameKey, "Conference Interpreting")
			.RecordMasterTrack = True
			.RecordStudentTrack = True
			.CollectStudentTrack = True
			.CollectMasterTrack = True
			.FreeCollectPossible = True
			.SourceCombo = False
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_MASTERTRACKPOSSIBLE

			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
		End With
		Me.Items.Add(a.Type.ToString, a)


		'VIDEO PAIRING
		a = New clsActivity
		With a
			.NameKey = "ACT_TYPE_VIDEOPAIRING_ACTIVITY"
			.Type = clsActivity.ACT_VIDEOPAIRING
			.ModuleInfo = 4
			.Name = LOCAL.Text(.NameKey, "Video pairing")
			.RecordMasterTrack = False
			.RecordStudentTrack = False
			.CollectStudentTrack = True
			.CollectMasterTrack = True
			.FreeCollectPossible = True
			.SourceCombo = False
			.AutoPlay = False
			.StudentPlayerVisibleWhenActivityStarted = TutorCommon.StudentPlayerVisibility.SHOWD_NOTPOSSIBLE
			.AudioSources.Add(0.ToString, AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString))
			.AudioSourceNoneKey = 0.ToString
		End With
		Me.Items.Add(a.Type.ToString, a)
	End Sub

	''' <summary>
	''' Each entry returned by GetCustomActivitiesList for sFolder becomes a clsActivity of type
	''' ACT_CUSTOM_ACTIVITY, which is added to activitylist in place. Entries are keyed by the
	''' custom activity's Id string rather than by type, so many custom activities can share one
	''' Type. A Nothing array adds nothing, and an empty one runs the loop zero times.
	''' </summary>
	Private Sub AddCustomActivities(ByVal sFolder As String, ByRef activitylist As SortedList)
		'find activity files
		'add list of activities to activitylist
		'return list
		Dim memberlist() As CustomActivityLogic.CustomActivity = CustomActivityLogic.Methods.GetCustomActivitiesList(sFolder)
		If Not memberlist Is Nothing Then
			Dim activity As CustomActivityLogic.CustomActivity
			Dim i As Integer
			For i = 0 To memberlist.Length - 1
				activity = DirectCast(memberlist.GetValue(i), CustomActivityLogic.CustomActivity)
				Dim cact As New clsActivity
				cact.Type = clsActivity.ACT_CUSTOM_ACTIVITY
				cact.ModuleInfo = 1
				' The name comes straight from the custom activity instead of through LOCAL.Text,
				' and NameTranslationPossible is switched off, while NameKey is still the shared
				' custom key.
				cact.Name = activity.Name
				cact.NameKey = "ACT_TYPE_CUSTOM_ACTIVITY"
				cact.NameTranslationPossible = False
				cact.RecordMasterTrack = False
				cact.RecordStudentTrack = False
				cact.SourceCombo = False
				cact.FreeCollectPossible = False
				cact.StudentPlayerVisibleWhenActivityStarted = 0
				cact.CustomActivity = activity
				' The first entry per key wins. A later custom activity whose Id converts to the
				' same string is skipped instead of making SortedList.Add throw, and so is one
				' whose Id string equals a built-in key already in the list.
				If activitylist.ContainsKey(activity.Id.ToString) = False Then
					activitylist.Add(activity.Id.ToString, cact)
				End If
				' This line is logged for every custom activity returned, including those skipped
				' as duplicates, so the log can list more activities than were added.
				APPLOG.WriteLine("Custom activity found        ID: " & activity.Id & "  Name: " & activity.Name)
			Next
		End If
	End Sub


	''' <summary>
	''' The list is built in four stages: entries are picked from Items for the product, LAN
	''' exclusions are removed, the non-null entries are copied into a fresh list, and custom
	''' activities are appended. A product ID that matches none of the three branches starts from an
	''' empty list and ends up with custom activities only. Each call builds new lists, but the
	''' clsActivity objects are the ones held in Items.
	''' </summary>
	Public Function GetProductActivities(ByVal prodid As GUICommon.Enums.ProductID) As SortedList
		'Pridelio Self access
		Dim sl As New SortedList
		' This call runs before any APPMODEL license property is read below, so those checks see
		' the state as it is when it returns.
		APPMODEL.Controller.WaitModuleLicenses(10000)
		' These three products get self-access and tutoring unconditionally and the exam only when
		' the exam wizard is installed; no other license flag is consulted for them.
		If prodid = GUICommon.Enums.ProductID.ProductID_WIN9 Or prodid = GUICommon.Enums.ProductID.ProductID_PridelioStudio Or prodid = GUICommon.Enums.ProductID.ProductID_Pridelio360 Then
			sl.Add(CStr(clsActivity.ACT_SELFACCESS), CType(Items.Item(CStr(clsActivity.ACT_SELFACCESS)), clsActivity))
			sl.Add(CStr(clsActivity.ACT_TUTORING), CType(Items.Item(CStr(clsActivity.ACT_TUTORING)), clsActivity))

			'exam
			If APPMODEL.ExamWizardInstalled Then
				sl.Add(CStr(clsActivity.ACT_EXAM), CType(Items.Item(CStr(clsActivity.ACT_EXAM)), clsActivity))
			End If
		End If

		'Pridelio Lab
		If prodid = GUICommon.Enums.ProductID.ProductID_PridelioLab Or prodid = GUICommon.Enums.ProductID.ProductID_Colibri Then
			' The two product branches test disjoint IDs, so no key is added twice here. After the
			' two fixed entries, each license flag below gates exactly one type, and because the
			' SortedList orders by key, the order of these checks does not change the result.
			sl.Add(CStr(clsActivity.ACT_SELFACCESS), CType(Items.Item(CStr(clsActivity.ACT_SELFACCESS)), clsActivity))
			sl.Add(CStr(clsActivity.ACT_TUTORING), CType(Items.Item(CStr(clsActivity.ACT_TUTORING)), clsActivity))
			'show items for discussion only when the lan-product is not running
			If prodid = GUICommon.Enums.ProductID.ProductID_Colibri Then
				' Discussion is offered to Colibri only, and the LAN stage below can still remove
				' it.
				sl.Add(CStr(clsActivity.ACT_DISCUSSION), CType(Items.Item(CStr(clsActivity.ACT_DISCUSSION)), clsActivity))
			End If

			'exam
			If APPMODEL.ExamWizardInstalled Then
				sl.Add(CStr(clsActivity.ACT_EXAM), CType(Items.Item(CStr(clsActivity.ACT_EXAM)), clsActivity))
			End If

			'ap exams
			If APPMODEL.APTestLicenseAvailable Then
				sl.Add(CStr(clsActivity.ACT_APTEST), CType(Items.Item(CStr(clsActivity.ACT_APTEST)), clsActivity))
			End If

			'vocab test
			If APPMODEL.VocabLicenseAvailable Then
				sl.Add(CStr(clsActivity.ACT_VOCAB), CType(Items.Item(CStr(clsActivity.ACT_VOCAB)), clsActivity))
			End If

			If APPMODEL.ListeningComprehensionLicenseAvailable Then
				sl.Add(CStr(clsActivity.ACT_LISTENING_COMP), CType(Items.Item(CStr(clsActivity.ACT_LISTENING_COMP)), clsActivity))
			End If
			If APPMODEL.ModelImitationLicenseAvailable Then
				sl.Add(CStr(clsActivity.ACT_MODEL_IMIT), CType(Items.Item(CStr(clsActivity.ACT_MODEL_IMIT)), clsActivity))
			End If
			If APPMODEL.ReadingPracticeLicenseAvailable Then
				sl.Add(CStr(clsActivity.ACT_READING_PRACT), CType(Items.Item(CStr(clsActivity.ACT_READING_PRACT)), clsActivity))
			End If
			If APPMODEL.RoundTableDiscussionLicenseAvailable Then
				sl.Add(CStr(clsActivity.ACT_ROUND_TABLE), CType(Items.Item(CStr(clsActivity.ACT_ROUND_TABLE)), clsActivity))
			End If


			If APPMODEL.ContentExerciseAvailable Then
				sl.Add(CStr(clsActivity.ACT_CONTENT_EXERCISE), CType(Items.Item(CStr(clsActivity.ACT_CONTENT_EXERCISE)), clsActivity))
			End If
			If APPMODEL.PronounceAvailable Then
				sl.Add(CStr(clsActivity.ACT_PRONOUNCE), CType(Items.Item(CStr(clsActivity.ACT_PRONOUNCE)), clsActivity))
			End If

			If APPMODEL.TelephoneAvailable Then
				sl.Add(CStr(clsActivity.ACT_TELEPHONE), CType(Items.Item(CStr(clsActivity.ACT_TELEPHONE)), clsActivity))
			End If

			If APPMODEL.InterpretingSTSLicenseAvailable Then
				sl.Add(CStr(clsActivity.ACT_INTERPRETING_STS), CType(Items.Item(CStr(clsActivity.ACT_INTERPRETING_STS)), clsActivity))
			End If

			If APPMODEL.VideoPairingAvailable Then
				sl.Add(CStr(clsActivity.ACT_VIDEOPAIRING), CType(Items.Item(CStr(clsActivity.ACT_VIDEOPAIRING)), clsActivity))
			End If
		End If

		'All activities
		If prodid = GUICommon.Enums.ProductID.ProductID_All Then
			' Clone gives a shallow copy, so removing keys from sl leaves Items intact while the
			' activity objects stay shared. Unlike the Lab branch, this branch checks only
			' pronunciation, exam and conference interpreting against licenses; vocab, AP test and
			' the other types stay in because Initialize created them.
			sl = CType(Items.Clone(), SortedList)
			If Not APPMODEL.PronounceAvailable Then
				If sl.ContainsKey(CStr(clsActivity.ACT_PRONOUNCE)) = True Then
					sl.Remove(CStr(clsActivity.ACT_PRONOUNCE))
				End If
			End If

			If Not APPMODEL.ExamWizardInstalled Then
				If sl.ContainsKey(CStr(clsActivity.ACT_EXAM)) = True Then
					sl.Remove(CStr(clsActivity.ACT_EXAM))
				End If
			End If


			If Not APPMODEL.InterpretingSTSLicenseAvailable Then
				If sl.ContainsKey(CStr(clsActivity.ACT_INTERPRETING_STS)) = True Then
					sl.Remove(CStr(clsActivity.ACT_INTERPRETING_STS))
				End If
			End If
		End If

		' This stage runs after product selection and for every product, so discussion and
		' conference interpreting are removed even when a branch above added them.
		If APPMODEL.ConnectionMode = BrandPridelio.TutorCommon.ConnectionType.LAN Then
			If sl.ContainsKey(CStr(clsActivity.ACT_DISCUSSION)) = True Then
				sl.Remove(CStr(clsActivity.ACT_DISCUSSION))
			End If
			If sl.ContainsKey(CStr(clsActivity.ACT_INTERPRETING_STS)) = True Then
				sl.Remove(CStr(clsActivity.ACT_INTERPRETING_STS))
			End If
		End If

		' The copy skips entries whose value is Nothing, which is what Items.Item returns for a
		' missing key. For example, if Initialize never ran, the lookup for ACT_TUTORING returns
		' Nothing, that Nothing is added to sl, and it is dropped here.
		Dim activitylist As New SortedList
		For index As Integer = 0 To sl.Count - 1
			Dim id As Object = sl.GetKey(index)
			If id Is Nothing = False Then
				Dim a As Object = sl.GetByIndex(index)
				If a Is Nothing = False Then
					activitylist.Add(id, a)
				End If
			End If
		Next
		' Custom activities are added last, so a built-in key already in the list takes precedence
		' over a custom activity with the same key string.
		AddCustomActivities(APPSETTINGS.Folder, activitylist)
		Return activitylist
	End Function
End Class
