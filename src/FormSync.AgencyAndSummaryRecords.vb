' Defines the record shapes nested inside FormSync that hold synced data as plain text. Every
' scalar member is a String, so any figure or date a caller needs must be parsed from text by the
' code that reads it. Two types, EVRARO_AG_BLS and EVRARO_AG_COMM, nest a list of their own detail
' records under one key field, giving a header-to-lines shape. The types hold no logic and share
' no state, and each instance is filled and read by other code.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb

Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

    Partial Public Class EVRARO_AG_LEDGER_BillDetail
        Public Property RMK1 As String
        Public Property R2 As String
        Public Property DRA As String
        Public Property CRA As String
        Public Property PD As String
        Public Property DT As String
        Public Property TRT As String
        Public Property ACB As String
        Public Property TRC As String
        Public Property CHQ As String
        Public Property SR As String
    End Class
    Public Class EVRARO_AG_MST
        Public Property value As String
        Public Property partyname As String
        Public Property CT As String
        Public Property COP As String
        Public Property YR As String
        Public Property BCD As String
        Public Property ATP As String
        Public Property AD1 As String
        Public Property AD2 As String
        Public Property ST As String
        Public Property PO As String
        Public Property PR As String
        Public Property MO As String
        Public Property PIN As String
        Public Property GST As String
        Public Property PNO As String
        Public Property EML As String
        Public Property TRN As String
    End Class
    Public Class EVRARO_AG_BLS
        Public Property BUY As String
        ''' <summary>
        ''' The list is not initialized, so it is Nothing until code assigns one, and looping over
        ''' it before then throws a NullReferenceException.
        ''' </summary>
        Public Property billDetails As List(Of EVRARO_AG_BLS_BillDetail)
    End Class
    ''' <summary>
    ''' One line of an EVRARO_AG_BLS record, reached only through that record's billDetails list.
    ''' </summary>
    Public Class EVRARO_AG_BLS_BillDetail
        Public Property YR As String
        Public Property COP As String
        Public Property ENT As String
        Public Property FRM As String
        Public Property BLL As String
        Public Property DT As String
        Public Property BA As String
        Public Property SUP As String
        Public Property TRNS As String
        Public Property LRN As String
        Public Property TRC As String
        Public Property SR As String
        Public Property LT As String
        Public Property BB As String
        Public Property TXB As String
        Public Property TCS As String
        Public Property DIS As String
        Public Property GST As String
    End Class
    ''' <summary>
    ''' This type has the same header-with-lines layout as EVRARO_AG_BLS, but it is keyed by PARTY
    ''' instead of BUY, and its billDetails likewise starts as Nothing.
    ''' </summary>
    Public Class EVRARO_AG_COMM
        Public Property PARTY As String
        Public Property billDetails As List(Of EVRARO_AG_COMM_BillDetail)
    End Class
    Public Class EVRARO_AG_COMM_BillDetail
        Public Property COP As String
        Public Property ENT As String
        Public Property YR As String
        Public Property SR As String
        Public Property SUP As String
        Public Property R As String
        Public Property RA As String
        Public Property CR As String
        Public Property CA As String
        Public Property DT As String
        Public Property RP As String
        Public Property CP As String
        Public Property OC As String
        Public Property GST As String
        Public Property OCA As String
    End Class
    Public Class SERIES
        Public Property ATP As String
        Public Property NM As String
    End Class
    Public Class QUL
        Public Property value As String
        Public Property label As String
        Public Property SLR As String
    End Class
    Public Class TIME
        ''' <summary>
        ''' Unlike the other types, these members are public fields rather than properties, and the
        ''' single As String clause types both of them. Windows Forms data binding reads only
        ''' properties, so these fields will not show up there, while Json.NET does handle public
        ''' fields by default.
        ''' </summary>
        Public id, timeForUpdate As String
    End Class

    Public Class DASHBOARDDATA
        Public Property FRM As String
        Public Property COP As String
        Public Property BOOK As String
        Public Property BOOKTYP As String
        Public Property AMT As String

    End Class
    Public Class TRANSPORTDATA
        Public Property FRM As String
        Public Property COP As String
        Public Property TRC As String
        Public Property TRN As String
        Public Property AD1 As String
        Public Property CT As String
        Public Property MO As String
    End Class
    Public Class SLIPDATA
        Public Property ENT As String
        Public Property YR As String
        Public Property PARTY As String
        Public Property IT As String
        Public Property BK As String
        Public Property COP As String
        Public Property DT As String
        Public Property BLL As String
        Public Property ST As String
        Public Property TRNS As String
        Public Property PCS As String
        Public Property QTY As String
        Public Property QTY1 As String
        Public Property SUB_TOT As String
        Public Property NET_TOT As String
    End Class
    Partial Public Class BALANCESHEET
        ''' <summary>
        ''' These nine members are private fields with no properties, so only code inside
        ''' BALANCESHEET can read or set them. Json.NET also skips private fields unless they are
        ''' marked for serialization.
        ''' </summary>
        Private _FRM, _COP, _ACC, _A_L, _GH, _ACN, _BLA, _LIA, _ASA As String
    End Class

End Class
