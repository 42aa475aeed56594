Imports System.Web
Imports System.IO
Imports System.Web.Script.Serialization
Imports System.Math

Public Class guardaimagen : Implements System.Web.IHttpHandler
    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request.Files.Count > 0 Then

            If context.Request.Files.Count > 0 Then
                Dim uploadfolder As String = context.Server.MapPath("~/images/")
                'If directory deesnt exist then create
                If Not IO.Directory.Exists(uploadfolder) Then
                    IO.Directory.CreateDirectory(uploadfolder)
                End If
                ' Get the uploaded image from the Files collection
                Dim httpPostedFile As HttpPostedFile = context.Request.Files(0)
                ' Only images are saved, as other files (.aspx) would run as server code
                Dim extension As String = Path.GetExtension(httpPostedFile.FileName).ToLowerInvariant()
                If Array.IndexOf({".jpg", ".jpeg", ".png", ".gif", ".bmp", ".webp"}, extension) < 0 Then
                    context.Response.StatusCode = 400
                    Return
                End If
                Dim filePath As String = Path.Combine(uploadfolder, Path.GetFileName(httpPostedFile.FileName))
                ' A name already taken gets a new one, so no image is overwritten
                If File.Exists(filePath) Then filePath = Path.Combine(uploadfolder, Guid.NewGuid().ToString("N") & extension)

                ' Save the uplodaed file to the server
                httpPostedFile.SaveAs(filePath)

                context.Response.ContentType = "text/plain"
                Dim serializer As New JavaScriptSerializer()
                Dim message = New With {.name = Path.GetFileName(filePath)}
                context.Response.Write(serializer.Serialize(message))
            End If
        End If
    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property
End Class
