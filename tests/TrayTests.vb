Imports Microsoft.Win32

''' <summary>
''' The tray menu of FrmAssist, through its items' PerformClick, and its start-up.
''' </summary>
Public Class TrayTests
    ''' <summary>
    ''' The per-user Run key, which the startup menu item writes to and clears.
    ''' </summary>
    Private Const RunKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"

    Public Sub New()
        ' Each test starts with ApplicationData and the Run key present, so the tray can save
        ' Assistant.Json and open the key.
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "ApplicationData"))
        Registry.CurrentUser.CreateSubKey(RunKey).Close()
    End Sub

    <Fact>
    Public Sub RunAtWindowsStartupSetsAndClearsTheRunValue()
        ' Starting from runatstartup False makes the first click switch startup on.
        deserializedAssistDetails = New AssistHelp With {.gst = "24AAACT1234F1Z5", .runatstartup = False}
        Dim assistantJson = Path.Combine(Application.StartupPath, "ApplicationData", "Assistant.Json")
        Using tray As New FrmAssist
            tray.runAtStartupMenuItem.PerformClick()
            ' The first click writes the executable path to the Run value and saves runatstartup
            ' True. The second click removes the value and saves False.
            Assert.Equal(Application.ExecutablePath, Registry.CurrentUser.OpenSubKey(RunKey).GetValue("Online Assistant Evraro"))
            Assert.True(serializer.Deserialize(Of AssistHelp)(File.ReadAllText(assistantJson)).runatstartup)
            tray.runAtStartupMenuItem.PerformClick()
            Assert.Null(Registry.CurrentUser.OpenSubKey(RunKey).GetValue("Online Assistant Evraro"))
            Assert.False(serializer.Deserialize(Of AssistHelp)(File.ReadAllText(assistantJson)).runatstartup)
        End Using
    End Sub

    <Fact>
    Public Sub UncheckingEnableIntervalDeletesItsFile()
        Dim intervalFile = Path.Combine(Application.StartupPath, "EnableInterval.txt")
        File.WriteAllText(intervalFile, "30")
        Using tray As New FrmAssist
            tray.enableMenuItem.Checked = True
            tray.Timer1.Enabled = True
            ' The click unchecks the item, which must delete EnableInterval.txt and stop the
            ' timer.
            tray.enableMenuItem.PerformClick()
            Assert.False(File.Exists(intervalFile))
            Assert.False(tray.Timer1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CreateShortcutInDesktopWritesTheShortcut()
        Dim desktop = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Directory.CreateDirectory(desktop)
        Dim shortcut = Path.Combine(desktop, "EvraroOnlineSync.lnk")
        ' A shortcut left from an earlier run is removed so the assertion sees the one this click
        ' writes.
        File.Delete(shortcut)
        Using tray As New FrmAssist
            tray.createShortcutMenuItem.PerformClick()
        End Using
        Dim target = Application.StartupPath & "\AppAssist.exe"
        ' The test reads the .lnk file as text and expects a TargetPath line pointing to
        ' AppAssist.exe in the startup folder.
        Assert.Contains("TargetPath=" & target, File.ReadAllLines(shortcut))
        Assert.True(File.Exists(target), target)
        File.Delete(shortcut)
    End Sub

    <Fact>
    Public Sub StartWithBothJsonFilesFillsTheTraySyncsAndSetsTheInterval()
        Dim data = Path.Combine(Application.StartupPath, "ApplicationData")
        File.WriteAllText(Path.Combine(data, "UserDetails.Json"), "{""status"":""success"",""user"":{""jsmid"":101,""gstin"":""24AAACT1234F1Z5"",""comp"":""ANAND SYNTHETICS"",""type"":""Textile"",""status"":""Active"",""expirydate"":""31/03/2030""}}")
        File.WriteAllText(Path.Combine(data, "Assistant.Json"), "{""runatstartup"":true,""gst"":""24AAACT1234F1Z5"",""mono"":""9825000001"",""pass"":""textile123"",""servername"":""127.0.0.1,11433"",""dbname"":""EVRARO"",""username"":""sa"",""password"":""secret""}")
        ' Both json files plus a 30-minute interval set up a full start-up.
        File.WriteAllText(Path.Combine(Application.StartupPath, "EnableInterval.txt"), "30")
        allSucess = ""
        Try
            ' The tray form lives on, as it does for the whole run of the program.
            Dim tray As New FrmAssist
            tray.Show()
            ' Show runs Load, which builds 13 menu items, sets Type from the user details and
            ' writes the company report.
            Assert.Equal(13, tray.cms.Items.Count)
            Assert.True(tray.runAtStartupMenuItem.Checked)
            Assert.Equal("Textile", [Type])
            Assert.Contains("COMP MAST -> Json File Created Sucessfully.", allSucess)
            Assert.True(tray.Timer1.Enabled)
            ' 30 minutes gives 30 × 60 × 1000 = 1,800,000 ms.
            Assert.Equal(30 * 60 * 1000, tray.Timer1.Interval)
            ' The form is never disposed, so its timer is stopped and its icon hidden to keep it
            ' from firing or lingering.
            tray.Timer1.Stop()
            tray.NotifyIcon1.Visible = False
            ' A value that is not a number of minutes falls back to three hours, which the tick then matches.
            File.WriteAllText(Path.Combine(Application.StartupPath, "EnableInterval.txt"), "abc")
            Dim restarted As New FrmAssist
            restarted.Show()
            restarted.Timer1.Stop()
            restarted.NotifyIcon1.Visible = False
            ' "abc" falls back to 3 × 60 × 60 × 1000 = 10,800,000 ms. The private IntervalMinutes
            ' field, read through reflection, holds the text "180".
            Assert.Equal(3 * 60 * 60 * 1000, restarted.Timer1.Interval)
            Assert.Equal("180", GetType(FrmAssist).GetField("IntervalMinutes", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(restarted))
        Finally
            ' The files are removed even on failure so other tray tests start without them.
            File.Delete(Path.Combine(data, "UserDetails.Json"))
            File.Delete(Path.Combine(data, "Assistant.Json"))
            File.Delete(Path.Combine(Application.StartupPath, "EnableInterval.txt"))
        End Try
    End Sub
End Class
