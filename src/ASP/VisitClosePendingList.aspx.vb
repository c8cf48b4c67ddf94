' Builds the full control tree and render routine for a page that lists visits pending closure and
' lets each row be marked for closing. Construction starts in FrameworkInitialize, which calls
' __BuildControlTree. That creates form1, which holds the ScriptManager, the UpdateProgress and
' UpdatePanel1. The panel's content template (__BuildControl__control3) adds the filter inputs,
' the Show button, the rptvisit repeater, the empty-data div, hidden fields and the save buttons.
' Each repeater row is built from the item template, and its DataBinding handlers fill labels and
' hidden fields from the current data item. Rendering goes through __Render__control1, which joins
' slices of one shared string resource, loaded once into Shared fields, with the session value and
' the form.
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' The base type OP_VisitClosePendingList owns the fields this class assigns, such as txtPtNo,
    ''' rptvisit and btSave. The IRequiresSessionState marker gives the page read/write access to
    ''' session state, which the render routine needs for Session("HoCode").
    ''' </summary>
    Public Class op_visitclosependinglist_aspx
        Inherits Global.OP_VisitClosePendingList
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared across every instance of the page type, so the resource and dependency setup in
        ''' the constructor runs only while this is False.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource, read once. FrameworkInitialize points the page at it,
        ''' so every offset/length pair passed to CreateResourceBasedLiteralControl and
        ''' WriteUTF8ResourceString is measured within this one resource.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped dependencies on the markup and code files, built once and attached to each
        ''' instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Assigned on every instance, unlike the Shared values below, which are only filled
            ' when __initialized is still False.
            Me.AppRelativeVirtualPath = "~/OP/VisitClosePendingList.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(1) declares an upper bound of 1, giving exactly two slots for the two
                ' dependency paths.
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/OP/VisitClosePendingList.aspx"
                dependencies(1) = "~/OP/VisitClosePendingList.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is set only after both Shared values are filled, so later constructors
                ' find them populated.
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False means the page does not bind Page_* methods by naming convention. Any
        ''' page-level event handler therefore has to be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptManager1() As ScriptManager
            ' The ScriptManager must exist before UpdatePanel1 and divLoadMessage work, and form1
            ' adds it ahead of both.
            Dim ctrl As ScriptManager = New ScriptManager()
            Me.ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' This markup only appears while an asynchronous postback is running, because it is
            ' the UpdateProgress's ProgressTemplate.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div class=""divLoadStatus"">" & vbCrLf & "                    Processing.. Please Wait..." & vbCrLf & "                </div>" & vbCrLf & "            "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldivLoadMessage() As UpdateProgress
            Dim ctrl As UpdateProgress = New UpdateProgress()
            Me.divLoadMessage = ctrl
            ' The template is a delegate wrapper: __BuildControl__control2 runs only when the
            ' UpdateProgress instantiates its template, not here.
            ctrl.ProgressTemplate = New CompiledTemplateBuilder(AddressOf __BuildControl__control2)
            ctrl.ID = "divLoadMessage"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhidOpnKey() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hidOpnKey = ctrl
            ctrl.TemplateControl = Me
            ' The type attribute is set explicitly so the rendered input carries type="hidden".
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidOpnKey"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhidMode() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hidMode = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidMode"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtPtNo() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtPtNo = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtPtNo"
            ' Setting autofocus to an empty string renders it as a present, valueless attribute,
            ' so the browser focuses this box on load.
            CType(ctrl, IAttributeAccessor).SetAttribute("autofocus", "")
            CType(ctrl, IAttributeAccessor).SetAttribute("value", "")
            ' MaxLength 10 renders a maxlength attribute, which caps typed patient numbers at 10
            ' characters in the browser.
            ctrl.MaxLength = 10
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 54%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtFrom() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtFrom = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtFrom"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 40%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtTo() As TextBox
            Dim ctrl As TextBox = New TextBox()
            Me.txtTo = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtTo"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 55%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldrpdwn_user() As HtmlInputText
            ' This is a plain text input, not a select, despite the drpdwn prefix. The hidUserCode
            ' hidden field is built right after it in the same table cell.
            Dim ctrl As HtmlInputText = New HtmlInputText()
            Me.drpdwn_user = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "drpdwn_user"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ' The autocomplete="off" attribute stops the browser from offering its own remembered
            ' values for this field.
            CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 50%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhidUserCode() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            Me.hidUserCode = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hidUserCode"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlBtnShow() As Button
            Dim ctrl As Button = New Button()
            Me.BtnShow = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "BtnShow"
            ctrl.CssClass = "NewButton"
            ' AccessKey "H" matches the "[Alt+H]" shown in Text, so any change to one should be
            ' made to the other.
            ctrl.AccessKey = "H"
            ctrl.Text = " Show [Alt+H]"
            ctrl.ToolTip = "Show Visit Closing List"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "text-align: left;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The header template is the first slice of the resource: offset 0, length 2387. The
            ' first item-template slice starts at 2387, right where this one ends.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2387, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As DataBoundLiteralControl
            ' The arguments (2, 1) mean two static strings and one data-bound string. They render
            ' in the order static 0, bound 0, static 1, so the row number falls inside the first
            ' td.
            Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(2, 1)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbCrLf & vbCrLf & "                                                                            <body>" & vbCrLf & vbCrLf & "                                                                                <tr>" & vbCrLf & "                                                                                    <td style=""width: 5%;"">" & vbCrLf & "                                                                                        ")
            ctrl.SetStaticString(1, vbCrLf & "                                                                                    </td>" & vbCrLf & "                                                                                    <td style=""width: 10%;"">" & vbCrLf & "                                                                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control6
            Return ctrl
        End Function

        Public Sub __DataBind__control6(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' BindingContainer is the RepeaterItem because this literal lives inside the
            ' repeater's item template, and ItemIndex is only available through it.
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' ItemIndex is zero-based, so adding 1 gives a one-based serial number. The fifth row
            ' has ItemIndex 4 and shows "5".
            target.SetDataBoundString(0, Convert.ToString(item.ItemIndex + 1, CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ' Every row gets a label with the same ID. Each RepeaterItem is its own naming
            ' container, so the rendered client IDs still differ per row.
            ctrl.ID = "lblvisitdate"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control7
            Return ctrl
        End Function

        Public Sub __DataBinding__control7(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' CDate requires visitdate to hold a date-convertible value. Unlike the close-prep
            ' date handler, this one makes no DBNull check.
            target.Text = Convert.ToString(New GenFunction().GetDateString(CDate(item.DataItem("visitdate")), "dd/MM/yyyy"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblvisitime"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control8
            Return ctrl
        End Function

        Public Sub __DataBinding__control8(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' The .NET format "hh:mm tt" asks for a 12-hour clock with an AM/PM designator, built
            ' from the visittime column.
            target.Text = Convert.ToString(New GenFunction().GetDateString(CDate(item.DataItem("visittime")), "hh:mm tt"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblptno"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control9
            Return ctrl
        End Function

        Public Sub __DataBinding__control9(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' HtmlEncode makes the patient number render as text even if it holds characters such
            ' as < or &.
            target.Text = HttpUtility.HtmlEncode(Convert.ToString(item.DataItem("PT_NO"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As DataBoundLiteralControl
            ' The arguments (3, 2) interleave three static strings with two bound values: static
            ' 0, then the img src value, then static 1 (' data-ptno='), then the patient number,
            ' then static 2, which closes the tag.
            Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(3, 2)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbCrLf & "                                                                                    </td>" & vbCrLf & "                                                                                    <td class=""PInfoTd"" style=""width: 15%;"">" & vbCrLf & "                                                                                        <img id=""imgPatient"" class=""PLink"" style=""width: 20px;"" src='")
            ctrl.SetStaticString(1, "' data-ptno='")
            ctrl.SetStaticString(2, "' alt="""" />" & vbCrLf & "                                                                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control10
            Return ctrl
        End Function

        Public Sub __DataBind__control10(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' Me.Eval reads from the data item currently being bound on the page. An empty PtPhoto
            ' gives the fallback image. Otherwise Photo and PtPhoto are joined, so "dir/" and
            ' "a.jpg" become "dir/a.jpg". IIf evaluates both branches, so Photo is read on every
            ' row.
            target.SetDataBoundString(0, HttpUtility.HtmlAttributeEncode(Convert.ToString(IIf(Me.Eval("PtPhoto").ToString() = "", "../Img/nophoto.png", Me.Eval("Photo") & Me.Eval("PtPhoto")), CultureInfo.CurrentCulture)))
            ' The value is attribute-encoded because it lands inside the single-quoted data-ptno
            ' attribute opened by static string 1.
            target.SetDataBoundString(1, HttpUtility.HtmlAttributeEncode(Convert.ToString(Me.Eval("PT_NO"), CultureInfo.CurrentCulture)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblPatientName"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control11
            Return ctrl
        End Function

        Public Sub __DataBinding__control11(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            ' Periods are removed from SAC_ALIAS, and then ". " and PTC_PTNAME are appended. An
            ' alias of "Mr." gives "Mr. " before the name. A null alias evaluates to DBNull, whose
            ' ToString is empty, so the text starts with ". ".
            target.Text = HttpUtility.HtmlEncode(Convert.ToString(Me.Eval("SAC_ALIAS").ToString().Replace(".", "") & ". " & Me.Eval("PTC_PTNAME"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbldoctor"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control12
            Return ctrl
        End Function

        Public Sub __DataBinding__control12(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' Doctor name is HTML-encoded like the other free-text columns, so markup characters
            ' in the data show literally.
            target.Text = HttpUtility.HtmlEncode(Convert.ToString(item.DataItem("docname"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label1"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control13
            Return ctrl
        End Function

        Public Sub __DataBinding__control13(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' REASON, REMARKS and prepuser below use the same pattern: read from the row's
            ' DataItem, convert with the current culture, then HTML-encode.
            target.Text = HttpUtility.HtmlEncode(Convert.ToString(item.DataItem("REASON"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label2"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control14
            Return ctrl
        End Function

        Public Sub __DataBinding__control14(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            target.Text = HttpUtility.HtmlEncode(Convert.ToString(item.DataItem("REMARKS"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label3"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control15
            Return ctrl
        End Function

        Public Sub __DataBinding__control15(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            target.Text = HttpUtility.HtmlEncode(Convert.ToString(item.DataItem("prepuser"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As Label
            Dim ctrl As Label = New Label()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label4"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control16
            Return ctrl
        End Function

        Public Sub __DataBinding__control16(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As Label = CType(sender, Label)
            Dim item As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' A DBNull close-prep date yields an empty label rather than reaching CDate. Any other
            ' value is formatted "dd/MM/yyyy" like the visit date.
            target.Text = Convert.ToString(If(IsDBNull(item.DataItem("vsd_closeprepdate")), "", New GenFunction().GetDateString(CDate(item.DataItem("vsd_closeprepdate")), "dd/MM/yyyy")), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            ctrl.TemplateControl = Me
            ' The class "noclass" together with the data-vscslno attribute gives each row's hidden
            ' serial field a selector and a data attribute in the rendered markup.
            ctrl.ID = "vscslno"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "noclass")
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control17
            Return ctrl
        End Function

        Public Sub __DataBinding__control17(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            ' The same VSC_SLNO value is written to both the input's value and its data-vscslno
            ' attribute, so either can be read from the rendered row.
            target.Value = Convert.ToString(Me.Eval("VSC_SLNO"), CultureInfo.CurrentCulture)
            CType(target, IAttributeAccessor).SetAttribute("data-vscslno", Convert.ToString(Me.Eval("VSC_SLNO"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            ctrl.TemplateControl = Me
            ctrl.ID = "docode"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ' The class "docode" and the data-docode attribute mark each row's hidden DO_CODE
            ' field in the rendered markup.
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "docode")
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control18
            Return ctrl
        End Function

        Public Sub __DataBinding__control18(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            target.Value = Convert.ToString(Me.Eval("DO_CODE"), CultureInfo.CurrentCulture)
            ' As with the serial field, DO_CODE is written to both the value and the data-docode
            ' attribute.
            CType(target, IAttributeAccessor).SetAttribute("data-docode", Convert.ToString(Me.Eval("DO_CODE"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As CheckBox
            Dim ctrl As CheckBox = New CheckBox()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ' There is no DataBinding handler, so the checkbox starts unchecked each time the
            ' repeater binds.
            ctrl.ID = "chkclose"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As DropDownList
            Dim ctrl As DropDownList = New DropDownList()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drp_reason"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 100%;")
            ' The list gets no items here and renders disabled. Browsers do not post disabled
            ' select elements, so its value only reaches the server once it is enabled.
            ctrl.Enabled = False
            ctrl.CssClass = "AppSearchText Mandatory"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As TextBox
            Dim ctrl As TextBox = New TextBox()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtremarks"
            ' The remarks box renders disabled but is pre-filled from vsc_authremarks during
            ' binding. Like the reason list, it is not posted while disabled.
            ctrl.Enabled = False
            ctrl.CssClass = "AppSearchText Mandatory"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control21
            Return ctrl
        End Function

        Public Sub __DataBinding__control21(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As TextBox = CType(sender, TextBox)
            target.Text = Convert.ToString(Me.Eval("vsc_authremarks"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As ImageButton
            Dim ctrl As ImageButton = New ImageButton()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ' The ImageButton submits the form when clicked, but no server-side click handler is
            ' attached in this builder.
            ctrl.ImageUrl = "../Img/PendResult.png"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "padding: 1px")
            ctrl.CssClass = "NewButton"
            ctrl.ID = "imgPendingBill"
            ctrl.ToolTip = "Pending Bill"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As Control)
            ' The order of the AddParsedSubObject calls below is the order of the row's output.
            ' The resource slices supply the markup between controls and are contiguous:
            ' 2387+291=2678, 2678+291=2969, 2969+308=3277, and so on up to 5683+347=6030.
            Dim numberLiteral As DataBoundLiteralControl = __BuildControl__control6()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(numberLiteral)
            Dim visitDateLabel As Label = __BuildControl__control7()
            parser.AddParsedSubObject(visitDateLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2387, 291, True))
            Dim visitTimeLabel As Label = __BuildControl__control8()
            parser.AddParsedSubObject(visitTimeLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2678, 291, True))
            Dim ptNoLabel As Label = __BuildControl__control9()
            parser.AddParsedSubObject(ptNoLabel)
            ' No literal separates the patient-number label from this control. Its first static
            ' string closes that td and opens the photo cell itself.
            Dim photoLiteral As DataBoundLiteralControl = __BuildControl__control10()
            parser.AddParsedSubObject(photoLiteral)
            Dim patientNameLabel As Label = __BuildControl__control11()
            parser.AddParsedSubObject(patientNameLabel)
            ' Slice 2969 is 308 long rather than 291, and it ends at 3277, the offset of the next
            ' slice.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2969, 308, True))
            Dim doctorLabel As Label = __BuildControl__control12()
            parser.AddParsedSubObject(doctorLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3277, 291, True))
            Dim reasonLabel As Label = __BuildControl__control13()
            parser.AddParsedSubObject(reasonLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3568, 291, True))
            Dim remarksLabel As Label = __BuildControl__control14()
            parser.AddParsedSubObject(remarksLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3859, 291, True))
            Dim prepUserLabel As Label = __BuildControl__control15()
            parser.AddParsedSubObject(prepUserLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4150, 291, True))
            Dim prepDateLabel As Label = __BuildControl__control16()
            parser.AddParsedSubObject(prepDateLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4441, 309, True))
            Dim slNoHidden As HtmlInputHidden = __BuildControl__control17()
            parser.AddParsedSubObject(slNoHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                                        "))
            Dim doCodeHidden As HtmlInputHidden = __BuildControl__control18()
            parser.AddParsedSubObject(doCodeHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                                        "))
            Dim closeCheckBox As CheckBox = __BuildControl__control19()
            parser.AddParsedSubObject(closeCheckBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4750, 310, True))
            Dim reasonDropDown As DropDownList = __BuildControl__control20()
            parser.AddParsedSubObject(reasonDropDown)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5060, 296, True))
            Dim remarksTextBox As TextBox = __BuildControl__control21()
            parser.AddParsedSubObject(remarksTextBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5356, 327, True))
            Dim pendingBillButton As ImageButton = __BuildControl__control22()
            parser.AddParsedSubObject(pendingBillButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5683, 347, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The footer closes the table that the header slice opens. Header and footer are each
            ' instantiated once per bind, and the item template once per row.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                            </table>" & vbCrLf & "                                                                        "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlrptvisit() As Repeater
            Dim ctrl As Repeater = New Repeater()
            Me.rptvisit = ctrl
            ctrl.TemplateControl = Me
            ' Each template is a delegate wrapper. The builder methods run when the repeater
            ' binds, not when rptvisit is created.
            ctrl.HeaderTemplate = New CompiledTemplateBuilder(AddressOf __BuildControl__control4)
            ctrl.ItemTemplate = New CompiledTemplateBuilder(AddressOf __BuildControl__control5)
            ctrl.FooterTemplate = New CompiledTemplateBuilder(AddressOf __BuildControl__control23)
            ctrl.ID = "rptvisit"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlemty_data() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            Me.emty_data = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "emty_data"
            ' The div's text is fixed at "No data found". It is always built next to the repeater,
            ' and nothing in this builder decides when it shows.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-left: 10px; margin-top: -12px; margin-right: 10px; color: Black; background-color: rgb(240, 240, 240); box-sizing: border-box;")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGBorder")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("No data found"))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdgrowscount() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            ' Stored in a field of the base type, so server code can read or set the value posted
            ' in hdgrowscount.
            Me.hdgrowscount = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdgrowscount"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnChanged() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            ' hdnChanged is likewise kept in a base-type field, so its posted value is reachable
            ' from server code.
            Me.hdnChanged = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnChanged"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtSave() As HtmlButton
            Dim ctrl As HtmlButton = New HtmlButton()
            Me.btSave = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "btSave"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align: right; height: 30px; margin-left: 80%;")
            CType(ctrl, IAttributeAccessor).SetAttribute("title", "Save Refund [Alt+S]")
            Dim parser As IParserAccessor = ctrl
            ' The text is added as a raw literal, so the <u> tag renders and underlines the S.
            parser.AddParsedSubObject(New LiteralControl("<u>S</u>ave [Alt+S]"))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnadvsav() As HtmlInputButton
            Dim ctrl As HtmlInputButton = New HtmlInputButton()
            Me.btnadvsav = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "btnadvsav"
            ' Its style is display:none, so it cannot be clicked by a user. Its ServerClick is
            ' registered as an asynchronous postback trigger of UpdatePanel1 in
            ' __BuildControl__control25.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.Value = "button"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Dim opnKeyHidden As HtmlInputHidden = __BuildControlhidOpnKey()
            parser.AddParsedSubObject(opnKeyHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Dim modeHidden As HtmlInputHidden = __BuildControlhidMode()
            parser.AddParsedSubObject(modeHidden)
            ' The panel's slices run end to end: 6030+1720=7750, 7750+952=8702, 8702+916=9618, and
            ' 9618+365=9983, which is where the render routine's first slice starts.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6030, 1720, True))
            Dim ptNoTextBox As TextBox = __BuildControltxtPtNo()
            parser.AddParsedSubObject(ptNoTextBox)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                                    <td style=""box-sizing: border-box; width: 22%"">Visit Date  From" & vbCrLf & "                                         "))
            Dim fromTextBox As TextBox = __BuildControltxtFrom()
            parser.AddParsedSubObject(fromTextBox)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & vbCrLf & "                                                    <td style=""box-sizing: border-box; width: 14%"">To" & vbCrLf & "                                          "))
            Dim toTextBox As TextBox = __BuildControltxtTo()
            parser.AddParsedSubObject(toTextBox)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & vbCrLf & "                                                    <td style=""box-sizing: border-box; width: 25%"">Select User       " & vbCrLf & "                                                        "))
            Dim userInput As HtmlInputText = __BuildControldrpdwn_user()
            parser.AddParsedSubObject(userInput)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                        "))
            Dim userCodeHidden As HtmlInputHidden = __BuildControlhidUserCode()
            parser.AddParsedSubObject(userCodeHidden)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & "                                                    <td style=""box-sizing: border-box; width: 40%;"">" & vbCrLf & "                                                        "))
            Dim showButton As Button = __BuildControlBtnShow()
            parser.AddParsedSubObject(showButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7750, 952, True))
            Dim visitRepeater As Repeater = __BuildControlrptvisit()
            parser.AddParsedSubObject(visitRepeater)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                    "))
            Dim emptyDataDiv As HtmlGenericControl = __BuildControlemty_data()
            parser.AddParsedSubObject(emptyDataDiv)
            ' hdnAccntCode is plain markup, not a server control, so no server-side field refers
            ' to it.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                    <input type=""hidden"" id=""hdnAccntCode"" value="""" />" & vbCrLf & vbCrLf & "                                                                    "))
            Dim rowsCountHidden As HtmlInputHidden = __BuildControlhdgrowscount()
            parser.AddParsedSubObject(rowsCountHidden)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8702, 916, True))
            Dim changedHidden As HtmlInputHidden = __BuildControlhdnChanged()
            parser.AddParsedSubObject(changedHidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "                    " & vbCrLf & "                    "))
            Dim saveButton As HtmlButton = __BuildControlbtSave()
            parser.AddParsedSubObject(saveButton)
            ' btnClose is also plain markup, so it has no server-side field or event.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <button id=""btnClose"" class=""NewButton"" style=""font-weight: bold; float: right; height: 30px; margin-left: 1%; margin-right: 5%;"">" & vbCrLf & "                        <u>C</u>lose [Alt+O]</button>" & vbCrLf & "                    "))
            Dim advSaveButton As HtmlInputButton = __BuildControlbtnadvsav()
            parser.AddParsedSubObject(advSaveButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(9618, 365, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As AsyncPostBackTrigger
            Dim trigger As AsyncPostBackTrigger = New AsyncPostBackTrigger()
            ' The trigger refers to the button by its ID string, so renaming btnadvsav's ID means
            ' changing this value too.
            trigger.ControlID = "btnadvsav"
            trigger.EventName = "ServerClick"
            Return trigger
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control24(ByVal __ctrl As UpdatePanelTriggerCollection)
            Dim trigger As AsyncPostBackTrigger = __BuildControl__control25()
            __ctrl.Add(trigger)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlUpdatePanel1() As UpdatePanel
            Dim ctrl As UpdatePanel = New UpdatePanel()
            Me.UpdatePanel1 = ctrl
            ' The content template runs when the UpdatePanel instantiates it. Until then none of
            ' the filter, repeater or button fields are assigned.
            ctrl.ContentTemplate = New CompiledTemplateBuilder(AddressOf __BuildControl__control3)
            ctrl.ID = "UpdatePanel1"
            ' The triggers are added directly to the panel's own Triggers collection.
            __BuildControl__control24(ctrl.Triggers)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As HtmlForm = New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Dim scriptManager As ScriptManager = __BuildControlScriptManager1()
            parser.AddParsedSubObject(scriptManager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Dim loadMessage As UpdateProgress = __BuildControldivLoadMessage()
            parser.AddParsedSubObject(loadMessage)
            ' LoadingImage starts hidden and is static markup with no server control behind it.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""LoadingImage"" style=""display: none"">" & vbCrLf & "            <img src=""../Img/PageLoader.gif"" alt=""Loading..."" />" & vbCrLf & "        </div>" & vbCrLf & "        " & vbCrLf & "        "))
            Dim updatePanel As UpdatePanel = __BuildControlUpdatePanel1()
            parser.AddParsedSubObject(updatePanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As op_visitclosependinglist_aspx)
            ' InitializeCulture runs before any control is built. The Convert.ToString calls in
            ' the binding handlers use CultureInfo.CurrentCulture and depend on the culture set at
            ' this point.
            Me.InitializeCulture()
            Dim form As HtmlForm = __BuildControlform1()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(form)
            ' The page renders through __Render__control1 instead of its default child rendering.
            ' In that routine, Controls(0) is form1, because it is the only child added here.
            __ctrl.SetRenderMethodDelegate(AddressOf __Render__control1)
        End Sub

        Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Two resource slices and the dynamic parts are written in a fixed order: the
            ' resource run from 9983 for 19353 ends at 29336, exactly where the next run starts,
            ' so the session value sits between two adjoining slices.
            Me.WriteUTF8ResourceString(__w, 9983, 19353, True)
            ' The session value is written between the two resource slices. If the HoCode key is
            ' missing, Session returns Nothing and Write adds nothing to the output.
            __w.Write(Session("HoCode"))
            Me.WriteUTF8ResourceString(__w, 29336, 6121, True)
            ' form1 is rendered after the second slice, and the closing body and html tags are
            ' written last.
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before __BuildControlTree, because the builders
            ' call CreateResourceBasedLiteralControl with offsets into this resource.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput turns on request validation for later reads of form, query string and
            ' cookie values.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1131158477
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' ProcessRequest adds nothing of its own and passes the context straight to the base
            ' implementation.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
