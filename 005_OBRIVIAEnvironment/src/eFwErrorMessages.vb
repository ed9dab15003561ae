''' <summary>
''' Messages of MasterTable and ModulePagers, passed as the message text of LocalizedException (not
''' an Enum: an Enum member would reach the exception as its number). The ones with placeholders
''' are String.Format patterns filled by the ParamArray constructors: {0} is always the table name.
''' </summary>
Friend NotInheritable Class eFwErrorMessages

    Private Sub New()
    End Sub

    ' No placeholders (the constructors that take a severity do not format).
    Public Const UndefinedError As String = "An undefined error occurred while reading a column of the master table."
    Public Const ModulePagerLoad As String = "Could not load the module pagers."

    ' {0} table name.
    Public Const GetConnStringForMastertableFailed As String = "Could not find the connection of the master table {0}."
    Public Const UnauthorizedMastertableReadOper As String = "You are not allowed to read the master table {0}."
    Public Const CantInsertMastertable As String = "You are not allowed to insert rows in the master table {0}."
    Public Const CantUpdateMastertable As String = "You are not allowed to update rows of the master table {0}."
    Public Const CantDeleteMasterTable As String = "You are not allowed to delete rows of the master table {0}."
    Public Const MasterTableSelect As String = "Could not read the master table {0}."
    Public Const MasterTableInsert As String = "Could not insert the row in the master table {0}."
    Public Const MasterTableUpdate As String = "Could not update the row of the master table {0}."
    Public Const MasterTableDelete As String = "Could not delete the row of the master table {0}."
    Public Const UnableToGetSchema As String = "Could not read the columns of the master table {0}."

    ' {0} table name, {1} condition.
    Public Const MastertableSelectFailed As String = "Could not read the master table {0} with the condition {1}."

    ' {0} table name, {1} column name.
    Public Const MasterTableListValues As String = "Could not load the list of values of the column {1} of the master table {0}."

    ' {0} table name, {1} database message, {2} SQL sentence.
    Public Const FailedInsertingMastertable As String = "The insert in the master table {0} failed: {1} ({2})"
    Public Const NoLastAutoincrementFound As String = "The insert in the master table {0} gave no new key: {1} ({2})"
    Public Const FailedUpdatingMastertable As String = "The update of the master table {0} failed: {1} ({2})"
    Public Const FailedDeletingMastertable As String = "The delete in the master table {0} failed: {1} ({2})"

End Class
