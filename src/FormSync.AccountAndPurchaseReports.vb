' Pulls report data for one financial year out of database views and turns each result set into a
' compact JSON string held in the shared Json field. Each Get...JsonFile method follows the same
' path: it reports progress on bgw, posts a status message to Lbl_Progress, runs one SQL query
' through QueryToDataTable filtered by ccc_from_year, hands the DataTable to its matching
' converter and then announces completion. The converters walk the rows in query order, copy
' selected columns into typed records and serialize the list with Newtonsoft.Json. Every loader
' overwrites the same Json field, so a caller must read it after one loader returns True and
' before calling the next. Failures are logged through writeError and surface only as a False
' return.
Imports Newtonsoft.Json
Partial Public Class FormSync
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Loads purchase detail lines for the selected year and converts them with
    ''' PDET_DataTableToJSONWithStringBuilder. If the query or the conversion throws, Json is not
    ''' assigned in this call and keeps its previous value.
    ''' </summary>
    Public Function PDET_GetViewAndCrateJsonFile() As Boolean
        Try
            ' ReportProgress throws InvalidOperationException unless bgw has WorkerReportsProgress
            ' set. The value 1 is sent again after conversion, so a handler receives 1 twice per
            ' loader rather than a rising percentage.
            bgw.ReportProgress(1)
            ' BeginInvoke queues the text change to the label's thread and returns at once, so the
            ' label may update only after the query below has already started.
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- PDET"
                                                End Sub))
            ' DoEvents processes the messages already waiting in the calling thread's queue before
            ' the blocking query runs.
            Application.DoEvents()

            ' The year is concatenated into the SQL text, so ccc_from_year must render as a plain
            ' number. Rows sort by TR_CODE and then by CO_PATH read as an integer: numeric paths
            ' compare by value, so '9' comes before '12', and any non-numeric path counts as 0 and
            ' sorts first within its TR_CODE. ENT_NO and SR_NO then order the lines of each entry.
            Dim cc As DataTable = QueryToDataTable("SELECT ENT_NO as ENT,CO_PATH as COP, NCBILL_NO as BLL,FROM_YEAR_INT as YR,SR_NO as SR,IT_DISC2 AS DES,ITEM AS IT,IT_RATE AS RET,IT_QTY AS MTS,IT_CUT AS CUT," & vbCrLf &
                                                   "IT_PCS AS PCS,IT_FLD AS FLD,hsn_code AS HSN,IT_QTY1 AS NMT,IT_AMOUNT AS AMT,TR_CODE AS TRC" & vbCrLf &
                                                   "FROM APP_VW_REGISTER_PURCHASE_DETAIL WHERE FROM_YEAR_INT=" & ccc_from_year & vbCrLf &
                                                   "Order by TR_CODE ,CONVERT(INT, CASE WHEN IsNumeric(CONVERT(VARCHAR(12), CO_PATH)) = 1 THEN CONVERT(VARCHAR(12),CO_PATH) ELSE 0 END)  ,ENT_NO, SR_NO")
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "PDET -> Data Table Reading.."
                                                End Sub))
            ' This assignment replaces whatever an earlier loader left in Json.
            Json = PDET_DataTableToJSONWithStringBuilder(cc)
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "PDET -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            ' The exception is logged with a module tag and not rethrown, so the caller sees only
            ' False.
            writeError("Textile - PDET - " & ex.Message)
            Return False
        End Try

        ' Reached only when no exception occurred, so True means Json now holds this loader's
        ' output.
        Return True
    End Function
    ''' <summary>
    ''' Loads receipt and payment entries with cheque details. The year filter is applied to
    ''' J_COMPANY rows matched on CO_PATH, not to a column of APP_VW_T_CASH_MN.
    ''' </summary>
    Public Function PYENT_GetViewAndCrateJsonFile() As Boolean
        Try
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- PYENT"
                                                End Sub))
            Application.DoEvents()

            ' AC_NAME <>'' drops both empty and NULL account names, because the comparison is
            ' unknown for NULL. Results group by account name, then date and serial number, so
            ' each party's entries come out together in date order.
            Dim cc As DataTable = QueryToDataTable("SELECT A.ENT_NO AS ENT,J.FROM_YEAR_INT AS YR,A.AC_NAME AS PARTY,A.BOOK AS BK,A.BRK_NAME AS BRK,A.CO_PATH AS COP,A.REC_DATE AS DT,A.SRAL_NO AS BLL,A.REC_PAY AS TYP,A.CHQ_RTN AS CQR," & vbCrLf &
                                                   "A.REC_AMT AS AMT,A.ACC_BILL AS TYP1,A.REMARK_1 AS R1,A.REMARK_2 AS R2,A.CHQ_NO AS CHQ,A.CHQ_DATE AS CQD,A.PBANK AS PBNK FROM APP_VW_T_CASH_MN A" & vbCrLf &
                                                   "INNER JOIN J_COMPANY J ON A.CO_PATH = J.CO_PATH WHERE J.FROM_YEAR_INT=" & ccc_from_year & " and AC_NAME <>''" &
                                                   "ORDER BY A.AC_NAME,A.REC_DATE,A.SRAL_NO")
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "PYENT -> Data Table Reading.."
                                                End Sub))
            Json = PYENT_DataTableToJSONWithStringBuilder(cc)
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "PYENT -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - PYENT - " & ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same flow for sales order lines from EVRARO_VW_SALES_ORDER, which carry balance pieces and
    ''' quantity beside the ordered amounts.
    ''' </summary>
    Public Function SLOD_GetViewAndCrateJsonFile() As Boolean
        Try
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- SLOD"
                                                End Sub))
            Application.DoEvents()

            ' Rows with an empty or NULL PARTY are excluded. The order is party, then bill date,
            ' then bill number.
            Dim cc As DataTable = QueryToDataTable("SELECT ENT_NO AS ENT,PARTY AS PRTY,BROKER AS BRK,SR_NO AS SR,ITEM AS IT,CO_PATH AS COP,BILL_DATE AS DT,NCBILL_NO AS BLL,IT_DISC1 AS ITD1,IT_DISC2 AS ITD2," & vbCrLf &
                                                   "ORD_PCS AS PCS,ORD_QTY AS QTY,IT_RATE AS RATE,IT_AMOUNT AS ITAMT,STOCK_CP AS STCP,BAL_PCS AS BPCS,BAL_QTY AS BQTY" & vbCrLf &
                                                   "FROM EVRARO_VW_SALES_ORDER WHERE FROM_YEAR_INT=" & ccc_from_year & "  and PARTY <>''" &
                                                   " ORDER BY PARTY,BILL_DATE,NCBILL_NO")
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "SLOD -> Data Table Reading.."
                                                End Sub))
            Json = SLOD_DataTableToJSONWithStringBuilder(cc)
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "SLOD -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - SLOD - " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Loads stock rows for the year with SELECT *, so the converter receives every column of
    ''' APP_VW_STOCK_FINISH and the choice of output columns is left to
    ''' SLFN_DataTableToJSONWithStringBuilder.
    ''' </summary>
    Public Function STFN_GetViewAndCrateJsonFile() As Boolean
        Try
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- STFN"
                                                End Sub))
            Application.DoEvents()

            ' Rows with an empty or NULL ITEM_NAME are skipped, and the rest are sorted by item
            ' name.
            Dim cc As DataTable = QueryToDataTable("SELECT * FROM [APP_VW_STOCK_FINISH] " & vbCrLf &
                                                   " WHERE FROM_YEAR_INT=" & ccc_from_year & "  and ITEM_NAME <>''" &
                                                   " ORDER BY ITEM_NAME")
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "STFN -> Data Table Reading.."
                                                End Sub))
            Json = SLFN_DataTableToJSONWithStringBuilder(cc)
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "STFN -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - STFN - " & ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Loads the year's profit and loss rows sorted by ASS_LIB, GRAC_HEAD and AC_NAME, so the
    ''' serialized array stays grouped by side and then by group head.
    ''' </summary>
    Public Function PROFITLOSS_GetViewAndCrateJsonFile() As Boolean
        Try
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- PROFITLOSS"
                                                End Sub))
            Application.DoEvents()

            Dim cc As DataTable = QueryToDataTable("SELECT * FROM [APP_VW_FINAL_PROFIT_LOSS] " & vbCrLf &
                                                   " WHERE FROM_YEAR_INT=" & ccc_from_year & vbCrLf &
                                                   " ORDER BY ASS_LIB, GRAC_HEAD, AC_NAME")
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "PROFITLOSS -> Data Table Reading.."
                                                End Sub))
            Json = PROFITLOSS_DataTableToJSONWithStringBuilder(cc)
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "PROFITLOSS -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - PROFITLOSS - " & ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Same shape as the profit and loss loader but reads APP_VW_FINAL_BALANCESHEET. It uses the
    ''' same sort, so both arrays group their rows the same way.
    ''' </summary>
    Public Function BALANCESHEET_GetViewAndCrateJsonFile() As Boolean
        Try
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- BALANCESHEET"
                                                End Sub))
            Application.DoEvents()

            Dim cc As DataTable = QueryToDataTable("SELECT * FROM [APP_VW_FINAL_BALANCESHEET] " & vbCrLf &
                                                   " WHERE FROM_YEAR_INT=" & ccc_from_year & vbCrLf &
                                                   " ORDER BY ASS_LIB, GRAC_HEAD, AC_NAME")
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "BALANCESHEET -> Data Table Reading.."
                                                End Sub))
            Json = BALANCESHEET_DataTableToJSONWithStringBuilder(cc)
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "BALANCESHEET -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - BALANCESHEET - " & ex.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Loads dashboard totals. The query has no ORDER BY, so the array keeps whatever order the
    ''' server returns, and that order must not be relied on.
    ''' </summary>
    Public Function DASHBOARDDATA_GetViewAndCrateJsonFile() As Boolean
        Try
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- DASHBOARD"
                                                End Sub))
            Application.DoEvents()

            Dim cc As DataTable = QueryToDataTable("SELECT * FROM [APP_VW_DASHBOARD] " & vbCrLf &
                                                   " WHERE FROM_YEAR_INT=" & ccc_from_year & vbCrLf)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "DASHBOARD -> Data Table Reading.."
                                                End Sub))
            Json = DASHBOARDDATA_DataTableToJSONWithStringBuilder(cc)
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "DASHBOARD -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - DASHBOARD - " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Loads transporter records joined to J_COMPANY, so only companies whose FROM_YEAR_INT matches
    ''' the selected year contribute rows.
    ''' </summary>
    Public Function TRANSPORT_GetViewAndCrateJsonFile() As Boolean
        Try
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- TRANSPORT"
                                                End Sub))
            Application.DoEvents()

            ' SELECT * over the join returns columns of both tables, and
            ' TRANSPORT_DataTableToJSONWithStringBuilder then reads seven of them by name. With no
            ' ORDER BY, row order is unspecified.
            Dim cc As DataTable = QueryToDataTable("select *,Z.FROM_YEAR_INT  from MST_TR_PORT A" & vbCrLf &
                                                   " INNER JOIN dbo.J_COMPANY AS Z ON A.CO_PATH = Z.CO_PATH" & vbCrLf &
                                                   " WHERE Z.FROM_YEAR_INT=" & ccc_from_year & vbCrLf)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "TRANSPORT -> Data Table Reading.."
                                                End Sub))
            Json = TRANSPORT_DataTableToJSONWithStringBuilder(cc)
            bgw.ReportProgress(1)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "TRANSPORT -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - TRANSPORT - " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Loads sales challans with their item names. This loader makes no bgw.ReportProgress call, so
    ''' only the label shows its progress.
    ''' </summary>
    Public Function SLIP_GetViewAndCrateJsonFile() As Boolean
        Try
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- SLIP"
                                                End Sub))
            Application.DoEvents()

            ' The LEFT JOIN to VW_I_SL_CH_IT on CO_PATH and ENT_NO yields one row per item line. A
            ' challan with three items appears three times with the same totals, and a challan
            ' with no items appears once with IT NULL, which the converter writes as an empty
            ' string.
            Dim cc As DataTable = QueryToDataTable("SELECT A.ENT_NO AS ENT,Z.FROM_YEAR_INT AS YR,P_NAME AS PARTY,A.BOOK AS BK,A.CO_PATH AS COP," & vbCrLf &
                                                   " A.BILL_DATE AS DT,A.NCCHLN_NO AS BLL,ST_NAME AS ST,TRNS_NAME AS TRNS,TO_PCS AS PCS, TO_QTY AS QTY," & vbCrLf &
                                                   " TO_QTY1 AS QTY1, SUB_TOT ,NET_TOT, X.ITEM_NAME AS IT" & vbCrLf &
                                                   " FROM VW_I_SL_CHALLAN A" & vbCrLf &
                                                   " INNER JOIN dbo.J_COMPANY AS Z ON A.CO_PATH = Z.CO_PATH" & vbCrLf &
                                                   " LEFT JOIN VW_I_SL_CH_IT AS X ON A.CO_PATH = X.CO_PATH AND A.ENT_NO = X.ENT_NO" & vbCrLf &
                                                   " WHERE Z.FROM_YEAR_INT=" & ccc_from_year & vbCrLf &
                                                   " ORDER BY A.BILL_DATE,A.ENT_NO " & vbCrLf)
            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "SLIP -> Data Table Reading.."
                                                End Sub))
            Json = SLIP_DataTableToJSONWithStringBuilder(cc)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "SLIP -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - SLIP - " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Copies five columns of each row into a DASHBOARDDATA record, keeping row order, and
    ''' serializes the list as one JSON array. An empty table gives "[]".
    ''' </summary>
    Public Function DASHBOARDDATA_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim _TRAN As New List(Of DASHBOARDDATA)
        For i As Integer = 0 To table.Rows.Count - 1
            ' Convert.ToString turns DBNull into an empty string, so NULL columns appear as ""
            ' rather than null in the JSON. Amounts also travel as text formatted by the current
            ' culture.
            Dim _ro As New DASHBOARDDATA() With
            {
                .FRM = table.Rows(i)("FROM_YEAR_INT").ToString().Trim(),
                .COP = Convert.ToString(table.Rows(i)("CO_PATH")),
                .BOOK = Convert.ToString(table.Rows(i)("BOOK")),
                .BOOKTYP = Convert.ToString(table.Rows(i)("BOOKTYPE")),
                .AMT = Convert.ToString(table.Rows(i)("AMOUNT"))
            }
            _TRAN.Add(_ro)
        Next
        ' Formatting.None writes the whole array on one line with no indentation.
        Dim resultJson As String = JsonConvert.SerializeObject(_TRAN, Formatting.None)
        Return resultJson
    End Function
    ''' <summary>
    ''' Maps transporter columns to TRANSPORTDATA records. If a row lacks any of the seven named
    ''' columns, the row indexer throws ArgumentException and the whole conversion stops; the
    ''' calling loader turns that into False.
    ''' </summary>
    Public Function TRANSPORT_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim _TRAN As New List(Of TRANSPORTDATA)
        For i As Integer = 0 To table.Rows.Count - 1
            ' Only FRM is trimmed, so the other fields keep any padding the database returns.
            Dim _ro As New TRANSPORTDATA() With
            {
                .FRM = table.Rows(i)("FROM_YEAR_INT").ToString().Trim(),
                .COP = Convert.ToString(table.Rows(i)("CO_PATH")),
                .TRC = Convert.ToString(table.Rows(i)("TRNS_CODE")),
                .TRN = Convert.ToString(table.Rows(i)("TRNS_NAME")),
                .AD1 = Convert.ToString(table.Rows(i)("ADD_1")),
                .CT = Convert.ToString(table.Rows(i)("CITY")),
                .MO = Convert.ToString(table.Rows(i)("PHONE_1"))
            }
            _TRAN.Add(_ro)
        Next
        Dim resultJson As String = JsonConvert.SerializeObject(_TRAN, Formatting.None)
        Return resultJson
    End Function
    ''' <summary>
    ''' Builds one SLIPDATA record per query row, so a challan with several items becomes several
    ''' array entries that differ only in IT.
    ''' </summary>
    Public Function SLIP_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim _TRAN As New List(Of SLIPDATA)
        For i As Integer = 0 To table.Rows.Count - 1
            ' The column names read here are the aliases from the SLIP query, except SUB_TOT and
            ' NET_TOT, which keep their own names. Renaming an alias there needs the same change
            ' here.
            Dim _ro As New SLIPDATA() With
            {
                .ENT = table.Rows(i)("ENT").ToString().Trim(),
                .COP = Convert.ToString(table.Rows(i)("COP")),
                .YR = Convert.ToString(table.Rows(i)("YR")),
                .PARTY = Convert.ToString(table.Rows(i)("PARTY")),
                .BK = Convert.ToString(table.Rows(i)("BK")),
                .DT = Convert.ToString(table.Rows(i)("DT")),
                .BLL = Convert.ToString(table.Rows(i)("BLL")),
                .IT = Convert.ToString(table.Rows(i)("IT")),
                .PCS = Convert.ToString(table.Rows(i)("PCS")),
                .QTY = Convert.ToString(table.Rows(i)("QTY")),
                .QTY1 = Convert.ToString(table.Rows(i)("QTY1")),
                .ST = Convert.ToString(table.Rows(i)("ST")),
                .TRNS = Convert.ToString(table.Rows(i)("TRNS")),
                .SUB_TOT = Convert.ToString(table.Rows(i)("SUB_TOT")),
                .NET_TOT = Convert.ToString(table.Rows(i)("NET_TOT"))
            }
            _TRAN.Add(_ro)
        Next
        Dim resultJson As String = JsonConvert.SerializeObject(_TRAN, Formatting.None)
        Return resultJson
    End Function
    ''' <summary>
    ''' Copies the balance, liability and asset amounts of each account into BALANCESHEET records,
    ''' in the query's sorted order.
    ''' </summary>
    Public Function BALANCESHEET_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim _TRAN As New List(Of BALANCESHEET)
        For i As Integer = 0 To table.Rows.Count - 1
            ' FRM and GH are trimmed; every other value is kept exactly as read.
            Dim _ro As New BALANCESHEET() With
            {
                .FRM = table.Rows(i)("FROM_YEAR_INT").ToString().Trim(),
                .COP = Convert.ToString(table.Rows(i)("CO_PATH")),
                .ACC = Convert.ToString(table.Rows(i)("AC_CODE")),
                .A_L = Convert.ToString(table.Rows(i)("ASS_LIB")),
                .GH = table.Rows(i)("GRAC_HEAD").ToString().Trim(),
                .ACN = Convert.ToString(table.Rows(i)("AC_NAME")),
                .BLA = Convert.ToString(table.Rows(i)("BAL_AMT")),
                .LIA = Convert.ToString(table.Rows(i)("LIB_AMT")),
                .ASA = Convert.ToString(table.Rows(i)("ASS_AMT"))
            }
            _TRAN.Add(_ro)
        Next
        Dim resultJson As String = JsonConvert.SerializeObject(_TRAN, Formatting.None)
        Return resultJson
    End Function
    ''' <summary>
    ''' Works like the balance sheet converter but carries expense and income amounts (EXP_AMT,
    ''' INC_AMT) in place of the three balance columns.
    ''' </summary>
    Public Function PROFITLOSS_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim _TRAN As New List(Of PROFITLOSS)
        For i As Integer = 0 To table.Rows.Count - 1
            Dim _ro As New PROFITLOSS() With
            {
                .FRM = table.Rows(i)("FROM_YEAR_INT").ToString().Trim(),
                .COP = Convert.ToString(table.Rows(i)("CO_PATH")),
                .ACC = Convert.ToString(table.Rows(i)("AC_CODE")),
                .A_L = Convert.ToString(table.Rows(i)("ASS_LIB")),
                .GH = table.Rows(i)("GRAC_HEAD").ToString().Trim(),
                .ACN = Convert.ToString(table.Rows(i)("AC_NAME")),
                .EXA = Convert.ToString(table.Rows(i)("EXP_AMT")),
                .INA = Convert.ToString(table.Rows(i)("INC_AMT"))
            }
            _TRAN.Add(_ro)
        Next
        Dim resultJson As String = JsonConvert.SerializeObject(_TRAN, Formatting.None)
        Return resultJson
    End Function
    ''' <summary>
    ''' Loads purchase bill summaries with tax, discount and transport columns. The FRM alias here
    ''' comes from CO_SHORT, and the year travels as YR.
    ''' </summary>
    Public Function PBLS_GetViewAndCrateJsonFile() As Boolean

        Try
            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "Checking Data For :- PBLS"
                                                End Sub))

            Application.DoEvents()

            ' TAXABLE_AMT, IGST_AMT, CGST_AMT and SGST_AMT are each selected twice under different
            ' aliases (TAA/TXA, IGA/IGSA, CGA/CGSA, SGA/SGSA), so either name is available to
            ' PBLS_DataTableToJSONWithStringBuilder. Rows with an empty or NULL PARTY are dropped.
            Dim cc As DataTable = QueryToDataTable("SELECT AC_CODE AS ACD,PARTY,ENT_NO AS ENT,FROM_YEAR_INT as YR,CO_PATH AS COP,CO_SHORT AS FRM,BILL_DATE AS DT,NCBILL_NO AS BLL,TO_PCS AS TPS,TO_QTY AS TQ," & vbCrLf &
                                                   "TAXABLE_AMT AS TAA,SGST_AMT AS SGA,CGST_AMT AS CGA,IGST_AMT AS IGA,TCS_AMT AS TCA,NET_TOT AS NA,BROKER AS BCD,DL_CODE as DLV,AMT_4 AS FLDA,PER_1 AS DCR,AMT_1 AS DCA,PER_2 AS LSR,AMT_2 AS LSA," & vbCrLf &
                                                   "T_ADD AS TAD,TAXABLE_AMT AS TXA,IGST_PER AS IGSR,IGST_AMT AS IGSA,CGST_PER AS CGSR,CGST_AMT AS CGSA,SGST_PER AS SGSR,SGST_AMT AS SGSA,LR_NO AS LRN,LR_DATE AS LRD, TRANSPORT AS TRNS,TR_CODE AS TRC" & vbCrLf &
                                                   "FROM APP_VW_REGISTER_PURCHASE_SUMMARY WHERE FROM_YEAR_INT=" & ccc_from_year & "  and PARTY <>''" &
                                                    "ORDER BY PARTY,BILL_DATE,ENT_NO")

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "PBLS -> Data Table Reading.."
                                                End Sub))
            Json = PBLS_DataTableToJSONWithStringBuilder(cc)


            bgw.ReportProgress(1)

            Lbl_Progress.BeginInvoke(New Action(Sub()
                                                    Lbl_Progress.Text = "PBLS -> Json Data Converted."
                                                End Sub))

        Catch ex As Exception
            writeError("Textile - PBLS - " & ex.Message)

            Return False

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns the bill detail for the single row whose index equals Id. The loop checks every row
    ''' but adds only that one, so the list holds one entry when Id is between 0 and Rows.Count - 1
    ''' and is empty otherwise. Each call scans the whole table, so converting n rows through
    ''' CHLTRN_DataTableToJSONWithStringBuilder costs n×n row checks.
    ''' </summary>
    Public Function C_GetBilllists(ByVal Id As Integer, ByVal dt As DataTable) As List(Of CHLTRN_BillDetail)
        Dim billDetail As New List(Of CHLTRN_BillDetail)
        For i As Integer = 0 To dt.Rows.Count - 1
            If i = Id Then
                ' Convert.ToInt32 throws for a DBNull or non-numeric SR, whereas the three text
                ' fields turn DBNull into an empty string.
                billDetail.Add(New CHLTRN_BillDetail() With {
            .SR = Convert.ToInt32(dt.Rows(i)("SR")),
            .IP = Convert.ToString(dt.Rows(i)("IP")),
            .IQ = Convert.ToString(dt.Rows(i)("IQ")),
            .RQ = Convert.ToString(dt.Rows(i)("RQ"))
})
            End If
        Next
        Return billDetail
    End Function

    ''' <summary>
    ''' Builds one CHLTRN record per row and nests that same row's SR, IP, IQ and RQ as its
    ''' billDetails list. For a three-row table, row 1 becomes {COP, ENT, billDetails: [row 1's
    ''' detail]}. Rows that share an ENT are not merged.
    ''' </summary>
    Public Function CHLTRN_DataTableToJSONWithStringBuilder(ByVal table As DataTable) As String
        Dim _TRAN As New List(Of CHLTRN)
        For i As Integer = 0 To table.Rows.Count - 1
            ' Passing i as Id ties each record to its own row. Because i never leaves the table's
            ' range, billDetails is always a one-element list here.
            Dim _ro As New CHLTRN() With
            {
                .COP = table.Rows(i)("COP").ToString().Trim(),
                .ENT = Convert.ToString(table.Rows(i)("ENT")),
                .billDetails = C_GetBilllists(i, table)
            }
            _TRAN.Add(_ro)
        Next
        Dim resultJson As String = JsonConvert.SerializeObject(_TRAN, Formatting.None)
        Return resultJson
    End Function

End Class
