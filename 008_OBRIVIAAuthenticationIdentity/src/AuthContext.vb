Imports Microsoft.AspNet.Identity.EntityFramework

''' <summary>
''' Identity Entity Framework context opened on the CS_CONN_NAME connection string.
''' </summary>
Public Class AuthContext
    Inherits IdentityDbContext(Of IdentityUser)

    Public Sub New()
        MyBase.New(CS_CONN_NAME)
    End Sub
End Class
