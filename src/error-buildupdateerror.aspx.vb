Public Class error_buildupdateerror
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Fills the page only on the first request, so a postback leaves the controls as they were.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then

            litHead.Text = System.Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()

            ' This one code gets fixed wording, and no query text is shown. Any other value,
            ' including a missing one, is shown after the steps below.
            If Request.QueryString("ErrorCode") = "BadPasswordStrengthIndicator" Then

                ErrorContent.Text = "Database Schema Error"
                StackTraceLabel.Text = "<strong>Description: </strong>"
                StackTraceContent.Text = "It appears the database upgrade scripts have not been executed for Build 5100. Please read the supplied upgrade documentation before proceeding."

            Else
                ' The value is HTML-encoded after URL-decoding, so markup in the query string is
                ' not rendered as HTML.
                ErrorContent.Text = Server.HtmlEncode(Server.UrlDecode(Request.QueryString("ErrorCode")))
                StackTraceContent.Text = Server.HtmlEncode(Server.UrlDecode(Request.QueryString("stacktrace")))
            End If

            ' The permissions panel appears only when the query names ApplyWebConfigChanges as the
            ' method.
            If Request.QueryString("Method") = "ApplyWebConfigChanges" Then
                WebConfigPermissions.Visible = True
            End If

        End If
    End Sub
End Class
