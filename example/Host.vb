' Stands in for the add-in's options dialog: it loads the Contacts Sort Order property page as that
' dialog does (CreateObject, SetHost, IModulePropAPI) and answers the page's calls on its host.
Imports ElnetoInterfaceEngine

Public Class Host
    Inherits Form
    Implements IEngineAPI

    Public ReadOnly OutlookApplication As Object = CreateObject("Outlook.Application")
    ''' <summary>
    ''' Created late-bound by ProgId and used both through IModulePropAPI and, in the AddRange
    ''' below, as a Control.
    ''' </summary>
    Public ReadOnly Page As IModulePropAPI = CreateObject("UC1_NET.UC1")
    Public ReadOnly HelpBox As New Label With {.Location = New Point(12, 410), .Size = New Size(456, 40), .BorderStyle = BorderStyle.Fixed3D}
    Public ReadOnly ApplyButton As New Button With {.Text = "Apply", .Enabled = False, .Location = New Point(393, 460)}
    Public ReadOnly EnabledBox As New CheckBox With {.Text = "Enabled", .Checked = True, .Location = New Point(12, 460)}

    Public Shared Sub Main()
        Application.Run(New Host)
    End Sub

    Public Sub New()
        Text = "Options"
        ClientSize = New Size(480, 495)
        ' SetHost hands the page this form as an Object; OnStatusChange, SetHotHelp and engine are
        ' not members of IEngineAPI.
        Page.SetHost(Me)
        Controls.AddRange(New Control() {Page, HelpBox, ApplyButton, EnabledBox})
        ' Moving over the host's own parts, not the page, clears the help box and tells the page
        ' to reset its help state.
        For Each ownPart As Control In New Control() {Me, HelpBox, ApplyButton, EnabledBox}
            AddHandler ownPart.MouseMove, AddressOf ResetHelp
        Next
        ' Dirty is read again after Apply, so the button turns off once the page has saved.
        AddHandler ApplyButton.Click, Sub()
                                          Page.Apply()
                                          OnStatusChange()
                                      End Sub
        AddHandler EnabledBox.CheckedChanged, Sub() Page.Enabled = EnabledBox.Checked
    End Sub

    Public ReadOnly Property engine() As IEngineAPI
        Get
            Return Me
        End Get
    End Property

    Public Function YSGetFolder(ByVal entryId As String, ByVal storeId As String) As Microsoft.Office.Interop.Outlook.MAPIFolder Implements IEngineAPI.YSGetFolder
        ' Any failure, such as an unknown entryId, leaves the result Nothing.
        On Error Resume Next
        YSGetFolder = OutlookApplication.GetNamespace("MAPI").GetFolderFromID(entryId, storeId)
    End Function

    Public Sub OnStatusChange()
        ApplyButton.Enabled = Page.Dirty
    End Sub

    Public Sub SetHotHelp(ByVal helpText As String, ByVal errorState As String)
        ' Trim drops the joining space when either part is empty: "Pick a folder" and "" give
        ' "Pick a folder".
        HelpBox.Text = Trim(helpText & " " & errorState)
    End Sub

    Private Sub ResetHelp(ByVal sender As Object, ByVal e As MouseEventArgs)
        HelpBox.Text = ""
        Page.SendPropMessage("ResetHelpText", "")
    End Sub
End Class
