' Builds the control tree and markup for a patient messaging page: a head with title, two
' stylesheets and an icon, then a form holding a script manager, hidden fields, patient detail
' labels and an update panel for entering messages. Static markup comes from a shared string
' resource that the page writes out in slices, and the server controls are placed between those
' slices. The constructor loads the resource and file dependencies once into shared fields,
' FrameworkInitialize points the page at that resource, and only then is the tree built. The head
' is drawn by a custom render delegate that puts the request's Pt_No value and the session's
' HoCode value into the client script.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class common_patientmessages_aspx
    Inherits Global.Common_PatientMessages

    ''' <summary>
    ''' Set once the first instance has loaded the shared resource and dependency list; later
    ''' instances skip that work and reuse both shared values.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's string resource, which every WriteUTF8ResourceString and
    ''' CreateResourceBasedLiteralControl call reads by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' The app-relative path is set before anything else, because the dependency list and
        ' relative URL resolution both work from the page's own location.
        Me.AppRelativeVirtualPath = "~/Common/PatientMessages.aspx"
        If Not __initialized Then
            ' Only the first instance reaches this block; every later page object reuses the
            ' shared resource and dependency list it stores.
            __stringResource = Me.ReadStringResource()
            ' New String(1) gives two slots, indexes 0 and 1, one for the markup file and one for
            ' its code file.
            Dim dependencies As String() = New String(1) {}
            dependencies(0) = "~/Common/PatientMessages.aspx"
            dependencies(1) = "~/Common/PatientMessages.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds, so this sets a very large request time limit on
        ' each construction, not only the first.
        Server.ScriptTimeout = 30000000
    End Sub

