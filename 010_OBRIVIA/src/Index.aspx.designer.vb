Option Strict On
Option Explicit On


Partial Public Class Index
End Class
