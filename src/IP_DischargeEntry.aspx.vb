' Declares the server controls and per-request working fields of a discharge entry page, and
' implementing IRequiresSessionState gives the page read-write access to session state.
Imports System.Web
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.SqlDataLayer

Partial Public Class IP_DischargeEntry
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' WithEvents lets event handlers attach with Handles clauses; ASP.NET assigns each field the
    ''' markup control whose ID matches its name.
    ''' </summary>
    Protected WithEvents divPatientTitle As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents hidCdate As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents hidCity As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidNationality As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidOccupation As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btSearch As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnClose As Global.System.Web.UI.HtmlControls.HtmlInputSubmit
    Protected WithEvents btnPatientCheck As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnadvsav As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btPatientSearch As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' ASP.NET builds a new page instance for every request, so these values reset on each
    ''' postback; anything that must survive has to go through view state, session or hidden inputs.
    ''' </summary>
    Dim IpNo As String = ""
    Dim ptNo As String = ""
    ''' <summary>
    ''' _dt starts as an empty table, so reading it before it is filled gives zero rows rather than
    ''' Nothing.
    ''' </summary>
    Private _dt As DataTable = New DataTable
    Dim _DischargeEntryBLL As DischargeEntryBLL = New DischargeEntryBLL
    Dim mode As String = ""
    Dim _genFun As GenFunction = New GenFunction
    Dim _appSetting As New AppSettings
    Dim isedit As Boolean = False
    Dim phname As String = ""
    Dim ddate As String = ""
    Dim usname As String = ""
    Dim outlname As String = ""

    ''' <summary>
    ''' Though empty, construction still runs the field initializers above.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