#Region "Form Load, Render, Init Events"
    ''' <summary>
    ''' Returning False turns off name-based wiring of page events, so a handler such as Page_Load
    ''' runs only if it is hooked up explicitly.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        Dim parser As IParserAccessor = ctrl
        ' The title text is added as a literal child, so the title element renders exactly this
        ' fixed string.
        parser.AddParsedSubObject(New LiteralControl("Common Message"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlLink
        Dim ctrl As New HtmlLink()
        ' The href is relative to the page's folder, so from ~/Common/ it points to the css folder
        ' one level up.
        ctrl.Href = "../css/EMRStyle.css"
        CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlLink
        Dim ctrl As New HtmlLink()
        ctrl.Href = "../css/EMRPatientRecord.css"
        CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As HtmlLink
        Dim ctrl As New HtmlLink()
        ' Unlike the two stylesheet links, this one sets rel before href; the order changes
        ' nothing, because both are attributes on the same element.
        CType(ctrl, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
        ctrl.Href = "../img/favicon.ico"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlHead
        ' The head gets the fixed ID "head"; its four children are added in a set order that the
        ' render delegate relies on.
        Dim ctrl As New HtmlHead("head")
        Dim title As HtmlTitle = __BuildControl__control3()
        Dim styleLink As HtmlLink
        Dim recordLink As HtmlLink
        Dim iconLink As HtmlLink
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(title)
        styleLink = __BuildControl__control4()
        parser.AddParsedSubObject(styleLink)
        recordLink = __BuildControl__control5()
        parser.AddParsedSubObject(recordLink)
        iconLink = __BuildControl__control6()
        parser.AddParsedSubObject(iconLink)
        ' A render delegate replaces normal child rendering, so the head's output is exactly what
        ' __Render__control2 writes, in that order.
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control2))
        Return ctrl
    End Function

    ''' <summary>
    ''' Draws the head by indexing its children by position, which means adding, removing or
    ''' reordering a child in __BuildControl__control2 shifts every index here. Controls 0 to 3 are
    ''' the title, the two stylesheets and the icon.
    ''' </summary>
    Private Sub __Render__control2(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        parameterContainer.Controls(0).RenderControl(__w)
        parameterContainer.Controls(1).RenderControl(__w)
        parameterContainer.Controls(2).RenderControl(__w)
        ' The resource slices follow each other with no gaps: 0+365=365, 365+763=1128,
        ' 1128+1106=2234 and 2234+1492=3726, the start of the last slice. Changing one length
        ' misaligns every later offset.
        Me.WriteUTF8ResourceString(__w, 0, 365, True)
        parameterContainer.Controls(3).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 365, 763, True)
        ' The Pt_No value from the request is JavaScript-string-encoded before it goes into the
        ' script text; the same encoding is used at each of its three insertion points.
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Request("Pt_No")))
        Me.WriteUTF8ResourceString(__w, 1128, 1106, True)
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Request("Pt_No")))
        Me.WriteUTF8ResourceString(__w, 2234, 1492, True)
        __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Request("Pt_No")))
        ' This literal closes the string opened before it, reads the hidden message count field by
        ' its id, and opens a new quoted string for MhCode.
        __w.Write("';" & vbCrLf & "            paramData.MsgCount = $('#hidMsgCount').val();" & vbCrLf & "            paramData.MhCode = '")
        ' The session's HoCode value is written as-is into that quoted string, and the resource
        ' slice after it goes on with the script.
        __w.Write(Session("HoCode"))
        ' The last slice runs from 3726 for 4850 characters and ends at 8576, the offset where the
        ' resource-based literal in the message template begins.
        Me.WriteUTF8ResourceString(__w, 3726, 4850, True)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlScriptManager1() As ScriptManager
        ' The form adds this script manager before the update panel, and an UpdatePanel needs a
        ' ScriptManager on the page to do partial rendering.
        Dim ctrl As New ScriptManager()
        ' The control is stored in the page field before its ID is set, so the field refers to the
        ' same instance that goes into the form.
        ScriptManager1 = ctrl
        ctrl.ID = "ScriptManager1"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidMsgCount() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        ' The hidden field's id is what the head script reads with $('#hidMsgCount') to fill
        ' paramData.MsgCount.
        hidMsgCount = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidMsgCount"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnRefresh() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btnRefresh = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ' The refresh button is hidden by an inline style but stays in the page, so client code
        ' can still find it by its id.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
        ctrl.ID = "btnRefresh"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlspTitle() As HtmlGenericControl
        ' A plain span with an ID, so server code can set its content through the spTitle field.
        Dim ctrl As New HtmlGenericControl("span")
        spTitle = ctrl
        ctrl.ID = "spTitle"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblPatientID() As HtmlGenericControl
        ' The five patient detail labels share one pattern: a label element with an ID and a page
        ' field, and no text of its own at build time.
        Dim ctrl As New HtmlGenericControl("label")
        lblPatientID = ctrl
        ctrl.ID = "lblPatientID"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblName() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        lblName = ctrl
        ctrl.ID = "lblName"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblAgeGender() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        lblAgeGender = ctrl
        ctrl.ID = "lblAgeGender"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblContacts() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        lblContacts = ctrl
        ctrl.ID = "lblContacts"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblAddress() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("label")
        lblAddress = ctrl
        ctrl.ID = "lblAddress"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnMerged() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnMerged = ctrl
        ' Controls built for the update panel's template get TemplateControl set to the page; this
        ' links them to the page even though they are created inside the panel's template
        ' container.
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnMerged"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnBlk() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnBlk = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnBlk"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnBlkMsg() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnBlkMsg = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnBlkMsg"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtMsg() As HtmlTextArea
        Dim ctrl As New HtmlTextArea()
        txtMsg = ctrl
        ctrl.TemplateControl = Me
        ctrl.Name = "txtMsg"
        ' maxlength is only an HTML attribute here, so it limits typing in the browser to 1950
        ' characters but does not check posted input on the server.
        CType(ctrl, IAttributeAccessor).SetAttribute("maxlength", "1950")
        ' The style string keeps a line break and indent from the markup; browsers treat that
        ' whitespace in a style value as an ordinary space.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 87%; height: 45px;" & vbCrLf & "                            margin: 10px; font-size: 1.5em; color: rgb(42, 35, 35);")
        ctrl.ID = "txtMsg"
        CType(ctrl, IAttributeAccessor).SetAttribute("placeholder", "Enter message here")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkalert() As HtmlInputCheckBox
        Dim ctrl As New HtmlInputCheckBox()
        chkalert = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "checkbox")
        ctrl.ID = "chkalert"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "vertical-align:middle;")
        ' The class names unblock, blockAlert and block mark these checkboxes, labels and images
        ' as groups that script or CSS can select together.
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "unblock")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimgAlert() As Image
        Dim ctrl As New Image()
        imgAlert = ctrl
        ctrl.TemplateControl = Me
        ' ApplyStyleSheetSkin applies any stylesheet theme skin for Image before the properties
        ' below are set, so values set in code take precedence.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "imgAlert"
        ' The ~/ prefix is resolved against the application root when the image renders, unlike
        ' the ../ paths used in the head.
        ctrl.ImageUrl = "~/img/alertMsg.png"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "vertical-align:middle;")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "unblock")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkRmvAlert() As HtmlInputCheckBox
        Dim ctrl As New HtmlInputCheckBox()
        chkRmvAlert = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "checkbox")
        ctrl.ID = "chkRmvAlert"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "vertical-align:middle;")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "blockAlert")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkblock() As HtmlInputCheckBox
        Dim ctrl As New HtmlInputCheckBox()
        chkblock = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "checkbox")
        ctrl.ID = "chkblock"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "vertical-align:middle;")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "unblock")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlimgBlock() As Image
        Dim ctrl As New Image()
        imgBlock = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "imgBlock"
        ctrl.ImageUrl = "~/img/Block.png"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "vertical-align:middle;")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "unblock")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkRemove() As HtmlInputCheckBox
        Dim ctrl As New HtmlInputCheckBox()
        chkRemove = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "checkbox")
        ctrl.ID = "chkRemove"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "vertical-align:middle;")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "block")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As ListItem
        ' Priority values are single letters, L for Low and H for High; the posted value is the
        ' letter, not the display text.
        Dim item As New ListItem()
        item.Value = "L"
        item.Text = "Low"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As ListItem
        Dim item As New ListItem()
        item.Value = "H"
        item.Text = "High"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As ListItemCollection)
        Dim lowItem As ListItem = __BuildControl__control9()
        __ctrl.Add(lowItem)
        Dim highItem As ListItem = __BuildControl__control10()
        __ctrl.Add(highItem)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlcmbPriority() As DropDownList
        Dim ctrl As New DropDownList()
        cmbPriority = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cmbPriority"
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 100px; font-size: 10px")
        ' Items are added after the ID and style are set; nothing here selects an item.
        __BuildControl__control8(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        btnSave = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "btnSave"
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.Value = "Save [Alt+S]"
        CType(ctrl, IAttributeAccessor).SetAttribute("accesskey", "S")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100px; margin-top: 6px;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control7(ByVal __ctrl As Control)
        Dim mergedField As HtmlInputHidden
        Dim removeBox As HtmlInputCheckBox
        Dim priorityList As DropDownList
        Dim saveButton As HtmlInputButton
        Dim blockField As HtmlInputHidden
        Dim blockMsgField As HtmlInputHidden
        Dim msgArea As HtmlTextArea
        Dim alertBox As HtmlInputCheckBox
        Dim alertImage As Image
        Dim removeAlertBox As HtmlInputCheckBox
        Dim blockBox As HtmlInputCheckBox
        Dim blockImage As Image
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        mergedField = __BuildControlhdnMerged()
        parser.AddParsedSubObject(mergedField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        blockField = __BuildControlhdnBlk()
        parser.AddParsedSubObject(blockField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        blockMsgField = __BuildControlhdnBlkMsg()
        parser.AddParsedSubObject(blockMsgField)
        ' This literal opens the MsgEntryDiv and the left column that hold the text area; the next
        ' literals close that column and open the options column.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div id=""MsgEntryDiv"" class=""LGBorder"" style=""width:100%;box-sizing:border-box;"">" & vbCrLf & vbCrLf & "                    <div style=""width: 60%; float: left; min-height: 50px;"">" & vbCrLf & "                        "))
        msgArea = __BuildControltxtMsg()
        parser.AddParsedSubObject(msgArea)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                                       " & vbCrLf & "                     <div style=""width: 20%; float: left;margin-top: .5%;margin-right:15px;"">" & vbCrLf & "                      "))
        alertBox = __BuildControlchkalert()
        parser.AddParsedSubObject(alertBox)
        parser.AddParsedSubObject(New LiteralControl("<label for=""chkalert"" style=""font-weight:bold;margin-left: 1%;"" class=""unblock"">Show Message as Alert</label>" & vbCrLf & "                      "))
        alertImage = __BuildControlimgAlert()
        parser.AddParsedSubObject(alertImage)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                      "))
        removeAlertBox = __BuildControlchkRmvAlert()
        parser.AddParsedSubObject(removeAlertBox)
        parser.AddParsedSubObject(New LiteralControl("<label for=""chkRmvAlert"" style=""font-weight:bold;margin-left: 1%;"" class=""blockAlert"">Remove Alert Message</label>" & vbCrLf & "                        <br />" & vbCrLf & "                        <br />" & vbCrLf & "                      "))
        blockBox = __BuildControlchkblock()
        parser.AddParsedSubObject(blockBox)
        parser.AddParsedSubObject(New LiteralControl("<label for=""chkblock"" style=""font-weight:bold;margin-left: 1%;"" class=""unblock"">Block Transactions</label>" & vbCrLf & "                      "))
        blockImage = __BuildControlimgBlock()
        parser.AddParsedSubObject(blockImage)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                      "))
        removeBox = __BuildControlchkRemove()
        parser.AddParsedSubObject(removeBox)
        ' The resource slice from 8576 for 351 characters sits between the remove checkbox and the
        ' priority list, and it ends at 8927.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8576, 351, True))
        priorityList = __BuildControlcmbPriority()
        parser.AddParsedSubObject(priorityList)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        <br />" & vbCrLf & "                        " & vbCrLf & "                            "))
        saveButton = __BuildControlbtnSave()
        parser.AddParsedSubObject(saveButton)
        ' This closing literal ends both the options column and MsgEntryDiv opened earlier in the
        ' template.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            "))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlupdMsg() As UpdatePanel
        Dim ctrl As New UpdatePanel()
        updMsg = ctrl
        ' The template builder calls __BuildControl__control7 when the panel creates its content,
        ' so these child controls are not built here.
        ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control7))
        ctrl.ID = "updMsg"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblWarningMessage() As Label
        Dim ctrl As New Label()
        lblWarningMessage = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblWarningMessage"
        ' The warning label is red by default; code that sets its text does not need to set the
        ' colour.
        ctrl.ForeColor = System.Drawing.Color.Red
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlfrmPrintPreview() As HtmlForm
        ' The form holds every interactive control, so all postbacks from this page come through
        ' it.
        Dim ctrl As New HtmlForm()
        frmPrintPreview = ctrl
        ctrl.ID = "frmPrintPreview"
        Dim scriptManagerCtrl As ScriptManager
        Dim msgPanel As UpdatePanel
        Dim warningLabel As Label
        Dim msgCountField As HtmlInputHidden
        Dim refreshButton As HtmlInputButton
        Dim titleSpan As HtmlGenericControl
        Dim patientIdLabel As HtmlGenericControl
        Dim nameLabel As HtmlGenericControl
        Dim ageGenderLabel As HtmlGenericControl
        Dim contactsLabel As HtmlGenericControl
        Dim addressLabel As HtmlGenericControl
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        ' The script manager comes first among the form's server controls, ahead of the update
        ' panel that needs it.
        scriptManagerCtrl = __BuildControlScriptManager1()
        parser.AddParsedSubObject(scriptManagerCtrl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        msgCountField = __BuildControlhidMsgCount()
        parser.AddParsedSubObject(msgCountField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        refreshButton = __BuildControlbtnRefresh()
        parser.AddParsedSubObject(refreshButton)
        ' The resource slice from 8927 for 467 characters comes before the title span and ends at
        ' 9394, where the next slice starts.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8927, 467, True))
        titleSpan = __BuildControlspTitle()
        parser.AddParsedSubObject(titleSpan)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div id=""PatientInfo"">" & vbCrLf & "                "))
        patientIdLabel = __BuildControllblPatientID()
        parser.AddParsedSubObject(patientIdLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        nameLabel = __BuildControllblName()
        parser.AddParsedSubObject(nameLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        ageGenderLabel = __BuildControllblAgeGender()
        parser.AddParsedSubObject(ageGenderLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        contactsLabel = __BuildControllblContacts()
        parser.AddParsedSubObject(contactsLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        addressLabel = __BuildControllblAddress()
        parser.AddParsedSubObject(addressLabel)
        ' The slice from 9394 for 385 characters lies between the address label and the update
        ' panel, so the patient block closes before the message entry panel.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(9394, 385, True))
        msgPanel = __BuildControlupdMsg()
        parser.AddParsedSubObject(msgPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <!--End of Message Entry Div -->" & vbCrLf & "        "))
        warningLabel = __BuildControllblWarningMessage()
        parser.AddParsedSubObject(warningLabel)
        ' This literal closes a div opened in an earlier resource slice, so the slices and these
        ' literals must stay in step.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "           </div>" & vbCrLf & "        "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As common_patientmessages_aspx)
        ' Culture is set before any control is built, so controls that format text during the
        ' build see the request's culture.
        InitializeCulture()
        Dim head As HtmlHead
        Dim form As HtmlForm
        Dim parser As IParserAccessor = __ctrl
        ' The doctype and opening html tag are plain literals; the page has no html server control
        ' of its own.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        head = __BuildControl__control2()
        parser.AddParsedSubObject(head)
        ' The empty lines here are literal whitespace copied into the output.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "  " & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "        "))
        form = __BuildControlfrmPrintPreview()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "  " & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The string resource pointer has to be set before the tree is built, since the literals
        ' and the head render delegate both read slices from it.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' The dependency list comes from the shared field filled in the constructor, so every
        ' instance reports the same two files.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed number that the page framework reads to identify this page type, for example
        ' when checking view state from a postback.
        Return -313083386
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Request handling is passed unchanged to the base page, which runs the usual page life
        ' cycle.
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
