' Shows one media file chosen by the mediaID query-string value. Page_Load looks up that row in
' the mediaplayer table and builds the file's URL under the mediafiles folder. It then writes the
' file name and an object player tag whose MIME type CheckFileVideo picks from the extension. The
' connection is opened in Page_Load and closed in Page_Unload, so every request uses one
' connection.
Imports POSMySQL.POSControl
Imports POSReportClass

Public Class MediaPlayer_Media_View
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents MediaFileName As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents mediaplayer As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' A new set of these fields is created for each request; objCnn is replaced by the connection
    ''' from EstablishConnection.
    ''' </summary>
    Dim objDB As New POSMySQL.POSControl.CDBUtil
    Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection
    Dim objInfo As New POSReportClass.ClsInfo
    Dim getData As New POSReportClass.ClsCompareReceipt

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        objCnn = objDB.EstablishConnection

        Dim tb As DataTable
        Dim mediaID As Integer = 0

        '-------------------- ชื่อ media file ------------------------------
        mediaID = Request.QueryString("mediaID")
        ' The lookup runs on every request, postbacks included, but its result is only used on the
        ' first load; a missing mediaID converts to 0.
        tb = ListMediaFile(objCnn, objDB, mediaID)

        If Me.Page.IsPostBack = False Then
            ' An empty result or a null file name leaves both controls with their markup content.
            If tb.Rows.Count > 0 Then
                If Not IsDBNull(tb.Rows(0)("mediafilename")) Then
                    Dim filename As String = ""
                    filename = ResolveUrl("~/")
                    ' This builds the file's URL under the application, e.g. "/mediafiles/clip.wmv".
                    filename += "mediafiles/" & tb.Rows(0)("mediafilename")

                    Dim filetype As String = ""
                    ' Lowercasing lets CheckFileVideo match mixed case, e.g. "Clip.WMV" gives
                    ' ".wmv" and then "video/x-ms-wmv".
                    filetype = IO.Path.GetExtension(tb.Rows(0)("mediafilename")).ToLower

                    Dim filevd As String = ""
                    filevd = CheckFileVideo(filetype)

                    MediaFileName.InnerHtml = "ชื่อไฟล์ : " & Server.HtmlEncode(tb.Rows(0)("mediafilename").ToString())

                    ' The URL is HTML-encoded because it is placed inside double-quoted attribute
                    ' values in the markup below.
                    Dim filesrc As String = Server.HtmlEncode(filename)

                    ' The type attribute is empty when CheckFileVideo does not recognise the
                    ' extension.
                    mediaplayer.InnerHtml = "<object type=""" & filevd & """ data=""" & filesrc & """ width=""430"" height=""320"">"
                    mediaplayer.InnerHtml += "<param name=""url"" value=""" & filesrc & """ />"
                    mediaplayer.InnerHtml += "<param name=""src"" value=""" & filesrc & """ />"
                    mediaplayer.InnerHtml += "<param name=""autostart"" value=""true"" />"
                    mediaplayer.InnerHtml += "<param name=""sound"" value=""false"" />"
                    mediaplayer.InnerHtml += "<param name=""controller"" value=""true"" />"
                    mediaplayer.InnerHtml += "</object>"

                End If
            End If
        End If

    End Sub

    Private Function ListMediaFile(ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objDB As POSMySQL.POSControl.CDBUtil, ByVal mediaID As Integer) As DataTable
        ' Only the first returned row is read by Page_Load.
        Return objDB.List("SELECT * FROM mediaplayer WHERE mediaid=" & mediaID, objCnn)
    End Function

    Public Function CheckFileVideo(ByVal ExtFile As String) As String
        Dim videoType As String = ""

        ' Matching is exact, so any other extension, such as ".mp4", returns "".
        Select Case ExtFile
            Case ".avi"
                videoType = "video/x-msvideo"
            Case ".mpeg"
                videoType = "video/mpeg"
            Case ".wmv"
                videoType = "video/x-ms-wmv"
        End Select

        Return videoType
    End Function

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' Unload runs after rendering, so the connection stays open for the whole page lifecycle.
        objCnn.Close()
    End Sub
End Class
