''' <summary>
''' Integer codes where Standard is -1, StoredProcedure 0, and each later member counts up by one to
''' Workflow at 11.
''' </summary>
Public Enum eProcessType As Integer
    Standard = -1
    StoredProcedure = 0
    Dllprocess
    Redirect
    JavaScript
    WebService
    VBEmbedded
    CSharpEmbedded
    ObjectLink
    PageLink
    ReportLink
    HelpLink
    Workflow
End Enum
