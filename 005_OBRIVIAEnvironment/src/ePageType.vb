' Lists the kinds of page, numbered 0 to 7, each tagged with a lowercase string key through the
' StringValue attribute.
Imports OBRIVIA.Utilities.General

Public Enum ePageType
    <StringValue("view")> View = 0
    <StringValue("edit")> Edit = 1
    <StringValue("list")> List = 2
    ''' <summary>
    ''' The string keys use underscores, such as edit_table, so they differ from the member names.
    ''' </summary>
    <StringValue("edit_table")> EditTable = 3
    <StringValue("generic")> Generic = 4
    <StringValue("process_params")> ProcessParams = 5
    <StringValue("report_params")> ReportParams = 6
    <StringValue("search")> Search = 7
End Enum
