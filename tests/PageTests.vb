Imports System.Reflection
Imports ContactsSortOrderHost
Imports ElnetoShared

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test opens the page as the options dialog does (the example host), on an Outlook store
''' written to a temporary folder, with the page's settings section cleared first.
''' </summary>
Public Class PageTests
    Implements IDisposable

    ''' <summary>
    ''' The settings section that the page reads and writes under the program's title, through
    ''' SaveSetting and GetSetting.
    ''' </summary>
    Const Section As String = "ContactsSortOrder"
    ''' <summary>
    ''' A line that is not a contact; tests check that updating writes it back unchanged and does
    ''' not count it.
    ''' </summary>
    Const DistList As String = "DistListItem" & vbTab & "Friends"
    ''' <summary>
    ''' A fresh random folder for each test object, so no test sees another's store.
    ''' </summary>
    Private ReadOnly m_store As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly m_hosts As New List(Of Host)

    Public Sub New()
        Try
            DeleteSetting(YSUtil_GetAppTitle, Section)
        Catch
        End Try
        Directory.CreateDirectory(m_store)
        Environment.SetEnvironmentVariable("OUTLOOK_STORE", m_store)
        WriteFolder("Contacts", Contact("Smith, John", "John", "Smith", "Acme"), DistList)
        WriteFolder("Business", Contact("Globex", "", "", "Globex"))
    End Sub

    ''' <summary>
    ''' Hosts are disposed before the store folder is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each theHost As Host In m_hosts
            theHost.Dispose()
        Next
        Directory.Delete(m_store, True)
    End Sub

    <Fact> Public Sub OpenPageRestoresSavedValuesAndIsNotDirty()
        Dim page As Host = Open()
        ' With the section cleared, the page shows its default format and lists no folders.
        Assert.Equal("Last Name, First Name (Company Name)", Find(Of ComboBox)(page, "cboSortBy").Text)
        Assert.Empty(FolderList(page))
        ' Settings are written straight into the section, then a new page must load them: format
        ' 1, both check boxes and one folder.
        SaveSetting(YSUtil_GetAppTitle, Section, "SortByIndex", "1")
        SaveSetting(YSUtil_GetAppTitle, Section, "StripSingleQuotes", "1")
        SaveSetting(YSUtil_GetAppTitle, Section, "SwapNames", "1")
        SaveFolders("Business")
        page = Open()
        Assert.Equal(1, Find(Of ComboBox)(page, "cboSortBy").SelectedIndex)
        Assert.Equal({"Business"}, FolderList(page))
        Assert.True(Find(Of CheckBox)(page, "chkStripSingleQuotes").Checked)
        Assert.True(Find(Of CheckBox)(page, "chkSwapNames").Checked)
        ' Loading saved values must not count as an edit.
        Assert.False(page.Page.Dirty)
    End Sub

    <Fact> Public Sub OpenPageShowsLoadValuesErrorForBadSortByIndex()
        ' The theory below uses formats 0 to 5, so 9 names none; loading must report this in a
        ' message box whose text begins "Error occurred." and carries the page's LastLineNumber of
        ' 4.
        SaveSetting(YSUtil_GetAppTitle, Section, "SortByIndex", "9")
        Dim message As String = Nothing
        Open(message)
        Assert.StartsWith("Error occurred.", message)
        Assert.Contains("LastLineNumber: 4", message)
    End Sub

    ''' <summary>
    ''' Pick answers the folder picker; the page must then be dirty and must have told its host,
    ''' which turns Apply on.
    ''' </summary>
    <Fact> Public Sub ChooseFolderListsOneFolderAndTellsHost()
        Dim page As Host = Open()
        Pick(page, "cmdChooseSingleFolder", "Business")
        Assert.Equal({"Business"}, FolderList(page))
        Assert.True(page.Page.Dirty)
        Assert.True(page.ApplyButton.Enabled)
    End Sub

    <Fact> Public Sub ChooseMultiFolderListsSeveralFolders()
        Dim page As Host = Open()
        Pick(page, "cmdChooseMultiFolder", "Business", "Contacts")
        Assert.Equal({"Business", "Contacts"}, FolderList(page))
        Assert.True(page.ApplyButton.Enabled)
    End Sub

    <Fact> Public Sub EditingFormatOrCheckBoxMakesPageDirty()
        ' Each edit gets a fresh page, since after the first edit a shared page would already be
        ' dirty.
        For Each edit As Action(Of Host) In {
                Sub(h) Find(Of ComboBox)(h, "cboSortBy").SelectedIndex = 0,
                Sub(h) Find(Of CheckBox)(h, "chkStripSingleQuotes").CheckState = CheckState.Checked,
                Sub(h) Find(Of CheckBox)(h, "chkSwapNames").CheckState = CheckState.Checked}
            Dim page As Host = Open()
            edit(page)
            Assert.True(page.Page.Dirty)
            Assert.True(page.ApplyButton.Enabled)
        Next
    End Sub

    ''' <summary>
    ''' Apply must clear Dirty, and a newly opened page must load back every value set here.
    ''' </summary>
    <Fact> Public Sub ApplySavesValuesForANewPage()
        Dim page As Host = Open()
        Find(Of ComboBox)(page, "cboSortBy").SelectedIndex = 4
        Find(Of CheckBox)(page, "chkStripSingleQuotes").CheckState = CheckState.Checked
        Find(Of CheckBox)(page, "chkSwapNames").CheckState = CheckState.Checked
        Pick(page, "cmdChooseMultiFolder", "Business", "Contacts")
        page.Page.Apply()
        Assert.False(page.Page.Dirty)
        page = Open()
        Assert.Equal(4, Find(Of ComboBox)(page, "cboSortBy").SelectedIndex)
        Assert.True(Find(Of CheckBox)(page, "chkStripSingleQuotes").Checked)
        Assert.True(Find(Of CheckBox)(page, "chkSwapNames").Checked)
        Assert.Equal({"Business", "Contacts"}, FolderList(page))
    End Sub

    ''' <summary>
    ''' Only the log text written after logLength is searched, since the log file is shared and may
    ''' hold earlier runs. Format 3 turns Smith into "Smith, John (Acme)", and the list line is
    ''' neither changed nor counted.
    ''' </summary>
    <Fact> Public Sub UpdateContactsRewritesFileAsSkipsOtherItemsAndLogs()
        SaveFolders("Contacts")
        Dim logLength As Integer = If(File.Exists(CLog.LogFile()), File.ReadAllText(CLog.LogFile()).Length, 0)
        Assert.Equal("Updated 1 items in 1 folder", Update(3))
        Assert.Equal({Contact("Smith, John (Acme)", "John", "Smith", "Acme"), DistList}, ReadFolder("Contacts"))
        Assert.Contains("Updated 1 items in 1 folder", File.ReadAllText(CLog.LogFile()).Substring(logLength))
    End Sub

    ''' <summary>
    ''' With an edit not applied, clicking the sort button must give only the message and leave the
    ''' folder file byte for byte as it was.
    ''' </summary>
    <Fact> Public Sub UpdateContactsIsRefusedWhileEditsAreUnapplied()
        SaveFolders("Contacts")
        Dim page As Host = Open()
        Find(Of CheckBox)(page, "chkSwapNames").CheckState = CheckState.Checked
        Dim before As String() = ReadFolder("Contacts")
        Assert.Equal("You must click Apply before continuing.", MessageOf(Sub() Find(Of Button)(page, "cmdPerformSort").PerformClick()))
        Assert.Equal(before, ReadFolder("Contacts"))
    End Sub

    ''' <summary>
    ''' Help for a control is sent once; pointing again sends nothing until ResetHelpText, which
    ''' answers "ok", and then the same help comes back.
    ''' </summary>
    <Fact> Public Sub PointingAtAControlSendsItsHelpOnceUntilReset()
        Dim page As Host = Open()
        PointAt(page, "cmdChooseSingleFolder")
        Assert.Equal("Choose one folder to operate on.", page.HelpBox.Text)
        page.HelpBox.Text = ""
        PointAt(page, "cmdChooseSingleFolder")
        Assert.Equal("", page.HelpBox.Text)
        Assert.Equal("ok", page.Page.SendPropMessage("ResetHelpText", ""))
        PointAt(page, "cmdChooseSingleFolder")
        Assert.Equal("Choose one folder to operate on.", page.HelpBox.Text)
    End Sub

    ''' <summary>
    ''' seen starts with "", so an empty help text fails just as a help text repeated from another
    ''' control does.
    ''' </summary>
    <Fact> Public Sub EveryControlSendsItsOwnHelp()
        Dim page As Host = Open()
        Dim seen As New HashSet(Of String) From {""}
        For Each name As String In {"frameSettings", "lblSortBy", "cboSortBy", "lblSortFolders", "lstSortFolders", "cmdChooseSingleFolder", "cmdChooseMultiFolder",
                                    "chkStripSingleQuotes", "chkSwapNames", "cmdPerformSort", "frameProgress", "lblFolderName", "ProgressBar1"}
            PointAt(page, name)
            Assert.True(seen.Add(page.HelpBox.Text), name)
        Next
    End Sub

    ''' <summary>
    ''' Enabled can only be written, so its effect is checked on the page's controls.
    ''' </summary>
    <Fact> Public Sub DisablingThePageDisablesItsControls()
        Dim page As Host = Open()
        page.Page.Enabled = False
        Assert.False(Find(Of Button)(page, "cmdPerformSort").Enabled)
        Assert.False(Find(Of ComboBox)(page, "cboSortBy").Enabled)
        page.Page.Enabled = True
        Assert.True(Find(Of Button)(page, "cmdPerformSort").Enabled)
    End Sub

    ''' <summary>
    ''' Columns are the format and the expected FileAs for a contact with names and company, one
    ''' with only a company, and one with only names; "old" means the format leaves that contact
    ''' alone. Contact copies FileAs into Subject, so each format must set both.
    ''' </summary>
    <Theory>
    <InlineData(0, "Smith, John", "old", "Doe, Jane")>
    <InlineData(1, "John Smith", "old", "Jane Doe")>
    <InlineData(2, "Acme", "Globex", "old")>
    <InlineData(3, "Smith, John (Acme)", "Globex", "Doe, Jane")>
    <InlineData(4, "Acme (Smith, John)", "Globex", "old")>
    <InlineData(5, "old", "old", "old")>
    Public Sub EachFormatBuildsFileAsAndSubject(ByVal sortByIndex As Integer, ByVal nameAndCompany As String, ByVal companyOnly As String, ByVal nameOnly As String)
        WriteFolder("Contacts", Contact("old", "John", "Smith", "Acme"), Contact("old", "", "", "Globex"), Contact("old", "Jane", "Doe", ""))
        SaveFolders("Contacts")
        Update(sortByIndex)
        Assert.Equal({Contact(nameAndCompany, "John", "Smith", "Acme"), Contact(companyOnly, "", "", "Globex"), Contact(nameOnly, "Jane", "Doe", "")}, ReadFolder("Contacts"))
    End Sub

    ''' <summary>
    ''' Only "'Brown, Bob'", "'X'" and "'" begin and end with a quote, and a single quote counts as
    ''' both ends. Their FileAs and names lose the quotes: "'X'" becomes "X" and the names "'"
    ''' become "". Subject keeps the old FileAs. "'Solo" is left as it was, so 3 items are updated
    ''' under format 5, which changes nothing else.
    ''' </summary>
    <Fact> Public Sub StripQuotesOnlyWhereFileAsIsQuotedAtBothEnds()
        WriteFolder("Contacts", Contact("'Brown, Bob'", "'Bob", "Brown'", ""), Contact("'Solo", "'Al", "Jones'", ""), Contact("'X'", "'", "'", ""), Contact("'", "Al", "Jones", ""))
        SaveFolders("Contacts")
        SaveSetting(YSUtil_GetAppTitle, Section, "StripSingleQuotes", "1")
        Assert.Equal("Updated 3 items in 1 folder", Update(5))
        Assert.Equal({Contact("Brown, Bob", "Bob", "Brown", "", "'Brown, Bob'"), Contact("'Solo", "'Al", "Jones'", ""), Contact("X", "", "", "", "'X'"), Contact("", "Al", "Jones", "", "'")}, ReadFolder("Contacts"))
    End Sub

    ''' <summary>
    ''' Format 1 writes first name then last name. "Smith John" and the swapped name fields show
    ''' that the swap came first.
    ''' </summary>
    <Fact> Public Sub SwapNamesRunsBeforeTheFormat()
        WriteFolder("Contacts", Contact("old", "John", "Smith", "Acme"))
        SaveFolders("Contacts")
        SaveSetting(YSUtil_GetAppTitle, Section, "SwapNames", "1")
        Update(1)
        Assert.Equal({Contact("Smith John", "Smith", "John", "Acme")}, ReadFolder("Contacts"))
    End Sub

    ''' <summary>
    ''' No file backs the folder "Gone", so it must be skipped without stopping the run, yet the
    ''' status still counts 2 folders.
    ''' </summary>
    <Fact> Public Sub SavedFolderThatNamesNoFolderIsSkipped()
        SaveFolders("Gone", "Contacts")
        Assert.Equal("Updated 1 items in 2 folders", Update(3))
        Assert.Equal(Contact("Smith, John (Acme)", "John", "Smith", "Acme"), ReadFolder("Contacts")(0))
    End Sub

    ''' <summary>Shows a new host with its page; message gets the text of a message box that loading opened.</summary>
    Private Function Open(Optional ByRef message As String = Nothing) As Host
        ' Each host is kept so that Dispose can close it.
        Dim theHost As New Host
        m_hosts.Add(theHost)
        ' A message box shown while the page loads is closed, and its text is returned in message
        ' instead of blocking the test.
        message = MessageOf(AddressOf theHost.Show)
        Return theHost
    End Function

    ''' <summary>Runs Update Contacts on a new page with the given format and returns its status line.</summary>
    Private Function Update(ByVal sortByIndex As Integer) As String
        ' The format is saved before the page opens, because the page reads it on load. The click
        ' must open no message box, and the status label's text is returned.
        SaveSetting(YSUtil_GetAppTitle, Section, "SortByIndex", CStr(sortByIndex))
        Dim page As Host = Open()
        Assert.Null(MessageOf(Sub() Find(Of Button)(page, "cmdPerformSort").PerformClick()))
        Return Find(Of Label)(page, "lblFolderName").Text
    End Function

    Private Shared Function Find(Of T As Control)(ByVal theHost As Host, ByVal name As String) As T
        ' The page is searched as a Control, children included; a name that matches no control
        ' throws at index 0.
        Return CType(CType(theHost.Page, Control).Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function FolderList(ByVal theHost As Host) As String()
        ' The list holds folder names as plain strings.
        Return Find(Of ListBox)(theHost, "lstSortFolders").Items.Cast(Of String)().ToArray()
    End Function

    Private Shared Sub PointAt(ByVal theHost As Host, ByVal name As String)
        ' Calls the protected OnMouseMove through reflection to raise MouseMove, as if the pointer
        ' had moved over the control.
        GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Find(Of Control)(theHost, name), {New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0)})
    End Sub

    ''' <summary>Runs action and answers the first modal window that it opens, so that no test hangs.</summary>
    Private Shared Sub WithModal(ByVal action As Action, ByVal answer As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread while a modal loop runs, so the tick can
        ' find and answer the dialog. If action opens none, the timer is disposed when action
        ' returns.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim modal As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                       If modal IsNot Nothing Then
                                           ' The timer stops before answering, so only the first
                                           ' modal window is answered.
                                           timer.Stop()
                                           answer(modal)
                                       End If
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ''' <summary>The text of the message box that action opens, closed with OK; Nothing when none opens.</summary>
    Private Shared Function MessageOf(ByVal action As Action) As String
        Dim message As String = Nothing
        WithModal(action, Sub(box)
                              ' Expects the modal form to keep its text in a non-public field
                              ' named msgbox_text.
                              message = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                              box.Close()
                          End Sub)
        Return message
    End Function

    ''' <summary>Clicks a folder button and picks the named folders in the picker.</summary>
    Private Shared Sub Pick(ByVal theHost As Host, ByVal button As String, ByVal ParamArray folders As String())
        WithModal(Sub() Find(Of Button)(theHost, button).PerformClick(),
                  Sub(picker)
                      ' The picker must hold exactly one ListBox, or Single throws. Each row is
                      ' selected exactly when its shown name is requested, which also clears rows
                      ' the page selected beforehand.
                      Dim list As ListBox = picker.Controls.OfType(Of ListBox)().Single()
                      For i As Integer = 0 To list.Items.Count - 1
                          list.SetSelected(i, folders.Contains(list.GetItemText(list.Items(i))))
                      Next
                      picker.AcceptButton.PerformClick()
                  End Sub)
    End Sub

    Private Sub SaveFolders(ByVal ParamArray names As String())
        SaveSetting(YSUtil_GetAppTitle, Section, "FolderCount", CStr(names.Length))
        For i As Integer = 0 To names.Length - 1
            SaveSetting(YSUtil_GetAppTitle, Section, "FolderName" & CStr(i), names(i))
            SaveSetting(YSUtil_GetAppTitle, Section, "FolderEntryId" & CStr(i), names(i))
            SaveSetting(YSUtil_GetAppTitle, Section, "FolderStoreId" & CStr(i), m_store)
        Next
    End Sub

    Private Shared Function Contact(ByVal fileAs As String, ByVal firstName As String, ByVal lastName As String, ByVal company As String, Optional ByVal subject As String = Nothing) As String
        Return String.Join(vbTab, "ContactItem", fileAs, firstName, lastName, company, If(subject, fileAs))
    End Function

    Private Sub WriteFolder(ByVal name As String, ByVal ParamArray lines As String())
        ' Replaces the whole folder file, so a test can swap the constructor's contents for its
        ' own.
        File.WriteAllLines(Path.Combine(m_store, name & ".txt"), lines)
    End Sub

    Private Function ReadFolder(ByVal name As String) As String()
        Return File.ReadAllLines(Path.Combine(m_store, name & ".txt"))
    End Function
End Class
