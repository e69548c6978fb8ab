' Stand-in for the add-in's shared library (ElnetoShared): the folder record, the log, the Outlook
' folder picker and the YSUtil_ helpers that the property pages call.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Interop

Namespace ElnetoShared

    Public Class CFolder
        Public Property Name As String
        Public Property EntryId As String
        Public Property StoreId As String
    End Class

    Public Class CLog
        ''' <summary>The program's log: AppTitle.log in the user's local application data folder.</summary>
        Public Shared Function LogFile() As String
            Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create)
            Return Path.Combine(folder, YSUtil_GetAppTitle() & ".log")
        End Function

        Public Sub SaveMessage(ByVal section As String, ByVal functionName As String, ByVal message As String, ByVal flag As Boolean)
            File.AppendAllText(LogFile(), Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & section & vbTab & functionName & vbTab & message & Environment.NewLine)
        End Sub
    End Class

    Public Class CExtendedMAPIProperties
        ''' <summary>
        ''' A modal list of the store's folders. OK replaces the dictionary's content with the
        ''' picked folders, keyed EntryId &amp; ":" &amp; StoreId, and returns True.
        ''' </summary>
        Public Function PickOutlookFolders(ByVal outlookApplication As Outlook.Application, ByVal multiSelect As Boolean, ByRef folders As Dictionary(Of String, CFolder), ByVal prompt As String, ByVal unused As String) As Boolean
            Using dialog As New Form With {.Text = "Choose Folders", .FormBorderStyle = FormBorderStyle.FixedDialog, .ClientSize = New Drawing.Size(320, 260)}
                Dim lblPrompt As New Label With {.Text = prompt, .Location = New Drawing.Point(8, 8), .Size = New Drawing.Size(304, 30)}
                Dim lstFolders As New ListBox With {.Location = New Drawing.Point(8, 40), .Size = New Drawing.Size(304, 176), .DisplayMember = "Name"}
                Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Drawing.Point(156, 226)}
                Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(237, 226)}
                dialog.Controls.AddRange(New Control() {lblPrompt, lstFolders, cmdOK, cmdCancel})
                dialog.AcceptButton = cmdOK
                dialog.CancelButton = cmdCancel
                If multiSelect Then lstFolders.SelectionMode = SelectionMode.MultiExtended
                For Each folder As Outlook.MAPIFolder In outlookApplication.GetNamespace("MAPI").Folders
                    Dim index As Integer = lstFolders.Items.Add(folder)
                    If folders.ContainsKey(folder.EntryID & ":" & folder.StoreID) Then lstFolders.SetSelected(index, True)
                Next
                If dialog.ShowDialog() <> DialogResult.OK Then Return False
                folders.Clear()
                For Each folder As Outlook.MAPIFolder In lstFolders.SelectedItems
                    folders.Add(folder.EntryID & ":" & folder.StoreID, New CFolder With {.Name = folder.Name, .EntryId = folder.EntryID, .StoreId = folder.StoreID})
                Next
                Return True
            End Using
        End Function
    End Class

    Public Module YSUtil

        Public Function YSUtil_MsgBox(ByVal prompt As String, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As String = "") As MsgBoxResult
            Return MsgBox(prompt, buttons, title)
        End Function

        ''' <summary>The running program's title, under which its settings and log are kept.</summary>
        Public Function YSUtil_GetAppTitle() As String
            Return Assembly.GetEntryAssembly().GetName().Name
        End Function

        Public Sub YSUtil_SetTheme(ByVal theControl As Control)
            If TypeOf theControl Is C1.Win.C1Input.C1Button Then
                CType(theControl, C1.Win.C1Input.C1Button).VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
            End If
            For Each child As Control In theControl.Controls
                YSUtil_SetTheme(child)
            Next
        End Sub

        ''' <summary>
        ''' Reads section.lng beside the calling assembly: one "key=text" line per string.
        ''' </summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Sub YSUtil_LoadLanguageStrings(ByRef strings As Dictionary(Of String, String), ByVal section As String)
            strings = New Dictionary(Of String, String)
            Dim file As String = Path.Combine(Path.GetDirectoryName(Assembly.GetCallingAssembly().Location), section & ".lng")
            For Each line As String In System.IO.File.ReadAllLines(file)
                Dim pos As Integer = line.IndexOf("=")
                If pos > 0 Then strings(line.Substring(0, pos)) = line.Substring(pos + 1)
            Next
        End Sub

        Public Function YSUtil_GetHelpForControl(ByVal strings As Dictionary(Of String, String), ByVal key As String) As String
            Dim text As String = ""
            If strings IsNot Nothing AndAlso strings.TryGetValue(key, text) Then Return text
            Return ""
        End Function

        Public Function OutlookTypeName(ByVal item As Object) As String
            Return TypeName(item)
        End Function

    End Module

End Namespace
