Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Two rights flags, holding whether the user may add and delete.
    ''' </summary>
    Public Class UserRightsDto
        Public Property Add As Boolean
        Public Property Delete As Boolean
    End Class

    ''' <summary>The death register entry a discharge with status Expired records.</summary>
    Public Class DeathEntryDto
        ''' <summary>
        ''' SaveDischargeEntry takes the patient, admission, bed, hospital and user from its own
        ''' parameters, so PT_NO, IP_No, BD_CODE, DRC_MHCODE and UserCode are not read there.
        ''' </summary>
        Public Property PT_NO As String
        Public Property IP_No As String
        Public Property SA_CODE As String
        Public Property PTC_PTNAME As String
        Public Property PTC_LOADD1 As String
        Public Property PTC_LOADD2 As String
        Public Property PTC_LOADD3 As String
        Public Property PTC_LOADD4 As String
        Public Property DRC_ADDOCODE As String
        Public Property BD_CODE As String
        Public Property DRC_SEX As String
        ''' <summary>
        ''' The three ages are text and are passed through unchanged to the death register insert.
        ''' </summary>
        Public Property PTN_YEARAGE As String
        Public Property PTN_MONTHAGE As String
        Public Property PTN_DAYAGE As String
        Public Property RE_CODE As String
        Public Property DRC_MHCODE As String
        Public Property UserCode As String
        ''' <summary>
        ''' Date is a value type, so a DTO whose dates were never set sends Date.MinValue instead of
        ''' null.
        ''' </summary>
        Public Property DRD_DATE As Date
        Public Property DRD_ADMN As Date
        Public Property DRD_DEATH As Date
    End Class

    ''' <summary>One row of the audit log.</summary>
    Public Class ApplogDto
        ''' <summary>
        ''' DeleteDischargeEntry copies these fields into applog; a US_CODE of Nothing falls back to
        ''' its userCode argument.
        ''' </summary>
        Public Property APC_MODULE As String
        Public Property APC_DOCNO As String
        Public Property APC_TYPE As String
        Public Property APC_BEFORE As String
        Public Property APC_ACTION As String
        Public Property APC_AFTER As String
        Public Property PT_NO As String
        Public Property US_CODE As String
        Public Property APC_REASON As String
        ''' <summary>
        ''' Not read by DeleteDischargeEntry, which stores hoCode as apc_mhcode; PT_NO is likewise
        ''' replaced by its ptNo.
        ''' </summary>
        Public Property apc_mhcode As String
        Public Property APC_MACHINE As String
        Public Property APC_OSUSER As String
        Public Property APC_MODULEFROM As String
    End Class

    Public Class HospitalDto
        ''' <summary>
        ''' HospitalBLL.Retrieve fills both fields with ToString, so a null column arrives as an
        ''' empty string.
        ''' </summary>
        Public Property MH_CODE As String
        Public Property MHC_NAME As String
    End Class

    ''' <summary>Filter for HospitalBLL.Retrieve; an empty one selects every hospital.</summary>
    Public Class Criteria
    End Class

End Namespace
