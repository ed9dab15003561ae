Imports System.Web.Mvc

''' <summary>
''' Base of the MVC controllers: their actions answer POST requests with Json(..), as large as the
''' request bodies that MyJsonValueProviderFactory reads.
''' </summary>
Public MustInherit Class ElvavelController
    Inherits Controller

    Protected Overrides Function Json(data As Object, contentType As String, contentEncoding As System.Text.Encoding, behavior As JsonRequestBehavior) As JsonResult
        Return New JsonResult With {.Data = data, .ContentType = contentType, .ContentEncoding = contentEncoding,
                                    .JsonRequestBehavior = behavior, .MaxJsonLength = Int32.MaxValue}
    End Function

End Class
