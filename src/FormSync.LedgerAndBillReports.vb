' Builds compact JSON snapshots of one year's data for the textile datasets: mill process stock,
' sales and purchase outstanding, account and item ledgers, company and account masters, sales
' bill lines and bill summaries. Each *_GetViewAndCrateJsonFile method takes the same path. It
' reports progress through bgw and Lbl_Progress, runs one SQL query filtered by ccc_from_year
' through QueryToDataTable, hands the DataTable to a matching converter and stores the string in
' the shared Json field. Because every method overwrites Json, a caller must take the string after
' a True return and before starting the next export. When the query or conversion throws, the
' message is passed to writeError, False is returned and Json is not assigned.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.IO.Compression

Partial Public Class FormSync
    Inherits System.Windows.Forms.Form


#Region "Data Send Json"

    ''' <summary>
    ''' Collects the year's process-stock rows that have a mill name and converts them with
    ''' MILL_DataTableToJSONWithStringBuilder. It returns True once Json holds the result, or False
    ''' after logging any exception.
    ''' </summary>
    Public Function MILL_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            ' BeginInvoke queues the label change on the label's UI thread without waiting, so the
            ' text may appear after later steps have already run.
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- MILL"))
            ' DoEvents lets the form process pending messages, such as a queued label update,
            ' before the query blocks.
            Application.DoEvents()

            bgw.ReportProgress(1)
            ''''''''''''''''''''''''''''      DataTable Reading Query 

            Dim QueryString As String
            ' Columns are given short aliases (R1, MLN, IT and so on), and the converter reads
            ' them by those names, so an alias renamed here must also be renamed there. vbCrLf
            ' puts each concatenated clause on its own line of the SQL text.
            QueryString = "SELECT FROM_YEAR_INT,REMARK_1 AS R1,REMARK_2 AS R2,MASTER_NAME AS MS,TRANSPORT AS TR,LR_NO AS LR," & vbCrLf
            QueryString &= "MILL_NAME AS MLN,ENT_NO AS ENT,NCCHLN_NO AS CH,CHLN_NO,LOT_NO AS LT,ITEM_NAME AS IT,CHLN_DATE AS DT, PURCHASE_PARTY AS PP,CO_SHORT AS FRM,PU_BILLNO AS PBN," & vbCrLf
            ' FROM_YEAR_INT is selected twice, under its own name and as YR, so both keys reach
            ' the converter.
            QueryString &= "ISS_PCS AS IP,ISS_QTY AS IQ,CO_PATH AS COP,FROM_YEAR_INT as YR,SRAL_NO AS SR,REC_PCS AS RP,REC_QTY AS RQ,BAL_PCS AS BP,BAL_QTY AS BQ,PU_AMOUNT AS PA,JOB_RATE AS MRT,PENDING AS PND" & vbCrLf
            ' ccc_from_year is written into the SQL text directly and limits rows to one year;
            ' rows whose MILL_NAME is empty are dropped.
            QueryString &= "FROM APP_VW_PROCESS_STOCK_DTL where FROM_YEAR_INT=" & ccc_from_year & " and MILL_NAME <>''"
            ' Ordering by mill, then challan date, then challan number groups each mill's challans
            ' together in date order.
            QueryString &= "ORDER BY MILL_NAME,CHLN_DATE,CHLN_NO"
            ' The whole result set is loaded into a DataTable before any conversion starts.
            Dim dt As DataTable = QueryToDataTable(QueryString)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "MILL -> Data Table Reading.."))
            bgw.ReportProgress(1)


            ''''''''''''''     DataTable To Json         


            Json = MILL_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "MILL -> Json Data Converted."))
        Catch ex As Exception
            ' The prefix names the dataset, so a logged message shows which export failed.
            writeError("Textile - MILL - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same flow for sales outstanding. Only rows with a non-empty party, a non-zero balance and a
    ''' party name not containing CASH IN HAND are exported.
    ''' </summary>
    Public Function OUTSTANDING_GetViewAndCrateJsonFile() As Boolean
        Try


            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- OUTSTANDING"))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ''''''''''''''''''''''''''      DataTable Reading Query 

            Dim QueryString As String
            QueryString = "SELECT OLD_NEW,JV_ADLS AS TDC,TR_CODE AS TRC,PARTY,ENT_NO AS IDE,BILL_DATE AS DT,BROKER AS BCD,NCBILL_NO AS BILL,CO_SHORT AS FRM,NET_TOT AS BAMT,PAID_AMT as TADJ,SALERTN_AMT as GRA,DISC_AMT as TOT_TOT_DISC," & vbCrLf
            ' '' AS UA and 'QO1' AS FROM_TBL are constant columns, so every row carries the same
            ' empty UA and the same FROM_TBL value.
            QueryString &= "BAL_AMT as TBL,PEND AS PND,BOOK AS BK,FROM_YEAR_INT AS YR,OPEN_CLOSE AS OC,CO_PATH AS COP,'' AS UA,'QO1' AS FROM_TBL,CITY AS CT,OS_DAYS AS OSDAYS" & vbCrLf
            ' BAL_AMT <>0 keeps both positive and negative balances: a row with 0 is skipped,
            ' while rows with 350 or -200 stay. The % on both sides of the LIKE pattern matches
            ' the text anywhere in the party name.
            QueryString &= "FROM APP_EVRARO_VW_OS_SALES_ALL WHERE FROM_YEAR_INT=" & ccc_from_year & " AND PARTY <> '' and BAL_AMT <>0 and PARTY NOT LIKE '%CASH IN HAND%'" & vbCrLf
            QueryString &= "ORDER BY PARTY,BILL_DATE,ENT_NO"
            Dim dt As DataTable = QueryToDataTable(QueryString)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "OUTSTANDING -> Data Table Reading.."))
            bgw.ReportProgress(1)

            ''''''''''''''     DataTable To Json 
            Json = OUTSTANDING_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(5)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "OUTSTANDING -> Json Data Converted."))
        Catch ex As Exception
            writeError("Textile - OUTSTANDING - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Combines three outstanding views into one list. Each SELECT adds a constant TN tag ('PR',
    ''' 'PS' or 'JW'), so rows can still be told apart after the union.
    ''' </summary>
    Public Function PU_OS_GetViewAndCrateJsonFile() As Boolean
        Try


            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- PURCHASE OUTSTANDING"))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ''''''''''''''''''''''''''      DataTable Reading Query 

            Dim QueryString As String

            QueryString = "SELECT 'PR' AS TN,JV_ADLS AS TDC,TR_CODE AS TRC,PARTY,ENT_NO AS IDE,BILL_DATE AS DT,BROKER AS BCD,NCBILL_NO AS BILL,CO_SHORT AS FRM,NET_TOT AS BAMT,PAID_AMT as TADJ,SALERTN_AMT as GRA,DISC_AMT as TOT_TOT_DISC," & vbCrLf
            QueryString &= "BAL_AMT as TBL,PEND AS PND,BOOK AS BK,FROM_YEAR_INT AS YR,OPEN_CLOSE AS OC,CO_PATH AS COP,'' AS UA,'QO1' AS FROM_TBL" & vbCrLf
            QueryString &= "FROM APP_EVRARO_VW_OS_PURCHASE_ALL WHERE FROM_YEAR_INT=" & ccc_from_year & " AND PARTY <> '' and BAL_AMT <>0 " & vbCrLf
            ' UNION ALL keeps every row from each view, even identical ones. It requires all three
            ' SELECTs to return the same number of columns in the same order.
            QueryString &= "UNION ALL" & vbCrLf
            QueryString &= "SELECT 'PS' AS TN,JV_ADLS AS TDC,TR_CODE AS TRC,PARTY,ENT_NO AS IDE,BILL_DATE AS DT,BROKER AS BCD,NCBILL_NO AS BILL,CO_SHORT AS FRM,NET_TOT AS BAMT,PAID_AMT as TADJ,SALERTN_AMT as GRA,DISC_AMT as TOT_TOT_DISC," & vbCrLf
            QueryString &= "BAL_AMT as TBL,PEND AS PND,BOOK AS BK,FROM_YEAR_INT AS YR,OPEN_CLOSE AS OC,CO_PATH AS COP,'' AS UA,'QO1' AS FROM_TBL" & vbCrLf
            QueryString &= "FROM APP_EVRARO_VW_OS_PROCESS_ALL WHERE FROM_YEAR_INT=" & ccc_from_year & " AND PARTY <> '' and BAL_AMT <>0 " & vbCrLf
            QueryString &= "UNION ALL" & vbCrLf
            QueryString &= "SELECT 'JW' AS TN,JV_ADLS AS TDC,TR_CODE,PARTY,ENT_NO AS IDE,BILL_DATE AS DT,BROKER AS BCD,NCBILL_NO AS BILL,CO_SHORT AS FRM,NET_TOT AS BAMT,PAID_AMT as TADJ,SALERTN_AMT as GRA,DISC_AMT as TOT_TOT_DISC," & vbCrLf
            QueryString &= "BAL_AMT as TBL,PEND AS PND,BOOK AS BK,FROM_YEAR_INT AS YR,OPEN_CLOSE AS OC,CO_PATH AS COP,'' AS UA,'QO1' AS FROM_TBL" & vbCrLf
            QueryString &= "FROM APP_EVRARO_VW_OS_JOBWORK_ALL WHERE FROM_YEAR_INT=" & ccc_from_year & " AND PARTY <> '' and BAL_AMT <>0 " & vbCrLf
            ' This ORDER BY sorts the whole union. TN sorts as text, so JW rows come first, then
            ' PR, then PS, each sorted by party, bill date and entry number.
            QueryString &= "ORDER BY TN,PARTY,BILL_DATE,ENT_NO " & vbCrLf
            Dim dt As DataTable = QueryToDataTable(QueryString)

            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "PURCHASE OUTSTANDING -> Data Table Reading.."))
            bgw.ReportProgress(1)

            ''''''''''''''     DataTable To Json 


            Json = PU_OUTSTANDING_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "PURCHASE OUTSTANDING -> Json Data Converted."))
        Catch ex As Exception
            writeError("Textile - CHLTRN - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Exports the year's ledger entries, skipping AC_CODE 0 and entries where both debit and
    ''' credit are zero.
    ''' </summary>
    Public Function LEDGER_GetViewAndCrateJsonFile() As Boolean
        Try


            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- LEDGER"))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ''''''''''''''''''''''''''      DataTable Reading Query 

            Dim QueryString As String
            QueryString = "SELECT AC_CODE, AC_NAME AS PARTY,ENT_NO AS ENT,FROM_YEAR_INT as YR,CO_PATH AS COP,CO_SHORT AS FRM,BOOK_NAME AS RFN,NCBILL_NO AS BILL,REMARK_1 AS RMK1,DR_AMOUNT AS DRA,CR_AMOUNT AS CRA," & vbCrLf
            QueryString &= "PEND AS PD,ENT_DATE AS DT,TR_TYPE AS TRT,ACC_PAY AS ACB,TR_CODE AS TRC,CHQ_DD_NO AS CHQ" & vbCrLf
            ' The OR keeps an entry with either side set: DR 0 and CR 500 is kept, while DR 0 and
            ' CR 0 is dropped.
            QueryString &= "FROM APP_VW_LEDGER_ACCOUNT WHERE FROM_YEAR_INT=" & ccc_from_year & "  and AC_CODE <>0 AND (DR_AMOUNT <>0 OR CR_AMOUNT <>0)   " & vbCrLf
            ' Ordering by account name, then entry date lists each account's entries in date
            ' order.
            QueryString &= "ORDER BY AC_NAME,ENT_DATE"
            Dim dt As DataTable = QueryToDataTable(QueryString)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "LEDGER -> Data Table Reading.."))
            bgw.ReportProgress(1)


            ''''''''''''''     DataTable To Json 


            Json = LEDGER_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "LEDGER -> Json Data Converted."))
        Catch ex As Exception
            writeError("Textile - LEDGER - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Exports the year's item stock ledger rows, carrying the Add/Less, J_ and M_ quantity and
    ''' piece columns under short aliases for ITLEDGER_DataTableToJSONWithStringBuilder.
    ''' </summary>
    Public Function ITLEDGER_GetViewAndCrateJsonFile() As Boolean
        Try


            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- ITEM LEDGER"))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ''''''''''''''''''''''''''      DataTable Reading Query 

            Dim QueryString As String
            QueryString = "select AC_CODE,PARTYNAME as PARTY,ENT_NO AS ENT,FROM_YEAR_INT AS YR,CO_PATH AS COP,BOOKNAME AS RFN," & vbCrLf
            QueryString &= "NCBILL_NO AS BLL,BILL_DATE AS DT,ITEM_CODE AS ITC,HSN_CODE AS HSN,ITEM AS IT,CATEGORY AS CAT,AddPcs AS AP,LessPcs AS LP," & vbCrLf
            QueryString &= "AddQty AS AQ,LessQty AS LQ,J_ISS AS JI,J_REC AS JR,M_REC AS MR,J_ISS_PCS AS JIP,J_REC_PCS AS JRP,M_REC_PCS AS MRP,RATE AS RT,BOOKTYPE AS BT" & vbCrLf
            ' ORDER BY IT uses the alias of ITEM, which SQL Server accepts in ORDER BY, so rows
            ' are grouped by item. No second sort key is given, so row order within one item is
            ' not fixed.
            QueryString &= "FROM EVRARO_VW_ITEM_STOCK_LEDGER WHERE FROM_YEAR_INT=" & ccc_from_year & "  and AC_CODE <>0 ORDER BY IT" & vbCrLf
            Dim dt As DataTable = QueryToDataTable(QueryString)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "ITLEDGER -> Data Table Reading.."))
            bgw.ReportProgress(1)


            ''''''''''''''     DataTable To Json 


            Json = ITLEDGER_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "ITLEDGER -> Json Data Converted."))
        Catch ex As Exception
            writeError("Textile - ITLEDGER - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Exports the company rows for the year. The query has no ORDER BY, so row order is whatever
    ''' the server returns.
    ''' </summary>
    Public Function COMPMST_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- COMPMST"))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ''''''''''''''''''''''''''      DataTable Reading Query 

            Dim QueryString As String
            QueryString = "SELECT CO_CODE AS COD,CO_PATH AS COP,FROM_YEAR AS YR,CO_SHORT AS FRM,CO_NAME AS NAME,CO_DESIGNATION AS DSG,CO_WORK AS WRK,CO_ADD_1 AS AD1," & vbCrLf
            QueryString &= "CO_ADD_2 AS AD2,CO_CITY AS CT,CO_PHONE_1 AS P1,CO_PHONE_2 AS P2,CO_PHONE_3 AS P3,CO_MOBILE_1 AS M1,CO_EMAIL AS EML,CO_WEBSITE AS SITE,CO_PAN_NO AS PNO,CO_PINCODE AS PNC," & vbCrLf
            ' The output YR comes from FROM_YEAR, while the filter uses FROM_YEAR_INT.
            QueryString &= "CO_NW_GST_NO AS GST,CO_ADHAR_NO AS ADR,CO_BANK_DETAIL AS CBD FROM J_COMPANY WHERE FROM_YEAR_INT=" & ccc_from_year & vbCrLf
            Dim dt As DataTable = QueryToDataTable(QueryString)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "COMPMST -> Data Table Reading.."))
            bgw.ReportProgress(1)
            ''''''''''''''     DataTable To Json 


            Json = COMPMAST_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "COMPMST -> Json Data Converted."))
        Catch ex As Exception
            writeError("Textile - COMPMAST - " & ex.Message)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Turns each company row into a COMP_MAST object and serializes the list; an empty table
    ''' yields the JSON text [].
    ''' </summary>
    Public Function COMPMAST_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim ObjList As New List(Of COMP_MAST)
        ' Rows are read by position, so the JSON array keeps the query's row order.
        For i As Integer = 0 To table.Rows.Count - 1

            Dim Obj As New COMP_MAST

            ' COD and COP are trimmed, which removes padding such as that of fixed-width character
            ' columns; the other fields keep their spacing.
            Obj.COD = table.Rows(i)("COD").ToString.Trim
            Obj.COP = table.Rows(i)("COP").ToString.Trim
            ' Convert.ToString turns a DBNull value into an empty string, so a null column becomes
            ' "" in the JSON rather than null.
            Obj.YR = Convert.ToString(table.Rows(i)("YR"))
            Obj.FRM = Convert.ToString(table.Rows(i)("FRM"))
            Obj.NAME = Convert.ToString(table.Rows(i)("NAME"))
            Obj.DSG = Convert.ToString(table.Rows(i)("DSG"))
            Obj.WRK = Convert.ToString(table.Rows(i)("WRK"))
            Obj.AD1 = Convert.ToString(table.Rows(i)("AD1"))
            Obj.AD2 = Convert.ToString(table.Rows(i)("AD2"))
            Obj.CT = Convert.ToString(table.Rows(i)("CT"))
            Obj.P1 = Convert.ToString(table.Rows(i)("P1"))
            Obj.P2 = Convert.ToString(table.Rows(i)("P2"))
            Obj.P3 = Convert.ToString(table.Rows(i)("P3"))
            Obj.M1 = Convert.ToString(table.Rows(i)("M1"))
            Obj.EML = Convert.ToString(table.Rows(i)("EML"))
            Obj.SITE = Convert.ToString(table.Rows(i)("SITE"))
            Obj.PNO = Convert.ToString(table.Rows(i)("PNO"))
            Obj.PNC = Convert.ToString(table.Rows(i)("PNC"))
            Obj.GST = Convert.ToString(table.Rows(i)("GST"))
            Obj.ADR = Convert.ToString(table.Rows(i)("ADR"))
            Obj.CBD = Convert.ToString(table.Rows(i)("CBD"))

            ObjList.Add(Obj)

        Next
        ' Formatting.None writes the list as one compact JSON array with no indentation or line
        ' breaks.
        Return JsonConvert.SerializeObject(ObjList, Formatting.None)

    End Function

    ''' <summary>
    ''' Exports the account master rows for the year through MST_DataTableToJSONWithStringBuilder.
    ''' </summary>
    Public Function MST_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- MST"))
            Application.DoEvents()

            bgw.ReportProgress(1)
            ''''''''''''''''''''''''''      DataTable Reading Query 

            Dim QueryString As String
            ' AC_CODE and AC_NAME are aliased to the lower-case names value and partyname, which
            ' the converter reads back by name.
            QueryString = "SELECT FROM_YEAR_INT AS YR,AC_CODE AS value, AC_NAME AS partyname, ST_NAME AS CT,CO_PATH AS COP,B_NAME,GRAC_CODE as ATP,ADD_1,ADD_2," & vbCrLf
            QueryString &= "STATE_CODE,PHONE_O AS PO,PHONE_R AS PR,MOBILE AS MO,PINCODE AS PIN,NW_GST_NO AS GST,PAN_NO AS PNO,EMAIL AS EML,TRNS_NAME AS TRN" & vbCrLf
            QueryString &= "FROM APP_VW_MST_ACCOUNT_MASTER WHERE FROM_YEAR_INT=" & ccc_from_year & vbCrLf
            Dim dt As DataTable = QueryToDataTable(QueryString)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "MST -> Data Table Reading.."))
            bgw.ReportProgress(1)


            ''''''''''''''     DataTable To Json 


            Json = MST_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "MST -> Json Data Converted."))
        Catch ex As Exception
            writeError("Textile - MST - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds MST objects from the account master rows and serializes them the same way as
    ''' COMPMAST_DataTableToJSONWithStringBuilder: trimmed YR and COP, and empty strings for nulls.
    ''' </summary>
    Public Function MST_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim ObjList As New List(Of MST)
        For i As Integer = 0 To table.Rows.Count - 1

            Dim Obj As New MST

            Obj.YR = table.Rows(i)("YR").ToString.Trim
            ' The lookup uses "VALUE" while the alias is value; DataRow column names resolve
            ' without regard to case when only one column matches, so the lookup succeeds.
            Obj.value = Convert.ToString(table.Rows(i)("VALUE"))
            Obj.partyname = Convert.ToString(table.Rows(i)("PARTYNAME"))
            Obj.CT = Convert.ToString(table.Rows(i)("CT"))
            Obj.COP = table.Rows(i)("COP").ToString.Trim
            Obj.B_NAME = Convert.ToString(table.Rows(i)("B_NAME"))
            ' The GRAC_CODE property is filled from the ATP alias, so renaming ATP in the query
            ' means changing this line as well.
            Obj.GRAC_CODE = Convert.ToString(table.Rows(i)("ATP"))
            Obj.ADD_1 = Convert.ToString(table.Rows(i)("ADD_1"))
            Obj.ADD_2 = Convert.ToString(table.Rows(i)("ADD_2"))
            Obj.STATE_CODE = Convert.ToString(table.Rows(i)("STATE_CODE"))
            Obj.PO = Convert.ToString(table.Rows(i)("PO"))
            Obj.PR = Convert.ToString(table.Rows(i)("PR"))
            Obj.MO = Convert.ToString(table.Rows(i)("MO"))
            Obj.PIN = Convert.ToString(table.Rows(i)("PIN"))
            Obj.GST = Convert.ToString(table.Rows(i)("GST"))
            Obj.PNO = Convert.ToString(table.Rows(i)("PNO"))
            Obj.EML = Convert.ToString(table.Rows(i)("EML"))
            Obj.TRN = Convert.ToString(table.Rows(i)("TRN"))

            ObjList.Add(Obj)

        Next
        Return JsonConvert.SerializeObject(ObjList, Formatting.None)

    End Function

    ''' <summary>
    ''' Exports sales register detail lines for the year through
    ''' DET_DataTableToJSONWithStringBuilder.
    ''' </summary>
    Public Function DET_GetViewAndCrateJsonFile() As Boolean
        Try

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- DET"))
            Application.DoEvents()

            Dim QueryString As String
            ' IT_DISC2 is selected twice, as DES and as R2, so both keys carry the same value.
            QueryString = "SELECT ENT_NO AS ENT,CO_PATH AS COP,NCBILL_NO AS BILL,FROM_YEAR_INT as YR,SR_NO AS SR,IT_DISC2 AS DES,ITEM AS IT,IT_RATE AS RET,IT_QTY AS MTS,IT_CUT AS CUT,IT_DISC1 AS R1,IT_DISC2 AS R2,IT_DISC3 AS R3," & vbCrLf
            QueryString &= "IT_PCS AS PCS,IT_FLD AS FLD,HSN_CODE AS HSN,IT_QTY1 AS NMT,IT_AMOUNT AS AMT,TR_CODE AS TRC,NET_TOT AS TXAMT,T_LESS AS TOTLESS,T_ADD AS TOTADD FROM APP_VW_REGISTER_SALES_DETAIL WHERE FROM_YEAR_INT=" & ccc_from_year & vbCrLf
            ' Sorting by transaction code, company path, entry number and serial number keeps each
            ' bill's lines together and in serial order.
            QueryString &= "order by TR_CODE ,CO_PATH ,ENT_NO, SR_NO" & vbCrLf
            Dim dt As DataTable = QueryToDataTable(QueryString)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "DET -> Data Table Reading.."))
            Json = DET_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "DET -> Json Data Converted."))
        Catch ex As Exception
            writeError("Textile - DET - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Exports the year's sales bill summaries that have a non-empty party: one row per bill with
    ''' pieces, quantity, tax and total amounts.
    ''' </summary>
    Public Function BLS_GetViewAndCrateJsonFile() As Boolean 'Bills
        Try

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "Checking Data For :- BLS"))
            Application.DoEvents()

            Dim QueryString As String

            QueryString = "SELECT REMARK_1 AS R1,HASTE AS HST,AC_CODE AS ACD, PARTY,ENT_NO AS ENT,FROM_YEAR_INT as YR,CO_PATH AS COP,CO_SHORT AS FRM,BILL_DATE AS DT,BILL_NO AS BILL,TO_PCS AS TPS,TO_QTY AS TQ," & vbCrLf
            ' Several amounts are selected twice under different aliases: TAXABLE_AMT as TAA and
            ' TXA, SGST_AMT as SGA and SGSA, CGST_AMT as CGA and CGSA, and IGST_AMT as IGA and
            ' IGSA. The converter can therefore read either key.
            QueryString &= "TAXABLE_AMT AS TAA,SGST_AMT AS SGA,CGST_AMT AS CGA,IGST_AMT AS IGA,TCS_AMT AS TA,NET_TOT AS NA,BROKER AS BCD,DL_CODE as DLV,AMT_4 AS FLDA,PER_1 AS DCR,AMT_1 AS DCA,PER_2 AS LSR,AMT_2 AS LSA," & vbCrLf
            QueryString &= "T_ADD AS TAD,TAXABLE_AMT AS TXA,IGST_PER AS IGSR,IGST_AMT AS IGSA,CGST_PER AS CGSR,CGST_AMT AS CGSA,SGST_PER AS SGSR,SGST_AMT AS SGSA,LR_NO AS LRN,LR_DATE AS LRD,TRNS_NAME as TRNS,TR_CODE AS TRC,MONTH AS MON" & vbCrLf
            QueryString &= "FROM APP_VW_REGISTER_SALES_SUMMARY  WHERE FROM_YEAR_INT=" & ccc_from_year & "  and PARTY <>''"
            ' Ordering by party, bill date and entry number lists each party's bills in date
            ' order.
            QueryString &= "ORDER BY PARTY,BILL_DATE,ENT_NO" & vbCrLf
            Dim dt As DataTable = QueryToDataTable(QueryString)

            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "BLS -> Data Table Reading.."))
            Json = BLS_DataTableToJSONWithStringBuilder(dt)

            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub() Lbl_Progress.Text = "BLS -> Json Data Converted."))

        Catch ex As Exception
            writeError("Textile - BLS - " & ex.Message)
            Return False
        End Try
        Return True
    End Function

#End Region

End Class
