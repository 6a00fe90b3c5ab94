' Declares property-only record classes nested in FormSync, with no methods or logic of their own.
' SLOD, PBLS, PDET and PYENT each act as a header whose billDetails list holds rows of the
' matching _BillDetail class, while BLS_BillDetail has no header here. Nearly every value is typed
' String; only ENT in SLOD and PDET is Integer, so any conversion or validation falls to the code
' that fills or reads these objects.
Imports System.Drawing.Imaging
Imports Newtonsoft.Json
Partial Public Class FormSync
   Inherits System.Windows.Forms.Form

   Partial Public Class BLS_BillDetail
      ''' <summary>
      ''' No defaults are set, so every property is Nothing until assigned.
      ''' </summary>
      Public Property IGSA As String
      Public Property CGSR As String
      Public Property CGSA As String
      Public Property SGSR As String
      Public Property SGSA As String
      Public Property LRN As String
      Public Property LRD As String
      Public Property TRNS As String
      Public Property TRC As String
      Public Property HST As String
      Public Property R1 As String
      Public Property MON As String
   End Class

   Partial Public Class SLOD_BillDetail
      Public Property SR As String
      Public Property IT As String
      Public Property ITD1 As String
      Public Property ITD2 As String
      Public Property PCS As String
      Public Property QTY As String
      Public Property RATE As String
      Public Property ITAMT As String
      Public Property STCP As String
      Public Property BPCS As String
   End Class

   Public Class SLOD
      ''' <summary>
      ''' ENT is Integer here and in PDET, so it is 0 when unset, unlike the String ENT of
      ''' PBLS_BillDetail and PYENT_BillDetail, which stays Nothing.
      ''' </summary>
      Public Property ENT As Integer
      Public Property COP As String
      Public Property DT As String
      Public Property BLL As String
      Public Property PRTY As String
      Public Property BRK As String
      ''' <summary>
      ''' The class never creates this list, so billDetails is Nothing until a caller assigns a
      ''' List; calling Add on a fresh SLOD without that throws NullReferenceException.
      ''' </summary>
      Public Property billDetails As List(Of SLOD_BillDetail)
   End Class
#Region "Booking Entry (BLE)"
   ''' <summary>
   ''' Row type for PBLS.billDetails; unlike SLOD, each row repeats ENT, YR, COP, DT and BLL itself,
   ''' since the PBLS header holds only PARTY.
   ''' </summary>
   Public Class PBLS_BillDetail
      Public Property ENT As String
      Public Property YR As String
      Public Property COP As String
      Public Property FRM As String
      Public Property ACD As String
      Public Property DT As String
      Public Property BLL As String
      Public Property TPS As String
      Public Property TQ As String
      Public Property TAA As String
      Public Property SGA As String
      Public Property CGA As String
      Public Property IGA As String
      Public Property TCA As String
      Public Property NA As String
      Public Property BCD As String
      Public Property DLV As String
      Public Property FLDA As String
      Public Property DCR As String
      Public Property DCA As String
      Public Property LSR As String
      Public Property LSA As String
      Public Property TAD As String
      Public Property TXA As String
      ''' <summary>
      ''' IGSR through TRC use the same names and String type as in BLS_BillDetail, so values can be
      ''' copied between the two property by property.
      ''' </summary>
      Public Property IGSR As String
      Public Property IGSA As String
      Public Property CGSR As String
      Public Property CGSA As String
      Public Property SGSR As String
      Public Property SGSA As String
      Public Property LRN As String
      Public Property LRD As String
      Public Property TRNS As String
      Public Property TRC As String
   End Class

   Public Class PBLS
      Public Property PARTY As String
      ''' <summary>
      ''' As with SLOD.billDetails, this stays Nothing until a list is assigned, so it must be set
      ''' before rows are added.
      ''' </summary>
      Public Property billDetails As List(Of PBLS_BillDetail)
   End Class
#End Region
#Region "Booking Dispatch"
   Public Class PDET_BillDetail
      Public Property SR As String
      Public Property DES As String
      Public Property IT As String
      Public Property RET As String
      Public Property MTS As String
      Public Property CUT As String
      Public Property PCS As String
      Public Property FLD As String
      Public Property HSN As String
      Public Property NMT As String
      Public Property AMT As String
   End Class

   Public Class PDET
      ''' <summary>
      ''' ENT is 0 when not set; the header keeps COP, BLL, YR and TRC, and the rows in billDetails
      ''' carry none of these.
      ''' </summary>
      Public Property ENT As Integer
      Public Property COP As String
      Public Property BLL As String
      Public Property YR As String
      Public Property TRC As String
      Public Property billDetails As List(Of PDET_BillDetail)
   End Class
#End Region
#Region "Payment/Receipt/J.V. Entry"
   Public Class PYENT_BillDetail
      ''' <summary>
      ''' Like PBLS_BillDetail, each row repeats ENT, YR, COP, DT and BLL, with the PYENT header
      ''' holding only PARTY.
      ''' </summary>
      Public Property ENT As String
      Public Property YR As String
      Public Property COP As String
      Public Property BK As String
      Public Property BRK As String
      Public Property DT As String
      Public Property BLL As String
      Public Property TYP As String
      Public Property CQR As String
      Public Property AMT As String
      Public Property TYP1 As String
      Public Property R1 As String
      Public Property R2 As String
      Public Property CHQ As String
      Public Property CQD As String
      Public Property PBNK As String
   End Class

   Public Class PYENT
      Public Property PARTY As String
      ''' <summary>
      ''' Nothing until assigned, the same as the other billDetails lists.
      ''' </summary>
      Public Property billDetails As List(Of PYENT_BillDetail)
   End Class
#End Region
End Class
