' Declares nested classes that only hold data, with no methods, so they carry no shared state and
' need no call order. Party-keyed records (Outstanding, Pu_Outstanding, vehicalmaster) and the
' item-keyed Stock_finish each pair a key string with lists of detail rows. Newtonsoft.Json and
' JavaScriptSerializer are imported. Both match public property names to JSON keys by default, so
' renaming a property changes the key it binds to.
Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json


Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

    Partial Public Class MILL_BillDetail
        ''' <summary>
        ''' Every field here is a String, so callers must parse any numeric or date value
        ''' themselves.
        ''' </summary>
        Public Property PBN As String
        Public Property IP As String
        Public Property IQ As String
        Public Property COP As String
        Public Property YR As String
        Public Property SR As String
        Public Property RP As String
        Public Property RQ As String
        Public Property BP As String
        Public Property BQ As String
        Public Property PA As String
        Public Property MRT As String
        Public Property PND As String
        Public Property R1 As String
        Public Property R2 As String
        Public Property MS As String
        Public Property TR As String
        Public Property LR As String
    End Class

    Public Class Outstanding

        Public Property PARTY As String
        ''' <summary>
        ''' This list is not initialised, so it stays Nothing until assigned. Callers should check
        ''' it before looping.
        ''' </summary>
        Public Property billDetails As List(Of Outstanding_BillDetail)

    End Class

    ''' <summary>
    ''' Ties one PARTY to two separate lists, its contact numbers and its vehicles. The lists are
    ''' not linked entry by entry.
    ''' </summary>
    Public Class vehicalmaster
        Public Property PARTY As String
        Public Property PartyContact As List(Of party_nodetails)
        Public Property VehicalList As List(Of Vehical_listDetails)
    End Class
    Public Class party_nodetails
        Public Property MOBILE As String
        Public Property PHONE1 As String
        Public Property PHONE2 As String
    End Class
    Public Class Vehical_listDetails
        ''' <summary>
        ''' This is the only non-string property in the file. As an Integer it defaults to 0 when it
        ''' is never set.
        ''' </summary>
        Public Property VehicalId As Integer
        Public Property VehicalNo As String
    End Class
    Public Class Outstanding_BillDetail

        ''' <summary>
        ''' Same shape as PU_Outstanding_BillDetail, except this class lacks TN and adds _ON, CT and
        ''' OSDAYS.
        ''' </summary>
        Public Property IDE As String
        Public Property DT As String
        Public Property BCD As String
        Public Property BLL As String
        Public Property FRM As String
        Public Property BAMT As String
        Public Property TADJ As String
        Public Property GRA As String
        Public Property TDC As String
        Public Property TBL As String
        Public Property PND As String
        Public Property BK As String
        Public Property YR As String
        Public Property OC As String
        Public Property COP As String
        Public Property TRC As String
        Public Property UA As String
        ''' <summary>
        ''' On is a reserved word in Visual Basic, so the property carries a leading underscore.
        ''' Serializers matching by name will look for the key _ON, not ON.
        ''' </summary>
        Public Property _ON As String
        Public Property CT As String
        Public Property OSDAYS As String

    End Class

    '--------------------------Pu_Outstanding----------------------------

    Public Class Pu_Outstanding

        ''' <summary>
        ''' Mirrors Outstanding, but its list holds PU_Outstanding_BillDetail rows.
        ''' </summary>
        Public Property PARTY As String
        Public Property billDetails As List(Of PU_Outstanding_BillDetail)

    End Class

    Public Class PU_Outstanding_BillDetail

        ''' <summary>
        ''' All fields are strings, like the other detail types. TN appears only in this class.
        ''' </summary>
        Public Property IDE As String
        Public Property TN As String
        Public Property DT As String
        Public Property BCD As String
        Public Property BLL As String
        Public Property FRM As String
        Public Property BAMT As String
        Public Property TADJ As String
        Public Property GRA As String
        Public Property TDC As String
        Public Property TBL As String
        Public Property PND As String
        Public Property BK As String
        Public Property YR As String
        Public Property OC As String
        Public Property COP As String
        Public Property TRC As String
        Public Property UA As String

    End Class

    ' ----------------Current_Stock---------------------

    Public Class Stock_finish
        Public Property ITEM As String
        ''' <summary>
        ''' Like billDetails elsewhere, this list is Nothing until assigned.
        ''' </summary>
        Public Property billDetails As List(Of IT_Detail)
    End Class
    Partial Public Class IT_Detail
        ''' <summary>
        ''' The fields after COP and ITC form groups sharing the prefixes OP, RF, PR, PU, SL, SLR,
        ''' PUR, JIS, JRE and CL. Each prefix takes the suffixes Q, P and K, but the K group stops
        ''' at PURK, with no JIS, JRE or CL entry.
        ''' </summary>
        Public Property FRM As String
        Public Property COP As String
        Public Property ITC As String
        Public Property OPQ As String
        Public Property RFQ As String
        Public Property PRQ As String
        Public Property PUQ As String
        Public Property SLQ As String
        Public Property SLRQ As String
        Public Property PURQ As String
        Public Property JISQ As String
        Public Property JREQ As String
        Public Property CLQ As String
        Public Property OPP As String
        Public Property RFP As String
        Public Property PRP As String
        Public Property PUP As String
        Public Property SLP As String
        Public Property SLRP As String
        Public Property PURP As String
        Public Property JISP As String
        Public Property JREP As String
        Public Property CLP As String
        Public Property OPK As String
        Public Property RFK As String
        Public Property PRK As String
        Public Property PUK As String
        Public Property SLK As String
        Public Property SLRK As String
        Public Property PURK As String
    End Class

End Class
