' Runs a tray-only assistant form. On load it hides itself and exits if an earlier copy is running
' in the same session. It then reads UserDetails.Json and Assistant.Json from the ApplicationData
' folder into shared fields. When both files load, it builds the tray menu and opens a sync
' dialog; otherwise it opens the settings form, and if either is still missing afterwards it shows
' a message and ends. While EnableInterval.txt exists, a repeating timer opens the sync form, and
' menu handlers toggle that file, a Run registry entry saved back into Assistant.Json, and a
' desktop shortcut.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Linq
Imports System.Windows.Forms
Imports System.IO

Partial Public Class FrmAssist
    ''' <summary>
    ''' Minutes between timed syncs, held as text. The multiplications below convert it to a number
    ''' implicitly, so text that isn't numeric throws there, and every caller catches that and falls
    ''' back to "180".
    ''' </summary>
    Private IntervalMinutes As String = "180"
    Public Sub New()
        InitializeComponent()
        ' Add any constructor code after InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Returns True only when another process with this name, in the current session, started
    ''' earlier than this one. The current process appears in the list, but it never matches because
    ''' its start time is not earlier than itself. A process whose StartTime or SessionId can't be
    ''' read is skipped by the empty Catch.
    ''' </summary>
    Private Function AlreadyRunning() As Boolean

        Dim session As Integer = Process.GetCurrentProcess().SessionId
        Dim current As Process = Process.GetCurrentProcess()
        Dim processes As Process() = Process.GetProcessesByName(current.ProcessName)
        If processes.Length = 1 Then Return False
        For i As Integer = 0 To processes.Length - 1
            Try
                If processes(i).StartTime < current.StartTime _
                            AndAlso processes(i).SessionId = session Then Return True
            Catch ex As Exception
            End Try
        Next
        Return False
    End Function
    ''' <summary>Mono raises Load of the main form a second time from Application.Run; it runs once.</summary>
    Private Loaded As Boolean
    Private Sub FrmAssist_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Loaded Then Exit Sub
        Loaded = True
        helpMenuItem.Text = Application.ExecutablePath
        ' This is to make main form invisible one it is loaded in first run

        Me.Visible = False
        ' Of two copies in one session, the later one stops here before reading any file: it hides
        ' its tray icon and leaves the message loop.
        If AlreadyRunning() = True Then
            NotifyIcon1.Visible = False
            Application.ExitThread()
            Exit Sub
        End If
        Dim UserId As Integer
        ' A failure anywhere in reading or parsing UserDetails.Json, including a null member,
        ' leaves deserializedUserDetails as Nothing, which sends the user to the settings form
        ' below. Fields assigned before the failure keep their new values.
        Try
            'read textfile 
            nReadFile = New System.IO.StreamReader(Application.StartupPath & "/ApplicationData//UserDetails.Json")
            sText = nReadFile.ReadToEnd()
            nReadFile.Close()
            nReadFile.Dispose()
            ' Deserialize from FILE to Object
            deserializedUserDetails = serializer.Deserialize(Of UserDetails)(sText)
            ' Display from Object
            Label1.Text = sText

            CompName = deserializedUserDetails.user.comp.ToString
            ExpiryDate = deserializedUserDetails.user.expirydate.ToString
            Gstin = deserializedUserDetails.user.gstin.ToString
            UserId = deserializedUserDetails.user.jsmid
            EvraroId = UserId.ToString
            Status = deserializedUserDetails.user.status.ToString
            Type = deserializedUserDetails.user.type.ToString
        Catch ex As Exception
            deserializedUserDetails = Nothing
        End Try
        NotifyIcon1.BalloonTipText = "App/Server Assist.."
        NotifyIcon1.Text = "Online Server Assist.."

        '- Not shown in taskbar
        Try
            'read textfile 
            nReadFile = New System.IO.StreamReader(Application.StartupPath & "/ApplicationData//Assistant.Json")
            sText = nReadFile.ReadToEnd()
            nReadFile.Close()
            nReadFile.Dispose()
            ' Deserialize from FILE to Object
            deserializedAssistDetails = serializer.Deserialize(Of AssistHelp)(sText)
            If deserializedAssistDetails.runatstartup = True Then
                runAtStartupMenuItem.Checked = True
            End If
            server = deserializedAssistDetails.servername
            dbname = deserializedAssistDetails.dbname
            user = deserializedAssistDetails.username
            pass = deserializedAssistDetails.password
            ' Gstin read from UserDetails.Json above is overwritten here by the gst value whenever
            ' Assistant.Json loads.
            Gstin = deserializedAssistDetails.gst
            mono = deserializedAssistDetails.mono
            ' The menu is attached to the tray only when Assistant.Json loads; re-adding the items
            ' fixes this order, with importExportMenuItem after settingsMenuItem.
            cms.Items.Add(openApplicationMenuItem)
            cms.Items.Add(syncCurrentYearMenuItem)
            cms.Items.Add(syncLastYearMenuItem)
            cms.Items.Add(createShortcutMenuItem)
            cms.Items.Add(enableMenuItem)
            cms.Items.Add(runAtStartupMenuItem)
            cms.Items.Add(settingsMenuItem)
            cms.Items.Add(importExportMenuItem)
            cms.Items.Add(successDetailsMenuItem)
            cms.Items.Add(errorDetailsMenuItem)
            cms.Items.Add(helpMenuItem)
            cms.Items.Add(downloadApplicationMenuItem)
            cms.Items.Add(exitMenuItem)
            createShortcutMenuItem.Font = New Font(syncCurrentYearMenuItem.Font, FontStyle.Bold)
            NotifyIcon1.ContextMenuStrip = cms
            NotifyIcon1.Visible = True
            NotifyIcon1.BalloonTipIcon = ToolTipIcon.Info ' This parameter changes also the context menu icon.
            ShowInTaskbar = False
        Catch ex As Exception
            deserializedAssistDetails = Nothing
        End Try

        ' Or evaluates both sides; it is not short-circuited. Either file missing opens frmMain,
        ' and both present open a FormSync. Both dialogs are modal, so the timer setup below waits
        ' until they close.
        If deserializedUserDetails Is Nothing Or deserializedAssistDetails Is Nothing Then
            frmMain.ShowDialog()

        Else
            Dim entrymain = New FormSync(True, "")
            entrymain.ShowDialog()
        End If
        ' The same test runs again after the dialog. Details that are still missing end the
        ' process, so the code below can use deserializedAssistDetails without a null check.
        If deserializedUserDetails Is Nothing Or deserializedAssistDetails Is Nothing Then
            MsgBox("Please Update Data Then Sync Online" & vbNewLine & "Please Register Online Then Start Again..", vbInformation)
            End
        End If
        ' If User Register 


        If deserializedAssistDetails.runatstartup = True Then
            runAtStartupMenuItem.Checked = True
        End If
        ' EnableInterval.txt is the switch for timed syncs. Its existence turns the timer on, and
        ' its text is the minute count shown in the menu item.
        Dim paths As String = Application.StartupPath & "\EnableInterval.txt"
        If File.Exists(paths) Then
            enableMenuItem.Checked = True
            If File.Exists(paths) Then
                Dim x As String = File.ReadAllText(Application.StartupPath & "\EnableInterval.txt")
                enableMenuItem.Text = "Enter Interval In " + x + " Minutes"
                If Integer.TryParse(x, IntervalMinutes) Then
                    IntervalMinutes = x
                End If
            End If
            Try
                ' For example, "30" gives 1,800,000 ms. Empty or non-numeric text, zero or a
                ' negative count, or a product too large for Integer throws, and the timer falls
                ' back to three hours.
                Timer1.Interval = (IntervalMinutes * 60 * 1000)
                Timer1.Enabled = True
                Timer1.Start()
            Catch ex As Exception
                ' Three hours, the same 10,800,000 ms as the 180-minute default, which the tick
                ' then compares against.
                IntervalMinutes = "180"
                Timer1.Interval = 3 * 60 * 60 * 1000
                Timer1.Enabled = True
                Timer1.Start()
            End Try
        Else
            Timer1.Enabled = False
            Timer1.Stop()

        End If
    End Sub
    ''' <summary>
    ''' Writes a .lnk file to the current user's desktop through the WScript.Shell COM object, which
    ''' is late-bound. The shortcut starts AppAssist.exe from the startup folder, and that folder is
    ''' also its working directory. WindowStyle 1 opens a normal window.
    ''' </summary>
    Public Sub CreateShortcutInDesktop(ByVal Descrip As String)
        Dim WshShell As Object
        Dim oShortcut As Object
        WshShell = CreateObject("WScript.Shell")
        Dim UserFolder = WshShell.SpecialFolders("Desktop")
        oShortcut = WshShell.CreateShortcut(UserFolder & "\EvraroOnlineSync.lnk")

        oShortcut.TargetPath = Application.StartupPath & "\AppAssist.exe"
        oShortcut.WorkingDirectory = Application.StartupPath
        oShortcut.WindowStyle = 1
        oShortcut.Description = "Evraro online Sync Data To Server"
        oShortcut.Save()
    End Sub

    ''' <summary>
    ''' Toggles timed syncs. Unchecking deletes EnableInterval.txt and stops the timer. Checking
    ''' asks for minutes, stores the text exactly as entered and starts the timer. Cancelling the
    ''' input box returns an empty string, which is still written to the file and here falls back to
    ''' 180 minutes.
    ''' </summary>
    Private Sub enableMenuItem_Click(sender As Object, e As EventArgs) Handles enableMenuItem.Click
        If enableMenuItem.Checked = True Then
            enableMenuItem.Checked = False
            File.Delete(Application.StartupPath & "\EnableInterval.txt")
            NotifyIcon1.BalloonTipText = "DisAbled Interval"
            Timer1.Enabled = False
            Timer1.Stop()
        Else
            enableMenuItem.Checked = True
            Dim x As String
            x = InputBox("Enter Interval Minutes", "Enter Minutes", "180")
            enableMenuItem.Text = "Enter Interval In " + x + " Minutes"
            ' The entered text is stored as is and becomes IntervalMinutes now, as at the next load.
            File.WriteAllText(Application.StartupPath & "\EnableInterval.txt", x)
            Try
                IntervalMinutes = x
                Timer1.Interval = (IntervalMinutes * 60 * 1000)
            Catch ex As Exception
                IntervalMinutes = "180"
                Timer1.Interval = 3 * 60 * 60 * 1000
            End Try
            NotifyIcon1.BalloonTipText = "EnAbled Interval"
            Timer1.Enabled = True
            Timer1.Start()

        End If
        NotifyIcon1.ShowBalloonTip(50)
    End Sub
    ''' <summary>
    ''' Prefills a new settings form from the values loaded from Assistant.Json. The menu carrying
    ''' this item is attached only after that file loads, and Load ends the process otherwise, so
    ''' deserializedAssistDetails is set whenever this runs.
    ''' </summary>
    Private Sub settingsMenuItem_Click(sender As Object, e As EventArgs) Handles settingsMenuItem.Click
        Dim settings As New frmMain
        settings.txt_gst.Text = deserializedAssistDetails.gst.ToString
        settings.txt_mono.Text = deserializedAssistDetails.mono.ToString
        settings.txtpass.Text = deserializedAssistDetails.pass.ToString
        settings.txt_server_name.Text = deserializedAssistDetails.servername.ToString
        settings.txt_db_name.Text = deserializedAssistDetails.dbname.ToString
        settings.txt_user_name.Text = deserializedAssistDetails.username.ToString
        settings.txt_password.Text = deserializedAssistDetails.password.ToString
        settings.ShowDialog()
    End Sub
    ''' <summary>
    ''' Adds or removes a value under the current user's Run key that points at this executable, so
    ''' Windows starts it at logon. The check mark and the runatstartup flag follow the same toggle.
    ''' </summary>
    Private Sub runAtStartupMenuItem_Click(sender As Object, e As EventArgs) Handles runAtStartupMenuItem.Click

        Dim assemblyName As String = "Online Assistant Evraro"
        Dim assemblyPath As String = Application.ExecutablePath
        If runAtStartupMenuItem.Checked = True Then
            runAtStartupMenuItem.Checked = False
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                ' Passing False makes the removal do nothing when the value is already absent,
                ' instead of throwing.
                key.DeleteValue(assemblyName, False)
            End Using
            deserializedAssistDetails.runatstartup = False
            NotifyIcon1.BalloonTipText = "DisAbled Run @ Startup"
        Else
            runAtStartupMenuItem.Checked = True
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                key.SetValue(assemblyName, assemblyPath)
            End Using
            deserializedAssistDetails.runatstartup = True
            NotifyIcon1.BalloonTipText = "EnAbled Run @ Startup"
        End If
        Dim nWriteFile As System.IO.StreamWriter
        ' Assistant.Json is rewritten whole from the in-memory object, using the same serializer
        ' as the load. Any change made to the file on disk since startup is therefore replaced.
        nWriteFile = New System.IO.StreamWriter(Application.StartupPath & "/ApplicationData//Assistant.Json")
        nWriteFile.WriteLine(serializer.Serialize(deserializedAssistDetails))
        nWriteFile.Close()
        nWriteFile.Dispose()
        NotifyIcon1.BalloonTipTitle = "Evraro Assistant"
        NotifyIcon1.ShowBalloonTip(50)
    End Sub
    Private Sub exitMenuItem_Click(sender As Object, e As EventArgs) Handles exitMenuItem.Click
        ' Only Yes exits. Hiding the icon first keeps it from lingering in the tray after the
        ' message loop ends.
        If MessageBox.Show("Do You Want To Exit Application..?", "Exit Application..?", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
            Try
                NotifyIcon1.Visible = False
                Application.ExitThread()
            Catch ex As Exception

            End Try
        Else
            Exit Sub
        End If
    End Sub

    Private Sub helpMenuItem_Click(sender As Object, e As EventArgs) Handles helpMenuItem.Click
        ' Passing a folder path to Process.Start opens it in the shell's file browser. The menu
        ' item's text was set to the executable path at load.
        Process.Start(Application.StartupPath)
    End Sub

    Private Sub createShortcutMenuItem_Click(sender As Object, e As EventArgs) Handles createShortcutMenuItem.Click
        Try
            CreateShortcutInDesktop("Online Sync - Evraro")
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly)
        End Try

    End Sub

    Private Sub Pic_Brand_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Pic_Brand.Click
        Dim entrymain = New FormSync(True, "")
        entrymain.ShowDialog()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Only a tick whose Interval equals IntervalMinutes in milliseconds opens a sync, e.g.
            ' 180 gives 10,800,000. The designer's 1 ms Interval never matches.
            If Timer1.Interval = (IntervalMinutes * 60 * 1000) Then
                ' Show is used rather than ShowDialog, so the tick does not wait. Each matching
                ' tick opens a new FormSync even if an earlier one is still open.
                Dim entrymain = New FormSync(True, "")
                entrymain.Show()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly)
        End Try

    End Sub

    Private Sub errorDetailsMenuItem_Click(sender As Object, e As EventArgs) Handles errorDetailsMenuItem.Click
        ' An empty allError is reported as a success message; any other text is shown as a
        ' warning.
        If allError = "" Then
            MsgBox("Sucessfully All Query Run." & vbNewLine & "No Error..!", vbInformation)
        Else
            MsgBox(allError, vbExclamation)
        End If
    End Sub

    Private Sub NotifyIcon1_DoubleClick(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick
        Dim entrymain = New FormSync(False, "")
        entrymain.ShowDialog()
    End Sub

    Private Sub successDetailsMenuItem_Click(sender As Object, e As EventArgs) Handles successDetailsMenuItem.Click
        MsgBox(allSucess)
    End Sub

    Private Sub syncLastYearMenuItem_Click(sender As Object, e As EventArgs) Handles syncLastYearMenuItem.Click
        ' Passes 1 as the second FormSync argument, where the current-year sync and the other
        ' handlers pass an empty string.
        Dim entrymain = New FormSync(True, 1)

        entrymain.ShowDialog()
    End Sub

    Private Sub syncCurrentYearMenuItem_Click(sender As Object, e As EventArgs) Handles syncCurrentYearMenuItem.Click
        Dim entrymain = New FormSync(True, "")
        entrymain.ShowDialog()
    End Sub

    Private Sub openApplicationMenuItem_Click(sender As Object, e As EventArgs) Handles openApplicationMenuItem.Click
        ' Like the tray double-click, this passes False as the first FormSync argument, where the
        ' sync items pass True.
        Dim entrymain = New FormSync(False, "")
        entrymain.ShowDialog()
    End Sub

    Private Sub downloadApplicationMenuItem_Click(sender As Object, e As EventArgs) Handles downloadApplicationMenuItem.Click
        Dim qrscreen = New Form_Qr
        qrscreen.ShowDialog()
    End Sub

    Private Sub importExportMenuItem_Click(sender As Object, e As EventArgs) Handles importExportMenuItem.Click
        Dim importexport = New Online_Data_Import_Export
        importexport.ShowDialog()
    End Sub
End Class
