Imports System.Web.Mvc

''' <summary>
''' Base of the MVC controllers: their actions answer POST requests with Json(..), as large as the
''' request bodies that MyJsonValueProviderFactory reads; a process's reply (ProcessHelper) is written by Json.NET,
''' which writes its exception and the DataTables in its Data.
''' </summary>
Public MustInherit Class ElvavelController
    Inherits Controller

    Protected Overrides Function Json(data As Object, contentType As String, contentEncoding As System.Text.Encoding, behavior As JsonRequestBehavior) As JsonResult
        If TypeOf data Is Processing.ProcessManager.ProcessHelper Then Return New ProcessJsonResult With {.Data = data}
        Return New JsonResult With {.Data = data, .ContentType = contentType, .ContentEncoding = contentEncoding,
                                    .JsonRequestBehavior = behavior, .MaxJsonLength = Int32.MaxValue}
    End Function

    Private Class ProcessJsonResult
        Inherits JsonResult

        Public Overrides Sub ExecuteResult(context As ControllerContext)
            context.HttpContext.Response.ContentType = "application/json"
            context.HttpContext.Response.Write(Newtonsoft.Json.JsonConvert.SerializeObject(Data, New Newtonsoft.Json.JsonSerializerSettings With {.DateFormatHandling = Newtonsoft.Json.DateFormatHandling.MicrosoftDateFormat}))
        End Sub
    End Class

End Class
