' Stand-in for the CKEditor.NET server control, which no package registry here serves. It has only
' what the page uses and puts npm's ckeditor4 (served at BasePath) on a plain textarea.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace CKEditor.NET
    Public Class CKEditorControl
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Property Text As String
            Get
                Return If(CStr(ViewState("Text")), "")
            End Get
            Set(ByVal value As String)
                ViewState("Text") = value
            End Set
        End Property

        Public Property BasePath As String = "~/ckeditor"
        Public Property ExtraPlugins As String = ""

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Textarea
            End Get
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Dim type As Type = GetType(CKEditorControl)
            ScriptManager.RegisterClientScriptInclude(Me, type, "ckeditor", ResolveUrl(BasePath).TrimEnd("/"c) & "/ckeditor.js")
            ' Request validation is on, so the editor's HTML goes back encoded; LoadPostData decodes it.
            ScriptManager.RegisterOnSubmitStatement(Me, type, "ckeditor",
                "for (var n in CKEDITOR.instances) { var e = CKEDITOR.instances[n]; e.element.$.value = " &
                "e.getData().replace(/&/g, '&amp;').replace(/</g, '&lt;').replace(/>/g, '&gt;'); }")
            ScriptManager.RegisterStartupScript(Me, type, ClientID, String.Format(
                "if (CKEDITOR.instances['{0}']) CKEDITOR.instances['{0}'].destroy(true); " &
                "CKEDITOR.replace('{0}', {{ height: '{1}', extraPlugins: '{2}', autoUpdateElement: false, versionCheck: false }});",
                ClientID, Height.ToString(), ExtraPlugins), True)
        End Sub

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            writer.Write(HttpUtility.HtmlEncode(Text))
        End Sub

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim posted As String = HttpUtility.HtmlDecode(postCollection(postDataKey))
            If posted = Text Then Return False
            Text = posted
            Return True
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
    End Class
End Namespace
