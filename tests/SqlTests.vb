''' <summary>
''' Main_Module's database calls against the SQL Server stand-in (stubs/SqlServer).
''' </summary>
Public Class SqlTests
    Public Sub New()
        SyncTests.SignIn("Textile", SqlStandIn)
    End Sub

    <Fact>
    Public Sub QueryToDataTableReadsAHostView()
        Dim accounts = QueryToDataTable("SELECT AC_CODE, AC_NAME, TRNS_NAME FROM dbo.[VW_MST_AC_MAST] WHERE CO_PATH = 'A01' AND AC_CODE > 1 ORDER BY AC_CODE")
        Assert.Equal({"AC_CODE", "AC_NAME", "TRNS_NAME"}, accounts.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(GetType(Integer), accounts.Columns("AC_CODE").DataType)
        Assert.Equal("KRISHNA TRADERS", accounts.Rows(1)("AC_NAME"))
        Assert.Equal("VRL LOGISTICS", accounts.Rows(1)("TRNS_NAME"))
    End Sub

    <Fact>
    Public Sub GetMaxIdOfAnEmptyAndOfAFilledTable()
        Co_Path = "B01"
        Assert.Equal(0, GetMaxID("I_SL_CHALLAN", "ENT_NO"))
        Co_Path = "A01"
        Assert.Equal(201, GetMaxID("MST_AC_MAST", "AC_CODE"))
    End Sub

    <Fact>
    Public Sub SlipEntryIsSavedWithTheNextEntryNumberAndItsItems()
        Co_Path = "A01"
        Dim next_ = GetMaxID("I_SL_CHALLAN", "ENT_NO") + 1
        Dim grid = SlipGrid({11, 12})
        Assert.Equal(1, SaveData_ROLL_SlipEntry(Slip("77"), grid))
        Dim header = QueryToDataTable("SELECT ENT_NO, NCCHLN_NO, NET_TOT FROM I_SL_CHALLAN WHERE CO_PATH = 'A01' AND NCCHLN_NO = '77'")
        Assert.Equal(next_, header.Rows.Cast(Of DataRow).Single()("ENT_NO"))
        Dim items = QueryToDataTable("SELECT SR_NO, ITEM_CODE FROM I_SL_CH_IT WHERE CO_PATH = 'A01' AND ENT_NO = " & next_ & " ORDER BY SR_NO")
        Assert.Equal({1, 2}, items.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("SR_NO"))).ToArray())
        Assert.Equal({11, 12}, items.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ITEM_CODE"))).ToArray())
    End Sub

    <Fact>
    Public Sub FailingItemInsertLeavesNoHeader()
        Co_Path = "A01"
        Dim result = 1
        Dim boxes = Answered(Sub() result = SaveData_ROLL_SlipEntry(Slip("78"), SlipGrid({11, Nothing})))
        Assert.Equal(0, result)
        Assert.Single(boxes)
        Assert.Equal(0, QueryToDataTable("SELECT ENT_NO FROM I_SL_CHALLAN WHERE CO_PATH = 'A01' AND NCCHLN_NO = '78'").Rows.Count)
    End Sub

    <Fact>
    Public Sub CreateViewOfAnExistingViewGivesTrue()
        Assert.True(CreateView("CREATE VIEW [dbo].[VW_MST_AC_MAST] AS SELECT * FROM MST_AC_MAST"))
        Assert.False(CreateView("CREATE VIEW [dbo].[APP_VW_BROKEN] AS SELECT NO_SUCH_COLUMN FROM MST_AC_MAST"))
    End Sub

    ''' <summary>The SQL Server stand-in that tests/run starts.</summary>
    Friend Const SqlStandIn = "127.0.0.1,11433"

    Private Shared Function Slip(number As String) As Obj_I_Sl_Challan
        Return New Obj_I_Sl_Challan With {.T_NCCHLN_NO = number, .T_CHLN_NO = CInt(number), .T_SGC = "F", .T_TR_CODE = 101,
            .T_BILL_DATE = "2025-06-15", .T_CHLN_DATE = "2025-06-15", .T_ORD_DATE = "2025-06-15", .T_LR_DATE = "2025-06-15",
            .T_DUE_DATE = "2025-06-15", .T_AC_CODE = 101, .T_TRNS_CODE = 1, .T_SUB_TOT = 181, .T_NET_TOT = 181, .T_TO_QTY = 2}
    End Function

    ''' <summary>The item grid as Online_Data_Import_Export fills Dgv1, one row an item, and its new row.</summary>
    Friend Shared Function SlipGrid(items As Integer?()) As DataGridView
        Dim grid As New DataGridView
        For Each name In {"col_item_cd", "col_pcs", "col_qty", "col_qty1", "col_rate", "col_amt", "col_unit_cd"}
            grid.Columns.Add(name, name)
        Next
        For Each item In items
            Dim row = grid.Rows(grid.Rows.Add())
            row.Cells("col_item_cd").Value = If(item.HasValue, CObj(item.Value), DBNull.Value)
            row.Cells("col_qty").Value = 1
            row.Cells("col_rate").Value = 90.5
            row.Cells("col_amt").Value = 90.5
            row.Cells("col_unit_cd").Value = 2
        Next
        Return grid
    End Function
End Class
