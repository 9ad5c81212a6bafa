' Builds the control tree and writes the HTML for the CRM page that creates a new ticket. The
' constructor loads a shared UTF-8 string resource and the page's file dependency list once.
' FrameworkInitialize then points each instance at that resource and builds the tree, and a render
' delegate writes the head. Static markup between controls is read from the resource in slices
' given by offset and length, and together these slices cover bytes 0 to 20483 with no gap or
' overlap. Each builder stores its control in a field inherited from CRMNewTicket, which also
' supplies sAllowedTypes.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Serves ~/CRM/CRMNewTicket.aspx. Ticket logic comes from CRMNewTicket, and this class
    ''' supplies the markup and control tree. Because it implements IRequiresSessionState, ASP.NET
    ''' loads session state for reading and writing before the page lifecycle starts, so the page
    ''' can both read and change session values.
    ''' </summary>
    Public Class crm_crmnewticket_aspx
        Inherits Global.CRMNewTicket
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Becomes True after the first constructor call. Every later instance skips the one-time
        ''' setup and reuses the two shared fields below. As Shared fields, all three live once per
        ''' application domain.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's UTF-8 string resource, shared by all instances. FrameworkInitialize
        ''' attaches it to each new instance, and every WriteUTF8ResourceString and
        ''' CreateResourceBasedLiteralControl call reads a slice of it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped list of the two files this page depends on. FrameworkInitialize adds it to each
        ''' request so ASP.NET can track changes to either file.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' AppRelativeVirtualPath is an instance property, so it is set on every construction,
            ' outside the one-time block below.
            Me.AppRelativeVirtualPath = "~/CRM/CRMNewTicket.aspx"
            ' Only the first instance in the application domain runs this block. Reading the
            ' resource and wrapping the dependency list are costs paid once, not once per request.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(1) gives an upper bound of 1, so the array has two slots: one for the
                ' markup file and one for its VB file.
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/CRM/CRMNewTicket.aspx"
                dependencies(1) = "~/CRM/CRMNewTicket.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False turns off wiring of lifecycle handlers by naming convention, such as
        ''' Page_Load. Handlers in CRMNewTicket run only if they are attached explicitly, for
        ''' example with Handles or AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlMeta
            Dim ctrl As New HtmlMeta()
            ' The attribute goes into the control's attribute bag and is written as
            ' http-equiv="Content-Type". Together with Content, this meta tag is the head's first
            ' child, index 0 in __Render__control2.
            CType(ctrl, IAttributeAccessor).SetAttribute("http-equiv", "Content-Type")
            ctrl.Content = "text/html; charset=utf-8"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltitName() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            ' Putting the control in the inherited titName field lets page code reach the title.
            ' This same pattern is used for each named control below. The literal text added next
            ' becomes the title's only child, index 1 in the head.
            titName = ctrl
            ctrl.ID = "titName"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("CRM :: New Ticket "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlMeta
            Dim ctrl As New HtmlMeta()
            CType(ctrl, IAttributeAccessor).SetAttribute("charset", "utf-8")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlMeta
            Dim ctrl As New HtmlMeta()
            CType(ctrl, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
            ' The http-equiv X-UA-Compatible value IE=Edge tells Internet Explorer to use its
            ' newest document mode rather than a compatibility mode.
            ctrl.Content = "IE=Edge;chrome=1"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlMeta
            Dim ctrl As New HtmlMeta()
            ctrl.Name = "viewport"
            ' The viewport meta makes mobile browsers lay out the page at device width with zoom
            ' 1. As a result, the percentage widths set on the form fields below scale with the
            ' screen.
            ctrl.Content = "width=device-width, initial-scale=1"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As HtmlMeta
            Dim ctrl As New HtmlMeta()
            ctrl.Name = "description"
            ctrl.Content = "Ellíder Patient Portal- Login Screen"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As HtmlLink
            Dim ctrl As New HtmlLink()
            ' The stylesheet links are written in the order they are added to the head, as indices
            ' 6 to 14 and then 15 and 16. When two sheets use equal selectors, the later sheet
            ' wins, so moving a link can change the page's styling.
            ctrl.Href = "../CRM/css/style.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "CSS/inner_css.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "CSS/buttons.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "CSS/responsive.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "CSS/liquid-slider.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "CSS/animate.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As HtmlLink
            Dim ctrl As New HtmlLink()
            ' The shortcut icon link sets rel through the attribute bag and writes no type
            ' attribute, unlike the stylesheet links around it.
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
            ctrl.Href = "Img/favicon.ico"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "../css/EMRStyle.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "../css/EMRPatientRecord.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As HtmlLink
            Dim ctrl As New HtmlLink()
            ' Index 16 in the head. __Render__control2 writes the jQuery script tag between index
            ' 15 and this link.
            ctrl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlHead
            ' HtmlHead with the tag name head. It is the control that Page.Header returns, so the
            ' title and any theme stylesheets are managed through it.
            Dim ctrl As New HtmlHead("head")
            Dim parser As IParserAccessor = ctrl
            ' The order of children here fixes the indices used in __Render__control2: this meta
            ' tag is 0, titName is 1, and control4 through control18 are 2 through 16. Inserting,
            ' removing or moving a child shifts every later index there.
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControltitName())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControl__control12())
            parser.AddParsedSubObject(__BuildControl__control13())
            parser.AddParsedSubObject(__BuildControl__control14())
            parser.AddParsedSubObject(__BuildControl__control15())
            parser.AddParsedSubObject(__BuildControl__control16())
            parser.AddParsedSubObject(__BuildControl__control17())
            parser.AddParsedSubObject(__BuildControl__control18())
            ' The delegate replaces the head's default child rendering with __Render__control2.
            ' This lets raw script text and resource slices be written between the child controls,
            ' while the head tag itself is still written by HtmlHead.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control2))
            Return ctrl
        End Function

        ''' <summary>
        ''' Renders the head's children one at a time by position. parameterContainer is the
        ''' HtmlHead built above. Indices 0 to 15 are the meta, title and link controls in the order
        ''' they were added, so a child that is added but not listed here is never written.
        ''' </summary>
        Private Sub __Render__control2(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            parameterContainer.Controls(0).RenderControl(__w)
            parameterContainer.Controls(1).RenderControl(__w)
            parameterContainer.Controls(2).RenderControl(__w)
            parameterContainer.Controls(3).RenderControl(__w)
            parameterContainer.Controls(4).RenderControl(__w)
            parameterContainer.Controls(5).RenderControl(__w)
            parameterContainer.Controls(6).RenderControl(__w)
            parameterContainer.Controls(7).RenderControl(__w)
            parameterContainer.Controls(8).RenderControl(__w)
            parameterContainer.Controls(9).RenderControl(__w)
            parameterContainer.Controls(10).RenderControl(__w)
            parameterContainer.Controls(11).RenderControl(__w)
            parameterContainer.Controls(12).RenderControl(__w)
            parameterContainer.Controls(13).RenderControl(__w)
            parameterContainer.Controls(14).RenderControl(__w)
            parameterContainer.Controls(15).RenderControl(__w)
            ' Writes the jQuery script tag directly to the output as text. It is not a control, so
            ' code that walks Page.Header.Controls will not find it.
            __w.Write(vbCrLf & "    <script type=""text/javascript"" src=""../jqueryui/js/jquery-1.9.0.js""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(16).RenderControl(__w)
            ' Writes the resource slice at offset 0 with length 3960 as UTF-8. The final True
            ' marks the slice as plain ASCII text.
            Me.WriteUTF8ResourceString(__w, 0, 3960, True)
            ' Writes the inherited sAllowedTypes value between two resource slices, as it is and
            ' with no HTML encoding. Whatever text it holds appears in the head exactly as stored.
            __w.Write(sAllowedTypes)
            ' Continues at offset 3960, where the first slice ended, for another 7841 bytes. So
            ' the head covers bytes 0 to 11801 of the resource, and the repeater's header template
            ' starts at 11801.
            Me.WriteUTF8ResourceString(__w, 3960, 7841, True)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptManager1() As ScriptManager
            Dim ctrl As New ScriptManager()
            ' Stored in the inherited ScriptManager1 field. The form adds this control before
            ' UpdatePanle1, which matters because an UpdatePanel needs the page's ScriptManager to
            ' already be in place when it initializes.
            ScriptManager1 = ctrl
            ctrl.ID = "ScriptManager1"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnHisEnabled() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ' HtmlInputHidden values are posted with the form. Script can set them in the browser,
            ' and the server reads them on the next postback. No starting value is set here, so
            ' the first render posts an empty value.
            hdnHisEnabled = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnHisEnabled"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnslnos() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnslnos = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnslnos"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlHospital() As DropDownList
            Dim ctrl As New DropDownList()
            ddlHospital = ctrl
            ctrl.TemplateControl = Me
            ' ApplyStyleSheetSkin runs before ID and the attributes below. The style-sheet theme's
            ' skin is therefore applied first, and the explicit settings that follow override it.
            ' Later dropdowns and buttons use the same order.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlHospital"
            ' Style is added as a raw attribute string and written exactly as given. Browsers
            ' treat HTML attribute names without regard to case, so Style and style act the same.
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 95%;")
            ' Mandatory is only a CSS class. Nothing in this class checks that a value was chosen,
            ' so any required-field check has to read this class or the value somewhere else.
            ctrl.CssClass = "Mandatory"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlTitle() As DropDownList
            Dim ctrl As New DropDownList()
            ' No items are added to ddlTitle here, so it starts empty and anything it lists must
            ' be added at run time. The same is true for every dropdown on this page except
            ' ddlGender.
            ddlTitle = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlTitle"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 95%;")
            ctrl.CssClass = "Mandatory"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivPatient() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            divPatient = ctrl
            ctrl.TemplateControl = Me
            ' Built as a server-side td so its display style can be changed at run time. It starts
            ' with display: none, as does divPatId next to it.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 10%; display: none;")
            ctrl.ID = "divPatient"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Patient #"))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtPatientId() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtPatientId = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtPatientId"
            ' Written as maxlength, which only limits typing in the browser. The posted value is
            ' not checked against 10 anywhere in this class.
            ctrl.MaxLength = 10
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 73%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnPatSearch() As LinkButton
            Dim ctrl As New LinkButton()
            btnPatSearch = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnPatSearch"
            Dim parser As IParserAccessor = ctrl
            ' The image is a literal child, so the link is drawn around it. As a LinkButton, a
            ' click posts back through __doPostBack instead of following a URL.
            parser.AddParsedSubObject(New LiteralControl("<img src=""../img/SearchSmall.png"" style="""" />"))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivPatId() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            divPatId = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 25%; display: none;")
            ctrl.ID = "divPatId"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControltxtPatientId())
            ' The div holding the search link is pushed right by margin-left 80% and pulled up by
            ' margin-top -7%. This places the link over the right end of the 73%-wide patient text
            ' box, in the same cell.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        <div style=""margin-left: 80%; margin-top: -7%;"" title=""Search"">" & vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControlbtnPatSearch())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </div>" & vbCrLf & "                                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivTicketImage() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            divTicketImage = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "divTicketImage"
            Dim parser As IParserAccessor = ctrl
            ' The ticket icon is plain markup inside a named div, so the whole block can be shown
            ' or hidden through divTicketImage without touching the image itself.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            <img src=""img/ticket_icon.png"" style=""height: 100px;"" />" & vbCrLf & "                                        "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtName() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtName = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtName"
            ' A maxlength of 100 limits the name only in the browser. The class attribute
            ' Mandatory is set as a raw attribute because HtmlInputText has no CssClass property.
            ctrl.MaxLength = 100
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 93%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivAge() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            divAge = ctrl
            ctrl.TemplateControl = Me
            ' The Age label cell starts hidden, as does divAgeValue beside it. Both must be shown
            ' together or the row's columns will not line up.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            ctrl.ID = "divAge"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Age"))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtAgeYears() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtAgeYears = ctrl
            ctrl.Name = "txtAgeYears"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtAgeYears"
            ' The keypress handler returns the result of NumbersOnly, and a false return cancels
            ' the key in the browser. Only typed keys pass through this handler, so the posted
            ' value is not restricted by it.
            CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return NumbersOnly(event);")
            CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
            CType(ctrl, IAttributeAccessor).SetAttribute("placeholder", "YY")
            ' A maxlength of 3 allows ages up to 999 years in this box. The months and days boxes
            ' below allow 2 digits, so up to 99 in each.
            ctrl.MaxLength = 3
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 11%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtAgeMonths() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtAgeMonths = ctrl
            ctrl.Name = "txtAgeMonths"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtAgeMonths"
            CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return NumbersOnly(event);")
            CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
            CType(ctrl, IAttributeAccessor).SetAttribute("placeholder", "MM")
            ctrl.MaxLength = 2
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 11%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtAgeDays() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtAgeDays = ctrl
            ctrl.Name = "txtAgeMonths"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtAgeDays"
            CType(ctrl, IAttributeAccessor).SetAttribute("onkeypress", "return NumbersOnly(event);")
            CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
            CType(ctrl, IAttributeAccessor).SetAttribute("placeholder", "00")
            ctrl.MaxLength = 2
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 11%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivAgeValue() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            divAgeValue = ctrl
            ctrl.TemplateControl = Me
            ' This cell holds the years, months and days boxes with their small labels. It starts
            ' hidden, like divAge.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            ctrl.ID = "divAgeValue"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControltxtAgeYears())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        <label style=""font-size: 9px;"">Years</label>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControltxtAgeMonths())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        <label style=""font-size: 9px;"">Months</label>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControltxtAgeDays())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        <label style=""font-size: 9px;"">Days</label>" & vbCrLf & "                                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As ListItem
            Dim item As New ListItem()
            item.Text = "Male"
            ' Text is what the user sees, and Value is what is posted back: choosing Female posts
            ' F as SelectedValue.
            item.Value = "M"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As ListItem
            Dim item As New ListItem()
            item.Text = "Female"
            item.Value = "F"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(ByVal __ctrl As ListItemCollection)
            ' Male is added first. A DropDownList with items but no selection reports index 0, so
            ' until the user picks a gender the list shows Male and posts M.
            Dim maleItem As ListItem = __BuildControl__control21()
            __ctrl.Add(maleItem)
            Dim femaleItem As ListItem = __BuildControl__control22()
            __ctrl.Add(femaleItem)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlGender() As DropDownList
            Dim ctrl As New DropDownList()
            ddlGender = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlGender"
            ctrl.CssClass = "Mandatory"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 38%")
            ' The items go straight into ctrl.Items after the attributes are set. This method
            ' recreates both items on every request.
            __BuildControl__control20(ctrl.Items)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivDoctor() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            divDoctor = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            ctrl.ID = "divDoctor"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Doctor"))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtDoctor() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtDoctor = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtDoctor"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 85%; color: black;")
            ' Disabled writes the disabled attribute. Browsers do not post disabled fields, so the
            ' doctor text does not come back on postback, while the hidden hdnDocCode in the same
            ' cell does.
            ctrl.Disabled = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnDocCode() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnDocCode = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnDocCode"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivDocName() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            divDocName = ctrl
            ctrl.TemplateControl = Me
            ' The doctor name cell starts hidden, as does the divDoctor label cell before it, so
            ' the whole doctor row is shown only when both are switched on.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            ctrl.ID = "divDocName"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControltxtDoctor())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlhdnDocCode())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Date of Visit" & vbCrLf & "                                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtDate() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtDate = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtDate"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 38%; color: black;")
            ' Disabled, like txtDoctor, so the visit date is shown but not posted by the browser.
            ' Any value the server needs must be kept elsewhere.
            ctrl.Disabled = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnLastVisits() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            btnLastVisits = ctrl
            ' type="button": the button does not submit the form; its ServerClick handler makes it
            ' post back through __doPostBack.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnLastVisits"
            ' Value sets the button's caption. Clicking it does not submit the form directly, as
            ' the comment above explains.
            ctrl.Value = "Last 3 Visits"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 41%; margin-left: 4%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControltxtDate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlbtnLastVisits())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnDate1() As Button
            Dim ctrl As New Button()
            btnDate1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' No Text is set here, so the button has an empty caption unless something assigns
            ' Text before rendering. The same holds for btnDate2 and btnDate3.
            ctrl.ID = "btnDate1"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnDate2() As Button
            Dim ctrl As New Button()
            btnDate2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnDate2"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnDate3() As Button
            Dim ctrl As New Button()
            btnDate3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnDate3"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivLastVisits() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            divLastVisits = ctrl
            ctrl.ID = "divLastVisits"
            ' The box holding the three date buttons starts with display: none, so it stays hidden
            ' until its style changes. It is 62% wide inside a cell that spans two columns.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none; background-color: #fceabb; width: 62%; color: black;")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControlbtnDate1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControlbtnDate2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControlbtnDate3())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As HtmlTableCell
            Dim ctrl As New HtmlTableCell("td")
            ctrl.ColSpan = 2
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControldivLastVisits())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As HtmlTableCellCollection)
            Dim labelCell As HtmlTableCell = __BuildControl__control24()
            __ctrl.Add(labelCell)
            Dim dateCell As HtmlTableCell = __BuildControl__control25()
            __ctrl.Add(dateCell)
            Dim visitsCell As HtmlTableCell = __BuildControl__control26()
            __ctrl.Add(visitsCell)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldivVisitDate() As HtmlTableRow
            ' A server-side tr, so the whole visit-date row can be shown or hidden as one unit. It
            ' starts hidden.
            Dim ctrl As New HtmlTableRow()
            divVisitDate = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none;")
            ctrl.ID = "divVisitDate"
            ' The cells go in through the row's Cells collection rather than as parsed children,
            ' because an HtmlTableRow takes only table cells as children.
            __BuildControl__control23(ctrl.Cells)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtMobile() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtMobile = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtMobile"
            ' A maxlength of 25 limits the mobile number only in the browser. The Mandatory class
            ' is a styling hook, as for the other required fields.
            ctrl.MaxLength = 25
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 90%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlSource() As DropDownList
            Dim ctrl As New DropDownList()
            ddlSource = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlSource"
            ' On these dropdowns the class is added as a raw attribute, while ddlHospital and
            ' others use CssClass. Either way, the class name is written on the rendered select
            ' element.
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 89%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlPriority() As DropDownList
            Dim ctrl As New DropDownList()
            ddlPriority = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlPriority"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 79%;")
            ' ddlPriority, ddlAgent, ddlDepartment and ddlStatus have no Mandatory class, so they
            ' are not styled as required.
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlRequestType() As DropDownList
            Dim ctrl As New DropDownList()
            ddlRequestType = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlRequestType"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 95%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlAgent() As DropDownList
            Dim ctrl As New DropDownList()
            ddlAgent = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlAgent"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 79%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlGroup() As DropDownList
            Dim ctrl As New DropDownList()
            ddlGroup = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlGroup"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 95%;")
            ' AutoPostBack makes a change of selection post back through script. The dropdown sits
            ' inside UpdatePanle1, so that postback is handled as an asynchronous partial
            ' postback.
            ctrl.AutoPostBack = True
            ctrl.CssClass = "Mandatory"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlDepartment() As DropDownList
            Dim ctrl As New DropDownList()
            ddlDepartment = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlDepartment"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 79%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlIssueNature() As DropDownList
            Dim ctrl As New DropDownList()
            ddlIssueNature = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlIssueNature"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 95%;")
            ctrl.CssClass = "Mandatory"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlStatus() As DropDownList
            Dim ctrl As New DropDownList()
            ddlStatus = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddlStatus"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 79%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtSubject() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            txtSubject = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "txtSubject"
            ctrl.MaxLength = 500
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 93%;")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtDescription() As CKEditor.NET.CKEditorControl
            Dim ctrl As New CKEditor.NET.CKEditorControl()
            txtDescription = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtDescription"
            ctrl.CssClass = "Mandatory"
            ' The editor area is 115 pixels high. BasePath ~/ckeditor tells the CKEditor control
            ' where to load its script files from in the application.
            ctrl.Height = New Unit(115.0R, UnitType.Pixel)
            ctrl.BasePath = "~/ckeditor"
            ' ExtraPlugins adds CKEditor's font plugin on top of the default set, which gives the
            ' toolbar font family and font size choices.
            ctrl.ExtraPlugins = "font"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhidFileName() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ' A single hidden field outside the repeater, next to hidVirtualPath. Both are posted
            ' with the form and start with no value.
            hidFileName = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidFileName"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhidVirtualPath() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hidVirtualPath = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidVirtualPath"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The header template is one resource slice: offset 11801, length 748. It starts
            ' exactly where the head's slices end (3960 + 7841 = 11801), and the row template's
            ' closing slice starts at 12549.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(11801, 748, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As DataBoundLiteralControl
            ' Two static strings and one bound value, written in the order static 0, bound 0,
            ' static 1. Static 0 opens the table row and its first cell.
            Dim ctrl As New DataBoundLiteralControl(2, 1)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbCrLf & "                                                <tr>" & vbCrLf & "                                                    <td>" & vbCrLf & "                                                        ")
            ctrl.SetStaticString(1, vbCrLf & "                                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control29
            Return ctrl
        End Function

        Public Sub __DataBind__control29(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' ItemIndex counts from zero, so the first row shows 1 and the fourth shows 4. The
            ' number is formatted with the current culture.
            target.SetDataBoundString(0, Convert.ToString(container.ItemIndex + 1, CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ctrl.TemplateControl = Me
            ' Each RepeaterItem is a naming container, so this fixed ID only has to be unique
            ' within its row. Each row's copy gets its own UniqueID and client ID.
            ctrl.ID = "hidSlno"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control30
            Return ctrl
        End Function

        Public Sub __DataBinding__control30(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            ' Requires the control to be bound inside a RepeaterItem. If the binding container is
            ' anything else, the cast or the ItemIndex read fails, so this control only works in
            ' the item template.
            Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' Holds the same one-based row number that the visible cell shows, so script can read
            ' each row's position from the hidden field.
            target.Value = Convert.ToString(container.ItemIndex + 1, CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidFilename"
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control31
            Return ctrl
        End Function

        Public Sub __DataBinding__control31(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' DataItem is read late-bound by the column name File. Convert.ToString turns Nothing
            ' or DBNull into an empty string instead of throwing.
            target.Value = Convert.ToString(container.DataItem("File"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As DataBoundLiteralControl
            ' Three static strings and two bound values, written as static 0, bound 0, static 1,
            ' bound 1, static 2. Static 0 ends inside an HTML comment with <img src=', and static
            ' 1 closes the quote and the comment.
            Dim ctrl As New DataBoundLiteralControl(3, 2)
            ctrl.TemplateControl = Me
            ctrl.SetStaticString(0, vbCrLf & "                                                    </td>" & vbCrLf & "                                                    <td>" & vbCrLf & "                                                        " & vbCrLf & "                                                      <!--  <img src='")
            ctrl.SetStaticString(1, "' height=""70"" width=""115"" />-->" & vbCrLf & "                                                        ")
            ctrl.SetStaticString(2, vbCrLf & "                                                        ")
            AddHandler ctrl.DataBinding, AddressOf __DataBind__control32
            Return ctrl
        End Function

        Public Sub __DataBind__control32(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' With File = a.pdf, the output is <!--  <img src='a.pdf' height="70" width="115"
            ' />--> followed by a.pdf on the next line. The first copy sits inside the comment,
            ' and the second is visible text. Neither copy is HTML-encoded.
            target.SetDataBoundString(0, Convert.ToString(container.DataItem("File"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, Convert.ToString(container.DataItem("File"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ctrl.TemplateControl = Me
            ctrl.ID = "hidPath"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control33
            Return ctrl
        End Function

        Public Sub __DataBinding__control33(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' Stores the row's VirtualPath column. Like the other per-row hidden fields, it is
            ' posted with the form under a row-specific name.
            target.Value = Convert.ToString(container.DataItem("VirtualPath"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ctrl.TemplateControl = Me
            ctrl.ID = "hidSlnoattach"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            AddHandler ctrl.DataBinding, AddressOf __DataBinding__control34
            Return ctrl
        End Function

        Public Sub __DataBinding__control34(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
            Dim container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' CA_SLNO is read by name from the data item, so the bound data must supply that
            ' column. Without it, the late-bound lookup fails for a DataRowView.
            target.Value = Convert.ToString(container.DataItem("CA_SLNO"), CultureInfo.CurrentCulture)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control28(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControl__control29())
            parser.AddParsedSubObject(__BuildControl__control30())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                        "))
            parser.AddParsedSubObject(__BuildControl__control31())
            parser.AddParsedSubObject(__BuildControl__control32())
            parser.AddParsedSubObject(__BuildControl__control33())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                          "))
            parser.AddParsedSubObject(__BuildControl__control34())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12549, 1026, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The footer only closes the table that the header template's resource slice opens, so
            ' the header and footer must change together.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                </table>" & vbCrLf & "                                            "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlrptAttachmants() As Repeater
            Dim ctrl As New Repeater()
            rptAttachmants = ctrl
            ' Templates are built only when the repeater is data-bound: the header once, the item
            ' once per data row, and the footer once. With an empty data source only the header
            ' and footer appear, and without a DataBind call none of them render.
            ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control27))
            ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control28))
            ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control35))
            ctrl.ID = "rptAttachmants"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldivAtt() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            divAtt = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "divAtt"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGShadow")
            ' A max-height of 200px with overflow auto makes the attachment list scroll once it
            ' grows taller than 200 pixels. A min-height of 192px keeps the box nearly that tall
            ' even when the list is empty.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "position: relative; max-height: 200px; min-height: 192px; overflow: auto;border: 1px solid rgba(224, 217, 217, 0.94);")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlhidFileName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlhidVirtualPath())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlrptAttachmants())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnClose() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            btnClose = ctrl
            ctrl.TemplateControl = Me
            ' type=button stops the browser from submitting the form when Close is clicked. No
            ' client onclick is set here.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton NButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-top: 9px; margin-right: 85px; float: right; width: 60px;")
            ctrl.ID = "btnClose"
            ctrl.Value = "Close"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSave() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            btnSave = ctrl
            ctrl.TemplateControl = Me
            ' type="button": the button does not submit the form; its ServerClick handler makes it
            ' post back through __doPostBack.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton NButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-top: 9px; margin-right: 13px; float: right; width: 60px;")
            ctrl.ID = "btnSave"
            ctrl.Value = "Save"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlButton1() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            Button1 = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton NButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-top: 9px; margin-right: 13px; float: right; width: 82px;")
            ctrl.ID = "Button1"
            ctrl.Value = "AttachFiles"
            ' AttachFiles works only in the browser: the click calls the AttachImageFiles script
            ' with the button itself as its argument.
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "AttachImageFiles(this);")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlFupFname() As FileUpload
            ' FileUpload writes an input of type file. When one is on the page, FileUpload sets
            ' the form's enctype to multipart/form-data during prerender if no enctype is set.
            Dim ctrl As New FileUpload()
            FupFname = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "FupFname"
            ' The Mandatory class and a 70% width style the file box the same way as the other
            ' required fields.
            ctrl.CssClass = "Mandatory"
            ctrl.Width = New Unit(70.0R, UnitType.Percentage)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhidfile() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hidfile = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hidfile"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlspfile() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("span")
            spfile = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "spfile"
            ' An empty red span inside UpdatePanel2. Its text must be set by server code or script
            ' to show a message next to the upload controls.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "color: Red")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnUpload() As Button
            Dim ctrl As New Button()
            btnUpload = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnUpload"
            ctrl.CssClass = "NewButton"
            ' display: none hides the upload button, so a click has to come from script.
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "top: 3px; width: 100px; display: none;")
            ctrl.Text = " Save "
            ' UseSubmitBehavior False writes type=button with an onclick that calls __doPostBack.
            ' That makes the postback name the button as its source.
            ctrl.UseSubmitBehavior = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control36(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    File Name" & vbCrLf & "                                "))
            parser.AddParsedSubObject(__BuildControlFupFname())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControlhidfile())
            ' The static markup between the hidden file field and spfile is the resource slice at
            ' 13575, length 258. It ends at 13833, where the outer panel's first slice begins.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(13575, 258, True))
            parser.AddParsedSubObject(__BuildControlspfile())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControlbtnUpload())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlUpdatePanel2() As UpdatePanel
            Dim ctrl As New UpdatePanel()
            UpdatePanel2 = ctrl
            ctrl.TemplateControl = Me
            ' The content template builds FupFname, hidfile, spfile and btnUpload. Those fields
            ' stay Nothing until the panel instantiates this template. Because the panel sits
            ' inside UpdatePanle1's template, that happens only after the outer panel's content
            ' exists.
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control36))
            ctrl.ID = "UpdatePanel2"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control19(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The outer panel's markup comes from resource slices starting at 13833. Each later
            ' offset equals the previous offset plus length: 13833 + 585 = 14418, 14418 + 559 =
            ' 14977, and so on up to 18523 + 1303 = 19826.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(13833, 585, True))
            ' The hidden fields are the first controls in the outer panel, so they are re-rendered
            ' whenever that panel updates.
            parser.AddParsedSubObject(__BuildControlhdnHisEnabled())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(__BuildControlhdnslnos())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14418, 559, True))
            parser.AddParsedSubObject(__BuildControlddlHospital())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14977, 301, True))
            parser.AddParsedSubObject(__BuildControlddlTitle())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControldivPatient())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControldivPatId())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControldivTicketImage())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(15278, 267, True))
            parser.AddParsedSubObject(__BuildControltxtName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControldivAge())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControldivAgeValue())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <td>Gender</td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlddlGender())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControldivDoctor())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            parser.AddParsedSubObject(__BuildControldivDocName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </tr>" & vbCrLf & "                                "))
            ' The visit-date row is inserted whole between the doctor row and the mobile row. Its
            ' four columns must match the table layout the slices around it set up.
            parser.AddParsedSubObject(__BuildControldivVisitDate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                <tr>" & vbCrLf & "                                    <td>Mobile</td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControltxtMobile())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                    <td>Source of Info</td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlddlSource())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        <td style=""width: 10%;"">Priority</td>" & vbCrLf & "                                        <td>" & vbCrLf & "                                            "))
            parser.AddParsedSubObject(__BuildControlddlPriority())
            ' The Request Type markup is the slice at 15545, length 320. The slices at 15865,
            ' 16133, 16411 and 16681 below continue the same way.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(15545, 320, True))
            parser.AddParsedSubObject(__BuildControlddlRequestType())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                    <td>Agent</td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlddlAgent())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(15865, 268, True))
            parser.AddParsedSubObject(__BuildControlddlGroup())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                    <td>Department</td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlddlDepartment())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(16133, 278, True))
            parser.AddParsedSubObject(__BuildControlddlIssueNature())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                    <td>Status</td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlddlStatus())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(16411, 270, True))
            parser.AddParsedSubObject(__BuildControltxtSubject())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(16681, 461, True))
            parser.AddParsedSubObject(__BuildControltxtDescription())
            ' The markup between the description editor and the attachment box is the slice at
            ' 17142, length 420. The buttons row follows it.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(17142, 420, True))
            parser.AddParsedSubObject(__BuildControldivAtt())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & vbCrLf & "                                </tr>" & vbCrLf & "                                <tr>" & vbCrLf & "                                    <td colspan=""6"">" & vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlbtnClose())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(__BuildControlbtnSave())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                         "))
            parser.AddParsedSubObject(__BuildControlButton1())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(17562, 961, True))
            ' The nested UpdatePanel2 is added after the Save, Close and AttachFiles buttons.
            ' Between them sits the slice at 17562, length 961.
            parser.AddParsedSubObject(__BuildControlUpdatePanel2())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(18523, 1303, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlUpdatePanle1() As UpdatePanel
            Dim ctrl As New UpdatePanel()
            UpdatePanle1 = ctrl
            ' The template is not built here: ddlHospital, txtName and the other fields stay
            ' Nothing until the panel instantiates it. UpdateMode is left at its default, Always,
            ' so the whole panel re-renders on every asynchronous postback.
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control19))
            ctrl.ID = "UpdatePanle1"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlfrmHome() As HtmlForm
            Dim ctrl As New HtmlForm()
            frmHome = ctrl
            ctrl.ID = "frmHome"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ' The ScriptManager has to come before UpdatePanle1 in the form, because each
            ' UpdatePanel needs the page's ScriptManager when it initializes. Moving it after the
            ' panel makes initialization fail.
            parser.AddParsedSubObject(__BuildControlScriptManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""divmain"">" & vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlUpdatePanle1())
            ' The last resource slice is at 19826 with length 657 and ends at 20483, which closes
            ' the content after the outer panel.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(19826, 657, True))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As crm_crmnewticket_aspx)
            ' InitializeCulture runs before any control exists, so a culture set there is already
            ' in effect when controls are built, and later when values such as the repeater's row
            ' numbers are formatted.
            InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            ' Writes the doctype and the html opening tag as the page's first child. The head,
            ' body and form follow in order.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(__BuildControl__control2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlfrmHome())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before __BuildControlTree. Every resource-based
            ' literal and every WriteUTF8ResourceString call reads its slice from it, so building
            ' the tree first would leave those reads without data.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Adds the shared dependency list to this request so ASP.NET tracks the markup file
            ' and its VB file.
            AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation. Form, query string and cookie values are checked for
            ' markup-like input when first read, and a match throws
            ' HttpRequestValidationException.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value that identifies this page type's control tree to the page
            ' framework. Keeping it constant makes it the same for every instance and every
            ' request.
            Return 1169923909
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Runs the full page lifecycle through the base class. Nothing is added before or
            ' after it here.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
