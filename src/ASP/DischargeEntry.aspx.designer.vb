Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class ip_dischargeentry_aspx
    Inherits Global.IP_DischargeEntry

    Private Shared initialized As Boolean
    Private Shared stringResource As Object
    Private Shared fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/IP/DischargeEntry.aspx"
        If Not initialized Then
            stringResource = Me.ReadStringResource()
            Dim dependencies As String() = {"~/IP/DischargeEntry.aspx", "~/IP/DischargeEntry.aspx.vb"}
            fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlMeta
        Dim ctrl As New HtmlMeta()
        ctrl.Content = "width=device-width, initial-scale=1.0, maximum-scale=1.0, user-scalable=0"
        ctrl.Name = "viewport"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("IP - Easy to Use Web EMR for your clinical requirements."))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlLink
        Dim ctrl As New HtmlLink()
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("rel", "shortcut icon")
        ctrl.Href = "../Img/favicon.ico"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As HtmlLink
        Dim ctrl As New HtmlLink()
        Dim accessor As IAttributeAccessor = ctrl
        ctrl.Href = "../css/FDStyle.css"
        accessor.SetAttribute("rel", "stylesheet")
        accessor.SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As HtmlLink
        Dim ctrl As New HtmlLink()
        Dim accessor As IAttributeAccessor = ctrl
        ctrl.Href = "../css/EMRStyle.css"
        accessor.SetAttribute("rel", "stylesheet")
        accessor.SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As HtmlLink
        Dim ctrl As New HtmlLink()
        Dim accessor As IAttributeAccessor = ctrl
        ctrl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
        accessor.SetAttribute("rel", "stylesheet")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As HtmlLink
        Dim ctrl As New HtmlLink()
        Dim accessor As IAttributeAccessor = ctrl
        ctrl.Href = "../CSS/LaundryStyle.css"
        accessor.SetAttribute("rel", "stylesheet")
        accessor.SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As HtmlLink
        Dim ctrl As New HtmlLink()
        Dim accessor As IAttributeAccessor = ctrl
        ctrl.Href = "../CSS/jquery.datetimepicker.css"
        accessor.SetAttribute("rel", "stylesheet")
        accessor.SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlHead
        Dim ctrl As New HtmlHead("head")
        Dim meta As HtmlMeta = Me.__BuildControl__control3()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(meta)
        parser.AddParsedSubObject(Me.__BuildControl__control4())
        parser.AddParsedSubObject(Me.__BuildControl__control5())
        parser.AddParsedSubObject(Me.__BuildControl__control6())
        parser.AddParsedSubObject(Me.__BuildControl__control7())
        parser.AddParsedSubObject(Me.__BuildControl__control8())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 349, True))
        parser.AddParsedSubObject(Me.__BuildControl__control9())
        parser.AddParsedSubObject(Me.__BuildControl__control10())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(349, 20332, True))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldivPatientTitle() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        divPatientTitle = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("class", "TitleDisplay")
        ctrl.ID = "divPatientTitle"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        Discharge Entry" & vbCrLf & "    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlScriptManager1() As ScriptManager
        Dim ctrl As New ScriptManager()
        ScriptManager1 = ctrl
        ctrl.ID = "ScriptManager1"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidCdate() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidCdate = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        ctrl.ID = "hidCdate"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPatientNo() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtPatientNo = ctrl
        ctrl.TemplateControl = Me
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtPatientNo"
        accessor.SetAttribute("placeholder", "Patient ID")
        ctrl.MaxLength = 10
        accessor.SetAttribute("style", "width: 100px; cursor: text;")
        accessor.SetAttribute("class", "NewText Mandatory")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtAdmissionDate() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtAdmissionDate = ctrl
        ctrl.TemplateControl = Me
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        accessor.SetAttribute("onclick", "javascript:NewCal('txtRegDate','ddmmyyyy')")
        accessor.SetAttribute("readonly", "readonly")
        ctrl.ID = "txtAdmissionDate"
        accessor.SetAttribute("placeholder", "DD/MM/YYYY")
        ctrl.MaxLength = 10
        accessor.SetAttribute("class", "AppSearchText")
        accessor.SetAttribute("style", "width: 135px;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Completed"
        node.Value = "Pcom"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Pending"
        node.Value = "Ppen"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Cancelled"
        node.Value = "pcan"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal nodes As TreeNodeCollection)
        nodes.Add(Me.__BuildControl__control15())
        nodes.Add(Me.__BuildControl__control16())
        nodes.Add(Me.__BuildControl__control17())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Pharmacy Requisition"
        node.Value = "Ph"
        Me.__BuildControl__control14(node.ChildNodes)
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Completed"
        node.Value = "Mrcom"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Pending"
        node.Value = "Mrpen"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Cancelled"
        node.Value = "Mrcan"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control19(ByVal nodes As TreeNodeCollection)
        nodes.Add(Me.__BuildControl__control20())
        nodes.Add(Me.__BuildControl__control21())
        nodes.Add(Me.__BuildControl__control22())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Pharmacy Refund Requisition"
        node.Value = "Mr"
        Me.__BuildControl__control19(node.ChildNodes)
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Completed"
        node.Value = "Prcom"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Pending"
        node.Value = "Prpen"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Cancelled"
        node.Value = "Prcan"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal nodes As TreeNodeCollection)
        nodes.Add(Me.__BuildControl__control25())
        nodes.Add(Me.__BuildControl__control26())
        nodes.Add(Me.__BuildControl__control27())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Procedure Requisition"
        node.Value = "Pr"
        Me.__BuildControl__control24(node.ChildNodes)
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Completed"
        node.Value = "Srcom"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Requested"
        node.Value = "SrReq"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control34() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Acknowledged"
        node.Value = "Srack"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Scheduled"
        node.Value = "Srsch"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal nodes As TreeNodeCollection)
        nodes.Add(Me.__BuildControl__control33())
        nodes.Add(Me.__BuildControl__control34())
        nodes.Add(Me.__BuildControl__control35())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Pending"
        node.Value = "Srpen"
        Me.__BuildControl__control32(node.ChildNodes)
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control36() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Cancelled"
        node.Value = "SrCan"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control29(ByVal nodes As TreeNodeCollection)
        nodes.Add(Me.__BuildControl__control30())
        nodes.Add(Me.__BuildControl__control31())
        nodes.Add(Me.__BuildControl__control36())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Surgery Requisition"
        node.Value = "Sr"
        Me.__BuildControl__control29(node.ChildNodes)
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control39() As TreeNode
        Dim node As New TreeNode()
        node.Text = "Pending"
        node.Value = "FrPen"
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control38(ByVal nodes As TreeNodeCollection)
        nodes.Add(Me.__BuildControl__control39())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As TreeNode
        Dim node As New TreeNode()
        node.Text = "F and B Requisition"
        node.Value = "Fr"
        Me.__BuildControl__control38(node.ChildNodes)
        Return node
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal nodes As TreeNodeCollection)
        nodes.Add(Me.__BuildControl__control13())
        nodes.Add(Me.__BuildControl__control18())
        nodes.Add(Me.__BuildControl__control23())
        nodes.Add(Me.__BuildControl__control28())
        nodes.Add(Me.__BuildControl__control37())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControltvwDischarge() As TreeView
        Dim ctrl As New TreeView()
        tvwDischarge = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tvwDischarge"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("class", "selector")
        accessor.SetAttribute("Style", "height: 100%; font-family: Arial;color:#716666;  width: 0%")
        ctrl.AutoGenerateDataBindings = False
        ctrl.NodeStyle.ForeColor = Global.System.Drawing.Color.FromArgb(113, 102, 102)
        ctrl.SelectedNodeStyle.BackColor = Global.System.Drawing.Color.Black
        ctrl.LeafNodeStyle.Font.Bold = True
        ctrl.SelectedNodeStyle.ForeColor = Global.System.Drawing.Color.White
        Me.__BuildControl__control12(ctrl.Nodes)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPanel1() As Panel
        Dim ctrl As New Panel()
        Panel1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Panel1"
        ctrl.BorderStyle = BorderStyle.Solid
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "border: 1px solid lightgray; border-style: Solid; height: 100%; width: 99%;")
        ctrl.Wrap = False
        ctrl.ScrollBars = ScrollBars.Auto
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    " & vbCrLf & "                                    " & vbCrLf & "                                        "))
        parser.AddParsedSubObject(Me.__BuildControltvwDischarge())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtSalutation() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtSalutation = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtSalutation"
        ctrl.Name = "txtSalutation"
        accessor.SetAttribute("placeholder", "Salutation")
        accessor.SetAttribute("style", "width: 80%; margin-left: -3%;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 100
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfsacode() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hfsacode = ctrl
        ctrl.ID = "hfsacode"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPatientName() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtPatientName = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtPatientName"
        ctrl.Name = "txtPatientName"
        accessor.SetAttribute("placeholder", "Patient Name")
        accessor.SetAttribute("style", "width: 60.3%; /*margin-left: -10%;*/")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 100
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtAddress1() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtAddress1 = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtAddress1"
        ctrl.Name = "txtAdd1"
        accessor.SetAttribute("placeholder", "Address")
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("style", "width: 65%; margin-left: 0px;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 50
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtAddress2() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtAddress2 = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtAddress2"
        ctrl.Name = "txtAdd3"
        accessor.SetAttribute("placeholder", "Street")
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("style", "width: 65%;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 50
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtAddress3() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtAddress3 = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtAddress3"
        ctrl.Name = "txtAdd4"
        accessor.SetAttribute("placeholder", "Location")
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("autocomplete", "off")
        accessor.SetAttribute("style", "width: 65%;")
        ctrl.MaxLength = 50
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtAddress4() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtAddress4 = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtAddress4"
        ctrl.Name = "txtAddress4"
        accessor.SetAttribute("placeholder", "Location")
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("autocomplete", "off")
        accessor.SetAttribute("style", "width: 65%;")
        ctrl.MaxLength = 50
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtCity() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtCity = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtCity"
        ctrl.Name = "txtCity"
        accessor.SetAttribute("placeholder", "City")
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("style", "width: 65%;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 30
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidCity() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidCity = ctrl
        ctrl.ID = "hidCity"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtNationality() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtNationality = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtNationality"
        ctrl.Name = "txtNationality"
        accessor.SetAttribute("placeholder", "Nationality")
        accessor.SetAttribute("style", "width: 65%;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 40
        accessor.SetAttribute("class", "NewText blockswitching")
        accessor.SetAttribute("readonly", "readonly")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidNationality() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidNationality = ctrl
        ctrl.ID = "hidNationality"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtOccupation() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtOccupation = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtOccupation"
        ctrl.Name = "txtOccupation"
        accessor.SetAttribute("placeholder", "Occupation")
        accessor.SetAttribute("style", "width: 65%;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 50
        accessor.SetAttribute("class", "NewText blockswitching")
        accessor.SetAttribute("readonly", "readonly")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidOccupation() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidOccupation = ctrl
        ctrl.ID = "hidOccupation"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPincode() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtPincode = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtPincode"
        ctrl.Name = "txtPincode"
        accessor.SetAttribute("placeholder", "Pincode")
        accessor.SetAttribute("style", "width: 96%;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 100
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPhone() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtPhone = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtPhone"
        ctrl.Name = "txtPhone"
        accessor.SetAttribute("placeholder", "Phone")
        accessor.SetAttribute("style", "width: 39.5%; ")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 100
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtCategory() As TextBox
        Dim ctrl As New TextBox()
        txtCategory = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtCategory"
        ctrl.ReadOnly = True
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 65%;")
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfRoomCategory() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hfRoomCategory = ctrl
        ctrl.ID = "hfRoomCategory"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtBed() As TextBox
        Dim ctrl As New TextBox()
        txtBed = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtBed"
        ctrl.ReadOnly = True
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 29%;")
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfbdcode() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hfbdcode = ctrl
        ctrl.ID = "hfbdcode"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtBed2() As TextBox
        Dim ctrl As New TextBox()
        txtBed2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtBed2"
        ctrl.ReadOnly = True
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 33.5%; display: none; margin-left: 1%;")
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfnscode() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hfnscode = ctrl
        ctrl.ID = "hfnscode"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtDoctor() As TextBox
        Dim ctrl As New TextBox()
        txtDoctor = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtDoctor"
        ctrl.ReadOnly = True
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 65%;")
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfdocode() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hfdocode = ctrl
        ctrl.ID = "hfdocode"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtReason() As TextBox
        Dim ctrl As New TextBox()
        txtReason = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtReason"
        ctrl.ReadOnly = True
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 65%;")
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfreason() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hfreason = ctrl
        ctrl.ID = "hfreason"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtApprovalNo() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtApprovalNo = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtApprovalNo"
        ctrl.Name = "txtApprovalNo"
        accessor.SetAttribute("placeholder", "Approval Number")
        accessor.SetAttribute("style", "width: 96%;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 100
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtApprovalDt() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtApprovalDt = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtApprovalDt"
        ctrl.Name = "txtApprovalDt"
        accessor.SetAttribute("placeholder", "Approval Date")
        accessor.SetAttribute("style", "width: 39.5%; ")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 100
        accessor.SetAttribute("class", "NewText blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtDate() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtDate = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtDate"
        ctrl.Name = "txtDate"
        accessor.SetAttribute("placeholder", "Discharge Date")
        accessor.SetAttribute("style", "width: 96%;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 100
        accessor.SetAttribute("class", "NewText Mandatory blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As ListItem
        Dim item As New ListItem()
        item.Value = "0"
        item.Text = "--Select--"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As ListItem
        Dim item As New ListItem()
        item.Value = "R"
        item.Text = "Recovered"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As ListItem
        Dim item As New ListItem()
        item.Value = "E"
        item.Text = "Expired"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control44() As ListItem
        Dim item As New ListItem()
        item.Value = "Q"
        item.Text = "Discharge On Request"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control45() As ListItem
        Dim item As New ListItem()
        item.Value = "U"
        item.Text = "Unchanged"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control46() As ListItem
        Dim item As New ListItem()
        item.Value = "D"
        item.Text = "Diagnosis Only"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control47() As ListItem
        Dim item As New ListItem()
        item.Value = "A"
        item.Text = "Absconded"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control48() As ListItem
        Dim item As New ListItem()
        item.Value = "T"
        item.Text = "Autospy"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control49() As ListItem
        Dim item As New ListItem()
        item.Value = "H"
        item.Text = "Transfer to other hospital"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control50() As ListItem
        Dim item As New ListItem()
        item.Value = "O"
        item.Text = "Others"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control40(ByVal items As ListItemCollection)
        items.Add(Me.__BuildControl__control41())
        items.Add(Me.__BuildControl__control42())
        items.Add(Me.__BuildControl__control43())
        items.Add(Me.__BuildControl__control44())
        items.Add(Me.__BuildControl__control45())
        items.Add(Me.__BuildControl__control46())
        items.Add(Me.__BuildControl__control47())
        items.Add(Me.__BuildControl__control48())
        items.Add(Me.__BuildControl__control49())
        items.Add(Me.__BuildControl__control50())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlDdlStatus() As DropDownList
        Dim ctrl As New DropDownList()
        DdlStatus = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "DdlStatus"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 42%; ")
        accessor.SetAttribute("class", "NewText Mandatory blockswitching")
        Me.__BuildControl__control40(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblDeath() As Label
        Dim ctrl As New Label()
        lblDeath = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblDeath"
        ctrl.Text = "Death Date"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "visibility: hidden;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtDeathDate() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtDeathDate = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("readonly", "readonly")
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtDeathDate"
        ctrl.Name = "txtDeathDate"
        accessor.SetAttribute("placeholder", "Death Date")
        accessor.SetAttribute("style", "width: 29%; visibility: hidden;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 100
        accessor.SetAttribute("class", "NewText Mandatory blockswitching")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPatientDetails() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        PatientDetails = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "PatientDetails"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("class", "LGBorder ptVisit")
        accessor.SetAttribute("style", "width: 99%;height:100%; overflow: inherit; color: Black; padding: 6px; /* height: 490px; */" & vbCrLf & "  " & vbCrLf & "    margin-left: 10px; box-sizing: border-box; /* background-color: yellowgreen;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(20681, 693, True))
        parser.AddParsedSubObject(Me.__BuildControltxtSalutation())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                "))
        parser.AddParsedSubObject(Me.__BuildControlhfsacode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                            </td>" & vbCrLf & "                                                            <td>" & vbCrLf & "                                                                "))
        parser.AddParsedSubObject(Me.__BuildControltxtPatientName())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(21374, 619, True))
        parser.AddParsedSubObject(Me.__BuildControltxtAddress1())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(21993, 370, True))
        parser.AddParsedSubObject(Me.__BuildControltxtAddress2())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(22363, 370, True))
        parser.AddParsedSubObject(Me.__BuildControltxtAddress3())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(22733, 370, True))
        parser.AddParsedSubObject(Me.__BuildControltxtAddress4())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(23103, 395, True))
        parser.AddParsedSubObject(Me.__BuildControltxtCity())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControlhidCity())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(23498, 402, True))
        parser.AddParsedSubObject(Me.__BuildControltxtNationality())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControlhidNationality())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(23900, 401, True))
        parser.AddParsedSubObject(Me.__BuildControltxtOccupation())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControlhidOccupation())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(24301, 745, True))
        parser.AddParsedSubObject(Me.__BuildControltxtPincode())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(25046, 392, True))
        parser.AddParsedSubObject(Me.__BuildControltxtPhone())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(25438, 578, True))
        parser.AddParsedSubObject(Me.__BuildControltxtCategory())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControlhfRoomCategory())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(26016, 376, True))
        parser.AddParsedSubObject(Me.__BuildControltxtBed())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControlhfbdcode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    " & vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControltxtBed2())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControlhfnscode())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(26392, 379, True))
        parser.AddParsedSubObject(Me.__BuildControltxtDoctor())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControlhfdocode())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(26771, 379, True))
        parser.AddParsedSubObject(Me.__BuildControltxtReason())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControlhfreason())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(27150, 757, True))
        parser.AddParsedSubObject(Me.__BuildControltxtApprovalNo())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(27907, 400, True))
        parser.AddParsedSubObject(Me.__BuildControltxtApprovalDt())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(28307, 961, True))
        parser.AddParsedSubObject(Me.__BuildControltxtDate())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(29268, 393, True))
        parser.AddParsedSubObject(Me.__BuildControlDdlStatus())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(29661, 456, True))
        parser.AddParsedSubObject(Me.__BuildControllblDeath())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                </td>" & vbCrLf & "                                                <td>" & vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.__BuildControltxtDeathDate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                </td>" & vbCrLf & "                                            </tr>" & vbCrLf & "                                        </table>" & vbCrLf & "                                    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlptVisit() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        ptVisit = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "ptVisit"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("class", "LGBorder ptVisit")
        accessor.SetAttribute("style", "width: 99%; overflow: auto;height: 459px; color: Black; padding: 6px;   margin-left: 10px; box-sizing:border-box; ")
        ctrl.Visible = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtDelete() As Button
        Dim ctrl As New Button()
        btDelete = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btDelete"
        ctrl.CssClass = "NewButton nd"
        ctrl.AccessKey = "L"
        ctrl.Text = " Delete [Alt+L] "
        ctrl.ToolTip = " Click to delete"
        ctrl.Enabled = False
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 100px; height: 30px;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtSearch() As Button
        Dim ctrl As New Button()
        btSearch = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btSearch"
        ctrl.CssClass = "NewButton nd"
        ctrl.AccessKey = "R"
        ctrl.Text = " Search [Alt+R] "
        ctrl.ToolTip = "Click to search Patient"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 100px; height: 30px;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtSave() As HtmlInputSubmit
        Dim ctrl As New HtmlInputSubmit()
        btSave = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btSave"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "submit")
        accessor.SetAttribute("accesskey", "S")
        accessor.SetAttribute("title", "Click to save")
        ctrl.Value = "Save [Alt+S]"
        accessor.SetAttribute("class", "NewButton nd")
        accessor.SetAttribute("style", "width: 100px; height: 30px;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnClose() As HtmlInputSubmit
        Dim ctrl As New HtmlInputSubmit()
        btnClose = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btnClose"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "submit")
        accessor.SetAttribute("accesskey", "O")
        accessor.SetAttribute("title", "Click to close")
        accessor.SetAttribute("class", "NewButton nd")
        ctrl.Value = "Close [Alt+O]"
        accessor.SetAttribute("style", "width: 100px; height: 30px; ")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnPatientCheck() As Button
        Dim ctrl As New Button()
        btnPatientCheck = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnPatientCheck"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "visibility: hidden;display:none;")
        ctrl.Text = "Button"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnadvsav() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btnadvsav = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btnadvsav"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "button")
        ctrl.Value = "button"
        accessor.SetAttribute("style", "display: none;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtPatientSearch() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btPatientSearch = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btPatientSearch"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "button")
        ctrl.Value = "button"
        accessor.SetAttribute("style", "display: none;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtneditPatient() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btneditPatient = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btneditPatient"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "button")
        ctrl.Value = "button"
        accessor.SetAttribute("style", "display: none;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtCancel() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btCancel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btCancel"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "button")
        ctrl.Value = "button"
        accessor.SetAttribute("style", "display: none;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtdelpt() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btdelpt = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btdelpt"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "button")
        ctrl.Value = "button"
        accessor.SetAttribute("style", "display: none;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtDeletePatient() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btDeletePatient = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btDeletePatient"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "button")
        ctrl.Value = "button"
        accessor.SetAttribute("style", "display: none;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlHdIpno() As HiddenField
        Dim ctrl As New HiddenField()
        HdIpno = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "HdIpno"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlHdSlno() As HiddenField
        Dim ctrl As New HiddenField()
        HdSlno = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "HdSlno"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfbilledstatus() As HiddenField
        Dim ctrl As New HiddenField()
        hfbilledstatus = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfbilledstatus"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlHdDischargedate() As HiddenField
        Dim ctrl As New HiddenField()
        HdDischargedate = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "HdDischargedate"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfdrslno() As HiddenField
        Dim ctrl As New HiddenField()
        hfdrslno = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfdrslno"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfbmcslno() As HiddenField
        Dim ctrl As New HiddenField()
        hfbmcslno = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfbmcslno"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfcanslno() As HiddenField
        Dim ctrl As New HiddenField()
        hfcanslno = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfcanslno"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfcantext() As HiddenField
        Dim ctrl As New HiddenField()
        hfcantext = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfcantext"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfpatientsearch() As HiddenField
        Dim ctrl As New HiddenField()
        hfpatientsearch = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfpatientsearch"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfeditpatient() As HiddenField
        Dim ctrl As New HiddenField()
        hfeditpatient = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfeditpatient"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnreason() As HiddenField
        Dim ctrl As New HiddenField()
        hdnreason = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hdnreason"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfisdeathentry() As HiddenField
        Dim ctrl As New HiddenField()
        hfisdeathentry = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfisdeathentry"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfdmcslno() As HiddenField
        Dim ctrl As New HiddenField()
        hfdmcslno = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfdmcslno"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfCancelStatus() As HiddenField
        Dim ctrl As New HiddenField()
        hfCancelStatus = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfCancelStatus"
        ctrl.Value = "N"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfPendingStatus() As HiddenField
        Dim ctrl As New HiddenField()
        hfPendingStatus = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hfPendingStatus"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfgracedays() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hfgracedays = ctrl
        ctrl.TemplateControl = Me
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "hidden")
        ctrl.Value = ""
        ctrl.ID = "hfgracedays"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPatientSearch() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        txtPatientSearch = ctrl
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("type", "text")
        ctrl.ID = "txtPatientSearch"
        ctrl.Name = "txtPatientSearch"
        accessor.SetAttribute("placeholder", "Patient ID")
        accessor.SetAttribute("style", "width: 80%; text-align: left;")
        accessor.SetAttribute("autocomplete", "off")
        ctrl.MaxLength = 10
        accessor.SetAttribute("class", "NewText Mandatory")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPatientSearch() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        PatientSearch = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "PatientSearch"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("style", "display: none; width: 80px; height: 80px;padding: 10px !important;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                      " & vbCrLf & "                        <label for=""Patient"">" & vbCrLf & "                        Patient ID &nbsp;&nbsp;&nbsp;&nbsp;</label>" & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControltxtPatientSearch())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                      " & vbCrLf & "                    " & vbCrLf & "                    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtPatientReason() As TextBox
        Dim ctrl As New TextBox()
        txtPatientReason = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtPatientReason"
        ctrl.CssClass = "Mandatory"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("Style", "width: 85%;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(30117, 592, True))
        parser.AddParsedSubObject(Me.__BuildControltxtPatientNo())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(30709, 314, True))
        parser.AddParsedSubObject(Me.__BuildControltxtAdmissionDate())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(31023, 573, True))
        parser.AddParsedSubObject(Me.__BuildControlPanel1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                                <td style=""width: 60%;vertical-align: top; height: 450px; /*padding-right: 10px; margin-left: 2%; vertical-align: top; margin-left: 0%;*/"">" & vbCrLf & "                                    "))
        parser.AddParsedSubObject(Me.__BuildControlPatientDetails())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
        parser.AddParsedSubObject(Me.__BuildControlptVisit())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(31596, 925, True))
        parser.AddParsedSubObject(Me.__BuildControlbtDelete())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        parser.AddParsedSubObject(Me.__BuildControlbtSearch())
        parser.AddParsedSubObject(New LiteralControl("                                             " & vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlbtSave())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                             "))
        parser.AddParsedSubObject(Me.__BuildControlbtnClose())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlbtnPatientCheck())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlbtnadvsav())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlbtPatientSearch())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlbtneditPatient())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlbtCancel())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlbtdelpt())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlbtDeletePatient())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlHdIpno())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlHdSlno())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfbilledstatus())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlHdDischargedate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfdrslno())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfbmcslno())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfcanslno())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfcantext())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfpatientsearch())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfeditpatient())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhdnreason())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfisdeathentry())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfdmcslno())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfCancelStatus())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfPendingStatus())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        parser.AddParsedSubObject(Me.__BuildControlhfgracedays())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    "))
        parser.AddParsedSubObject(Me.__BuildControlPatientSearch())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(32521, 404, True))
        parser.AddParsedSubObject(Me.__BuildControltxtPatientReason())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </div>" & vbCrLf & "                "))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control52() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "btdelpt"
        trigger.EventName = "ServerClick"
        Return trigger
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "btneditPatient"
        trigger.EventName = "ServerClick"
        Return trigger
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control54() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "btSearch"
        trigger.EventName = "Click"
        Return trigger
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "btPatientSearch"
        trigger.EventName = "ServerClick"
        Return trigger
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control56() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "btCancel"
        trigger.EventName = "ServerClick"
        Return trigger
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control51(ByVal triggers As UpdatePanelTriggerCollection)
        triggers.Add(Me.__BuildControl__control52())
        triggers.Add(Me.__BuildControl__control53())
        triggers.Add(Me.__BuildControl__control54())
        triggers.Add(Me.__BuildControl__control55())
        triggers.Add(Me.__BuildControl__control56())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlUPDpanel() As UpdatePanel
        Dim ctrl As New UpdatePanel()
        UPDpanel = ctrl
        ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control11))
        ctrl.ID = "UPDpanel"
        Dim accessor As IAttributeAccessor = TryCast(CObj(ctrl), IAttributeAccessor)
        If accessor IsNot Nothing Then accessor.SetAttribute("style", "width : 100%; height: 100%; box-sizing: border-box;")
        Me.__BuildControl__control51(ctrl.Triggers)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlForm1() As HtmlForm
        Dim ctrl As New HtmlForm()
        Form1 = ctrl
        ctrl.ID = "Form1"
        Dim accessor As IAttributeAccessor = ctrl
        accessor.SetAttribute("style", "height: 100%;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(Me.__BuildControlScriptManager1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "           "))
        parser.AddParsedSubObject(Me.__BuildControlhidCdate())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(32925, 370, True))
        parser.AddParsedSubObject(Me.__BuildControlUPDpanel())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(33295, 476, True))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal page As ip_dischargeentry_aspx)
        Me.InitializeCulture()
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        parser.AddParsedSubObject(Me.__BuildControl__control2())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(33771, 458, True))
        parser.AddParsedSubObject(Me.__BuildControldivPatientTitle())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(Me.__BuildControlForm1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 357826292
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
