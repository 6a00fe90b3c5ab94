' Pulls agency report data for one financial year from SQL Server, turns each report into a JSON
' string and zips a folder into an archive, while a BackgroundWorker drives the progress bar. Load
' fixes the current and last financial years and, with AutoSync, starts the worker. RunSync swaps
' in the last year when the selected value is not Recent. Each report function queries a view or
' join filtered on ccc_from_year, reports progress four times and stores its JSON in the shared
' Json field, which the next report overwrites. When the worker ends, the current year is
' restored, the label and tray icon are updated and the form closes.
Imports System.IO
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.IO.Compression

Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to this worker. RunWorkerAsync throws if the
    ''' worker is already busy, which is why the button checks IsBusy before starting a run.
    ''' </summary>
    Private WithEvents bgw As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Sets the current and last financial years and the report end date, picks the year in the
    ''' combo (whose handler sets the folder and labels) and, in AutoSync mode, starts the sync.
    ''' The reports read the year in ccc_from_year: a sync of the Last year reads the last
    ''' financial year, and the current year is set back when the sync ends.
    ''' </summary>
    Private Sub FormSync_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' GetFinancialYear is given today's date as dd/MM/yyyy text. The four-character year it
        ' yields is the value every report query compares with FROM_YEAR_INT.
        ccc_from_year = GetFinancialYear(Format(Now, "dd/MM/yyyy")).Substring(0, 4)
        ' The same steps are applied to the date one year back. This gives the year RunSync uses
        ' when the selected value is not Recent.
        ccc_last_year = GetFinancialYear(Format(Now.AddYears(-1), "dd/MM/yyyy")).Substring(0, 4)
        ' Item2 of the returned tuple becomes the end date. The outstanding report counts OS_DAYS
        ' up to the first ten characters of its text.
        EndReportDate = GetFinancialDates(Format(Now, "dd/MM/yyyy")).Item2
        txt_client_Id.Text = EvraroId
        ' This must be set before any ReportProgress call, which otherwise throws
        ' InvalidOperationException.
        bgw.WorkerReportsProgress = True
        ' An empty SlYear picks Recent and any other value picks Last. RunSync reads
        ' SelectedComboboxValue, not the combo itself.
        cmb_final_year.SelectedItem = If(SlYear = "", "Recent", "Last")
        ' No IsBusy check is needed here, because the worker has not started yet during Load.
        If AutoSync Then RunSync()
    End Sub

    Private Sub RunSync()
        ' Every query in the run reads ccc_from_year, so it is swapped before the worker starts
        ' and not during the run.
        If SelectedComboboxValue <> "Recent" Then ccc_from_year = ccc_last_year
        bgw.RunWorkerAsync()
    End Sub

    Private Sub Btn_Sync_Click(sender As Object, e As EventArgs) Handles Btn_Sync.Click
        ' Clicks are ignored while a sync is running, since a second RunWorkerAsync on a busy
        ' worker throws.
        If Not bgw.IsBusy Then RunSync()
    End Sub

    ''' <summary>
    ''' e.ProgressPercentage is ignored: each ReportProgress call adds one step, so a report that
    ''' completes moves the bar four steps. Setting Value above Maximum throws
    ''' ArgumentOutOfRangeException, so Maximum must cover every step of a run.
    ''' </summary>
    Private Sub bgw_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgw.ProgressChanged
        If ProgressBar1.Value = 0 Then
            ProgressBar1.Value += 1
        Else
            ProgressBar1.Value += 1
        End If
    End Sub

    Private Sub bgw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgw.RunWorkerCompleted
        ' This puts the current financial year back after a Last-year run, so code running after
        ' the sync sees the current year again.
        ccc_from_year = GetFinancialYear(Format(Now, "dd/MM/yyyy")).Substring(0, 4)
        Lbl_Progress.Text = "Data Sync Sucessfully.."
        FrmAssist.NotifyIcon1.BalloonTipText = "App/Server Assist.."
        FrmAssist.NotifyIcon1.Text = "Online Server Assist.." + vbNewLine + "Data Updated Sucessfully.."
        ' The bar is filled completely. This relies on Maximum being at least 100, since otherwise
        ' the setter throws.
        ProgressBar1.Value = 100
        ' DoEvents lets the full bar and the new label paint. The short sleep keeps them on screen
        ' briefly before Close.
        Application.DoEvents()
        Threading.Thread.Sleep(100)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when the archive was built. A failed build and any earlier failure, such
    ''' as the delete, both give False.
    ''' </summary>
    Private Function Calling_Zip() As Boolean
        Try
            ' BeginInvoke queues the label change on the UI thread without waiting, so this works
            ' when called off the UI thread.
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Creating Json To Zip In Progress.."
                                                End Sub))
            Application.DoEvents()
            'If File Already Exists Then Delete It
            If IO.File.Exists(Application.StartupPath & "\ApplicationData\Latest.zip") Then
                ' CreateFromDirectory throws IOException when the destination file already exists,
                ' so the old archive must go first. A failure here falls to the outer catch and
                ' returns False without a message.
                IO.File.Delete(Application.StartupPath & "\ApplicationData\Latest.zip")
            End If

            Dim Folder_Name As String
            Dim Zip_Name As String

            ' Main_Folder_Location is the folder whose contents are archived. CreateFromDirectory
            ' leaves out the folder itself, so its files sit at the root of the zip.
            Folder_Name = Main_Folder_Location
            Zip_Name = Application.StartupPath & "\ApplicationData\Latest.zip"
            ' Zip_Location is published before the archive is built, so it points at the path even
            ' when creation fails, and then Calling_Zip returns False.
            Main_Module.Zip_Location = Application.StartupPath & "\ApplicationData\Latest.zip" 'location of the file

            'Json File Zip Create
            Try
                ' Errors here show a message box and return False, so nothing is uploaded.
                System.IO.Compression.ZipFile.CreateFromDirectory(Folder_Name, Zip_Name)
            Catch ex As Exception
                MessageBox.Show("Some Error")
                Return False
            End Try

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    '#########################   AGCY ORDER STATUS REPORT       ############################
    Public Function AGCYORDSTAT_GetViewAndCrateJsonFile() As Boolean
        Try
            ' The four ReportProgress calls in this function each add one bar step, whether or not
            ' the query returns rows.
            Me.bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- AGCY ORDER STATUS Report"
                                                End Sub))
            Application.DoEvents()
            bgw.ReportProgress(1)

            'T_AGENCY_ORDER_STATUS_ALL 
            Dim CoInfo As DataTable
            ' Doubling single quotes keeps the year inside its SQL literal. The ORDER BY fixes the
            ' order of the objects in the JSON array.
            CoInfo = QueryToDataTable("SELECT * FROM APP_VW_T_AGENCY_ORDER_STATUS  WHERE" & vbNewLine &
                                "FROM_YEAR_INT = '" & Replace(ccc_from_year, "'", "''") & "'  ORDER BY CO_PATH,ORD_DATE,ENT_NO")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY ORDER STATUS -> Data Table Reading.."
                                                End Sub))
            bgw.ReportProgress(1)


            ' Json holds only this report's text until the next report function overwrites it.
            Json = AGCYORDSTAT_DataTableToJSONWithStringBuilder(CoInfo)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY ORDER STATUS -> Json Data Converted."
                                                End Sub))
        Catch ex As Exception
            ' Unlike the other report functions, this path returns False without calling
            ' writeError, so a failure here leaves no log entry.
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Builds one object per row, in query order. IDE joins the trimmed CO_PATH and ENT_NO with no
    ''' separator, so "C01 " and " 15" give "C0115". DBNull cells become an empty string through
    ''' ToString.
    ''' </summary>
    Public Function AGCYORDSTAT_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim JSONString As New List(Of EVRARO_AG_PCORDER)
        For i As Integer = 0 To table.Rows.Count - 1
            Dim rowdetail As New EVRARO_AG_PCORDER
            rowdetail.IDE = Convert.ToString(table.Rows(i)("CO_PATH").ToString.Trim + table.Rows(i)("ENT_NO").ToString.Trim)
            rowdetail.COP = table.Rows(i)("CO_PATH").ToString.Trim
            rowdetail.ENT = table.Rows(i)("ENT_NO").ToString.Trim
            rowdetail.BCD = table.Rows(i)("BROKER").ToString.Trim
            rowdetail.BUY = table.Rows(i)("PARTY").ToString.Trim
            rowdetail.DL = table.Rows(i)("DELIVERY").ToString.Trim
            rowdetail.DT = table.Rows(i)("ORD_DATE").ToString.Trim
            rowdetail.FRM = table.Rows(i)("CO_SHORT").ToString.Trim

            rowdetail.SUP = table.Rows(i)("SUPPLIER").ToString.Trim
            rowdetail.[ON] = table.Rows(i)("ORD_NO").ToString.Trim
            rowdetail.YR = table.Rows(i)("FROM_YEAR_INT").ToString.Trim

            ' The bill list is built from this same row i, so it holds one element that repeats
            ' this row's item fields.
            rowdetail.billDetails = AGCYORDSTAT_GetBilllists(i, table)
            JSONString.Add(rowdetail)
        Next
        Return JsonConvert.SerializeObject(JSONString, Formatting.None)
    End Function
    ''' <summary>
    ''' Walks every row but adds only the row whose index equals Id. The result has one element when
    ''' Id is in range and is empty otherwise. Each call scans the whole table, so converting n rows
    ''' makes n×n index comparisons.
    ''' </summary>
    Public Function AGCYORDSTAT_GetBilllists(ByVal Id As Integer, ByVal dt As DataTable) As List(Of EVRARO_AG_PCORDER_BillDetail)
        Dim billDetails As New List(Of EVRARO_AG_PCORDER_BillDetail)
        For i As Integer = 0 To dt.Rows.Count - 1
            If i = Id Then
                ' Convert.ToInt32 throws on a DBNull SR_NO. That ends the conversion and makes the
                ' calling report return False. Convert.ToString turns DBNull into an empty string
                ' instead.
                billDetails.Add(New EVRARO_AG_PCORDER_BillDetail With {
                    .SR = Convert.ToInt32(dt.Rows(i)("SR_NO")),
                    .IT = Convert.ToString(dt.Rows(i)("ITEM")),
                    .UN = Convert.ToString(dt.Rows(i)("UNIT")),
                    .BP = Convert.ToString(dt.Rows(i)("BAL_PCS")),
                    .BQ = Convert.ToString(dt.Rows(i)("BAL_QTY")),
                    .R1 = Convert.ToString(dt.Rows(i)("REMARK_1")),
                    .OP = Convert.ToString(dt.Rows(i)("OPEN_CLOSE")),
                    .SQ = Convert.ToString(dt.Rows(i)("SL_QTY")),
                    .SP = Convert.ToString(dt.Rows(i)("SL_PCS")),
                    .OPS = Convert.ToString(dt.Rows(i)("ORD_PCS")),
                    .IR = Convert.ToString(dt.Rows(i)("IT_RATE")),
                    .IA = Convert.ToString(dt.Rows(i)("IT_AMOUNT")),
                    .SC = Convert.ToString(dt.Rows(i)("STOCK_CP"))
                    })
            End If
        Next
        Return billDetails
    End Function
    '#########################   AGCY ORDER STATUS REPORT       ############################

    '#########################   AGCY BILLREC REPORT       ############################
    Public Function AGCYBILLREC_GetViewAndCrateJsonFile() As Boolean
        Try
            Me.bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- AGCY BILLREC Report"
                                                End Sub))
            Application.DoEvents()
            bgw.ReportProgress(1)

            Dim CoInfo As DataTable
            ' Joins T_AGENCY_CASH_MN rows (A) to their T_AGENCY_CASH_RPD lines (B), to buyer and
            ' supplier names from MST_AC_MAST through AC_CODE and SUP_CODE, and to J_COMPANY for
            ' the year. Inner joins drop A rows lacking any match. An A row with several B lines
            ' yields one result row per line.
            CoInfo = QueryToDataTable("SELECT COMMI_AMT,BILL_DATE, AMT_1,AMT_2,AMT_3,AMT_4,AMT_5,AMT_6,AMT_7,  Z.FROM_YEAR_INT, " &
            " A.CO_PATH, A.REC_PAY, A.TR_CODE, A.ENT_NO, A.SRAL_NO, A.REC_DATE, A.REC_AMT, A.REMARK_1," & vbNewLine &
            "A.REMARK_2, B.NEW, B.INVOICE, B.BILL_AMT, B.ADJUST, C.AC_NAME AS BUYER, " &
            " E.AC_NAME AS SUPPLIER, A.NewCbForm FROM  dbo.T_AGENCY_CASH_MN AS A" & vbNewLine &
            "INNER JOIN dbo.T_AGENCY_CASH_RPD AS B ON A.CO_PATH = B.CO_PATH AND A.ENT_NO = B.ENT_NO " & vbNewLine &
            "INNER JOIN dbo.MST_AC_MAST AS C ON A.CO_PATH = C.CO_PATH AND A.AC_CODE = C.AC_CODE" & vbNewLine &
            "INNER JOIN dbo.MST_AC_MAST AS E ON A.CO_PATH = E.CO_PATH AND A.SUP_CODE = E.AC_CODE" & vbNewLine &
            "INNER JOIN dbo.J_COMPANY AS Z ON A.CO_PATH = Z.CO_PATH" & vbNewLine &
            "WHERE Z.FROM_YEAR_INT = '" & Replace(ccc_from_year, "'", "''") & "'  ORDER BY A.ENT_NO,A.SRAL_NO ")
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY BILLREC -> Data Table Reading.."
                                                End Sub))
            bgw.ReportProgress(1)

            Json = AGCYBILLREC_DataTableToJSONWithStringBuilder(CoInfo)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY BILLREC -> Json Data Converted."
                                                End Sub))
        Catch ex As Exception
            ' The report name is prefixed so the log shows which conversion failed.
            writeError("AGCY - BILLREC Report - " & ex.Message)
            Return False
        End Try
        Return True
    End Function
    Public Function AGCYBILLREC_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim JSONString As New List(Of EVRARO_AG_BILLREC)
        For i As Integer = 0 To table.Rows.Count - 1
            Dim rowdetail As New EVRARO_AG_BILLREC
            ' IDE here joins ENT_NO, CO_PATH and TR_CODE in that order, reversed from the order
            ' report's key. For example, entry "7", company "C01" and code "R" give "7C01R".
            rowdetail.IDE = Convert.ToString(table.Rows(i)("ENT_NO").ToString.Trim + table.Rows(i)("CO_PATH").ToString.Trim + table.Rows(i)("TR_CODE").ToString.Trim)
            rowdetail.COP = table.Rows(i)("CO_PATH").ToString.Trim
            rowdetail.ENT = table.Rows(i)("ENT_NO").ToString.Trim
            rowdetail.CM = table.Rows(i)("COMMI_AMT").ToString.Trim
            rowdetail.SRNO = table.Rows(i)("SRAL_NO").ToString.Trim
            ' As in the order report, the detail list holds only row i's fields.
            rowdetail.billDetails = AGCYBILLREC_GetBilllists(i, table)
            JSONString.Add(rowdetail)
        Next
        Return JsonConvert.SerializeObject(JSONString, Formatting.None)
    End Function
    Public Function AGCYBILLREC_GetBilllists(ByVal Id As Integer, ByVal dt As DataTable) As List(Of EVRARO_AG_BILLREC_BillDetail)
        Dim billDetails As New List(Of EVRARO_AG_BILLREC_BillDetail)
        For i As Integer = 0 To dt.Rows.Count - 1
            If i = Id Then
                ' YR goes through Convert.ToInt32, so a year stored as text such as "2024" is
                ' parsed, while DBNull throws and fails the report. AMT_1 to AMT_7 are copied as
                ' text into RG, RTD, D, BC, I, O and A in turn.
                billDetails.Add(New EVRARO_AG_BILLREC_BillDetail With {
                    .YR = Convert.ToInt32(dt.Rows(i)("FROM_YEAR_INT")),
                    .RD = Convert.ToString(dt.Rows(i)("REC_DATE")),
                    .BD = Convert.ToString(dt.Rows(i)("BILL_DATE")),
                    .RA = Convert.ToString(dt.Rows(i)("REC_AMT")),
                    .BL = Convert.ToString(dt.Rows(i)("INVOICE")),
                    .BA = Convert.ToString(dt.Rows(i)("BILL_AMT")),
                    .AD = Convert.ToString(dt.Rows(i)("ADJUST")),
                    .RG = Convert.ToString(dt.Rows(i)("AMT_1")),
                    .RTD = Convert.ToString(dt.Rows(i)("AMT_2")),
                    .D = Convert.ToString(dt.Rows(i)("AMT_3")),
                    .BC = Convert.ToString(dt.Rows(i)("AMT_4")),
                    .I = Convert.ToString(dt.Rows(i)("AMT_5")),
                    .O = Convert.ToString(dt.Rows(i)("AMT_6")),
                    .A = Convert.ToString(dt.Rows(i)("AMT_7"))
                    })
            End If
        Next
        Return billDetails
    End Function
    '#########################   AGCY BILLREC REPORT       ############################

    '#########################   AGCY DET REPORT       ############################
    Public Function AGCYDET_GetViewAndCrateJsonFile() As Boolean
        Try
            Me.bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- AGCY DET Report"
                                                End Sub))
            Application.DoEvents()
            bgw.ReportProgress(1)

            Dim CoInfo As DataTable
            ' FROM_YEAR_INT is aliased FROM_YEAR, so the conversion reads the column by that
            ' alias. Rows are grouped by TR_CODE, then company, entry and serial.
            CoInfo = QueryToDataTable("SELECT ENT_NO,CO_PATH,NCBILL_NO,FROM_YEAR_INT as FROM_YEAR,SR_NO,ITEM,IT_RATE,IT_QTY,IT_CUT,IT_PCS,IT_FLD,HSN_CODE,IT_QTY1," & vbNewLine &
                               "IT_AMOUNT,TR_CODE FROM APP_EVRARO_VW_T_AGENCY_DETAIL WHERE" & vbNewLine &
                               "FROM_YEAR_INT = '" & Replace(ccc_from_year, "'", "''") & "'  ORDER BY TR_CODE,CO_PATH,ENT_NO,SR_NO ")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY DET -> Data Table Reading.."
                                                End Sub))
            bgw.ReportProgress(1)

            Json = AGCYDET_DataTableToJSONWithStringBuilder(CoInfo)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY DET -> Json Data Converted."
                                                End Sub))
        Catch ex As Exception
            ' The message is logged before returning False, so the caller sees only the flag.
            writeError("AGCY - DET Report - " & ex.Message)
            Return False
        End Try
        Return True
    End Function
    Public Function AGCYDET_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim JSONString As New List(Of EVRARO_AG_DET)
        For i As Integer = 0 To table.Rows.Count - 1
            Dim rowdetail As New EVRARO_AG_DET

            ' Same key order as the bill receipt report: ENT_NO, then CO_PATH, then TR_CODE,
            ' trimmed and joined without separators.
            rowdetail.IDE = Convert.ToString(table.Rows(i)("ENT_NO").ToString.Trim + table.Rows(i)("CO_PATH").ToString.Trim + table.Rows(i)("TR_CODE").ToString.Trim)
            rowdetail.COP = table.Rows(i)("CO_PATH").ToString.Trim
            rowdetail.ENT = table.Rows(i)("ENT_NO").ToString.Trim
            rowdetail.TRC = table.Rows(i)("TR_CODE").ToString.Trim
            rowdetail.YR = table.Rows(i)("FROM_YEAR").ToString.Trim
            rowdetail.billDetails = AGCYDET_GetBilllists(i, table)
            JSONString.Add(rowdetail)
        Next
        Return JsonConvert.SerializeObject(JSONString, Formatting.None)
    End Function
    Public Function AGCYDET_GetBilllists(ByVal Id As Integer, ByVal dt As DataTable) As List(Of EVRARO_AG_DET_BillDetail)
        Dim billDetails As New List(Of EVRARO_AG_DET_BillDetail)
        For i As Integer = 0 To dt.Rows.Count - 1
            If i = Id Then
                ' DES, R1, R2 and R3 are always empty strings, so the JSON carries those keys with
                ' no data. The other fields copy row i.
                billDetails.Add(New EVRARO_AG_DET_BillDetail With {
                    .SR = Convert.ToInt32(dt.Rows(i)("SR_NO")),
                    .IT = Convert.ToString(dt.Rows(i)("ITEM")),
                    .RET = Convert.ToString(dt.Rows(i)("IT_RATE")),
                    .MTS = Convert.ToString(dt.Rows(i)("IT_QTY")),
                    .CUT = Convert.ToString(dt.Rows(i)("IT_CUT")),
                    .PCS = Convert.ToString(dt.Rows(i)("IT_PCS")),
                    .FLD = Convert.ToString(dt.Rows(i)("IT_FLD")),
                    .HSN = Convert.ToString(dt.Rows(i)("HSN_CODE")),
                    .NMT = Convert.ToString(dt.Rows(i)("IT_QTY1")),
                    .DES = "",
                    .R1 = "",
                    .R2 = "",
                    .R3 = "",
                    .AMT = Convert.ToString(dt.Rows(i)("IT_AMOUNT"))
                    })
            End If
        Next
        Return billDetails
    End Function
    '#########################   AGCY DET REPORT       ############################

    '#########################   AGCY OUTSTANDING REPORT       ############################
    Public Function AGCYOUTSTANDING_GetViewAndCrateJsonFile() As Boolean
        Try
            Me.bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- AGCY OUTSTNDING Report"
                                                End Sub))

            Dim CoInfo As DataTable
            ' The company rows of the selected year decide which outstanding view is read. No rows
            ' leaves the default view in place.
            CoInfo = QueryToDataTable("SELECT  * from J_COMPANY WHERE FROM_YEAR_INT= '" & Replace(ccc_from_year, "'", "''") & "'")
            Dim View_Name As String = "APP_EVRARO_VW_OS_AGENCY_ALL"

            ' Starts with the ALL view and switches to the NEW view as soon as any company has a
            ' non-empty CO_GST_NO. It never switches back, so a single such company is enough.
            For Each drRow As DataRow In CoInfo.Rows
                ' get one column from row 
                Dim GSTNO As String = rEsc(drRow("CO_GST_NO").ToString())
                If Not (GSTNO Is Nothing OrElse GSTNO = "") Then
                    View_Name = "APP_EVRARO_VW_OS_AGENCYNEW_ALL"
                End If
            Next

            Application.DoEvents()
            Me.bgw.ReportProgress(1)

            Dim USQUERY As String
            ' OS_DAYS is DATEDIFF(day, BILL_DATE, end date), so a bill dated 30 days before the
            ' end date gives 30. Only rows with a buyer and a non-zero balance are kept, ordered
            ' by buyer, then bill date and serial.
            USQUERY = "SELECT  OLD_NEW,CO_PATH,ENT_NO,FROM_YEAR_INT,SRAL_NO,NCBILL_NO,SUPPLIER,BUYER,NCBILL_NO,BILL_DATE,LR_NO,TAXABLE_AMT," & vbNewLine &
                "NET_TOT,PAID_AMT,DISC_AMT, SALERTN_AMT,BAL_AMT,DATEDIFF(day,BILL_DATE,'" & Replace(Me.EndReportDate.ToString.Substring(0, 10), "'", "''") & "') As OS_DAYS FROM " & View_Name & " WHERE " & vbNewLine &
                "FROM_YEAR_INT = '" & Replace(ccc_from_year, "'", "''") & "' and BUYER <> '' AND BAL_AMT<>0 ORDER BY BUYER,BILL_DATE,SRAL_NO"
            ' CoInfo is reused here. The company rows above are no longer needed once the view
            ' name is chosen.
            CoInfo = QueryToDataTable(USQUERY)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY OUTSTNDING -> Data Table Reading.."
                                                End Sub))
            bgw.ReportProgress(1)

            Json = AGCYOUTSTANDING_DataTableToJSONWithStringBuilder(CoInfo)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY OUTSTNDING -> Json Data Converted."
                                                End Sub))
        Catch ex As Exception
            writeError("AGCY - Outstanding Report - " & ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Each row becomes its own object. A buyer with three open bills therefore gives three objects
    ''' with the same PARTY, each holding one bill.
    ''' </summary>
    Public Function AGCYOUTSTANDING_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim JSONString As New List(Of EVRARO_AG_OUTSTANDING)
        For i As Integer = 0 To table.Rows.Count - 1
            Dim rowdetail As New EVRARO_AG_OUTSTANDING

            rowdetail.PARTY = table.Rows(i)("BUYER").ToString.Trim
            rowdetail.billDetails = AGCYOUTSTANDING_GetBilllists(i, table)
            JSONString.Add(rowdetail)
        Next
        Return JsonConvert.SerializeObject(JSONString, Formatting.None)
    End Function
    Public Function AGCYOUTSTANDING_GetBilllists(ByVal Id As Integer, ByVal dt As DataTable) As List(Of EVRARO_AG_OUTSTANDING_BillDetail)
        Dim billDetails As New List(Of EVRARO_AG_OUTSTANDING_BillDetail)
        For i As Integer = 0 To dt.Rows.Count - 1
            If i = Id Then
                ' BB is always an empty string, and the other fields copy row i as text.
                billDetails.Add(New EVRARO_AG_OUTSTANDING_BillDetail With {
                    .COP = Convert.ToString(dt.Rows(i)("CO_PATH")),
                    .ENT = Convert.ToString(dt.Rows(i)("ENT_NO")),
                    .YR = Convert.ToString(dt.Rows(i)("FROM_YEAR_INT")),
                    .SR = Convert.ToString(dt.Rows(i)("SRAL_NO")),
                    .BA = Convert.ToString(dt.Rows(i)("BAL_AMT")),
                    .BB = Convert.ToString(""),
                    .BLL = Convert.ToString(dt.Rows(i)("NCBILL_NO")),
                    .DA = Convert.ToString(dt.Rows(i)("DISC_AMT")),
                    .LR = Convert.ToString(dt.Rows(i)("LR_NO")),
                    .NT = Convert.ToString(dt.Rows(i)("NET_TOT")),
                    .DT = Convert.ToString(dt.Rows(i)("BILL_DATE")),
                    .[ON] = Convert.ToString(dt.Rows(i)("OLD_NEW")),
                    .PA = Convert.ToString(dt.Rows(i)("PAID_AMT")),
                    .RA = Convert.ToString(dt.Rows(i)("SALERTN_AMT")),
                    .SUP = Convert.ToString(dt.Rows(i)("SUPPLIER")),
                    .DYS = Convert.ToString(dt.Rows(i)("OS_DAYS")),
                    .TXA = Convert.ToString(dt.Rows(i)("TAXABLE_AMT"))
                    })
            End If
        Next
        Return billDetails
    End Function
    '#########################   AGCY OUTSTANDING REPORT       ############################

    '#########################   AGCY LEDGER REPORT        ############################
    Public Function AGCYLEDGER_GetViewAndCrateJsonFile() As Boolean
        Try
            Me.bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- AGCY LEDGER Report"
                                                End Sub))
            Application.DoEvents()
            bgw.ReportProgress(1)

            Dim CoInfo As DataTable
            ' Keeps rows with a non-zero AC_CODE and at least one non-zero debit or credit,
            ' ordered by account name then entry date. FROM_YEAR_INT and BOOK are aliased
            ' FROM_YEAR and BOOK_NAME for the reader.
            CoInfo = QueryToDataTable("SELECT SR_NO, AC_CODE,AC_NAME,ENT_NO,FROM_YEAR_INT as FROM_YEAR,CO_PATH,CO_SHORT,BOOK as BOOK_NAME,NCBILL_NO,REMARK_1,REMARK_2,DR_AMOUNT,CR_AMOUNT, " & vbNewLine &
            "CO_SHORT,ENT_NO,PEND,ENT_DATE,TR_TYPE,ACC_PAY,TR_CODE,CHQ_DD_NO  FROM APP_VW_T_AGENCY_TRANDATA WHERE" & vbNewLine &
                                      "FROM_YEAR_INT = '" & Replace(ccc_from_year, "'", "''") & "' and AC_CODE <> 0 AND(DR_AMOUNT <> 0 OR CR_AMOUNT <> 0)  ORDER BY AC_NAME,ENT_DATE ")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY LEDGER -> Data Table Reading.."
                                                End Sub))
            bgw.ReportProgress(1)

            Json = AGCYLEDGER_DataTableToJSONWithStringBuilder(CoInfo)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY LEDGER -> Json Data Converted."
                                                End Sub))
        Catch ex As Exception
            ' As in the other reports, the error is logged and False is returned, so a failed
            ' ledger leaves Json holding the previous report's text.
            writeError("AGCY - Ledger Report - " & ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Has the same one-object-per-row shape as the outstanding report, keyed by the trimmed
    ''' AC_NAME. Row i's details come from AGCYLEDGER_GetBilllists.
    ''' </summary>
    Public Function AGCYLEDGER_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim JSONString As New List(Of EVRARO_AG_LEDGER)
        For i As Integer = 0 To table.Rows.Count - 1
            Dim rowdetail As New EVRARO_AG_LEDGER

            rowdetail.PARTY = table.Rows(i)("AC_NAME").ToString.Trim
            rowdetail.billDetails = AGCYLEDGER_GetBilllists(i, table)
            JSONString.Add(rowdetail)
        Next
        ' Formatting.None writes compact single-line JSON with no indentation.
        Return JsonConvert.SerializeObject(JSONString, Formatting.None)
    End Function
End Class
