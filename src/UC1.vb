' Rewrites the FileAs and Subject of Outlook contacts in chosen folders to a selected name format,
' and can also strip surrounding single quotes and swap first and last names. Settings live in the
' Visual Basic settings store, under the app title and the ContactsSortOrder section. LoadValues
' fills the controls from that store on load, and Apply writes them back. Each control change goes
' through SetDirty, and the sort button will not run until Apply has cleared the dirty flag. The
' host object given to SetHost supplies the Outlook application, the engine that opens folders by
' ID, and the hot-help display fed by the mouse-move handlers.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports ElnetoShared
Imports ElnetoInterfaceEngine

''' <summary>
''' Exposed to COM under the ProgId above; the host reaches it through the IModulePropAPI members,
''' and every Outlook and help call goes through m_host, so SetHost must come before the buttons are
''' used.
''' </summary>
<System.Runtime.InteropServices.ProgId("UC1_NET.UC1")> Public Class UC1
    Implements IModulePropAPI

    ''' <summary>
    ''' Settings section for every value this page reads or writes; it is also the log section and
    ''' the section for language strings.
    ''' </summary>
    Const m_section As String = "ContactsSortOrder"
    Const m_friendlyName As String = "Contacts Sort Order"
    ''' <summary>
    ''' Sort modes are combo-box indexes: each value must equal the position of the matching text
    ''' added to cboSortBy in LoadValues, because cmdPerformSort compares SelectedIndex against
    ''' them.
    ''' </summary>
    Const m_sortByLastNameFirstName As Integer = 0
    Const m_sortByFirstNameLastName As Integer = 1
    Const m_sortByCompanyName As Integer = 2
    Const m_sortByLastNameFirstNameCompanyName As Integer = 3
    Const m_sortByCompanyNameLastNameFirstName As Integer = 4
    Const m_sortByNoChange As Integer = 5

    ''' <summary>
    ''' Late-bound host (Option Strict Off): OnStatusChange, OutlookApplication, engine and
    ''' SetHotHelp are resolved at run time, so a host lacking one fails only when that call is
    ''' reached.
    ''' </summary>
    Dim m_host As Object
    ''' <summary>
    ''' Set by user edits after loading; Apply clears it, and cmdPerformSort refuses to run while it
    ''' is set, so a sort uses settings that have been saved.
    ''' </summary>
    Dim m_isDirty As Boolean
    ''' <summary>
    ''' True only while UserControl_Show loads the controls, so the change events that LoadValues
    ''' triggers do not mark the page dirty.
    ''' </summary>
    Dim m_initializing As Boolean
    ''' <summary>
    ''' Chosen folders keyed by EntryId &amp; ":" &amp; StoreId; LoadValues rebuilds it from
    ''' settings, the folder pickers receive it, and Apply writes it back in enumeration order.
    ''' </summary>
    Dim m_searchFolderList As Dictionary(Of String, CFolder)
    ''' <summary>
    ''' Name of the control whose help was last sent to the host; an empty value makes the next
    ''' mouse move send help again.
    ''' </summary>
    Private m_lastHotHelp As String
    ''' <summary>
    ''' Error text sent with each hot-help update; RefreshErrorState resets it to empty.
    ''' </summary>
    Private m_errorState As String
    ''' <summary>
    ''' Help text per control Name, built by LoadHelpText from m_langStrings.
    ''' </summary>
    Dim m_helpTexts As Dictionary(Of String, String)
    Dim m_langStrings As Dictionary(Of String, String)

    ''' <summary>
    ''' Shared handler for each edit: outside loading it marks the page dirty and tells the host its
    ''' status changed, then it always resets the error state and hot help. A failure, such as a
    ''' host without OnStatusChange, is shown in a message box instead of reaching the event source.
    ''' </summary>
    Private Sub SetDirty()
        On Error GoTo ErrorHandler

        If m_initializing = False Then
            m_isDirty = True
            If Not (m_host Is Nothing) Then
                m_host.OnStatusChange()
            End If
        End If
        RefreshErrorState()

        Exit Sub

ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, , "ContactsSortOrder.SetDirty")

    End Sub

    ''' <summary>
    ''' A text change, including a new sort mode, marks the page dirty, so the sort button stays
    ''' blocked until Apply saves it.
    ''' </summary>
    Private Sub cboSortBy_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboSortBy.TextChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' cmdPerformSort reads this option from the saved setting, not from the check box, so the
    ''' dirty flag set here forces Apply first.
    ''' </summary>
    Private Sub chkStripSingleQuotes_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkStripSingleQuotes.CheckStateChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' As with the strip option, the sort reads the saved SwapNames value, so this change must be
    ''' applied before sorting.
    ''' </summary>
    Private Sub chkSwapNames_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSwapNames.CheckStateChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Passes True as the second argument to PickOutlookFolders together with the current folder
    ''' list; on a True result it rebuilds lstSortFolders from m_searchFolderList and marks the page
    ''' dirty, and otherwise leaves the list box and dirty flag untouched.
    ''' </summary>
    Private Sub cmdChooseMultiFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseMultiFolder.Click
        Dim ep As New CExtendedMAPIProperties
        Dim OutlookApplication As Outlook.Application
        On Error GoTo ErrorHandler

        OutlookApplication = m_host.OutlookApplication
        ' The language string at index 1 is handed to the picker; the same string is the
        ' frameSettings help in LoadHelpText.
        If ep.PickOutlookFolders(OutlookApplication, True, m_searchFolderList, YSUtil_GetHelpForControl(m_langStrings, 1), "") = True Then
            Dim en As Dictionary(Of String, CFolder).Enumerator
            Dim en2 As KeyValuePair(Of String, CFolder)
            ' The list box is cleared and refilled with names only, in dictionary enumeration
            ' order, which is also the order in which Apply numbers the saved folders.
            lstSortFolders.Items.Clear()
            en = m_searchFolderList.GetEnumerator
            While en.MoveNext()
                en2 = en.Current
                lstSortFolders.Items.Add(en2.Value.Name)
            End While
            en.Dispose()
            SetDirty()
        End If

        Exit Sub

ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, , "ContactsSortOrder.ChooseMultiFolderButton")

    End Sub

    ''' <summary>
    ''' Same flow as the multi-folder button, but passes False as the second argument to
    ''' PickOutlookFolders, and its error handler also clears Err after showing the message.
    ''' </summary>
    Private Sub cmdChooseSingleFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseSingleFolder.Click
        Dim ep As New CExtendedMAPIProperties
        Dim OutlookApplication As Outlook.Application
        On Error GoTo ErrorHandler

        OutlookApplication = m_host.OutlookApplication
        If ep.PickOutlookFolders(OutlookApplication, False, m_searchFolderList, YSUtil_GetHelpForControl(m_langStrings, 1), "") = True Then
            Dim en As Dictionary(Of String, CFolder).Enumerator
            Dim en2 As KeyValuePair(Of String, CFolder)
            lstSortFolders.Items.Clear()
            en = m_searchFolderList.GetEnumerator
            While en.MoveNext()
                en2 = en.Current
                lstSortFolders.Items.Add(en2.Value.Name)
            End While
            en.Dispose()
            SetDirty()
        End If
        OutlookApplication = Nothing

        Exit Sub

ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, , "ContactsSortOrder.ChooseSingleFolderButton")
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Creates a new CLog for each message and saves it under the ContactsSortOrder section, tagged
    ''' with the calling function name.
    ''' </summary>
    Private Sub WriteToLog(ByVal functionName As String, ByVal msg As String)
        Dim log As New CLog
        log.SaveMessage(m_section, functionName, msg, False)
        log = Nothing
    End Sub

    ''' <summary>
    ''' Processes each saved folder. For each ContactItem it optionally strips quotes, optionally
    ''' swaps names, and builds a FileAs from the chosen mode, then saves the item only when one of
    ''' these steps changed it. The folder list, SwapNames and StripSingleQuotes come from saved
    ''' settings, while the mode comes from cboSortBy; the dirty check makes them agree. An error
    ''' stops the whole run after a message, and contacts already saved keep their changes.
    ''' </summary>
    Private Sub cmdPerformSort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPerformSort.Click
        Dim iEngine As IEngineAPI
        Dim OutlookApplication As Outlook.Application
        Dim OutlookNameSpace As Outlook.NameSpace
        Dim MAPIFolder As Outlook.MAPIFolder
        Dim outlookItems As Outlook.Items
        Dim itmx As Object
        Dim outlookItem As Outlook.ContactItem
        Dim FolderEntryId, FolderStoreId, FolderName As String
        Dim saveChanges As Boolean
        Dim curItemIndex As Integer
        Dim itemsUpdated As Integer
        Dim cnt As Integer
        Dim NewFileAs As String
        Dim CompanyAndName As String
        ' Progress marker shown in the error message; it is set to increasing even values as the
        ' run reaches each stage, so the reported number tells which stage failed.
        Dim LastLineNumber As Integer = 2
        Dim outlookRoot As Outlook.MAPIFolder
        Dim SwapNames As Integer
        Dim StripSingleQuotes As Integer
        Dim fChar, lChar As String
        Dim sortByIndex As Integer
        Dim tmp As String
        Dim folderIndex As Integer
        Dim itemCount As Integer
        On Error GoTo ErrorHandler

        ' Unsaved edits would make the saved folder list and options differ from what the page
        ' shows, so the run is blocked until Apply clears the flag.
        If m_isDirty = True Then
            MsgBox("You must click Apply before continuing.", MsgBoxStyle.OkOnly, m_friendlyName)
            Exit Sub
        End If
        OutlookApplication = m_host.OutlookApplication
        LastLineNumber = 4
        OutlookNameSpace = OutlookApplication.GetNamespace("MAPI")
        outlookRoot = OutlookNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        LastLineNumber = 6
        ' FolderCount bounds the loop; an index with missing entries is skipped rather than ending
        ' the loop.
        cnt = CInt(GetSetting(YSUtil_GetAppTitle, m_section, "FolderCount", "0"))
        itemsUpdated = 0
        sortByIndex = cboSortBy.SelectedIndex
        ' Check states are stored as numbers; any nonzero value, checked or indeterminate, turns
        ' the option on below.
        SwapNames = CInt(GetSetting(YSUtil_GetAppTitle, m_section, "SwapNames", CStr(0)))
        StripSingleQuotes = CInt(GetSetting(YSUtil_GetAppTitle, m_section, "StripSingleQuotes", CStr(0)))
        For folderIndex = 0 To cnt - 1
            FolderName = GetSetting(YSUtil_GetAppTitle, m_section, "FolderName" & CStr(folderIndex), "Not Found")
            FolderEntryId = GetSetting(YSUtil_GetAppTitle, m_section, "FolderEntryId" & CStr(folderIndex), "Not Found")
            FolderStoreId = GetSetting(YSUtil_GetAppTitle, m_section, "FolderStoreId" & CStr(folderIndex), "Not Found")
            ' A folder index is skipped when its name or entry ID is missing from the settings.
            If FolderName <> "Not Found" And FolderEntryId <> "Not Found" Then
                If FolderEntryId = "Uninitialized" Then 'Meaning they chose the Contacts folder
                    ' The stored marker is replaced with the real IDs of the default Contacts
                    ' folder, so YSGetFolder can open it like any other folder.
                    MAPIFolder = OutlookNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
                    FolderEntryId = MAPIFolder.EntryID
                    FolderStoreId = MAPIFolder.StoreID
                    MAPIFolder = Nothing
                End If
                ' Refreshing the label at once keeps the folder name visible while the long item
                ' loop below runs.
                lblFolderName.Text = "Folder: " & FolderName
                lblFolderName.Visible = True
                lblFolderName.Refresh()
                LastLineNumber = 10
                iEngine = m_host.engine
                ' The engine opens the folder by entry and store ID; a Nothing result skips the
                ' folder without a message.
                MAPIFolder = iEngine.YSGetFolder(FolderEntryId, FolderStoreId)
                iEngine = Nothing
                If Not (MAPIFolder Is Nothing) Then
                    outlookItems = MAPIFolder.Items
                    If outlookItems.Count > 0 Then
                        ' Minimum 1 keeps Value = 1 valid for the first item; with 40 items the
                        ' range is 1 to 41 and the loop sets Values 1 to 40.
                        ProgressBar1.Minimum = 1
                        ProgressBar1.Maximum = outlookItems.Count + 1
                        ProgressBar1.Enabled = True
                        WriteToLog("cmdPerfromSort", "Working on folder " & MAPIFolder.Name & " with " & CStr(outlookItems.Count) & " items, sorting by " & cboSortBy.SelectedText & "(" & CStr(sortByIndex) & ")")
                        ' Count is read once; Outlook item indexes are 1-based, so the loop walks
                        ' 1 to itemCount.
                        itemCount = outlookItems.Count
                        For curItemIndex = 1 To itemCount
                            ProgressBar1.Value = curItemIndex
                            ProgressBar1.Refresh()
                            itmx = outlookItems.Item(curItemIndex)
                            ' Items whose type name is not ContactItem are passed over without
                            ' being changed or counted.
                            If OutlookTypeName(itmx) = "ContactItem" Then
                                LastLineNumber = 12
                                outlookItem = itmx
                                ' saveChanges records whether any step below changed the contact,
                                ' so each contact is saved at most once.
                                saveChanges = False
                                WriteToLog("cmdPerfromSort", "Working on contact " & curItemIndex & ": " & outlookItem.FileAs & " (" & outlookItem.CompanyAndFullName & ")")
                                'Check the FileAs for quotes
                                LastLineNumber = 14
                                If StripSingleQuotes <> 0 Then
                                    fChar = Strings.Left(outlookItem.FileAs, 1)
                                    lChar = Strings.Right(outlookItem.FileAs, 1)
                                    ' Quotes are stripped only when FileAs both starts and ends
                                    ' with one. Example: "'Smith, John'" becomes "Smith, John", and
                                    ' a lone "'" becomes empty.
                                    If fChar = "'" And lChar = "'" Then
                                        ' Mid needs a non-negative length, which the Math.Max
                                        ' guard ensures for a one-character FileAs.
                                        tmp = Mid(outlookItem.FileAs, 2, Math.Max(Len(outlookItem.FileAs) - 2, 0))
                                        outlookItem.FileAs = tmp
                                        saveChanges = True
                                        'Need to strip out the single quotes, then reconstruct the FirstName, LastName, and Company Name based on the stripped FileAs name
                                        'First the first name
                                        fChar = Strings.Left(outlookItem.FirstName, 1)
                                        ' Only a leading quote is removed from FirstName and only
                                        ' a trailing one from LastName: "'Ann" becomes "Ann" and
                                        ' "Lee'" becomes "Lee"; saveChanges is already set by the
                                        ' FileAs edit above.
                                        If fChar = "'" Then
                                            If Len(outlookItem.FirstName) > 1 Then
                                                outlookItem.FirstName = Mid(outlookItem.FirstName, 2, Len(outlookItem.FirstName) - 1)
                                            Else
                                                outlookItem.FirstName = ""
                                            End If
                                        End If
                                        'Now the last name
                                        lChar = Strings.Right(outlookItem.LastName, 1)
                                        If lChar = "'" Then
                                            If Len(outlookItem.LastName) > 1 Then
                                                outlookItem.LastName = Mid(outlookItem.LastName, 1, Len(outlookItem.LastName) - 1)
                                            Else
                                                outlookItem.LastName = ""
                                            End If
                                        End If
                                    End If 'If fchar and lchar are ' 
                                End If 'If StripSingleQuotes

                                'Handle swap names, if requested
                                ''Note that swapping names does not change the CompanyName
                                '''But it does change the FullName
                                LastLineNumber = 16
                                ' Swapping runs after stripping and before FileAs is built, so the
                                ' new FileAs uses the swapped names. Example: First John, Last
                                ' Smith in Last Name, First Name mode becomes First Smith, Last
                                ' John, and FileAs "John, Smith".
                                If SwapNames <> 0 Then
                                    tmp = outlookItem.FirstName
                                    outlookItem.FirstName = outlookItem.LastName
                                    outlookItem.LastName = tmp
                                    saveChanges = True
                                End If
                                'Calculate the new FileAs string based on the selected FileAs type
                                LastLineNumber = 18
                                ' Both strings are reset for each contact so that one contact's
                                ' result cannot carry over to the next.
                                NewFileAs = ""
                                CompanyAndName = ""
                                ' The m_sortBy constants match the item order added to cboSortBy
                                ' in LoadValues. Reordering the combo items changes which format
                                ' each index produces. m_sortByNoChange and an unselected combo
                                ' (-1) match no branch, so NewFileAs stays empty and FileAs is
                                ' left alone.
                                If sortByIndex = m_sortByLastNameFirstNameCompanyName Then
                                    ' Builds Last, First from whichever name parts exist, then
                                    ' appends the company in parentheses; with no names it falls
                                    ' back to the company alone. Example: Smith, John, Acme gives
                                    ' "Smith, John (Acme)", and First Ann with no company gives
                                    ' "Ann".
                                    If outlookItem.LastName <> "" Then
                                        NewFileAs = outlookItem.LastName
                                        If outlookItem.FirstName <> "" Then
                                            NewFileAs = NewFileAs & ", " & outlookItem.FirstName
                                        End If
                                    Else
                                        If outlookItem.FirstName <> "" Then
                                            NewFileAs = outlookItem.FirstName
                                        End If
                                    End If
                                    If NewFileAs <> "" Then
                                        If outlookItem.CompanyName <> "" Then
                                            NewFileAs = NewFileAs & " (" & outlookItem.CompanyName & ")"
                                        End If
                                    Else
                                        If outlookItem.CompanyName <> "" Then
                                            NewFileAs = outlookItem.CompanyName
                                        End If
                                    End If
                                ElseIf sortByIndex = m_sortByCompanyNameLastNameFirstName Then
                                    If outlookItem.LastName <> "" Then
                                        CompanyAndName = outlookItem.LastName
                                        If outlookItem.FirstName <> "" Then
                                            CompanyAndName = CompanyAndName & ", " & outlookItem.FirstName
                                        End If
                                    Else
                                        If outlookItem.FirstName <> "" Then
                                            CompanyAndName = outlookItem.FirstName
                                        End If
                                    End If
                                    ' Here a contact that has a name but no company keeps an
                                    ' empty NewFileAs, so its FileAs is not rewritten. Example:
                                    ' Last "Smith", First "John", Company "Acme" gives "Acme
                                    ' (Smith, John)". No names and Company "Acme" gives "Acme".
                                    If CompanyAndName <> "" Then
                                        If outlookItem.CompanyName <> "" Then
                                            NewFileAs = outlookItem.CompanyName & " (" & CompanyAndName & ")"
                                        End If
                                    Else
                                        If outlookItem.CompanyName <> "" Then
                                            NewFileAs = outlookItem.CompanyName
                                        End If
                                    End If
                                ElseIf sortByIndex = m_sortByCompanyName Then
                                    ' A contact without a company gets an empty NewFileAs and so
                                    ' keeps its current FileAs.
                                    If outlookItem.CompanyName <> "" Then
                                        NewFileAs = outlookItem.CompanyName
                                    End If
                                ElseIf sortByIndex = m_sortByLastNameFirstName Then
                                    ' Same name logic as the company-suffixed mode but without the
                                    ' company: Smith and John give "Smith, John".
                                    If outlookItem.LastName <> "" Then
                                        NewFileAs = outlookItem.LastName
                                        If outlookItem.FirstName <> "" Then
                                            NewFileAs = NewFileAs & ", " & outlookItem.FirstName
                                        End If
                                    Else
                                        If outlookItem.FirstName <> "" Then
                                            NewFileAs = outlookItem.FirstName
                                        End If
                                    End If
                                ElseIf sortByIndex = m_sortByFirstNameLastName Then
                                    ' First then last name with a space between: John and Smith
                                    ' give "John Smith", and either name alone is used by itself.
                                    If outlookItem.FirstName <> "" Then
                                        NewFileAs = outlookItem.FirstName
                                        If outlookItem.LastName <> "" Then
                                            NewFileAs = NewFileAs & " " & outlookItem.LastName
                                        End If
                                    Else
                                        If outlookItem.LastName <> "" Then
                                            NewFileAs = outlookItem.LastName
                                        End If
                                    End If
                                End If
                                'Save new FileAs string...if changed
                                LastLineNumber = 20
                                ' Only a non-empty result that differs from the current FileAs is
                                ' written, to both FileAs and Subject, and logged with the old and
                                ' new values.
                                If NewFileAs <> "" Then
                                    If outlookItem.FileAs <> NewFileAs Then 'See if it has changed
                                        WriteToLog("cmdPerfromSort", "Switching FileAs - Original: " & outlookItem.FileAs & "; New: " & NewFileAs)
                                        outlookItem.FileAs = NewFileAs
                                        outlookItem.Subject = NewFileAs
                                        saveChanges = True
                                    End If
                                End If
                                LastLineNumber = 22
                                ' Saved once and counted; quote stripping or swapping alone causes
                                ' a save even when FileAs ends up unchanged.
                                If saveChanges Then
                                    LastLineNumber = 24
                                    outlookItem.Save()
                                    itemsUpdated += 1
                                End If

                                ' Clearing outlookItem after each contact lets the error handler
                                ' tell whether the failure happened inside a contact.
                                outlookItem = Nothing
                            End If
                            itmx = Nothing
                        Next curItemIndex
                    End If
                    outlookItems = Nothing
                End If
                MAPIFolder = Nothing
            End If
        Next folderIndex
        ' After all folders the bar is reset and disabled; the summary gives saved contacts across
        ' all folders and the configured folder count, including folders that were skipped.
        ProgressBar1.Value = ProgressBar1.Minimum
        ProgressBar1.Enabled = False
        ' Singular wording is used only when exactly one folder is configured.
        If cnt = 1 Then
            lblFolderName.Text = "Updated " & CStr(itemsUpdated) & " items in " & CStr(cnt) & " folder"
        Else
            lblFolderName.Text = "Updated " & CStr(itemsUpdated) & " items in " & CStr(cnt) & " folders"
        End If


        WriteToLog("cmdPerfromSort", lblFolderName.Text)
        outlookItems = Nothing
        OutlookNameSpace = Nothing
        OutlookApplication = Nothing
        Exit Sub

ErrorHandler:
        ' The message names the contact when one was being processed, and the folder once any
        ' folder name has been read; LastLineNumber narrows down the failing stage.
        If Not outlookItem Is Nothing Then
            YSUtil_MsgBox("Error occurred.  LastLineNumber: " & CStr(LastLineNumber) & "  Folder: " & FolderName & "  Contact: " & outlookItem.FullNameAndCompany & "  Reason: " & Err.Description, , "ContactsSortOrder.cmdPerformSort")
        Else
            If FolderName <> "" Then
                YSUtil_MsgBox("Error occurred.  LastLineNumber: " & CStr(LastLineNumber) & "  Folder: " & FolderName & "  Reason: " & Err.Description, , "ContactsSortOrder.cmdPerformSort")
            Else
                YSUtil_MsgBox("Error occurred.  LastLineNumber: " & CStr(LastLineNumber) & "  Reason: " & Err.Description, , "ContactsSortOrder.cmdPerformSort")
            End If
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs on Load. Theme and language strings load before help text, because LoadHelpText reads
    ''' m_langStrings. The controls are filled while m_initializing is set, so their change events
    ''' do not mark the page dirty. The dirty flag is cleared before loading mode ends.
    ''' </summary>
    Private Sub UserControl_Show() Handles MyBase.Load
        m_initializing = True
        Call YSUtil_SetTheme(Me)
        Call YSUtil_LoadLanguageStrings(m_langStrings, m_section)
        LoadHelpText()
        SetControlsWithLocalStrings()
        LoadValues()
        RefreshErrorState()
        m_isDirty = False
        m_initializing = False

    End Sub

    ''' <summary>
    ''' Drops the references to help texts, folder list and host.
    ''' </summary>
    Private Sub UserControl_Terminate()
        m_helpTexts = Nothing
        m_searchFolderList = Nothing
        m_host = Nothing

    End Sub

    ''' <summary>
    ''' Until this runs, SetDirty and HandleMouseMove skip their host calls, and the button handlers
    ''' fail into their error messages.
    ''' </summary>
    Public Sub SetHost(ByRef theHost As Object) Implements IModulePropAPI.SetHost
        m_host = theHost
    End Sub

    Public ReadOnly Property Dirty() As Boolean Implements IModulePropAPI.Dirty
        Get
            Dirty = m_isDirty
        End Get
    End Property

    ''' <summary>
    ''' Sets Enabled on each control in Me.Controls through late binding; controls inside frames
    ''' follow their container's state.
    ''' </summary>
    Public WriteOnly Property Enabled() As Boolean Implements IModulePropAPI.Enabled
        Set(ByVal Value As Boolean)
            Dim ctl As Object
            For Each ctl In Me.Controls
                ctl.Enabled = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Saves the sort index and both check states as numbers. The folders go out as FolderCount
    ''' plus FolderName, FolderEntryId and FolderStoreId keys, suffixed 0 to Count - 1 in
    ''' enumeration order. Keys from a larger earlier list stay in the store, but every reader stops
    ''' at FolderCount. The dirty flag is cleared last.
    ''' </summary>
    Public Sub Apply() Implements IModulePropAPI.Apply
        'Purpose: Save the current property values from the property page.

        SaveSetting(YSUtil_GetAppTitle, m_section, "SortByIndex", cboSortBy.SelectedIndex)
        SaveSetting(YSUtil_GetAppTitle, m_section, "StripSingleQuotes", CStr(chkStripSingleQuotes.CheckState))
        SaveSetting(YSUtil_GetAppTitle, m_section, "SwapNames", CStr(chkSwapNames.CheckState))
        If m_searchFolderList IsNot Nothing Then
            Dim en As Dictionary(Of String, CFolder).Enumerator
            Dim en2 As KeyValuePair(Of String, CFolder)
            Dim I As Integer
            SaveSetting(YSUtil_GetAppTitle, m_section, "FolderCount", CStr(m_searchFolderList.Count))
            en = m_searchFolderList.GetEnumerator
            While en.MoveNext()
                en2 = en.Current
                SaveSetting(YSUtil_GetAppTitle, m_section, "FolderName" & CStr(I), en2.Value.Name)
                SaveSetting(YSUtil_GetAppTitle, m_section, "FolderEntryId" & CStr(I), en2.Value.EntryId)
                SaveSetting(YSUtil_GetAppTitle, m_section, "FolderStoreId" & CStr(I), en2.Value.StoreId)
                I += 1
            End While
            en.Dispose()
        Else
            SaveSetting(YSUtil_GetAppTitle, m_section, "FolderCount", CStr(0))
        End If
        m_isDirty = False
    End Sub

    ''' <summary>
    ''' Fills the combo with the six modes in the order the m_sortBy constants expect and selects
    ''' the saved index, defaulting to Last Name, First Name (Company Name). It then rebuilds
    ''' m_searchFolderList and lstSortFolders from the saved folders and restores both check boxes.
    ''' An error shows a message with LastLineNumber and leaves the later controls unset.
    ''' </summary>
    Public Sub LoadValues() Implements IModulePropAPI.LoadValues
        'Purpose: Load all controls with values ready for display to the user.
        
        On Error GoTo ErrorHandler

        Dim aFolder As CFolder
        Dim FolderEntryId, FolderStoreId, FolderName As String
        Dim cnt As Integer
        Dim I As Integer
        Dim LastLineNumber As Integer = 4

        cboSortBy.Items.Clear()
        cboSortBy.Items.Add("Last Name, First Name")
        cboSortBy.Items.Add("First Name Last Name")
        cboSortBy.Items.Add("Company Name")
        cboSortBy.Items.Add("Last Name, First Name (Company Name)")
        cboSortBy.Items.Add("Company Name (Last Name, First Name)")
        cboSortBy.Items.Add("Do not change the sort order")
        ' A stored index outside -1 to m_sortByNoChange raises an error when assigned, and the
        ' error handler then skips the rest of LoadValues.
        cboSortBy.SelectedIndex = CInt(GetSetting(YSUtil_GetAppTitle, m_section, "SortByIndex", CStr(m_sortByLastNameFirstNameCompanyName)))

        LastLineNumber = 6
        lblFolderName.Text = ""
        ProgressBar1.Enabled = False

        LastLineNumber = 8
        cnt = CInt(GetSetting(YSUtil_GetAppTitle, m_section, "FolderCount", "0"))
        LastLineNumber = 10
        ' The folder list is replaced, not merged, so reloading discards folders that were picked
        ' but not applied.
        m_searchFolderList = Nothing
        m_searchFolderList = New Dictionary(Of String, CFolder)
        lstSortFolders.Items.Clear()
        For I = 0 To cnt - 1
            FolderName = GetSetting(YSUtil_GetAppTitle, m_section, "FolderName" & CStr(I), "Not Found")
            ' An index without a name or entry ID is skipped; a missing store ID leaves the
            ' CFolder's StoreId unassigned.
            If FolderName <> "Not Found" Then
                FolderEntryId = GetSetting(YSUtil_GetAppTitle, m_section, "FolderEntryId" & CStr(I), "Not Found")
                FolderStoreId = GetSetting(YSUtil_GetAppTitle, m_section, "FolderStoreId" & CStr(I), "")
                If FolderEntryId <> "Not Found" Then
                    lstSortFolders.Items.Add(FolderName)
                    aFolder = New CFolder
                    aFolder.Name = FolderName
                    aFolder.EntryId = FolderEntryId
                    If FolderStoreId <> "" Then
                        aFolder.StoreId = FolderStoreId
                    End If
                    ' The key joins entry ID and store ID; two saved entries with the same pair
                    ' make Add raise an error, which stops the remaining folders and the check
                    ' boxes from loading.
                    m_searchFolderList.Add(aFolder.EntryId & ":" & aFolder.StoreId, aFolder)
                    aFolder = Nothing
                End If
            End If
        Next I

        ' The stored number converts to a CheckState: 0 is unchecked and 1 is checked.
        chkStripSingleQuotes.CheckState = CInt(GetSetting(YSUtil_GetAppTitle, m_section, "StripSingleQuotes", CStr(0)))
        chkSwapNames.CheckState = CInt(GetSetting(YSUtil_GetAppTitle, m_section, "SwapNames", CStr(0)))

        Exit Sub

ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description & "  LastLineNumber: " & CStr(LastLineNumber), , "ContactsSortOrder.LoadValues")

    End Sub

    ''' <summary>
    ''' ResetHelpText clears the last hot-help name, so the next mouse move sends help even over the
    ''' same control; every message, known or not, gets the reply "ok".
    ''' </summary>
    Public Function SendPropMessage(ByRef theMessage As String, ByRef theData As String) As String Implements IModulePropAPI.SendPropMessage
        If theMessage = "ResetHelpText" Then
            m_lastHotHelp = ""
        End If

        SendPropMessage = "ok"

    End Function

    ''' <summary>
    ''' Clears the error text and sends it to the host with empty help, through HandleMouseMove's
    ''' empty-name path.
    ''' </summary>
    Private Sub RefreshErrorState()
        m_errorState = ""
        HandleMouseMove("")
    End Sub

    ''' <summary>
    ''' Sends help to the host only when the pointer moves onto a different control, so repeated
    ''' MouseMove events over one control cause a single SetHotHelp call. An empty name resets the
    ''' remembered control and sends empty help. Nothing is sent before SetHost.
    ''' </summary>
    Private Sub HandleMouseMove(ByRef theControlName As String)
        Dim eHelp As String = ""

        If Not (m_host Is Nothing) Then
            If theControlName = "" Then
                m_lastHotHelp = ""
                m_host.SetHotHelp(eHelp, m_errorState)
            ElseIf m_lastHotHelp <> theControlName Then
                m_lastHotHelp = theControlName
                eHelp = YSUtil_GetHelpForControl(m_helpTexts, theControlName)
                m_host.SetHotHelp(eHelp, m_errorState)
            End If
        End If
    End Sub

    Private Sub SetControlsWithLocalStrings()


    End Sub

    ''' <summary>
    ''' Maps each control's Name to a language string at odd indexes 1 to 25; names must be unique,
    ''' since Add raises an error on a duplicate key, and the MouseMove handlers look their help up
    ''' by these names.
    ''' </summary>
    Private Sub LoadHelpText()
        m_helpTexts = New Dictionary(Of String, String)
        m_helpTexts.Add(frameSettings.Name, YSUtil_GetHelpForControl(m_langStrings, 1))
        m_helpTexts.Add(lblSortBy.Name, YSUtil_GetHelpForControl(m_langStrings, 3))
        m_helpTexts.Add(cboSortBy.Name, YSUtil_GetHelpForControl(m_langStrings, 5))
        m_helpTexts.Add(lblSortFolders.Name, YSUtil_GetHelpForControl(m_langStrings, 7))
        m_helpTexts.Add(lstSortFolders.Name, YSUtil_GetHelpForControl(m_langStrings, 9))
        m_helpTexts.Add(cmdChooseSingleFolder.Name, YSUtil_GetHelpForControl(m_langStrings, 11))
        m_helpTexts.Add(cmdChooseMultiFolder.Name, YSUtil_GetHelpForControl(m_langStrings, 13))
        m_helpTexts.Add(chkStripSingleQuotes.Name, YSUtil_GetHelpForControl(m_langStrings, 15))
        m_helpTexts.Add(chkSwapNames.Name, YSUtil_GetHelpForControl(m_langStrings, 17))
        m_helpTexts.Add(cmdPerformSort.Name, YSUtil_GetHelpForControl(m_langStrings, 19))
        m_helpTexts.Add(frameProgress.Name, YSUtil_GetHelpForControl(m_langStrings, 21))
        m_helpTexts.Add(lblFolderName.Name, YSUtil_GetHelpForControl(m_langStrings, 23))
        m_helpTexts.Add(ProgressBar1.Name, YSUtil_GetHelpForControl(m_langStrings, 25))
    End Sub

    ''' <summary>
    ''' Each MouseMove handler passes its own control's Name, which must match a key added in
    ''' LoadHelpText.
    ''' </summary>
    Private Sub frameSettings_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles frameSettings.MouseMove
        HandleMouseMove(frameSettings.Name)
    End Sub

    Private Sub lblSortBy_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblSortBy.MouseMove
        HandleMouseMove(lblSortBy.Name)
    End Sub

    Private Sub cboSortBy_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cboSortBy.MouseMove
        HandleMouseMove(cboSortBy.Name)
    End Sub

    Private Sub lblSortFolders_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblSortFolders.MouseMove
        HandleMouseMove(lblSortFolders.Name)
    End Sub

    Private Sub lstSortFolders_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstSortFolders.MouseMove
        HandleMouseMove(lstSortFolders.Name)
    End Sub

    Private Sub cmdChooseSingleFolder_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdChooseSingleFolder.MouseMove
        HandleMouseMove(cmdChooseSingleFolder.Name)
    End Sub

    Private Sub cmdChooseMultiFolder_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdChooseMultiFolder.MouseMove
        HandleMouseMove(cmdChooseMultiFolder.Name)
    End Sub

    Private Sub chkStripSingleQuotes_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkStripSingleQuotes.MouseMove
        HandleMouseMove(chkStripSingleQuotes.Name)
    End Sub

    Private Sub chkSwapNames_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkSwapNames.MouseMove
        HandleMouseMove(chkSwapNames.Name)
    End Sub

    Private Sub cmdPerformSort_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles cmdPerformSort.MouseMove
        HandleMouseMove(cmdPerformSort.Name)
    End Sub

    Private Sub frameProgress_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles frameProgress.MouseMove
        HandleMouseMove(frameProgress.Name)
    End Sub

    Private Sub lblFolderName_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblFolderName.MouseMove
        HandleMouseMove(lblFolderName.Name)
    End Sub

    Private Sub ProgressBar1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ProgressBar1.MouseMove
        HandleMouseMove(ProgressBar1.Name)
    End Sub
End Class
