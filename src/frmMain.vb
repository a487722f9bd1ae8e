' Reads neighborhood data from the report open in a running appraisal application, stores and
' browses it as records in a neighborhood database, and posts a stored record back into the
' report. Load checks that the application window exists, takes the first active report, connects
' to it, and shows the stored record whose Id the report carries. Insert and Update rebuild the
' current record from the report through FillRecordFromTra, while Load pushes one back through
' FillNeighGroupFromRec. Both first call ConnectToTra, which sets szMajorForm, and then
' InitDictionaries, which maps that form's fields to record tags. myRec is the one current record
' shared by every handler, and EnableButtons reads its Id together with the database's start and
' end flags.
Option Strict On
Friend Class frmMain

    'control names are as originally named in vb6 version

    Public szMajorForm As String  'major form translated for "Neigh.Ini" file
    Private szAppraiser As String
    ''' <summary>
    ''' Holds the "ActiveCell" reply taken before posting so the cursor can be sent back to it
    ''' afterwards; an empty reply sends the cursor to the report city cell instead.
    ''' </summary>
    Private szCurrentField As String  'field we are currently on in the appraisal application
    ''' <summary>
    ''' Uppercased "ActiveForm" value; when it differs from szMajorForm, FillNeighGroupFromRec
    ''' launches the major form to post and then returns to this one.
    ''' </summary>
    Private szCurrentForm As String 'form we are currently working on in the appraisal application
    ''' <summary>
    ''' Its Topic is switched between "Query", "System" and the report name, and each Request, Poke
    ''' or Execute goes to the topic set last, so ConnectToTra must run before field traffic.
    ''' </summary>
    Public myDDE As Sfrep.Lib.Tra.TraOleNet.TraOleWrapper
    ''' <summary>
    ''' The current record; EnableButtons treats an empty Id as no record and disables the buttons
    ''' that need one.
    ''' </summary>
    Private myRec As NeighborhoodRecord
    ''' <summary>
    ''' All four maps are rebuilt on each InitDictionaries call, so they always describe the major
    ''' form found by the last ConnectToTra; an empty FieldToIFX is how callers detect an
    ''' unsupported form.
    ''' </summary>
    Private FieldToIFX As System.Collections.Generic.Dictionary(Of String, String)  'contains base name and FIELD_TEXT tag name
    Private IFXToField As System.Collections.Generic.Dictionary(Of String, String)  'contains FIELD_TEXT tag name and base name
    ''' <summary>
    ''' Built from the "-EXTENDED" section, mapping a field name to the tag its comment text is
    ''' stored under.
    ''' </summary>
    Private CommentToIFX As System.Collections.Generic.Dictionary(Of String, String)
    Private IFXToComment As System.Collections.Generic.Dictionary(Of String, String)
    ''' <summary>
    ''' Set to True by InitDictionaries when a duplicate entry is logged; nothing shown here resets
    ''' it.
    ''' </summary>
    Public bErrors As Boolean
    Private Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpApplicationName As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32


    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim iLoc As Int32
        Dim myCity As String
        Dim myText As String
        Dim myDDEConfig As Sfrep.Lib.Tra.TraConfig
        Dim Appr As Process

        InitGlobals()

        ' A zero handle for the "CLASSTRA" window class means the application is not running;
        ' ReportError logs the session end lines, and the form closes.
        If MyUtil.GetWindowHandle("CLASSTRA", "") = 0 Then
            ReportError(AppraisalApp & " is not running.", True)
            Me.Close()
            Exit Sub
        End If

        myDDEConfig = New Sfrep.Lib.Tra.TraConfig

        ' A Nothing result closes the form without any further message.
        Appr = Sfrep.Lib.Tra.TraUtility.InitCloseWithTra()
        If Appr Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        myDDE = New Sfrep.Lib.Tra.TraOleNet.TraOleWrapper
        myDDE.Topic = "Query"
        ' The reply lists the open reports; an empty reply or "none" means there is nothing to
        ' connect to.
        myText = myDDE.Request("ActiveReports")
        If myText = "" Or myText = "none" Then
            ReportError("There is no report open in " & AppraisalApp, True)
            Me.Close()
            Exit Sub
        End If

        ' Only the text before the first comma is kept, so "Report1, F1" becomes "Report1"; a
        ' reply without a comma is used whole.
        iLoc = InStr(myText, ",")
        If iLoc > 0 Then
            myText = Mid(myText, 1, iLoc - 1)
        End If

        ' Passing the name skips the second "ActiveReports" query inside ConnectToTra, which still
        ' sets szMajorForm and szCurrentForm.
        ConnectToTra(myText)

        myRec = New NeighborhoodRecord

        myData = New NeighDatabase
        Call Convert.ConvertAll(myData.count)

        myCity = myDDE.Request("FIELD_TEXT|City")
        ' The report's off-screen NeighDBID is written by Insert, Update and Load; a stored Id is
        ' displayed and fixes the start and end flags, and an Id not found is cleared so the
        ' record buttons stay disabled.
        myRec.Id = myDDE.Request("Offscrn|NeighDBID")
        If Not myRec.Id = "" Then
            If myData.Search(myRec) Then
                myData.FillNeighRec(myRec, False)
                DisplayData(myRec)
                myData.SetAtStartAtEnd()
            Else
                myRec.Id = ""
            End If
        End If

        EnableButtons()

        ' The Id list is filled once here; Insert, Update and Delete then add or remove single
        ' entries to keep it in step with the database.
        cmbNeighId.Items.AddRange(myData.NeighborhoodNames)

        myRec.Description = txtDescription.Text

        cmbNeighId.Text = myRec.Id
        ' The report's city is shown even when a stored record was just displayed, replacing that
        ' record's city. It is set after the Id, whose selection in the list searches it again.
        txtCity.Text = myCity
        Me.ActiveControl = cmbNeighId

    End Sub

    ''' <summary>
    ''' Shows and logs the message; with bExitingProgram it also writes the session end lines, but
    ''' the form is not closed here, so callers follow with Me.Close.
    ''' </summary>
    Private Sub ReportError(Msg As String, Optional bExitingProgram As Boolean = True)
        MsgBox(Msg, vbCritical, "Neighborhoood Database")
        errLog.LogEvent(Msg, Logger.LogMsgType.LogError)
        If bExitingProgram Then
            errLog.LogEvent("Application Ending", Logger.LogMsgType.LogInformation)
            errLog.LogEvent("************************************************", Logger.LogMsgType.LogInformation)
        End If


    End Sub

    Private Sub frmMain_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        ' The wrapper is Nothing when Load closed the form before creating it.
        If myDDE IsNot Nothing Then
            myDDE.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The navigation handlers share one pattern: move, display, refresh the buttons, and only then
    ''' set the boundary message, because DisplayData empties lblStatus.
    ''' </summary>
    Private Sub btnFirst_Click(sender As System.Object, e As System.EventArgs) Handles btnFirst.Click
        lblStatus.Text = ""
        myData.MoveFirst(myRec)
        DisplayData(myRec)
        EnableButtons()
        lblStatus.Text = CStr(IIf(myData.AtStart, "Start of Records.", ""))
    End Sub

    Private Sub btnLast_Click(sender As System.Object, e As System.EventArgs) Handles btnLast.Click
        lblStatus.Text = ""
        myData.MoveLast(myRec)
        DisplayData(myRec)
        EnableButtons()
        lblStatus.Text = CStr(IIf(myData.AtEnd, "End of Records.", ""))
    End Sub

    Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click
        lblStatus.Text = ""
        myData.MoveNext(myRec)
        DisplayData(myRec)
        EnableButtons()
        lblStatus.Text = CStr(IIf(myData.AtEnd, "End of Records.", ""))
    End Sub

    Private Sub btnPrevious_Click(sender As System.Object, e As System.EventArgs) Handles btnPrevious.Click
        lblStatus.Text = ""
        myData.MovePrevious(myRec)
        DisplayData(myRec)
        EnableButtons()
        lblStatus.Text = CStr(IIf(myData.AtStart, "Start of Records.", ""))
    End Sub

    ''' <summary>
    ''' The record is rebuilt from the open report, not from the screen, and only the Id and
    ''' Description come from the form, overriding the Id read from the report's NeighDBID.
    ''' </summary>
    Private Sub btnInsert_Click(sender As System.Object, e As System.EventArgs) Handles btnInsert.Click
        lblStatus.Text = ""
        If cmbNeighId.Text <> "" Then
            myRec.Clear()
            FillRecordFromTra(myRec)
            myRec.Id = cmbNeighId.Text
            myRec.Description = txtDescription.Text
            ' A form without tags was reported by FillRecordFromTra, and nothing is stored.
            If FieldToIFX.Count = 0 Then Exit Sub
            ' MakeBlob has to run after every SetField and before Insert so the stored data
            ' matches the fields just read.
            myRec.MakeBlob()
            If myData.Insert(myRec, False) Then
                ' On success the Id joins the list and is poked into the report so a later start
                ' of the program finds this record straight away.
                cmbNeighId.Items.Add(myRec.Id)
                EnableButtons()
                lblStatus.Text = "Record successfully inserted."
                lblLastMod.Text = myRec.DateModified
                lblAppraiser.Text = myRec.Appraiser
                txtCity.Text = myRec.GetField("CITY")
                myDDE.Poke("Offscrn|NeighDBID", cmbNeighId.Text)
            Else
                MsgBox("Unable to insert record.", vbInformation)
                lblStatus.Text = "Unable to insert record."
            End If

        Else
            MsgBox("Neighborhood Id is required", vbInformation, "Neighborhood Database")

        End If

    End Sub

    ''' <summary>
    ''' Builds the record from the report like Insert; when the report has no CITY value, the city
    ''' typed on screen is stored instead.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        lblStatus.Text = ""
        If cmbNeighId.Text <> "" Then
            myRec.Clear()
            FillRecordFromTra(myRec)
            myRec.Id = cmbNeighId.Text
            myRec.Description = txtDescription.Text
            ' A form without tags was reported by FillRecordFromTra, and nothing is stored.
            If FieldToIFX.Count = 0 Then Exit Sub
            If myRec.GetField("CITY") = "" Then
                myRec.SetField("CITY", txtCity.Text)
            End If

            myRec.MakeBlob()
            If MsgBox("Replace old neighborhood record with information from this report?", vbQuestion Or vbYesNo, AppraisalApp) = vbYes Then
                ' The search uses a separate record so myRec, already filled from the report, is
                ' not overwritten; the found entry is removed from the list and the Id added again
                ' after the update, keeping a single entry.
                Dim myFoundRec = New NeighborhoodRecord
                myFoundRec.Id = myRec.Id
                If myData.Search(myFoundRec) Then
                    cmbNeighId.Items.Remove(myData.CurrentNeighborhood)
                End If
                If myData.Update(myRec) Then
                    cmbNeighId.Items.Add(myRec.Id)
                    cmbNeighId.Text = myRec.Id
                    EnableButtons()
                    lblStatus.Text = "Record successfully updated."
                    lblLastMod.Text = myRec.DateModified
                    lblAppraiser.Text = myRec.Appraiser
                    txtCity.Text = myRec.GetField("CITY")
                    myDDE.Poke("Offscrn|NeighDBID", cmbNeighId.Text)
                Else
                    MsgBox("Unable to update record.", vbInformation)
                    lblStatus.Text = "Unable to update record."
                End If
            End If
        Else
            MsgBox("Neighborhood Id is required", vbInformation, "Neighborhood Database")

        End If

    End Sub

    ''' <summary>
    ''' Only the screen and myRec are cleared; the database position is kept, and the empty Id
    ''' disables the record buttons.
    ''' </summary>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        'Description:	Clears the current record and the fields on the screen.

        lblStatus.Text = ""
        myRec.Clear()
        cmbNeighId.Text = ""
        txtCity.Text = ""
        txtDescription.Text = ""
        lblStatus.Text = ""
        lblAppraiser.Text = ""
        lblLastMod.Text = ""
        EnableButtons()

    End Sub

    ''' <summary>
    ''' After the delete, myRec is refilled from the database's current position and shown, and the
    ''' buttons follow that record's Id.
    ''' </summary>
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        'Description:	Deletes the current record from the database and advances to the next record
        '	in the database.

        lblStatus.Text = ""
        If Not myData.Delete(myRec) Then
            MsgBox("Could not delete record.", vbInformation)
            lblStatus.Text = "Could not delete record."
        End If

        cmbNeighId.Items.Remove(myRec.Id)

        myData.FillNeighRec(myRec, False)
        DisplayData(myRec)
        EnableButtons()

    End Sub

    ''' <summary>
    ''' Posts the found record into the report and closes the form; an Id that is not found leaves
    ''' everything unchanged with no message.
    ''' </summary>
    Private Sub btnLoad_Click(sender As System.Object, e As System.EventArgs) Handles btnLoad.Click
        'Description:	When the user clicks the load button, search for the record and,
        '	if it exists, post it to the report.

        lblStatus.Text = ""
        myRec.Id = cmbNeighId.Text
        If myData.Search(myRec) Then
            myData.FillNeighRec(myRec, False)
            FillNeighGroupFromRec(myRec)
            Me.Close()
        End If


    End Sub

    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        'Description:	Searches for the Neighborhood Id that was entered
        Dim iLocation As Integer

        ' iLocation records the last step reached so the NullReferenceException message names the
        ' step that failed, from 0 before the status is cleared to 5 before the buttons are
        ' refreshed.
        Try
            iLocation = 0
            lblStatus.Text = ""
            iLocation = 1
            myRec.Id = cmbNeighId.Text
            iLocation = 2
            Dim bFound As Boolean = myData.Search(myRec)
            iLocation = 3
            ' FillNeighRec runs whether or not the Id was found, so the screen always shows what
            ' the database returns for its current position.
            myData.FillNeighRec(myRec, False)
            iLocation = 4
            DisplayData(myRec)
            ' Set after DisplayData, which clears the status.
            lblStatus.Text = CStr(IIf(bFound, "Record found.", "Record not found."))
            iLocation = 5
            EnableButtons()
        Catch ex As NullReferenceException
            MsgBox("A NullReferenceException has occured in frmMain.btnSearch_Click at location " & CStr(iLocation) & ".", vbExclamation, AppraisalApp)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the database before the form; disposing the form then releases the wrapper in
    ''' frmMain_Disposed.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        myData.Close()

        errLog.LogEvent("Application Ending", Logger.LogMsgType.LogInformation)
        errLog.LogEvent("************************************************", Logger.LogMsgType.LogInformation)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Builds four lookups for the given major form from two ini sections, each read as parallel
    ''' arrays of field names and tags.
    ''' </summary>
    Private Sub InitDictionaries(szMajorForm As String)
        Dim myField() As String
        Dim myIfx() As String
        Dim i As Int32
        Dim szSection As String
        Dim szMsg As String

        FieldToIFX = New System.Collections.Generic.Dictionary(Of String, String)
        IFXToField = New System.Collections.Generic.Dictionary(Of String, String)

        myField = New String() {}
        myIfx = New String() {}

        szSection = MyUtil.TranslateNeighFormName(szMajorForm)
        Call MyUtil.GetNeighSection(szSection, myField, myIfx)

        ' Empty arrays give UBound -1 and no passes, leaving the maps empty; entries with an empty
        ' tag are skipped.
        For i = 0 To UBound(myField)
            Try
                If Not myIfx(i) = "" Then
                    ' Dictionary.Add throws on a repeated key, which is logged here rather than
                    ' stopped; a repeated field name adds nothing, but a repeated tag keeps the
                    ' field in FieldToIFX while IFXToField keeps its first field.
                    FieldToIFX.Add(myField(i), myIfx(i))
                    IFXToField.Add(myIfx(i), myField(i))
                End If
            Catch ex As Exception
                szMsg = "Duplicate tag '" & myIfx(i) & "' found in section '" & szMajorForm & "' of NeighTags.ini"
                errLog.LogEvent(szMsg, Logger.LogMsgType.LogInformation)
                bErrors = True
            End Try
        Next

        CommentToIFX = New System.Collections.Generic.Dictionary(Of String, String)
        IFXToComment = New System.Collections.Generic.Dictionary(Of String, String)

        myField = New String() {}
        myIfx = New String() {}

        Call MyUtil.GetNeighSection(szSection & "-EXTENDED", myField, myIfx)

        For i = 0 To UBound(myField)
            Try
                If Not myIfx(i) = "" Then
                    CommentToIFX.Add(myField(i), myIfx(i))
                    IFXToComment.Add(myIfx(i), myField(i))
                End If
            Catch ex As Exception
                szMsg = "Duplicate tag '" & myIfx(i) & "' found in section '" & szMajorForm & "-EXTENDED' of NeighTags.ini"
                errLog.LogEvent(szMsg, Logger.LogMsgType.LogInformation)
                bErrors = True
            End Try
        Next

    End Sub

    ''' <summary>
    ''' The myRec parameter hides the form field of the same name, and the local myData string hides
    ''' the database object, so inside this method both names mean the locals.
    ''' </summary>
    Private Sub FillRecordFromTra(ByRef myRec As NeighborhoodRecord)
        Dim i As Int32
        Dim myField() As String
        Dim myIfx() As String
        Dim myData As String
        Dim myComment As String
        Dim myCommentTag As String

        myData = ""
        myComment = ""
        ' FieldBlob is emptied so the record is built only from the fields read below.
        myRec.FieldBlob = ""

        lblStatus.Text = "Getting neighborhood information from " & AppraisalApp

        'Connect to the appraisal app.
        If ConnectToTra() Then
            ' The dictionaries are rebuilt because ConnectToTra may have found a different major
            ' form since the last call.
            Call InitDictionaries(szMajorForm)

            ' An unsupported form stops here with a message; Insert and Update test
            ' FieldToIFX.Count afterwards so they store nothing.
            If FieldToIFX.Count = 0 Then
                MsgBox("The " & MyUtil.ProfileString(szTraIni, "Descriptions", szMajorForm) & " (form " & szMajorForm & ") is not supported by the Neighborhood Database.", vbInformation, "Neighborhood Database")
                Exit Sub
            End If

            ' The appraiser is the report's "UserID" and the modified date is today's date as
            ' text; the Id read here is replaced by the callers with the one on screen.
            myRec.Appraiser = myDDE.Request("UserID")
            myRec.DateModified = CStr(Today)
            myRec.Id = myDDE.Request("Offscrn|NeighDBID")

            myField = New String() {}
            myIfx = New String() {}


            ' The section is read again instead of walking the dictionary, so fields are visited
            ' in ini order and every entry with a field name is visited.
            Call MyUtil.GetNeighSection(MyUtil.TranslateNeighFormName(szMajorForm), myField, myIfx)

            For i = 0 To UBound(myField)
                If Not myField(i) = "" Then
                    myData = ""
                    myComment = ""

                    ' The comment tag is looked up by field name; field text is requested only
                    ' when the entry has a tag, and comment text only when a comment tag exists.
                    If CommentToIFX.ContainsKey(myField(i)) Then
                        myCommentTag = CommentToIFX.Item(myField(i))
                    Else
                        myCommentTag = ""
                    End If
                    If Not myIfx(i) = "" Then
                        myData = myDDE.Request("FIELD_TEXT|" & myField(i))
                    End If
                    If Not myCommentTag = "" Then
                        myComment = myDDE.Request("COMMENT_TEXT|" & myField(i))
                    End If

                    'if the comment tag is the field tag, then it takes
                    'precedence over the field will probably be the case if either
                    'field or both are scrollable.
                    If myCommentTag = "" Or (myIfx(i) = myCommentTag) Then
                        ' When there is no separate comment tag, or it equals the field tag, the
                        ' two are merged: field "Quiet street" and comment "Near park" become
                        ' "Quiet street Near park"; line breaks are removed from the field part
                        ' only, because the comment is appended after the Replace calls.
                        If Not myData = "" And Not myComment = "" Then
                            myData = myData & " "
                        End If

                        'remove all carriage returns and line feeds.
                        myData = Replace(myData, vbCr, "")
                        myData = Replace(myData, vbLf, "")
                        myData = myData & myComment
                        myData = RemoveAddComments(myData)
                        myRec.SetField(myIfx(i), myData)
                    Else
                        myRec.SetField(myIfx(i), myData)
                        myRec.SetField(myCommentTag, myComment)
                    End If
                End If
            Next
            lblStatus.Text = ""

        Else
            ReportError("Unable to connect to " & AppraisalApp, False)

        End If
    End Sub

    ''' <summary>
    ''' Posts a stored record into the report: it blanks the selectable fields, goes to the major
    ''' form, pokes each stored value, returns the cursor and form, updates the off-screen copies,
    ''' and marks fields whose comments continue elsewhere.
    ''' </summary>
    Private Sub FillNeighGroupFromRec(myRec As NeighborhoodRecord)
        Dim myKeyPair As System.Collections.Generic.KeyValuePair(Of String, String)
        Dim i As Int32
        Dim myCommentText As String
        Dim myData As String
        Dim myComment As String
        Dim myCommentTag As String
        Dim myLandUseField As String
        Dim SaveLogSilent As String
        Dim bIgnoreComments As Boolean
        Dim myTagField As String
        Dim LandUseSpecialTags() As String

        If ConnectToTra() Then
            Call InitDictionaries(szMajorForm)

            If IFXToField.Count = 0 Then
                MsgBox("The " & MyUtil.ProfileString(szTraIni, "Descriptions", szMajorForm) & " (form " & szMajorForm & ") is not supported by the Neighborhood Database.", vbInformation, "Neighborhood Database")
                Exit Sub
            End If

            ' Fields is built only when it is empty, so a record already holding fields is posted
            ' as it stands.
            If myRec.Fields.Count = 0 Then
                myRec.MakeFields()
            End If

            lblStatus.Text = "Posting neighborhood data to " & AppraisalApp

            ' LogSilent is read and forced to "1" for the posting, then written back with the
            ' saved value once the pokes are done.
            SaveLogSilent = MyUtil.ProfileString(szTraIni, "Options", "LogSilent")

            MyUtil.WriteProfileString(szTraIni, "Options", "LogSilent", "1")

            ' Tags containing a colon are choice tags; all their fields are blanked first so only
            ' the choice stored in the record ends up filled.
            For Each myKeyPair In FieldToIFX
                If InStr(myKeyPair.Value, ":") > 0 Then
                    myDDE.Poke("FIELD_TEXT|" & myKeyPair.Key, "")
                End If
            Next

            ' These tags are treated as one-of-several choices; each one the form maps is blanked
            ' before posting, so no earlier choice is left set beside the stored one.
            LandUseSpecialTags = New String() {"LocationUrban", "LocationSuburban", "LocationRural", _
                                            "BuiltupOver75", "Builtup25To50", "BuiltupUnder25", _
                                            "GrowthRateRapid", "GrowthRateStable", "GrowthRateSlow", _
                                            "PropertyValueIncreasing", "PropertyValueStable", "PropertyValueDeclining", _
                                            "DemandShortage", "DemandInBalance", "DemandOverSupply", _
                                            "MarketingTimeUnder3Mo", "MarketingTime3To6Mo", "MarketingTimeOver6Mo"}

            For i = 0 To UBound(LandUseSpecialTags)
                If IFXToField.ContainsKey(LandUseSpecialTags(i)) Then
                    myDDE.Poke("FIELD_TEXT|" & IFXToField(LandUseSpecialTags(i)), "")
                End If
            Next

            LandUseSpecialTags = New String() {}
            ' The cursor goes to the PERCENTLANDUSE field if the form maps one, otherwise to the
            ' mapped CITY field, otherwise to the city cell expression on the report page.
            If IFXToField.ContainsKey("PERCENTLANDUSE") Then
                myLandUseField = IFXToField("PERCENTLANDUSE")
            ElseIf IFXToField.ContainsKey("CITY") Then
                myLandUseField = IFXToField("CITY")
            Else
                'last resort, use the city field on the report page.
                myLandUseField = "Cell( report$, ""CITY"" )"
            End If

            If Not szCurrentForm = szMajorForm Then
                RunMacro("Launch(""" & szMajorForm & """)")
            End If

            szCurrentField = ""
            ' Cleared before the request so a failed reply still leaves an empty value and the
            ' cursor goes to the city cell afterwards.
            szCurrentField = myDDE.Request("ActiveCell")

            RunMacro("GO( " & myLandUseField & " )")

            bIgnoreComments = MyUtil.GetPrivateProfileInt("Options", "CommentTransfer", 0, szTraIni) <> 0

            'First, put everything on page 1.
            For Each myKeyPair In myRec.Fields
                myData = myKeyPair.Key
                myComment = myKeyPair.Value

                If Not myComment = "" Then
                    Try
                        ' A key ending in a colon is joined with its value to name the choice tag,
                        ' and that tag's field receives "X"; key "COVER:" with value "25" posts
                        ' "X" to the field mapped to "COVER:25".
                        If Strings.Right(myData, 1) = ":" Then
                            'assume this is a site coverage tag.
                            myData = myData & myKeyPair.Value
                            myComment = "X"
                        End If
                        myTagField = ""
                        If Me.IFXToField.ContainsKey(myData) Then
                            myTagField = IFXToField(myData)
                        End If
                        myCommentTag = ""
                        If IFXToComment.ContainsKey(myData) Then
                            myCommentTag = IFXToComment(myData)
                        End If
                        'get rid of the 3 esc key strokes at the end
                        'of the restrictions and override with ours.
                        myComment = RemoveAddComments(myComment)
                        'if the comment tag is the field tag
                        'then the comment will take precedence.
                        If Not myTagField = "" Then
                            ' When a field and its comment share a tag, the comment is cleared
                            ' first so the field text poked next is processed; tags with no field
                            ' mapping go to their comment instead.
                            If IFXToComment.ContainsKey(myData) Then
                                ' field && comment are on same page
                                ' clear the comment to force processing
                                myDDE.Poke("COMMENT_TEXT|" & myTagField, "")
                            End If
                            myDDE.Poke("FIELD_TEXT|" & myTagField, myComment)
                        Else
                            myDDE.Poke("COMMENT_TEXT|" & myCommentTag, myComment)
                        End If
                    Catch ex As System.Collections.Generic.KeyNotFoundException
                        'this should have been caught when we initialized the dictionary.
                    End Try
                End If
            Next


            ' Returns the cursor to the cell that was active before posting, or to the report city
            ' cell when none was read.
            If Not szCurrentField = "" Then
                RunMacro("GO( " & szCurrentField & " )")
            Else
                RunMacro("GO( Cell( report$, ""City"" ) )")
            End If

            ' The Call macro with Leave is run for each address field the form maps, in city,
            ' state, zip, county order.
            If Me.IFXToField.ContainsKey("CITY") Then
                RunMacro("Call( " & IFXToField("CITY") & ", Leave )")
            End If
            If Me.IFXToField.ContainsKey("STATEPROV") Then
                RunMacro("Call( " & IFXToField("STATEPROV") & ", Leave )")
            End If
            If Me.IFXToField.ContainsKey("ZIP") Then
                RunMacro("Call( " & IFXToField("ZIP") & ", Leave )")
            End If
            If Me.IFXToField.ContainsKey("COUNTY") Then
                RunMacro("Call( " & IFXToField("COUNTY") & ", Leave )")
            End If

            ' The off-screen copies and NeighDBID are written for every post, so a later start of
            ' this program finds the same record.
            myDDE.Poke("Offscrn|City", myRec.GetField("CITY"))
            myDDE.Poke("Offscrn|Stateprov", myRec.GetField("STATEPROV"))
            myDDE.Poke("Offscrn|Zip", myRec.GetField("ZIP"))
            myDDE.Poke("Offscrn|County", myRec.GetField("COUNTY"))
            myDDE.Poke("Offscrn|NeighDBID", myRec.Id)

            'if the current form is not the major form
            'and there is a current form, then Launch the
            'current form again.
            If Not szCurrentForm = szMajorForm And Not szCurrentForm = "" Then
                ' "PREVIEW!" needs nothing further, "EXTENDED!" reloads the extended pages, and
                ' any other form is launched again.
                If UCase(szCurrentForm) = "PREVIEW!" Then
                    'Skip to Preview.
                ElseIf UCase(szCurrentForm) = "EXTENDED!" Then
                    'Skip to extended pages of preview
                    RunMacro("LoadExtended")
                Else
                    RunMacro("Launch(""" & szCurrentForm & """)")
                End If
            End If

            RunMacro("SendCommandMessage 248")

            MyUtil.WriteProfileString(szTraIni, "Options", "LogSilent", SaveLogSilent)

            ' Only comment entries whose tag maps back to the same field name are checked; if such
            ' a field now has comment text, the marker is appended to its field text unless a
            ' case-insensitive search already finds it, with no space added between the text and
            ' the marker.
            For Each myKeyPair In CommentToIFX
                myCommentText = ""
                myData = ""
                If IFXToField.ContainsKey(myKeyPair.Value) Then
                    If (IFXToField(myKeyPair.Value) = myKeyPair.Key) Then
                        myCommentText = myDDE.Request("COMMENT_TEXT|" & myKeyPair.Key)
                        If Not myCommentText = "" Then
                            'Got a comment
                            myData = myDDE.Request("FIELD_TEXT|" & myKeyPair.Key)
                            If InStr(myData, "*** See Additional Comments ***", CompareMethod.Text) = 0 Then
                                myDDE.Poke("FIELD_TEXT|" & myKeyPair.Key, myData & "*** See Additional Comments ***")
                            End If
                        End If
                    End If
                End If
            Next
            lblStatus.Text = ""
        Else
            ReportError("Unable to connect to " & AppraisalApp, False)
        End If
    End Sub

    ''' <summary>
    ''' lblStatus is emptied here, so callers that report a status set it after this call.
    ''' </summary>
    Private Sub DisplayData(myRec As NeighborhoodRecord)
        'Description:	Displays the given neighborhood record to the screen

        cmbNeighId.Text = myRec.Id
        txtCity.Text = myRec.GetField("CITY")
        txtDescription.Text = myRec.Description

        lblLastMod.Text = myRec.DateModified
        lblAppraiser.Text = myRec.Appraiser
        lblStatus.Text = ""

    End Sub

    ''' <summary>
    ''' Next and Previous also need the database not to be at the end or start; First, Last, Insert,
    ''' Search and Clear are never disabled here.
    ''' </summary>
    Private Sub EnableButtons()
        'Description:	Enables or disables command buttons depending on the current record


        Dim myTrue As Boolean

        myTrue = Not myRec.Id = ""

        btnNext.Enabled = myTrue And Not myData.AtEnd
        btnPrevious.Enabled = myTrue And Not myData.AtStart
        btnUpdate.Enabled = myTrue
        btnDelete.Enabled = myTrue
        btnLoad.Enabled = myTrue

    End Sub

    ''' <summary>
    ''' With no report name, the first entry of "ActiveReports" is used; the topic passes through
    ''' "System" before the report name, and the result is True whenever the function completes.
    ''' </summary>
    Private Function ConnectToTra(Optional szReport As String = "") As Boolean
        'routine taken from Ceres
        Dim i As Int32

        If szReport = "" Then
            myDDE.Topic = "Query"
            szReport = myDDE.Request("ActiveReports")
            'szReport returns the following if the reports are open:
            '
            '	<report>, <major form>[, <page 1 form>]

            'isolate just the report name:
            i = InStr(szReport, ",")
            If i > 0 Then
                szReport = Mid(szReport, 1, i - 1)
            End If
        End If

        myDDE.Topic = "System"
        myDDE.Topic = szReport 'set topic back to report name.
        ConnectToTra = True
        ' Both names are uppercased so comparisons with "PREVIEW!" and "EXTENDED!", and between
        ' the two forms, ignore case.
        szMajorForm = myDDE.Request("MajorForm")
        szMajorForm = UCase(szMajorForm)
        szCurrentForm = myDDE.Request("ActiveForm")
        szCurrentForm = UCase(szCurrentForm)

        Exit Function


    End Function

    ''' <summary>
    ''' Removes every case-insensitive marker, first the spaced form and then the unspaced one,
    ''' trimming each side and joining them with one space; "Quiet area *** See Additional Comments
    ''' ***" becomes "Quiet area " with a trailing space, and a marker at the start leaves a leading
    ''' space.
    ''' </summary>
    Private Function RemoveAddComments(Text As String) As String
        'local function to remove " *** See Additional Comments ***" from end
        'of string since esc esc esc removes it from the comments even
        'though we appended it when we put in the fields.

        'add " *** See Additional Comments ***" to the end of comments and
        'esc esc esc to the end of fields is required to tell Ceres
        'to put out the word "See comments for additional neighborhood
        'information" in the report where necessary.

        Dim i As Integer

        i = InStr(Text, "*** See Additional Comments ***", CompareMethod.Text)
        Do While i > 0
            'Use trim instead of CleanString since a space in the text
            'is valid and cleanstring removes all spaces.
            Text = Trim(Strings.Left(Text, i - 1)) & " " & Trim(Mid(Text, i + Len("*** See Additional Comments ***")))
            i = InStr(Text, "*** See Additional Comments ***", CompareMethod.Text)
        Loop

        i = InStr(Text, "***See Additional Comments***", CompareMethod.Text)
        Do While i > 0
            'Use trim instead of CleanString since a space in the text
            'is valid and cleanstring removes all spaces.
            Text = Trim(Strings.Left(Text, i - 1)) & " " & Trim(Mid(Text, i + Len("***See Additional Comments***")))
            i = InStr(Text, "***See Additional Comments***", CompareMethod.Text)
        Loop

        RemoveAddComments = Text

    End Function

    ''' <summary>
    ''' Choosing an Id from the list runs the same search and display as the Search button.
    ''' </summary>
    Private Sub cmbNeighId_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbNeighId.SelectedIndexChanged
        ' Removing the selected Id from the list leaves no selection, which Mono reports here too.
        If cmbNeighId.SelectedIndex < 0 Then Exit Sub
        btnSearch_Click(sender, e)

    End Sub

    Private Sub mnuAbout_Click(sender As System.Object, e As System.EventArgs) Handles mnuAbout.Click
        My.Forms.AboutForm.Show()
    End Sub

    Private Sub LogFileToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LogFileToolStripMenuItem.Click
        ' The log is opened from the data folder, and the help file from the program's own
        ' directory.
        MyUtil.ShowInNotepad(MyUtil.AddDirSep(DataFolder) & "Neigh.Log")

    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        MyUtil.DisplayFile(My.Application.Info.DirectoryPath & "\HelpFile.htm")

    End Sub

    ''' <summary>
    ''' Wraps the macro text as "[RunMacro(...)]" and runs it on the current topic, so
    ''' RunMacro("LoadExtended") sends "[RunMacro(LoadExtended)]" to the connected report.
    ''' </summary>
    Private Sub RunMacro(macro As String)
        Dim MacroMsg As String
        MacroMsg = "[RunMacro(" & macro & ")]"
        myDDE.Execute(MacroMsg)
    End Sub
End Class
