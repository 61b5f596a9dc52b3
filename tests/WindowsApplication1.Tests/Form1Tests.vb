Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Ionic.Zip
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Drives the real Form1, shown as the program shows it, in a fresh working folder per test.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private Const Placeholder As String = "No active GC installs..."
    Private Const GcKey As String = "SOFTWARE\\Wow6432Node\\Sierra OnLine\\Setup\\gc"

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test gets its own form and
    ''' its own temporary folder.
    ''' </summary>
    Private ReadOnly form As New Form1()
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    ''' <summary>
    ''' The folder is made the working directory before the form is shown, so relative paths used
    ''' while a test runs resolve inside it.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(dir)
        Directory.SetCurrentDirectory(dir)
        form.Show()
    End Sub

    ''' <summary>
    ''' The working directory is moved back to the temp root first, so the test folder is no longer
    ''' in use as the working directory when it is deleted recursively.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Runs the action, accepting (or cancelling) each modal window (message or folder dialog) that
    ''' it opens, and returns how many opened.
    ''' </summary>
    Private Function Dismissing(action As Action, Optional accept As Boolean = True) As Integer
        ' Holds each window already handled, so every dialog is clicked once and counted once,
        ' even if it is still open on a later tick.
        Dim seen As New List(Of Form)
        ' This is a Windows Forms timer, so it ticks on the UI thread's message loop. That loop
        ' keeps running while a modal dialog opened by the action blocks, which is how a dialog
        ' gets closed from inside the call that opened it.
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        ' The open forms are copied to a list first, because
                                        ' clicking a button can close a form and change the
                                        ' collection while it is being walked.
                                        For Each open In Application.OpenForms.Cast(Of Form).ToList()
                                            If open IsNot form AndAlso Not seen.Contains(open) Then
                                                seen.Add(open)
                                                Dim button = If(accept, open.AcceptButton, open.CancelButton)
                                                button.PerformClick()
                                            End If
                                        Next
                                    End Sub
            ' The timer has to be running before the action starts, because the action does not
            ' return until its dialogs close.
            closer.Start()
            action()
        End Using
        Return seen.Count
    End Function

    ''' <summary>
    ''' Returns the number of dialogs the click opened; every dialog is accepted.
    ''' </summary>
    Private Function Click(button As Button) As Integer
        Return Dismissing(AddressOf button.PerformClick)
    End Function

    ''' <summary>
    ''' The dialog's folder is preset and then accepted, so the chosen folder is exactly the given
    ''' path.
    ''' </summary>
    Private Sub AddInstall(folder As String)
        form.installFinder.SelectedPath = folder
        Click(form.installFind)
    End Sub

    ''' <summary>
    ''' The archive gets the "[MOD] " prefix plus three entries: one overwrites a nested file, one
    ''' adds a new file, and one uses "../" to point outside the install. The activation test checks
    ''' that this last entry is not written outside.
    ''' </summary>
    Private Function MakeMod(folder As String) As String
        Dim modZip = Path.Combine(folder, "[MOD] maps.zip")
        Using zip As New ZipFile()
            zip.AddEntry("data/map.txt", "map")
            zip.AddEntry("new.txt", "new")
            zip.AddEntry("../outside.txt", "outside")
            zip.Save(modZip)
        End Using
        Return modZip
    End Function

    Private Shared Function Items(list As ListBox) As String()
        Return list.Items.Cast(Of Object).Select(Function(item) item.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsThePictureAndLinksTheWholeTextToTheSite()
        Assert.NotNull(form.PictureBox1.Image)
        Dim link = Assert.Single(form.GCVetsLink.Links.Cast(Of LinkLabel.Link))
        Assert.Equal("http://gcvets.wordpress.com/", link.LinkData)
        Assert.Equal(0, link.Start)
        Assert.Equal(form.GCVetsLink.Text.Length, link.Length)
    End Sub

    <Fact>
    Public Sub FindListsTheChosenFolderOnceInPlaceOfThePlaceholderAndNothingOnCancel()
        ' Cancelling the folder dialog leaves only the placeholder.
        Dismissing(AddressOf form.installFind.PerformClick, accept:=False)
        Assert.Equal({Placeholder}, Items(form.installSelector))

        ' Adding the same folder twice still yields a single entry.
        AddInstall(dir)
        AddInstall(dir)
        Assert.Equal({dir}, Items(form.installSelector))
        Assert.True(form.instlRem.Enabled)
    End Sub

    <Fact>
    Public Sub RemoveDropsTheSelectedInstallAndThePlaceholderReturnsWhenNoneIsLeft()
        AddInstall(dir)
        AddInstall(Path.GetTempPath())
        ' The first removal drops dir and leaves only the temp path.
        Click(form.instlRem)
        Assert.Equal({Path.GetTempPath()}, Items(form.installSelector))
        Click(form.instlRem)
        Assert.Equal({Placeholder}, Items(form.installSelector))
        Assert.False(form.instlRem.Enabled)
    End Sub

    <Fact>
    Public Sub SearchListsTheRegistryInstallAndTheFixedFolderEvenWhenOnlyOneIsThere()
        ' The fixed folder is created on the real C: drive, and the test does not remove it.
        Directory.CreateDirectory("C:\Sierra\GC\")
        Try
            ' A trailing "/" is appended to the registry value, yet the listed entry is expected
            ' to be dir without it.
            Registry.LocalMachine.CreateSubKey(GcKey).SetValue("path", dir & "/")
            Click(form.installSearch)
            ' A second search adds no duplicates: two entries, registry install first and
            ' selected.
            Click(form.installSearch)
            Assert.Equal({dir, "C:\Sierra\GC\"}, Items(form.installSelector))
            Assert.Equal(0, form.installSelector.SelectedIndex)
            Assert.True(form.instlRem.Enabled)

            Click(form.instlRem)
            Click(form.instlRem)
            Registry.LocalMachine.DeleteSubKeyTree(GcKey)
            ' With the key gone, only the fixed folder is found.
            Click(form.installSearch)
            Assert.Equal({"C:\Sierra\GC\"}, Items(form.installSelector))
        Finally
            ' Passing False keeps this from throwing when the key was already deleted above, so
            ' cleanup works on either path.
            Registry.LocalMachine.DeleteSubKeyTree(GcKey, False)
        End Try
    End Sub

    <Fact>
    Public Sub ModSearchListsTheModZipsOfTheInstallOrNothing()
        ' With no install chosen, the search shows exactly one message and lists nothing.
        Assert.Equal(1, Click(form.modSearch))
        Assert.Empty(form.modOptions.Items)

        Dim modZip = MakeMod(dir)
        ' plain.zip has no prefix and notes.txt is not a zip, so neither is listed; only the full
        ' path of modZip is.
        File.WriteAllText(Path.Combine(dir, "plain.zip"), "")
        File.WriteAllText(Path.Combine(dir, "[MOD] notes.txt"), "")
        AddInstall(dir)
        Click(form.modSearch)
        Assert.Equal({modZip}, Items(form.modOptions))
        Assert.True(form.addRemove.Enabled And form.modUpdate.Enabled And form.modDetect.Enabled)
        Assert.Equal("Activate!", form.addRemove.Text)

        File.Delete(modZip)
        Click(form.modSearch)
        Assert.Equal({"Nothing :("}, Items(form.modOptions))
        Assert.False(form.addRemove.Enabled Or form.modUpdate.Enabled Or form.modDetect.Enabled)
    End Sub

    <Fact>
    Public Sub ActivateExtractsTheModInsideTheInstallAndDeactivatePutsTheInstallBack()
        ' The install is a subfolder, so "../outside.txt" would resolve to the outside path in
        ' dir.
        Dim install = Directory.CreateDirectory(Path.Combine(dir, "GC")).FullName
        Dim modZip = MakeMod(install)
        Dim replaced = Path.Combine(Directory.CreateDirectory(Path.Combine(install, "data")).FullName, "map.txt")
        Dim added = Path.Combine(install, "new.txt")
        Dim outside = Path.Combine(dir, "outside.txt")
        File.WriteAllText(replaced, "original")
        AddInstall(install)
        Click(form.modSearch)

        Click(form.addRemove)
        Assert.Equal("map", File.ReadAllText(replaced))
        Assert.True(File.Exists(added))
        Assert.False(File.Exists(outside))
        ' After activation the entry carries the "[ACTIVE!] " prefix and the button text flips to
        ' "Deactivate!".
        Assert.Equal({"[ACTIVE!] " & modZip}, Items(form.modOptions))
        Assert.Equal("Deactivate!", form.addRemove.Text)

        ' Listing a second mod must keep the first one marked active.
        File.Copy(modZip, Path.Combine(install, "[MOD] another.zip"))
        Click(form.modSearch)
        Assert.Contains("[ACTIVE!] " & modZip, Items(form.modOptions))
        Assert.Equal("Deactivate!", form.addRemove.Text)

        ' A file written to the outside path must survive deactivation, which restores "original"
        ' and removes the added file.
        File.WriteAllText(outside, "kept")
        Click(form.addRemove)
        Assert.Equal("original", File.ReadAllText(replaced))
        Assert.False(File.Exists(added))
        Assert.True(File.Exists(outside))
        Assert.Contains(modZip, Items(form.modOptions))
        Assert.Equal("Activate!", form.addRemove.Text)

        ' Another install lists its own mods, none of them active.
        Click(form.addRemove)
        AddInstall(dir)
        ' Index 1 is dir, which holds no "[MOD] " zip of its own.
        form.installSelector.SelectedIndex = 1
        Click(form.modSearch)
        Assert.Equal({"Nothing :("}, Items(form.modOptions))
    End Sub

    <Fact>
    Public Sub DetectActiveAndTheSignatureLabelShowTheirMessages()
        MakeMod(dir)
        AddInstall(dir)
        Click(form.modSearch)
        Assert.Equal(1, Click(form.modDetect))
        ' OnClick is protected on Control and Label has no PerformClick, so reflection is used to
        ' raise the label's Click event.
        Dim onClick = GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        Assert.Equal(1, Dismissing(Sub() onClick.Invoke(form.Label1, {EventArgs.Empty})))
    End Sub

    <Fact>
    Public Sub InstallMapsFetchesTheServedZipAndKeepsAnExistingFile()
        ' MAPSERVER_ROOT names the folder the test server serves, and the expected bytes are read
        ' from it.
        Dim served = Path.Combine(Environment.GetEnvironmentVariable("MAPSERVER_ROOT"), "maps", "basicGCmaps.zip")
        ' The second argument is rooted, so Path.Combine returns it unchanged: local is
        ' c:\test\downloaded.ext whatever dir is.
        Dim local = Path.Combine(dir, "c:\test\downloaded.ext")
        ' The first install shows two dialogs and writes the served bytes. When the file already
        ' exists, only one dialog appears and the content stays "kept".
        Assert.Equal(2, Click(form.mapsInstall))
        Assert.Equal(File.ReadAllBytes(served), File.ReadAllBytes(local))

        File.WriteAllText(local, "kept")
        Assert.Equal(1, Click(form.mapsInstall))
        Assert.Equal("kept", File.ReadAllText(local))
    End Sub

End Class
