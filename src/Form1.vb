' Keeps a list of game install folders and the "[MOD]" zip archives found in them, and extracts
' one archive at a time over the selected install or undoes it. Install folders come from the
' registry, a fixed folder or a folder picker and go into installSelector. Changing the selection
' clears modOptions, and modSearch refills it from the selected folder. addRemove extracts or
' restores, and activeMod ties the extracted archive to its row. verifyRem and addRemoveName
' recompute button states after list changes, and the rows "No active GC installs..." and "Nothing
' :(" stand for empty lists.
Imports System.IO
Imports Microsoft.Win32
Imports Ionic.Zip

Public Class Form1


    ''' <summary>
    ''' Index in modOptions of the one mod currently extracted, or -1 when none is. The index stays
    ''' valid only while modOptions keeps its order and content, so a new search moves it along with
    ''' the mod, and a change of install resets it.
    ''' </summary>
    Private activeMod As Integer = -1

    'internet and file transfer declarations..

    ' The proxy names go as plain ANSI pointers: Mono cannot marshal vbNullString as a VB string.
    Private Declare Function InternetOpen Lib "wininet.dll" _
    Alias "InternetOpenA" (ByVal sAgent As String, _
    ByVal lAccessType As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal sProxyName As _
    String, <MarshalAs(UnmanagedType.LPStr)> ByVal sProxyBypass As String, ByVal lFlags As _
    Integer) As Integer

    Private Declare Function InternetConnect Lib "wininet.dll" _
    Alias "InternetConnectA" (ByVal hInternetSession As _
    Integer, ByVal sServerName As String, ByVal _
    nServerPort As Integer, ByVal sUsername As String, ByVal _
    sPassword As String, ByVal lService As Integer, ByVal _
    lFlags As Integer, ByVal lContext As Integer) As Integer


    Private Declare Function InternetCloseHandle Lib "wininet.dll" _
    (ByVal HINet As Integer) As Integer

    Private Declare Function FtpGetFile Lib "wininet.dll" Alias _
    "FtpGetFileA" (ByVal hFtpSession As Integer, ByVal _
    lpszRemoteFile As String, ByVal lpszNewFile As String, _
    ByVal fFailIfExists As Boolean, ByVal _
    dwFlagsAndAttributes As Integer, ByVal dwFlags As Integer, _
    ByVal dwContext As Integer) As Boolean

    Private Declare Function FtpPutFile Lib "wininet.dll" Alias _
    "FtpPutFileA" (ByVal hFtpSession As Integer, ByVal _
    lpszLocalFile As String, ByVal lpszRemoteFile As String, _
    ByVal dwFlags As Integer, ByVal dwContext As Integer) As _
    Boolean

    Private Sub installSearch_Click(sender As Object, e As EventArgs) Handles installSearch.Click

        ' locArr holds up to two candidates in the order found: if the registry gives a path, it
        ' takes slot 0 and i becomes 1, so the fixed folder goes in slot 1; without it, the fixed
        ' folder takes slot 0.
        Dim locArr(1) As Object
        Dim i As Integer
        Dim setupKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\Sierra OnLine\\Setup\\gc", False)
        'this takes the directory out of the subkey, and sets it to arr
        If setupKey IsNot Nothing AndAlso setupKey.GetValue("path") IsNot Nothing Then
            ' The last character of the stored path is dropped, so a value "D:\GC\" becomes
            ' "D:\GC"; this assumes the value has at least one character.
            locArr(0) = setupKey.GetValue("path").ToString.Substring(0, setupKey.GetValue("path").ToString.Length() - 1)
        End If
        If setupKey IsNot Nothing Then setupKey.Close()

        If locArr(0) IsNot Nothing Then
            i += 1
        End If
        'This code checks if there's an install (actual, not mod testing code) in the target folder..

        If Directory.Exists("C:\Sierra\GC\") = True Then
            locArr(i) = "C:\Sierra\GC\"
        End If

        'here on up, we check against the existing listbox items, on down populates the listbox..
        If locArr(0) IsNot Nothing Then
            If installSelector.Items.Contains("No active GC installs...") Then
                installSelector.Items.Clear()
            End If

            ' The second candidate is only considered on a call where the first one was newly
            ' added to the list.
            If installSelector.Items.Contains(locArr(0)) = False Then
                installSelector.Items.Add(locArr(0))
                If locArr(1) IsNot Nothing AndAlso installSelector.Items.Contains(locArr(1)) = False Then
                    installSelector.Items.Add(locArr(1))
                End If
            End If
        End If
        installSelector.SelectedIndex = 0

        verifyRem()
    End Sub

    ''' <summary>
    ''' A picked folder is added once; the placeholder row is cleared first so it never sits beside
    ''' a real install.
    ''' </summary>
    Private Sub installFind_Click(sender As Object, e As EventArgs) Handles installFind.Click

        If installFinder.ShowDialog() <> DialogResult.OK Then Return

        If installSelector.Items.Contains(installFinder.SelectedPath) = False Then
            If installSelector.Items.Contains("No active GC installs...") Then
                installSelector.Items.Clear()
            End If
            installSelector.Items.Add(installFinder.SelectedPath)
        End If
        verifyRem()
    End Sub

    ''' <summary>
    ''' When the placeholder is showing, nothing is removed; otherwise the selected row goes and
    ''' verifyRem restores the placeholder if the list is now empty.
    ''' </summary>
    Private Sub instlRem_Click(sender As Object, e As EventArgs) Handles instlRem.Click

        If installSelector.Items.Contains("No active GC installs...") = False Then
            installSelector.Items.RemoveAt(installSelector.SelectedIndex)
        End If
        verifyRem()
    End Sub

    ''' <summary>
    ''' Keeps installSelector from being empty: when no installs are listed, the placeholder is
    ''' added and Remove disabled, and the first row is always selected, which clears the mod list
    ''' whenever that changes the selection.
    ''' </summary>
    Private Sub verifyRem()
        If installSelector.Items.Count = 0 Or installSelector.Items.Contains("No active GC installs...") Then
            instlRem.Enabled = False
            If installSelector.Items.Count = 0 Then
                installSelector.Items.Add("No active GC installs...")
            End If
        Else
            instlRem.Enabled = True
        End If
        installSelector.SelectedIndex = 0
    End Sub

    Private Sub mapsInstall_Click(sender As Object, e As EventArgs) Handles mapsInstall.Click

        Dim iSessionHandle As Integer
        Dim iFTPHandle As Integer
        Dim fOk As Boolean

        ' Opens a WinINet session whose handle the FTP connection below is made from; every handle
        ' is closed at the end, the connection before the session.
        iSessionHandle = InternetOpen("MyFTP Control",
    1, vbNullString, vbNullString, 0)

        ' Port 0 lets WinINet use the default port for the chosen service.
        iFTPHandle = InternetConnect(iSessionHandle, "ftp.mapserver.example",
    0, "FTP_USERNAME", "FTP_PASSWORD", 1, 0, 0)

        ' With fFailIfExists True the download fails if the local file already exists, and fOk
        ' stays False.
        fOk = FtpGetFile(iFTPHandle, "/maps/basicGCmaps.zip",
    "c:\test\downloaded.ext", True, 1, 0, 0)

        If fOk Then MessageBox.Show("Transfer succesfull!" & iSessionHandle.ToString & iFTPHandle.ToString)

        InternetCloseHandle(iFTPHandle)
        InternetCloseHandle(iSessionHandle)

        ' This notice is shown whatever the transfer result was.
        MessageBox.Show("Maps not uploaded to server yet :/")
    End Sub

    ''' <summary>
    ''' The mod list belongs to one install, so it is emptied and activeMod reset, since the old
    ''' index no longer points at anything.
    ''' </summary>
    Private Sub installSelector_SelectedIndexChanged(sender As Object, e As EventArgs) Handles installSelector.SelectedIndexChanged
        modOptions.Items.Clear()
        activeMod = -1
        addRemoveName()
    End Sub

    Private Sub modSearch_Click(sender As Object, e As EventArgs) Handles modSearch.Click
        'cool way to (potentially) search for mods with identifiers!
        If installSelector.SelectedIndex <> -1 And installSelector.Items.Contains("No active GC installs...") = False Then
            ' The filter tests the full path, so a zip is listed when "[MOD]" appears anywhere in
            ' it; rows hold full paths, which addRemove passes straight to ZipFile.Read. The query
            ' is deferred and runs again for the Count below.
            Dim modZips = From modFile In Directory.EnumerateFiles(installSelector.SelectedItem.ToString, "*.zip", SearchOption.TopDirectoryOnly) Where modFile.Contains("[MOD]") = True
            ' The active mod, when listed again, keeps its "[ACTIVE!] " prefix and activeMod its index.
            Dim active As String = If(activeMod = -1, Nothing, modOptions.Items(activeMod).ToString.Substring(10))
            modOptions.Items.Clear()
            activeMod = -1
            For Each foundZip In modZips
                ' Items.Add returns the new row's index, which becomes activeMod for the re-listed
                ' active archive.
                If foundZip = active Then activeMod = modOptions.Items.Add("[ACTIVE!] " & foundZip) Else modOptions.Items.Add(foundZip)
            Next
            ' With no matches a placeholder row is added, which addRemoveName treats as an empty
            ' list.
            If modZips.Count = 0 Then
                modOptions.Items.Add("Nothing :(")
            End If
        Else
            MessageBox.Show("I need to know your GC installs first! Cannot manage mods without knowing the game directory :P")
        End If
        addRemoveName()
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        MessageBox.Show("Easter Eggs! :D")
    End Sub

    ''' <summary>
    ''' Enables the three mod buttons only when real archives are listed; it then selects the first
    ''' row, so Activate! acts on that row unless the user picks another, and sets the button label
    ''' from activeMod.
    ''' </summary>
    Private Sub addRemoveName()

        If modOptions.Items.Contains("Nothing :(") Or modOptions.Items.Count = 0 Then
            addRemove.Enabled = False
            modUpdate.Enabled = False
            modDetect.Enabled = False
        Else
            addRemove.Enabled = True
            modUpdate.Enabled = True
            modDetect.Enabled = True
            modOptions.SelectedIndex = 0
            If activeMod = -1 Then
                addRemove.Text = "Activate!"
            Else
                addRemove.Text = "Deactivate!"
            End If
        End If
    End Sub

    Private Sub GCVetsLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles GCVetsLink.LinkClicked
        ' The link data set in Form1_Load is handed to the shell, which opens it with the default
        ' handler.
        Dim oInfo As New ProcessStartInfo(e.Link.LinkData.ToString())
        Process.Start(oInfo)
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'My Link is being held in the Text part of the control, not the link part!
        GCVetsLink.Links.Remove(GCVetsLink.Links(0))
        GCVetsLink.Links.Add(0, GCVetsLink.Text.Length, "http://gcvets.wordpress.com/")
    End Sub

    Private Sub addRemove_Click(sender As Object, e As EventArgs) Handles addRemove.Click
        'Multifunctional active/inactive mods button..

        If activeMod = -1 Then

            Using modZip As ZipFile = ZipFile.Read(modOptions.SelectedItem)
                ' Appending "" turns the selected item into a String, and a missing selection into
                ' "".
                Dim installDir As String = installSelector.SelectedItem & ""
                For Each entry As ZipEntry In modZip
                    ' Entries that would resolve outside the install folder, such as "..\x", are
                    ' skipped; an existing file is first copied once to "<name>.bak", which
                    ' Deactivate! puts back, and then overwritten.
                    If IsInsideFolder(installDir, entry.FileName) Then
                        Dim target As String = Path.Combine(installDir, entry.FileName)
                        ' The backup is made only once, so repeated activations keep the file as
                        ' it was before the first one.
                        If IO.File.Exists(target) AndAlso Not IO.File.Exists(target & ".bak") Then IO.File.Copy(target, target & ".bak")
                        entry.Extract(installDir, ExtractExistingFileAction.OverwriteSilently)
                    End If
                Next

            End Using
            ' The row index and its prefixed text record which archive is extracted; the else
            ' branch relies on both.
            activeMod = modOptions.SelectedIndex
            modOptions.Items(modOptions.SelectedIndex) = "[ACTIVE!] " & modOptions.SelectedItem.ToString
            addRemove.Text = "Deactivate!"
        Else
            ' Substring(10) strips the 10-character "[ACTIVE!] " prefix to get the archive path
            ' back.
            Using modZip As ZipFile = ZipFile.Read(modOptions.Items(activeMod).ToString.Substring(10))
                For i = 0 To modZip.Count - 1
                    ' Directory entries are passed over; each file entry's target is deleted and,
                    ' if a ".bak" exists, the backup is moved back, so files the mod added are
                    ' simply removed.
                    If modZip.Item(i).IsDirectory = False Then
                        If IsInsideFolder(installSelector.SelectedItem & "", modZip.Item(i).FileName) Then
                            Dim target As String = Path.Combine(installSelector.SelectedItem & "", modZip.Item(i).FileName)
                            IO.File.Delete(target)
                            If IO.File.Exists(target & ".bak") Then IO.File.Move(target & ".bak", target)
                        End If
                    ElseIf modZip.Item(i).FileName <> "data/" Then

                    End If
                Next
            End Using
            addRemove.Text = "Activate!"
            ' The row loses its prefix before activeMod is reset, since activeMod is still needed
            ' to find the row.
            modOptions.Items(activeMod) = modOptions.Items(activeMod).ToString.Substring(10)
            activeMod = -1
        End If

    End Sub

    ''' <summary>
    ''' Resolves both paths to full form and checks that the entry stays under the base folder; an
    ''' empty base means the current directory.
    ''' </summary>
    Private Function IsInsideFolder(baseDir As String, entryName As String) As Boolean
        Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), ".", baseDir))
        ' The trailing separator stops a sibling folder from matching: root "C:\GC\" does not
        ' prefix "C:\GC2\a.txt", while "C:\GC" would.
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            root &= Path.DirectorySeparatorChar
        End If
        Dim target As String = Path.GetFullPath(Path.Combine(root, entryName))
        ' The prefix test ignores case, matching paths on case-insensitive Windows file systems.
        Return target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub modDetect_Click(sender As Object, e As EventArgs) Handles modDetect.Click
        MessageBox.Show("This button would be so useful if it worked! For now, if you have a mod active (and the manager doesn't know it), simply activate it again ;)")
    End Sub

End Class
