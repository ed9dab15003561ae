''' <summary>
''' The serialization keys of ObjectAditionalTableSettings, and the schema that every additional table reports.
''' </summary>
Friend NotInheritable Class ObjectAditionalTableSettingsStrings
    Public Const Parent As String = "Parent"
    Public Const Tablename As String = "TableName"
    Public Const Description As String = "Description"
    Public Const InsertType As String = "InsertType"
    Public Const UpdateType As String = "UpdateType"
    Public Const DeleteType As String = "DeleteType"
    Public Const InsertProcessName As String = "InsertProcessName"
    Public Const UpdateProcessName As String = "UpdateProcessName"
    Public Const DeleteProcessName As String = "DeleteProcessName"
    Public Const ConnStringId As String = "ConnStringId"
    Public Const KeyMap As String = "KeyMap"

    ''' <summary>
    ''' No schema: on MariaDB a schema is a database, and a table is found in the database of the connection
    ''' that its ConnStringId names. DataManager.QuoteName leaves a blank schema out.
    ''' </summary>
    Public Const Schema As String = ""
End Class
