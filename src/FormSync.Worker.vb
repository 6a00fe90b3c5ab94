' Runs one server sync on a BackgroundWorker thread. It makes sure the web folder at
' Main_Folder_Location has an .htaccess file and two PHP reader scripts, then writes one JSON file
' per data set, then calls Calling_Zip and uploads the bytes found at Zip_Location. Type picks the
' data sets: "Textile" and "Petrochemicals" run one chain of producers, "Agency" runs another, and
' every run adds COMPMST, TIME and SERIES. After each producer returns True, the shared Json field
' is written to disk, before the next producer runs and reuses it. Label and progress bar changes
' are posted to the UI thread with BeginInvoke.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class FormSync
    Inherits Form

#Region "Background Worker..Zip Worker"
    ''' <summary>
    ''' Handles bgw.DoWork, so it runs on a thread-pool thread once RunWorkerAsync is called, and no
    ''' control may be touched directly from here. It reads nothing from e and sets no e.Result. An
    ''' exception from any step ends the run at that point, and BackgroundWorker passes it to
    ''' RunWorkerCompleted as e.Error. The steps run strictly in order: server files, the
    ''' Type-specific stages, COMPMST, TIME, SERIES, then zip and upload.
    ''' </summary>
    Private Sub bgw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgw.DoWork
        ' Settings' "Load Evraro Views" marker asks for the program's own views first.
        If File.Exists(Application.StartupPath & "/LoadViewsFromEvraro.set") Then CreateViews()

        ' Sends the fixed value 5 to the ProgressChanged handler, which runs on the UI thread.
        ' Every call in this method passes 5, so the handler gets the same number each time, not a
        ' running percentage.
        bgw.ReportProgress(5)
        ' BeginInvoke queues the lambda on the UI thread and returns at once, so the label may
        ' change after the worker has already moved to the next step. Queued calls still run in
        ' the order they were posted.
        Lbl_Progress.BeginInvoke(Sub()
                                     Lbl_Progress.Text = "Validating .htaccess File"
                                 End Sub)
        ' Written only when the file is missing, so an existing .htaccess is never replaced,
        ' including one edited on the server. A change to these rules reaches only folders that
        ' lack the file.
        If File.Exists(Main_Folder_Location & "\.htaccess") = False Then
            Dim sb As String = Nothing
            ' Lines are joined with vbLf only, giving Unix line endings for the web server.
            ' The rewrite rule, with the engine on, denies direct requests for zip, jpg and json
            ' files, and the Files block further down denies names ending in .json again,
            ' so clients read the data through the PHP script instead. Options -Indexes stops
            ' the folder being listed.
            sb = "RewriteEngine On" & vbLf & "RewriteRule \.(zip|jpg|json)$ - [F]"
            sb = sb & vbLf & "Options -Indexes"
            sb = sb & vbLf & "<Files ~ " & Chr(34) & "\.json" & Chr(34) & ">"
            sb = sb & vbLf & "     Order allow,deny"
            sb = sb & vbLf & "     Deny from all"
            sb = sb & vbLf & " </Files> "
            ' File.WriteAllText creates or overwrites the file and writes UTF-8 without a byte
            ' order mark, so the first line starts with the RewriteEngine directive itself.
            File.WriteAllText(Main_Folder_Location & "\.htaccess", sb)
        End If
        ' Same fixed progress value as above. It marks the end of the .htaccess check whether or
        ' not a file was written.
        bgw.ReportProgress(5)
        Lbl_Progress.BeginInvoke(Sub()
                                     Lbl_Progress.Text = "Validating access.php File"
                                 End Sub)
        ' Follows the same only-if-missing rule as the .htaccess. The script is written once, and
        ' later runs keep whatever copy is already in the folder.
        If File.Exists(Main_Folder_Location & "\access.php") = False Then
            Dim sa As String = Nothing
            ' sa starts as Nothing, and VB string concatenation treats Nothing as an empty string,
            ' so the first += yields just the opening tag. Each later piece begins with vbLf,
            ' which gives the script Unix line endings like the .htaccess.
            sa += "<?php "
            ' Access-Control-Allow-Origin * lets browser code from any origin read the reply. The
            ' reply is labelled text/javascript, although its body is the raw JSON text or a plain
            ' message.
            sa += vbLf + "header('Access-Control-Allow-Origin: *'); "
            sa += vbLf + "header('Content-type: text/javascript'); "
            ' The script reads two POST fields. Musertoken is compared strictly (===) with a fixed
            ' string written into the script. key is the name of the JSON file to return, without
            ' its extension.
            sa += vbLf + "$Musertoken =$_POST['Musertoken']; "
            sa += vbLf + "$key =$_POST['key']; "
            sa += vbLf + "if ($Musertoken === 'USER_TOKEN_PLACEHOLDER'){ "
            ' str_replace turns backslashes into slashes, then basename keeps only the last path
            ' part and .json is appended. For example, key a\b becomes a/b, then b, then b.json,
            ' and key x/../LEDGER becomes LEDGER.json. Only a bare file name ever reaches
            ' file_exists.
            sa += vbLf + "$filepath =basename(str_replace('\\', '/', $key)).'.json'; "
            ' A missing file gives the reply file not found, and a wrong token gives invalid user.
            ' Both come back with the same headers as real data, so a client tells them apart only
            ' by the body text.
            sa += vbLf + "if (!file_exists($filepath)) "
            sa += vbLf + "{ "
            sa += vbLf + " echo 'file not found'; "
            sa += vbLf + "} else "
            sa += vbLf + "{ "
            sa += vbLf + " $json = file_get_contents($filepath); "
            sa += vbLf + " echo $json; "
            sa += vbLf + "} "
            sa += vbLf + "} else "
            sa += vbLf + " { "
            sa += vbLf + "  echo 'invalid user'; "
            sa += vbLf + " }"
            File.WriteAllText(Main_Folder_Location & "\access.php", sa)
        End If
        ' Fixed progress step for the access.php check, posted whether or not the file was
        ' created.
        bgw.ReportProgress(5)
        Lbl_Progress.BeginInvoke(Sub()
                                     Lbl_Progress.Text = "Validating iaccess.php File"
                                 End Sub)
        ' iaccess.php is built from exactly the same text as access.php, so both serve the same
        ' files under the same token. An edit to one script's text has to be repeated in the other
        ' to keep them alike.
        If File.Exists(Main_Folder_Location & "\iaccess.php") = False Then
            Dim sa As String = Nothing
            sa += "<?php "
            sa += vbLf + "header('Access-Control-Allow-Origin: *'); "
            sa += vbLf + "header('Content-type: text/javascript'); "
            sa += vbLf + "$Musertoken =$_POST['Musertoken']; "
            sa += vbLf + "$key =$_POST['key']; "
            sa += vbLf + "if ($Musertoken === 'USER_TOKEN_PLACEHOLDER'){ "
            sa += vbLf + "$filepath =basename(str_replace('\\', '/', $key)).'.json'; "
            sa += vbLf + "if (!file_exists($filepath)) "
            sa += vbLf + "{ "
            sa += vbLf + " echo 'file not found'; "
            sa += vbLf + "} else "
            sa += vbLf + "{ "
            sa += vbLf + " $json = file_get_contents($filepath); "
            sa += vbLf + " echo $json; "
            sa += vbLf + "} "
            sa += vbLf + "} else "
            sa += vbLf + " { "
            sa += vbLf + "  echo 'invalid user'; "
            sa += vbLf + " }"
            File.WriteAllText(Main_Folder_Location & "\iaccess.php", sa)
        End If

        ' This label stays up during the first stage. Later stages reset it to the same text
        ' before each producer call.
        Lbl_Progress.BeginInvoke(Sub()
                                     Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                 End Sub)
        ' Any Type other than these three skips both branches and goes straight to COMPMST, TIME
        ' and SERIES. Or evaluates both comparisons, which does no harm here because neither has
        ' side effects.
        If Type = "Textile" Or Type = "Petrochemicals" Then

            ' The bar is driven only by these posted values. ReportProgress(5) goes to the
            ' ProgressChanged handler separately, so the bar and the handler do not have to agree.
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 20
                                     End Sub)
            'QUALITY DESCRIPTION UPLOADING
            If QUL_GetViewAndCrateJsonFile() = True Then
                ' Every stage below repeats this pattern. On True it reports progress, shows the
                ' success label, turns an empty Json into [], writes it to a file named for the
                ' stage and logs success. On False only writeError runs, so any file of that name
                ' from an earlier run stays in the folder unchanged.
                bgw.ReportProgress(5)
                Lbl_Progress.BeginInvoke(Sub()
                                             ' The label and the bar are set in one queued lambda,
                                             ' so both change together on the UI thread.
                                             Lbl_Progress.Text = "QUL -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 50
                                         End Sub)
                ' In VB, Json = "" is also True when Json is Nothing, so a null result and an
                ' empty result both become [], an empty JSON array, and clients still get a file
                ' that parses.
                If Json = "" Then
                    Json = "[]"
                End If

                ' The file name without .json is the key clients post to access.php to read this
                ' data. Renaming a file therefore changes what clients must send.
                File.WriteAllText(Main_Folder_Location & "\QUL.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("QUL -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- QUL")
            End If

            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            ' The bar is set to 80 and then at once to 10. Both posts run in order on the UI
            ' thread, so 80 shows only briefly before 10 starts the CHLTRN stage. Most stages
            ' below end with the same end-then-restart pair of values.
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 80
                                     End Sub)
            'CHALLAN DETAILS UPLOADING
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 10
                                     End Sub)
            ' CHLTRN stage, same pattern as QUL. Its result is written to CHLTRN.json.
            If CHLTRN_GetViewAndCrateJsonFile() = True Then
                bgw.ReportProgress(5)

                ' This lambda is queued through ProgressBar2 but also sets Lbl_Progress. Both
                ' controls live on the same UI thread, so marshalling through either one reaches
                ' both.
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "CHLTRN -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 55
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                File.WriteAllText(Main_Folder_Location & "\CHLTRN.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("CHLTRN -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- CHLTRN")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 95
                                     End Sub)
            ' Restarts the bar low for the JOBWORK stage right after the CHLTRN end value of 95.
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 12
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)

            'JOBWORK
            If JOBWORK_GetViewAndCrateJsonFile() = True Then
                bgw.ReportProgress(5)

                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "JOBWORK -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 55
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' JOBWORK data becomes JOBWORK.json, so clients read it with key JOBWORK.
                File.WriteAllText(Main_Folder_Location & "\JOBWORK.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("JOBWORK -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- JOBWORK")
            End If

            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 82
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 18
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'MILL BILL DETAILS UPLOADING
            If MILL_GetViewAndCrateJsonFile() = True Then
                bgw.ReportProgress(5)
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "MILL -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 50
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' MILL bill data is written as MILL.json and read back with key MILL.
                File.WriteAllText(Main_Folder_Location & "\MILL.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("MILL -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- MILL")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            ' The bar shows 100 for the end of the MILL stage and then drops to 12 for sales
            ' outstanding.
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 12
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)


            'SALES OUTSTANDING
            If OUTSTANDING_GetViewAndCrateJsonFile() = True Then
                bgw.ReportProgress(5)
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "OUTSTANDING -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 55
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' The stage whose error text says SALES OUTSTANDING writes OUTSTANDING.json, so
                ' clients ask for key OUTSTANDING.
                File.WriteAllText(Main_Folder_Location & "\OUTSTANDING.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("OUTSTANDING -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- SALES OUTSTANDING")
            End If


            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 98
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 10
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'PURCHASE OUT
            If PU_OS_GetViewAndCrateJsonFile() = True Then
                bgw.ReportProgress(5)
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "PURCHASE OUTSTANDING -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 45
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' Purchase outstanding data comes from PU_OS_GetViewAndCrateJsonFile and is saved
                ' as PURCHASEOUTSTANDING.json. The producer name and the file name differ, and
                ' clients use the file name.
                File.WriteAllText(Main_Folder_Location & "\PURCHASEOUTSTANDING.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("PURCHASE OUTSTANDING -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- PURCHASE OUTSTANDING")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 78
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 10
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'LEDGER -------UPLOADING
            If LEDGER_GetViewAndCrateJsonFile() = True Then
                bgw.ReportProgress(5)
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "LEDGER -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 45
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' LEDGER.json is written from LEDGER_GetViewAndCrateJsonFile's result once it
                ' returns True.
                File.WriteAllText(Main_Folder_Location & "\LEDGER.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("LEDGER -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- LEDGER")
            End If

            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 14
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)

            'ITEM LEDGER
            If ITLEDGER_GetViewAndCrateJsonFile() = True Then
                bgw.ReportProgress(5)
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "ITEM LEDGER -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 45
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' Item ledger data is saved under the key ITLEDGER, not ITEM LEDGER as in the
                ' label and log text.
                File.WriteAllText(Main_Folder_Location & "\ITLEDGER.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("ITEM LEDGER -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- ITEM LEDGER")
            End If

            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 14
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'PROD MST
            If MST_GetViewAndCrateJsonFile() = True Then
                ' From the MST stage on, each success sends ReportProgress only once, after the
                ' write. The stages before it send it twice, once before and once after.
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "MST -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 55
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                File.WriteAllText(Main_Folder_Location & "\MST.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("MST -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- MST")
            End If

            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 88
                                     End Sub)

            ' The MST end value of 88 is posted and then replaced at once by 20 for the DET stage.
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 20
                                     End Sub)
            'PROD DETAILS
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            If DET_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "DET -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 45
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' DET.json holds the product details result. As in other stages, a False return
                ' leaves any older DET.json in place.
                File.WriteAllText(Main_Folder_Location & "\DET.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("DET -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- DET")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 85
                                     End Sub)

            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 14
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'BILL
            If BLS_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "BLS -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 65
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' BLS.json is written from BLS_GetViewAndCrateJsonFile's result.
                File.WriteAllText(Main_Folder_Location & "\BLS.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("BLS -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- BLS")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 10
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'PDET
            If PDET_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "PDET -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 55
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' PDET.json is written from PDET_GetViewAndCrateJsonFile's result.
                File.WriteAllText(Main_Folder_Location & "\PDET.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("PDET -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- PDET")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 98
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 10
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'PBLS
            If PBLS_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "PBLS -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 35
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' PBLS.json is written from PBLS_GetViewAndCrateJsonFile's result.
                File.WriteAllText(Main_Folder_Location & "\PBLS.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("PBLS -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- PBLS")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 98
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 14
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'Payment Entry Screen
            If PYENT_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "PYEN -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 85
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' PYENT_GetViewAndCrateJsonFile's result is saved as PYEN.json, and the label and
                ' log also use PYEN.
                File.WriteAllText(Main_Folder_Location & "\PYEN.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("PYEN -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- PYEN")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 85
                                     End Sub)
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 42
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'PRODUCT LOCATION LOT WISE STOCK
            If SLOD_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "SLOD -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' SLOD.json holds the location and lot-wise stock result.
                File.WriteAllText(Main_Folder_Location & "\SLOD.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("SLOD -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- SLOD")
            End If
            'STOCK FLOW 
            ProgressBar2.BeginInvoke(Sub()
                                         ' No closing value is posted after SLOD. The bar goes
                                         ' straight from SLOD's 80 to 88 for the STFN stage.
                                         ProgressBar2.Value = 88
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            If STFN_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "STFN -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' STFN.json holds the stock flow result.
                File.WriteAllText(Main_Folder_Location & "\STFN.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("STFN -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- STFN")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 92
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)

            'REPORTS UPLOADING
            ' REPORTS  CODING STARTS HERE

            'BALANCE SHEET
            If BALANCESHEET_GetViewAndCrateJsonFile() = True Then
                ' The report stages (balance sheet, profit and loss, dashboard data) follow the
                ' same pattern as the data stages. Nothing in this method treats them differently.
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "BALANCESHEET -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                File.WriteAllText(Main_Folder_Location & "\BALANCESHEET.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("BALANCESHEET -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- BALANCESHEET")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 98
                                     End Sub)
            'PROFIT LOSS
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)

            If PROFITLOSS_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "PROFITLOSS -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 96
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' PROFITLOSS.json is written from PROFITLOSS_GetViewAndCrateJsonFile's result.
                File.WriteAllText(Main_Folder_Location & "\PROFITLOSS.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("PROFITLOSS -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- PROFITLOSS")
            End If
            'Dashboard DATA
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 99
                                     End Sub)

            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            If DASHBOARDDATA_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "DASHBOARDDATA -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 98
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                File.WriteAllText(Main_Folder_Location & "\DASHBOARDDATA.json", Json)
                bgw.ReportProgress(5)
                ' Fully qualified, but this is the same Application.DoEvents call the other stages
                ' make.
                System.Windows.Forms.Application.DoEvents()
                writeSucessMsg("DASHBOARDDATA -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- DASHBOARDDATA")
            End If

            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)

            ' REPORTS CODING END HERE
            '-----------TRANSPORT-------------
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            ' The TRANSPORT stage saves its data as TRNS.json, so the client key is TRNS. Unlike
            ' most stages, it sends no ReportProgress.
            If TRANSPORT_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "Transport -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 96
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                File.WriteAllText(Main_Folder_Location & "\TRNS.json", Json)
                Application.DoEvents()
                writeSucessMsg("TRANSPORT -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- TRANSPORT")
            End If

            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            ' SLIP, like TRANSPORT, sends no ReportProgress. It is the last Textile/Petrochemicals
            ' stage before the shared COMPMST step.
            If SLIP_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "SLIP -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 96
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                File.WriteAllText(Main_Folder_Location & "\SLIP.json", Json)
                Application.DoEvents()
                writeSucessMsg("SLIP -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- SLIP")
            End If

            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)


            ' This reset label is still showing when the shared COMPMST step begins.
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
        ElseIf Type = "Agency" Then
            ' The Agency branch runs eight stages in the same pattern, and each ends with the bar
            ' at 100. None of them runs for Textile or Petrochemicals.
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 20
                                     End Sub)
            'AGCY COMMISION
            If AGCYCOMMIRPT_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "AGCY COMMISION -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' AGCYCOMMIRPT's output is saved as AGCYCOMM.json, while its error text says
                ' AGCOMM. Clients read it with key AGCYCOMM.
                File.WriteAllText(Main_Folder_Location & "\AGCYCOMM.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("AGCY COMMISION -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- AGCOMM")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'AGCY BLS
            If AGCYBLS_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "AGCY BLS -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' AGCYBLS.json is written from AGCYBLS_GetViewAndCrateJsonFile's result.
                File.WriteAllText(Main_Folder_Location & "\AGCYBLS.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("AGCY BLS -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- AGCYBLS")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)

            'AGCY MST
            If AGCYMST_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "AGCY MST -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' AGCYMST.json is written from AGCYMST_GetViewAndCrateJsonFile's result.
                File.WriteAllText(Main_Folder_Location & "\AGCYMST.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("AGCY MST -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- AGCYMST")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)


            'AGCY LEDGER
            If AGCYLEDGER_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "AGCY LEDGER -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' AGCYLEDGER.json is written from AGCYLEDGER_GetViewAndCrateJsonFile's result.
                File.WriteAllText(Main_Folder_Location & "\AGCYLEDGER.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("AGCY LEDGER -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- AGCYLEDGER")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)

            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'AGCY OUTSTANDING
            If AGCYOUTSTANDING_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "AGCY OUTSTANDING -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' AGCYOUTSTANDING.json is written from AGCYOUTSTANDING_GetViewAndCrateJsonFile's
                ' result.
                File.WriteAllText(Main_Folder_Location & "\AGCYOUTSTANDING.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("AGCY OUTSTANDING -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- AGCYOUTSTANDING")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'AGCY DET
            If AGCYDET_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "AGCY DET -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                File.WriteAllText(Main_Folder_Location & "\AGCYDET.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                ' The success text says AGCY DETAILS, but the file written is AGCYDET.json.
                writeSucessMsg("AGCY DETAILS -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- AGCYDET")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)

            'AGCY BILL REC
            If AGCYBILLREC_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "AGCY BILLREC -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' AGCYBILLREC.json is written from AGCYBILLREC_GetViewAndCrateJsonFile's result.
                File.WriteAllText(Main_Folder_Location & "\AGCYBILLREC.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("AGCY BILL REC -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- AGCYBILLREC")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
            'AGCY PC ORDER STATUS
            If AGCYORDSTAT_GetViewAndCrateJsonFile() = True Then
                ProgressBar2.BeginInvoke(Sub()
                                             Lbl_Progress.Text = "AGCY ORDSTATUS -> Json File Created Sucessfully."
                                             ProgressBar2.Value = 80
                                         End Sub)
                If Json = "" Then
                    Json = "[]"
                End If

                ' AGCYORDSTAT's data is saved as AGCYPCORDER.json, the name its error text also
                ' uses, while the label says ORDSTATUS.
                File.WriteAllText(Main_Folder_Location & "\AGCYPCORDER.json", Json)
                bgw.ReportProgress(5)
                Application.DoEvents()
                writeSucessMsg("AGCY PC ORDER -> Json File Created Sucessfully.")
            Else
                writeError("Problem To Upload In Type:- AGCYPCORDER")
            End If
            ProgressBar2.BeginInvoke(Sub()
                                         ProgressBar2.Value = 100
                                     End Sub)
            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "Please Wait Server Syncing In Progress.."
                                     End Sub)
        End If

        'COMPMST
        If COMPMST_GetViewAndCrateJsonFile() = True Then
            ' COMPMST runs for every Type, including values that match neither branch, after that
            ' branch's last stage.
            bgw.ReportProgress(5)

            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "COMPMST -> Json File Created Sucessfully."
                                         ' The bar value is set inside the label's lambda. Both
                                         ' controls are on the UI thread, so either control's
                                         ' BeginInvoke works.
                                         ProgressBar2.Value = 60
                                     End Sub)
            If Json = "" Then
                Json = "[]"
            End If

            ' COMPMST.json must be written before TIME is built below, because the TIME step
            ' overwrites Json.
            File.WriteAllText(Main_Folder_Location & "\COMPMST.json", Json)
            bgw.ReportProgress(5)
            Application.DoEvents()
            writeSucessMsg("COMP MAST -> Json File Created Sucessfully.")
        Else
            writeError("Problem To Upload In Type:- COMPMST")
        End If

        ProgressBar2.BeginInvoke(Sub()
                                     ProgressBar2.Value = 100
                                 End Sub)

        ' TIME.json holds a list with one entry built from the local clock. id has the 12-hour
        ' hour with the tt AM/PM marker, timeForUpdate the 24-hour hour. For example, 14:05:09
        ' appears as "02:05:09 PM" in id and "14:05:09" in timeForUpdate. DateTime.Now is read twice, so
        ' the two fields can differ by a second at a boundary. The ":" separator and tt follow
        ' the current culture.
        Dim TimeList As New List(Of TIME)
        Dim EachTime As New TIME With {
            .id = Convert.ToString(DateTime.Now.ToString("dd-MM-yyyy hh:mm:ss tt")),
            .timeForUpdate = Convert.ToString(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        }
        TimeList.Add(EachTime)
        ' Formatting.None gives a single-line JSON array holding one object. The result replaces
        ' the shared Json field.
        Json = JsonConvert.SerializeObject(TimeList, Newtonsoft.Json.Formatting.None)
        ' No empty check is needed here, because the serialized list always holds exactly one
        ' entry.
        File.WriteAllText(Main_Folder_Location & "\TIME.json", Json)

        ' SERIES runs for every Type, after TIME.json is written. Its result is written the same
        ' way as the other stages.
        If SERIES_GetViewAndCrateJsonFile() = True Then
            bgw.ReportProgress(5)

            Lbl_Progress.BeginInvoke(Sub()
                                         Lbl_Progress.Text = "SERIES -> Json File Created Sucessfully."
                                         ProgressBar2.Value = 60
                                     End Sub)
            If Json = "" Then
                Json = "[]"
            End If

            File.WriteAllText(Main_Folder_Location & "\SERIES.json", Json)
            bgw.ReportProgress(5)
            Application.DoEvents()
            writeSucessMsg("SERIES -> Json File Created Sucessfully.")
        Else
            writeError("Problem To Upload In Type:- SERIES")
        End If

        ProgressBar2.BeginInvoke(Sub()
                                     ProgressBar2.Value = 100
                                 End Sub)


        ' If Calling_Zip returns False, this method neither logs nor uploads anything, and the
        ' JSON files stay in the folder.
        Lbl_Progress.BeginInvoke(Sub()
                                     Lbl_Progress.Text = "Json File Upload In Progress..."
                                 End Sub)
        'Making Zip File
        If Calling_Zip() = True Then

            ' The whole zip is read into memory before the connection check, so the archive is
            ' loaded even when nothing is sent. If no file is at Zip_Location, ReadAllBytes throws
            ' and the run ends there.
            Dim zip As Byte() = File.ReadAllBytes("" & Zip_Location & "")
            writeSucessMsg("ZIP File Created Sucessfully.")
            ' Without a connection, the zip stays at Zip_Location and only the message box is
            ' shown. A later run rebuilds the files before trying again.
            If IsInternetConnected() = True Then
                ' Uploadstart receives the endpoint Api_Url and the zip bytes. The success line
                ' below is logged as soon as Uploadstart returns.
                Uploadstart(Api_Url, zip)
                writeSucessMsg("UPLOAD File Sucessfully...")
            Else
                MsgBox("Internet Not Connected..!!")
            End If
        End If

    End Sub
#End Region
End Class
