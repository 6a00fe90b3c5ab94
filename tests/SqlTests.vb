''' <summary>
''' Main_Module's database calls against the SQL Server stand-in (stubs/SqlServer).
''' </summary>
Public Class SqlTests
    Public Sub New()
        ' Each test gets a fresh instance, so every test starts signed in as a Textile user
        ' against the test SQL Server.
        SyncTests.SignIn("Textile", SqlStandIn)
    End Sub

    <Fact>
    Public Sub GetMaxIdOfAnEmptyAndOfAFilledTable()
        Co_Path = "B01"
        ' Co_Path chooses the company. Company B01 has no challans, so GetMaxID gives 0, while
        ' A01's largest account code is 201.
        Assert.Equal(0, GetMaxID("I_SL_CHALLAN", "ENT_NO"))
        Co_Path = "A01"
        Assert.Equal(201, GetMaxID("MST_AC_MAST", "AC_CODE"))
    End Sub

    <Fact>
    Public Sub FailingItemInsertLeavesNoHeader()
        Co_Path = "A01"
        Dim result = 1
        ' The second item has no code. The item insert fails, the function returns 0 after one
        ' message box, and the header for challan 78 must not remain.
        Dim boxes = Answered(Sub() result = SaveData_ROLL_SlipEntry(Slip("78"), SlipGrid({11, Nothing})))
        Assert.Equal(0, result)
        Assert.Single(boxes)
        Assert.Equal(0, QueryToDataTable("SELECT ENT_NO FROM I_SL_CHALLAN WHERE CO_PATH = 'A01' AND NCCHLN_NO = '78'").Rows.Count)
    End Sub

    <Fact>
    Public Sub CreateViewOfAnExistingViewGivesTrue()
        ' CreateView gives True when the view already exists, and False when its SQL fails.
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
        ' Each item becomes one row with quantity 1, rate and amount 90.5, and unit 2. A missing
        ' item code becomes DBNull.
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
