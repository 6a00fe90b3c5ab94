' Each *_GetViewAndCrateJsonFile method turns one set of database data into a JSON string for the
' current financial year. It runs a SQL query through QueryToDataTable, filtered by ccc_from_year
' for every query except SERIES. It then passes the DataTable to a matching
' *_DataTableToJSONWithStringBuilder converter, which maps each row onto a small DTO and
' serializes the list with Newtonsoft.Json. The result goes into the shared Json field, so the
' caller must read Json after each True result and before calling the next method, because the
' next call overwrites it. Progress is shown through bgw.ReportProgress and Lbl_Progress updates
' posted with BeginInvoke. Failures are turned into a False return rather than thrown.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json

Partial Public Class FormSync
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns a list holding at most one bill detail, built from the row whose index equals Id. It
    ''' does not match rows by any key column. It scans every row, so a call costs one pass over the
    ''' table. An Id below 0 or at or beyond the row count yields an empty list.
    ''' </summary>
    Public Function AGCYLEDGER_GetBilllists(Id As Integer, dt As DataTable) As List(Of EVRARO_AG_LEDGER_BillDetail)

        Dim billDetails As New List(Of EVRARO_AG_LEDGER_BillDetail)()

        ' The loop only compares indexes. For a 5-row table and Id = 2, only the third row is
        ' mapped and the other four are skipped.
        For x As Integer = 0 To dt.Rows.Count - 1 Step 1
            If x = Id Then

                ' Every listed column must exist in dt, or the DataRow indexer throws
                ' ArgumentException. All values are sent as strings, with DBNull becoming an empty
                ' string.
                billDetails.Add(New EVRARO_AG_LEDGER_BillDetail() With {.COP = Convert.ToString(dt.Rows(x)("CO_PATH")), .ENT = Convert.ToString(dt.Rows(x)("ENT_NO")), .YR = Convert.ToString(dt.Rows(x)("FROM_YEAR")), .SR = Convert.ToString(dt.Rows(x)("SR_NO")), .ACB = Convert.ToString(dt.Rows(x)("ACC_PAY")), .FRM = Convert.ToString(dt.Rows(x)("CO_SHORT")), .BLL = Convert.ToString(dt.Rows(x)("NCBILL_NO")), .CHQ = Convert.ToString(dt.Rows(x)("CHQ_DD_NO")), .CRA = Convert.ToString(dt.Rows(x)("CR_AMOUNT")), .DRA = Convert.ToString(dt.Rows(x)("DR_AMOUNT")), .DT = Convert.ToString(dt.Rows(x)("ENT_DATE")), .TRC = Convert.ToString(dt.Rows(x)("TR_CODE")), .PD = Convert.ToString(dt.Rows(x)("PEND")), .TRT = Convert.ToString(dt.Rows(x)("TR_TYPE")), .RMK1 = Convert.ToString(dt.Rows(x)("REMARK_1")), .R2 = Convert.ToString(dt.Rows(x)("REMARK_2")), .RFN = Convert.ToString(dt.Rows(x)("BOOK_NAME"))})
            End If
        Next x

        Return billDetails
    End Function

    ''' <summary>
    ''' Builds the agency account master JSON. It returns True once Json holds the serialized list,
    ''' or False after logging any exception. If the failure comes before the assignment, Json keeps
    ''' whatever an earlier call left in it.
    ''' </summary>
    Public Function AGCYMST_GetViewAndCrateJsonFile() As Boolean
        Try

            ' The value passed is always 1, so the percentage argument never changes between steps.
            bgw.ReportProgress(1)
            Dim table As DataTable
            ' BeginInvoke posts the label change to the control's UI thread and returns at once,
            ' so the text may appear after later steps have already run.
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- AGCY MST Report"
                                                End Sub))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ' The GROUP BY yields one row per account name, year and transport name. The other
            ' columns are MIN or MAX across the grouped rows, so one output row can mix values
            ' from different source rows. The inner joins drop accounts that have no matching
            ' company, account group, station or branch account. B_NAME is the name of the account
            ' whose AC_CODE equals A.BR_CODE.
            table = QueryToDataTable("SELECT A.AC_NAME, Z.FROM_YEAR_INT, MIN(A.ADD_1) AS ADD_1, MIN(A.ADD_2) AS ADD_2, MIN(A.AC_CODE) AS AC_CODE, MIN(A.CO_PATH) AS CO_PATH, MIN(A.GRAC_CODE) AS GRAC_CODE,
 MIN(C.GRAC_TYPE) AS GRAC_TYPE, MIN(C.PRIMARY_CD) AS PRIMARY_CD, MIN(A.BOOK_CD) AS BOOK_CD, MIN(B.ST_NAME) AS ST_NAME, MIN(A.PHONE_O) AS PHONE_O, MIN(A.PHONE_R)
 AS PHONE_R, MIN(A.MOBILE) AS MOBILE, MIN(A.MAX_LVL) AS MAX_LVL, MIN(A.AC_ID) AS AC_ID, MAX(D.AC_NAME) AS B_NAME, MAX(C.GRAC_HEAD) AS GRAC_HEAD, MAX(A.OP_DRCR)
 AS OP_DRCR, MAX(A.MN_UND) AS MN_UND, MAX(A.NW_GST_NO) AS NW_GST_NO, MAX(A.STATE_CODE) AS STATE_CODE, MIN(A.HEAD3) AS PINCODE, MIN(A.EMAIL) AS EMAIL, MIN(A.PAN_NO)
 AS PAN_NO, A.TRNS_NAME FROM dbo.VW_MST_AC_MAST AS A INNER JOIN dbo.J_COMPANY AS Z ON A.CO_PATH = Z.CO_PATH
 INNER JOIN dbo.MST_ACG_MAST AS C ON A.GRAC_CODE = C.GRAC_CODE
 INNER JOIN dbo.MST_STATION AS B ON A.CO_PATH = B.CO_PATH AND A.ST_CODE = B.ST_CODE 
 INNER JOIN dbo.MST_AC_MAST AS D ON A.CO_PATH = D.CO_PATH AND A.BR_CODE = D.AC_CODE
 WHERE FROM_YEAR_INT = '" + ccc_from_year + "' GROUP BY A.AC_NAME, Z.FROM_YEAR_INT, A.TRNS_NAME")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY MST -> Data Table Reading.."
                                                End Sub))

            bgw.ReportProgress(1)

            ' Any exception from the query or the conversion, including a missing column, lands in
            ' the Catch below.
            Json = AGCYMST_DataTableToJSONWithStringBuilder(table)

            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY MST -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            ' The message is prefixed so the log shows which report failed. The stack trace is not
            ' logged.
            writeError("AGCY - MST Report - " + ex.Message)

            Return False

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Maps each row of the master query to one EVRARO_AG_MST in row order. It needs the aliases
    ''' PINCODE and B_NAME produced by the query above, not the raw view column names.
    ''' </summary>
    Public Function AGCYMST_DataTableToJSONWithStringBuilder(table As DataTable) As String

        Dim agcymsts As New List(Of EVRARO_AG_MST)()

        For x As Integer = 0 To table.Rows.Count - 1 Step 1
            ' The account code is sent as value, the account name as partyname and the group code
            ' as ATP. Several columns the query returns, such as GRAC_TYPE, OP_DRCR and BOOK_CD,
            ' are not mapped at all.
            Dim agcymst As New EVRARO_AG_MST() With {
               .value = Convert.ToString(table.Rows(x)("AC_CODE")),
               .partyname = Convert.ToString(table.Rows(x)("AC_NAME")),
               .CT = Convert.ToString(table.Rows(x)("ST_NAME")),
               .COP = Convert.ToString(table.Rows(x)("CO_PATH")),
               .YR = Convert.ToString(table.Rows(x)("FROM_YEAR_INT")),
               .BCD = Convert.ToString(table.Rows(x)("B_NAME")),
                 .ATP = Convert.ToString(table.Rows(x)("GRAC_CODE")),
               .AD1 = Convert.ToString(table.Rows(x)("ADD_1")),
               .AD2 = Convert.ToString(table.Rows(x)("ADD_2")),
               .ST = Convert.ToString(table.Rows(x)("STATE_CODE")),
               .PO = Convert.ToString(table.Rows(x)("PHONE_O")),
               .PR = Convert.ToString(table.Rows(x)("PHONE_R")),
               .MO = Convert.ToString(table.Rows(x)("MOBILE")),
               .PIN = Convert.ToString(table.Rows(x)("PINCODE")),
                .GST = Convert.ToString(table.Rows(x)("NW_GST_NO")),
               .EML = Convert.ToString(table.Rows(x)("EMAIL")),
               .PNO = Convert.ToString(table.Rows(x)("PAN_NO")),
                .TRN = Convert.ToString(table.Rows(x)("TRNS_NAME"))
            }


            agcymsts.Add(agcymst)


        Next

        ' Formatting.None gives compact single-line JSON. An empty table serializes to [].
        Return JsonConvert.SerializeObject(agcymsts, Formatting.None)


    End Function

    ''' <summary>
    ''' Builds the agency bill JSON for the year, using the same progress, Json and error pattern as
    ''' the master report.
    ''' </summary>
    Public Function AGCYBLS_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Dim table As DataTable
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- AGCY BLS Report"
                                                End Sub))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ' The short column aliases are the exact names read by AGCYBLS_GetBilllists and the
            ' BUY lookup, so renaming one here breaks the conversion. Rows whose BUYER is NULL are
            ' excluded too, because a NULL comparison with '' is not true.
            table = QueryToDataTable("SELECT BROKER AS BB,LOT_NO AS LT,FROM_YEAR_INT AS YR,CO_PATH AS COP,CO_SHORT AS FRM,ENT_NO AS ENT,NCBILL_NO AS BLL,BILL_DATE AS DT,NET_TOT AS BA,BUYER AS BUY,SUPPLIER AS SUP,TRANSPORT AS TRNS,LR_NO AS LRN,TR_CODE AS TRC,
SRAL_NO,TAXABLE_AMT AS TXB,TCS_AMT AS TCS,T_LESS AS DIS,AMT_2 AS GST  FROM APP_EVRARO_VW_T_AGENCY  WHERE 
FROM_YEAR_INT = '" + ccc_from_year + "' AND BUYER <> '' ORDER BY BUYER,BILL_DATE,ENT_NO ")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY BLS -> Data Table Reading.."
                                                End Sub))

            bgw.ReportProgress(1)

            Json = AGCYBLS_DataTableToJSONWithStringBuilder(table)

            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY BLS -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("AGCY - BLS Report - " + ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Creates one EVRARO_AG_BLS per row, not one per buyer. Three bills for the same buyer give
    ''' three objects, each with the same BUY and a one-element billDetails list. Because each row
    ''' triggers a full scan in AGCYBLS_GetBilllists, the total work grows with the square of the
    ''' row count.
    ''' </summary>
    Public Function AGCYBLS_DataTableToJSONWithStringBuilder(table As DataTable) As String

        Dim customers As New List(Of EVRARO_AG_BLS)()

        For x As Integer = 0 To table.Rows.Count - 1 Step 1
            ' DBNull.ToString() returns an empty string, so a null buyer would serialize as an
            ' empty BUY rather than failing the Trim.
            Dim customer As New EVRARO_AG_BLS() With {
               .BUY = table.Rows(x)("BUY").ToString().Trim(),
               .billDetails = AGCYBLS_GetBilllists(x, table)
            }


            customers.Add(customer)


        Next

        Return JsonConvert.SerializeObject(customers, Formatting.None)


    End Function

    ''' <summary>
    ''' Like the ledger version, it selects the single row at index Id, so each returned list has
    ''' zero or one element.
    ''' </summary>
    Public Function AGCYBLS_GetBilllists(Id As Integer, dt As DataTable) As List(Of EVRARO_AG_BLS_BillDetail)

        Dim billDetails As New List(Of EVRARO_AG_BLS_BillDetail)()

        For x As Integer = 0 To dt.Rows.Count - 1 Step 1
            If x = Id Then

                ' A DBNull discount, taxable, TCS or GST value is sent as 0, while the
                ' Convert.ToString fields turn DBNull into an empty string.
                billDetails.Add(New EVRARO_AG_BLS_BillDetail() With {.COP = Convert.ToString(dt.Rows(x)("COP")),
.ENT = Convert.ToString(dt.Rows(x)("ENT")), .YR = Convert.ToString(dt.Rows(x)("YR")), .SR = Convert.ToString(dt.Rows(x)("SRAL_NO")), .SUP = Convert.ToString(dt.Rows(x)("SUP")), .FRM = Convert.ToString(dt.Rows(x)("FRM")), .BLL = Convert.ToString(dt.Rows(x)("BLL")), .BA = Convert.ToString(dt.Rows(x)("BA")),
.BB = Convert.ToString(dt.Rows(x)("BB")), .TRNS = Convert.ToString(dt.Rows(x)("TRNS")), .DT = Convert.ToString(dt.Rows(x)("DT")), .TRC = Convert.ToString(dt.Rows(x)("TRC")), .LRN = Convert.ToString(dt.Rows(x)("LRN")), .DIS = CStr(Convert.ToDecimal(If(IsDBNull(dt.Rows(x)("DIS")), 0, dt.Rows(x)("DIS")))), .TXB = CStr(Convert.ToDecimal(If(IsDBNull(dt.Rows(x)("TXB")), 0, dt.Rows(x)("TXB")))), .TCS = CStr(Convert.ToDecimal(If(IsDBNull(dt.Rows(x)("TCS")), 0, dt.Rows(x)("TCS")))), .GST = CStr(Convert.ToDecimal(If(IsDBNull(dt.Rows(x)("GST")), 0, dt.Rows(x)("GST")))), .LT = Convert.ToString(dt.Rows(x)("LT"))})
            End If
        Next x


        Return billDetails
    End Function

    ''' <summary>
    ''' Builds the agency commission JSON for the year and reports failures through writeError and a
    ''' False return.
    ''' </summary>
    Public Function AGCYCOMMIRPT_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Dim table As DataTable
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- AGCY Commision Report"
                                                End Sub))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ' Only rows with REC_PAY = 'V' and a non-empty buyer are read. The ordering by buyer
            ' and serial number is the order in which entries appear in the JSON.
            table = QueryToDataTable("select OPEN_CLOSE AS OC,COMMI_PAID AS CP,REC_PAY AS RP,FROM_YEAR_INT AS YR,CO_PATH AS COP,ENT_NO AS ENT,SRAL_NO AS SR,SUPPLIER AS SUP,
BUYER AS BUY,REMARK_1 AS R,REC_AMT AS RA,COMMI_PER AS CR,COMMI_AMT AS CA,REC_DATE AS DT,GST_AMT AS GST,ONCOMMI_AMT AS OCA
FROM APP_VW_T_AGENCY_CASH_MN where FROM_YEAR_INT = '" + ccc_from_year + "' AND BUYER <> '' AND REC_PAY ='V' ORDER BY BUYER,SRAL_NO ")
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY Commision -> Data Table Reading.."
                                                End Sub))

            bgw.ReportProgress(1)

            Json = AGCYCOMMIRPT_DataTableToJSONWithStringBuilder(table)

            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "AGCY Commision -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("AGCY - Commision Report - " + ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Produces one EVRARO_AG_COMM per row, with the trimmed buyer as PARTY and a detail list
    ''' holding just that row. Buyers are not merged.
    ''' </summary>
    Public Function AGCYCOMMIRPT_DataTableToJSONWithStringBuilder(table As DataTable) As String

        Dim customers As New List(Of EVRARO_AG_COMM)()

        For x As Integer = 0 To table.Rows.Count - 1 Step 1
            Dim customer As New EVRARO_AG_COMM() With {
               .PARTY = table.Rows(x)("BUY").ToString().Trim(),
               .billDetails = AGCYCOMMIRPT_GetBilllists(x, table)
            }


            customers.Add(customer)


        Next

        Return JsonConvert.SerializeObject(customers, Formatting.None)


    End Function

    ''' <summary>
    ''' Returns the row at index Id mapped to EVRARO_AG_COMM_BillDetail, or an empty list when Id is
    ''' outside the table. BUY is not copied into the detail, because the parent carries it as
    ''' PARTY.
    ''' </summary>
    Public Function AGCYCOMMIRPT_GetBilllists(Id As Integer, dt As DataTable) As List(Of EVRARO_AG_COMM_BillDetail)

        Dim billDetails As New List(Of EVRARO_AG_COMM_BillDetail)()

        For x As Integer = 0 To dt.Rows.Count - 1 Step 1
            If x = Id Then

                billDetails.Add(New EVRARO_AG_COMM_BillDetail() With {.COP = Convert.ToString(dt.Rows(x)("COP")), .ENT = Convert.ToString(dt.Rows(x)("ENT")), .YR = Convert.ToString(dt.Rows(x)("YR")), .SR = Convert.ToString(dt.Rows(x)("SR")), .SUP = Convert.ToString(dt.Rows(x)("SUP")), .R = Convert.ToString(dt.Rows(x)("R")), .RA = Convert.ToString(dt.Rows(x)("RA")), .CR = Convert.ToString(dt.Rows(x)("CR")), .CA = Convert.ToString(dt.Rows(x)("CA")), .DT = Convert.ToString(dt.Rows(x)("DT")), .RP = Convert.ToString(dt.Rows(x)("RP")), .CP = Convert.ToString(dt.Rows(x)("CP")), .GST = Convert.ToString(dt.Rows(x)("GST")), .OCA = Convert.ToString(dt.Rows(x)("OCA")), .OC = Convert.ToString(dt.Rows(x)("OC"))})

            End If
        Next x


        Return billDetails
    End Function


    ''' <summary>
    ''' Builds the item list JSON (value, label, sale rate) for the year's companies.
    ''' </summary>
    Public Function QUL_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Dim table As DataTable
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- QUL"
                                                End Sub))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ' DISTINCT applies to the whole select list, not only ITEM_CODE. An item code that has
            ' different names or rates across companies therefore appears once per distinct
            ' combination. The year is compared here without quotes, unlike the agency queries.
            table = QueryToDataTable("select distinct(ITEM_CODE) AS value,ITEM_NAME AS label,SL_RATE AS SLR FROM MST_IT_MAST A
INNER JOIN J_COMPANY J ON A.CO_PATH = J.CO_PATH WHERE J.FROM_YEAR_INT=" + ccc_from_year + "ORDER BY label")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "QUL -> Data Table Reading.."
                                                End Sub))

            bgw.ReportProgress(1)

            Json = QUL_DataTableToJSONWithStringBuilder(table)

            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "QUL -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - QUL - " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Copies value, label and SLR as strings. DBNull becomes an empty string, and the order
    ''' follows the query's ORDER BY label.
    ''' </summary>
    Public Function QUL_DataTableToJSONWithStringBuilder(table As DataTable) As String

        Dim customers As New List(Of QUL)()

        For x As Integer = 0 To table.Rows.Count - 1 Step 1
            Dim customer As New QUL() With {
                .value = Convert.ToString(table.Rows(x)("value")),
                .label = Convert.ToString(table.Rows(x)("label")),
                .SLR = Convert.ToString(table.Rows(x)("SLR"))
            }


            customers.Add(customer)


        Next

        Return JsonConvert.SerializeObject(customers, Formatting.None)


    End Function

    ''' <summary>
    ''' Builds the account group list JSON. It follows the same progress and Json steps as the other
    ''' builders.
    ''' </summary>
    Public Function SERIES_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Dim table As DataTable
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- SERIES"
                                                End Sub))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ' No year or company filter is applied, so every account group row is returned.
            table = QueryToDataTable("select GRAC_CODE AS ATP,GRAC_HEAD AS NM from MST_ACG_MAST")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "SERIES -> Data Table Reading.."
                                                End Sub))

            bgw.ReportProgress(1)

            Json = SERIES_DataTableToJSONWithStringBuilder(table)

            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "SERIES -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception

            ' This Catch logs nothing, so a failed SERIES build shows only as a False return.
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' NM is trimmed but ATP is not, so trailing spaces stored in GRAC_CODE are kept in the JSON.
    ''' </summary>
    Public Function SERIES_DataTableToJSONWithStringBuilder(table As DataTable) As String

        Dim customers As New List(Of SERIES)()

        For x As Integer = 0 To table.Rows.Count - 1 Step 1
            Dim customer As New SERIES() With {
               .ATP = Convert.ToString(table.Rows(x)("ATP")),
               .NM = table.Rows(x)("NM").ToString().Trim()
            }


            customers.Add(customer)


        Next

        Return JsonConvert.SerializeObject(customers, Formatting.None)


    End Function


    ''' <summary>
    ''' Builds the mill challan line JSON from I_MILL_DT rows for the year's companies, with the
    ''' conversion handled by CHLTRN_DataTableToJSONWithStringBuilder.
    ''' </summary>
    Public Function CHLTRN_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Dim table As DataTable
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- CHLTRN"
                                                End Sub))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ' The rows are sorted by company path, entry number and serial number, so the lines of
            ' one entry stay together and in sequence.
            table = QueryToDataTable("SELECT A.CO_PATH AS COP,A.ENT_NO AS ENT,A.SR_NO AS SR,A.IT_PCS AS IP,A.IT_QTY AS IQ,A.REC_QTY AS RQ FROM I_MILL_DT A
INNER JOIN J_COMPANY J ON A.CO_PATH = J.CO_PATH WHERE J.FROM_YEAR_INT=" + ccc_from_year + " ORDER BY A.CO_PATH,A.ENT_NO,A.SR_NO")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "CHLTRN -> Data Table Reading.."
                                                End Sub))

            bgw.ReportProgress(1)

            Json = CHLTRN_DataTableToJSONWithStringBuilder(table)

            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "CHLTRN -> Json Data Converted."
                                                End Sub))


        Catch ex As Exception
            writeError("Textile - CHLTRN - " + ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds the job work stock JSON for the year through
    ''' JOBWORK_DataTableToJSONWithStringBuilder, with the same True or False contract as the other
    ''' builders.
    ''' </summary>
    Public Function JOBWORK_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Dim table As DataTable
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- JOBWORK"
                                                End Sub))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ' AC_CODE<>'' drops rows with a blank or NULL party code. Ordering by party, challan
            ' date and challan number groups each party's challans in date order.
            table = QueryToDataTable("SELECT AC_CODE, PARTY,ENT_NO AS ENT,CHLN_NO,NCCHLN_NO AS CH,ITEM AS IT,CHLN_DATE AS DT,ISS_PCS AS IP,CO_PATH AS COP,FROM_YEAR_INT as YR,ISS_QTY AS IQ,NO_SR AS SR,JOB_RATE AS JRT,IT_CUT AS IC,
BILLNO AS BILL,BILLDT AS BDT,BR_CODE AS BCD,TR_CODE AS TRC,REC_PCS AS RP,SHORT_PCS AS SHP,CONS_PCS AS CNP,PLAIN_PCS AS PLP,BAL_PCS AS BP,BAL_AMT AS BA FROM APP_VW_JOBWORK_STOCK WHERE FROM_YEAR_INT=" + ccc_from_year + "  AND AC_CODE<>''
order by AC_CODE,CHLN_DATE,CHLN_NO")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "JOBWORK -> Data Table Reading.."
                                                End Sub))

            bgw.ReportProgress(1)

            Json = JOBWORK_DataTableToJSONWithStringBuilder(table)

            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "JOBWORK -> Json Data Converted."
                                                End Sub))


        Catch ex As Exception
            ' The Textile prefix in the log text tells these failures apart from the AGCY ones.
            writeError("Textile - JOBWORK - " + ex.Message)
            Return False
        End Try

        Return True
    End Function

End Class
