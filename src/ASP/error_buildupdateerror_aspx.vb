' Builds the complete control tree for the page shown when an upgrade fails, with a head, a form
' and the error message markup. FrameworkInitialize calls the base first, then BuildControlTree,
' which calls the Build functions in nesting order. Each builder creates one control, stores it in
' the matching inherited field (Head1, litHead, ErrorContent and so on) so other page code can
' reach it, sets its ID and appends its children through IParserAccessor.AddParsedSubObject. The
' order of those calls is the order in which the markup renders.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Telerik.Web.UI

Namespace ASP

    Public Class error_buildupdateerror_aspx
        Inherits Global.error_buildupdateerror

        ''' <summary>
        ''' ScriptTimeout is in seconds, so 30000000 allows a request to run for about 347 days
        ''' before ASP.NET aborts it.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/error/buildupdateerror.aspx"
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops ASP.NET from wiring handlers such as Page_Load by name, so any
        ''' page event handler must be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The "~/" href is resolved against the application root when the link renders. The rel
        ''' and type attributes are written through IAttributeAccessor because they are passed
        ''' through as plain attributes.
        ''' </summary>
        Private Function BuildStyleSheetLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/stylesheet-8000.css"
            DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        ''' <summary>
        ''' The title is empty and is not stored in a field.
        ''' </summary>
        Private Function BuildTitle() As HtmlTitle
            Return New HtmlTitle()
        End Function

        ''' <summary>
        ''' The literal is stored in litHead before it is returned, so other code can write extra
        ''' head markup into it at run time.
        ''' </summary>
        Private Function BuildLitHead() As WebControls.Literal
            Dim literal As New WebControls.Literal()
            litHead = literal
            literal.ID = "litHead"
            Return literal
        End Function

        ''' <summary>
        ''' The children render in the order they are added: stylesheet, title, litHead, then the
        ''' script. The browser calls pageLoad once the page's client AJAX framework has loaded. The
        ''' script needs the page to sit inside a top window that exposes shell_frame, or the
        ''' HideLoadingPanel call throws in the browser.
        ''' </summary>
        Private Function BuildHead1() As HtmlHead
            Dim headControl As New HtmlHead("head")
            Head1 = headControl
            headControl.ID = "Head1"
            Dim parser As IParserAccessor = headControl
            parser.AddParsedSubObject(BuildStyleSheetLink())
            parser.AddParsedSubObject(BuildTitle())
            parser.AddParsedSubObject(BuildLitHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" language=""javascript"">" & vbCrLf & "    function pageLoad() {" & vbCrLf & "        //Hide the loading panel" & vbCrLf & "        window.top.shell_frame.HideLoadingPanel();" & vbCrLf & "    } " & vbCrLf & "</script>" & vbCrLf))
            Return headControl
        End Function

        ''' <summary>
        ''' AsyncPostBackTimeout is in seconds, so partial postbacks may run for up to one hour.
        ''' </summary>
        Private Function BuildRadScriptManager1() As RadScriptManager
            Dim scriptManager As New RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = "RadScriptManager1"
            scriptManager.AsyncPostBackTimeout = 3600
            Return scriptManager
        End Function

        ''' <summary>
        ''' ApplyStyleSheetSkin runs before the properties are set, so ImageUrl and ImageAlign
        ''' override any values from the theme skin.
        ''' </summary>
        Private Function BuildImage2() As WebControls.Image
            Dim errorImage As New WebControls.Image()
            Image2 = errorImage
            errorImage.ApplyStyleSheetSkin(Me)
            errorImage.ID = "Image2"
            errorImage.ImageUrl = "~/images/black-error-16.png"
            errorImage.ImageAlign = WebControls.ImageAlign.Baseline
            Return errorImage
        End Function

        ''' <summary>
        ''' The span starts hidden and renders nothing until some other code sets Visible to True.
        ''' Its text gives file permission steps for the web.config.
        ''' </summary>
        Private Function BuildWebConfigPermissions() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            WebConfigPermissions = span
            span.ID = "WebConfigPermissions"
            span.Visible = False
            Dim parser As IParserAccessor = span
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                The error appears to be related to NTFS permissions on your web.config file, which is located in the root of the Passwordstate folder. To correct this issue, please do the following:<br /><br />" & vbCrLf & vbCrLf & "                 <ul>" & vbCrLf & "                    <li>On the Passwordstate folder, apply Modify NTFS permissions for the NETWORK SERVICE account, and then make sure these permissions are propagated down to all files/folders beneath it</li>" & vbCrLf & "                    <li>Now restart your browser and access the site again</li>" & vbCrLf & "                    <li>Once the upgrade is complete, please email Northwind Labs a copy of your web.config file so we can validate it's correct.</li>" & vbCrLf & "                </ul>" & vbCrLf & "                <br /><br />" & vbCrLf & "            "))
            Return span
        End Function

        ''' <summary>
        ''' The caption comes from the child literal rather than the Text property, so it renders as
        ''' bold HTML.
        ''' </summary>
        Private Function BuildErrorLabel() As WebControls.Label
            Dim caption As New WebControls.Label()
            ErrorLabel = caption
            caption.ApplyStyleSheetSkin(Me)
            caption.ID = "ErrorLabel"
            Dim parser As IParserAccessor = caption
            parser.AddParsedSubObject(New LiteralControl("<strong>Error: </strong>"))
            Return caption
        End Function

        ''' <summary>
        ''' The label has no text here and stays empty until other code fills it with the error
        ''' message.
        ''' </summary>
        Private Function BuildErrorContent() As WebControls.Label
            Dim content As New WebControls.Label()
            ErrorContent = content
            content.ApplyStyleSheetSkin(Me)
            content.ID = "ErrorContent"
            Return content
        End Function

        Private Function BuildStackTraceLabel() As WebControls.Label
            Dim caption As New WebControls.Label()
            StackTraceLabel = caption
            caption.ApplyStyleSheetSkin(Me)
            caption.ID = "StackTraceLabel"
            Dim parser As IParserAccessor = caption
            parser.AddParsedSubObject(New LiteralControl("<strong>Stack Trace: </strong>"))
            Return caption
        End Function

        Private Function BuildStackTraceContent() As WebControls.Label
            Dim content As New WebControls.Label()
            StackTraceContent = content
            content.ApplyStyleSheetSkin(Me)
            content.ID = "StackTraceContent"
            Return content
        End Function

        ''' <summary>
        ''' The literals in this block open and close table cells across separate calls. For
        ''' example, the literal before ErrorLabel ends with "&lt;td&gt;" and the one after
        ''' ErrorContent starts with "&lt;/td&gt;". Any control inserted here must keep those
        ''' fragments paired.
        ''' </summary>
        Private Function BuildRadCodeBlock1() As RadCodeBlock
            Dim codeBlock As New RadCodeBlock()
            RadCodeBlock1 = codeBlock
            codeBlock.ID = "RadCodeBlock1"
            Dim parser As IParserAccessor = codeBlock
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <table border=""0"" cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "      <tr>" & vbCrLf & "        <td>" & vbCrLf & "            Please note the error below has occurred during the upgrade of Passwordstate - More information of the error can be found in the file <strong>'/upgrades/UpgradeLog.txt'</strong>." & vbCrLf & "            <br /><br />" & vbCrLf & "            "))
            ' The hidden permissions span sits between the introduction and the contact text, so
            ' showing it adds its steps in that spot.
            parser.AddParsedSubObject(BuildWebConfigPermissions())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            To assist in troubleshooting this issue, please provide a screenshot of this screen, plus the log file above to Northwind Labs so they can investigate. Send to <a href=""mailto:support@northwindlabs.example"" class=""homeLink"">support@northwindlabs.example</a>." & vbCrLf & "        </td>" & vbCrLf & "      </tr>" & vbCrLf & "      <tr>" & vbCrLf & "        <td>&nbsp;</td>" & vbCrLf & "      </tr>" & vbCrLf & "      <tr>" & vbCrLf & "        <td>&nbsp;</td>" & vbCrLf & "      </tr>" & vbCrLf & "      <tr>" & vbCrLf & "        <td class=""title""><strong>Debug Information </strong></td>" & vbCrLf & "      </tr>" & vbCrLf & "      <tr>" & vbCrLf & "        <td>"))
            parser.AddParsedSubObject(BuildErrorLabel())
            parser.AddParsedSubObject(BuildErrorContent())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "      </tr>" & vbCrLf & "      <tr>" & vbCrLf & "        <td>"))
            parser.AddParsedSubObject(BuildStackTraceLabel())
            parser.AddParsedSubObject(BuildStackTraceContent())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "      </tr>" & vbCrLf & "      <tr>" & vbCrLf & "        <td>&nbsp;</td>" & vbCrLf & "      </tr>" & vbCrLf & "      <tr>" & vbCrLf & "        <td>&nbsp;</td>" & vbCrLf & "      </tr>" & vbCrLf & "    </table>" & vbCrLf & "        "))
            Return codeBlock
        End Function

        ''' <summary>
        ''' The percentage sizes make the panel fill its container, the outerPageContainer div added
        ''' in BuildForm1.
        ''' </summary>
        Private Function BuildMainPanel() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            panel.Width = New WebControls.Unit(100.0, WebControls.UnitType.Percentage)
            panel.Height = New WebControls.Unit(100.0, WebControls.UnitType.Percentage)
            panel.CssClass = "mainPanel"
            Dim parser As IParserAccessor = panel
            ' This literal opens two divs that are closed only by the literal added after the code
            ' block.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf & "        <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "         <div class=""title"">"))
            parser.AddParsedSubObject(BuildImage2())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;An Error Has Occurred</div> " & vbCrLf & "    <div class=""line"" style=""width: 200px;""></div>  " & vbCrLf & "        <br />" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildRadCodeBlock1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        </div>" & vbCrLf & "    "))
            Return panel
        End Function

        ''' <summary>
        ''' The script manager is added before the RadAjaxPanel because Telerik AJAX controls need a
        ''' script manager on the page.
        ''' </summary>
        Private Function BuildForm1() As HtmlForm
            Dim formControl As New HtmlForm()
            form1 = formControl
            formControl.ID = "form1"
            Dim parser As IParserAccessor = formControl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            ' The script manager is also what loads the client AJAX framework, which calls the
            ' pageLoad script defined in the head.
            parser.AddParsedSubObject(BuildRadScriptManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildMainPanel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf))
            Return formControl
        End Function

        ''' <summary>
        ''' View state is always encrypted. InitializeCulture runs before any control is created, so
        ''' culture settings are in place while the tree is built.
        ''' </summary>
        Private Sub BuildControlTree(page As error_buildupdateerror_aspx)
            page.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = page
            ' The leading literal opens the html element, and the final literal closes body and
            ' html, so the head and form must stay between them.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' The base initialization must come first, and the tree is built before the request is
        ''' touched. ValidateInput turns on request validation, which then checks the form, query
        ''' string and cookie values the first time they are read.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' The fixed value stays the same on every run, so ASP.NET identifies this page type the
        ''' same way each time.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1605717061
        End Function

    End Class

End Namespace
