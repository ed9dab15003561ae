''' <summary>
''' The messages of EntityController (Controlers/UI), in plain English, and the place name its error log gives.
''' </summary>
Friend NotInheritable Class LNG

    ''' <summary>
    ''' The private constructor, together with NotInheritable, keeps the class from being created or
    ''' derived, so every message is read through the type name, as LNG.GetNeedObject.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each property is a shared read-only auto-property whose initializer runs once when the type
    ''' is initialized; callers can read the text but cannot assign it.
    ''' </summary>
    Public Shared ReadOnly Property GetControllerErrorLocationText As String = "EntityController"
    Public Shared ReadOnly Property GetEditingCommitError As String = "The changes could not be saved."
    Public Shared ReadOnly Property GetErrAddObject As String = "Error adding the object."
    Public Shared ReadOnly Property GetErrAddingObject As String = "The object could not be added."
    Public Shared ReadOnly Property GetErrCantAddUser As String = "No more users can be added under the current license."
    Public Shared ReadOnly Property GetErrDeletingCollection As String = "A collection can only be deleted with a where clause."
    Public Shared ReadOnly Property GetErrDeletingObject As String = "Error deleting the object."
    Public Shared ReadOnly Property GetErrGettingConfiguration As String = "The configuration could not be read."
    Public Shared ReadOnly Property GetErrGettingDataFrom As String = "The data of the object could not be read."
    Public Shared ReadOnly Property GetErrGettingDataView As String = "Error reading the data view."
    Public Shared ReadOnly Property GetErrGettingDataViewCount As String = "Error counting the rows of the data view."
    Public Shared ReadOnly Property GetErrGettingObject As String = "Error reading the object."
    Public Shared ReadOnly Property GetErrGettingObjectConfiguration As String = "Error reading the configuration of the object."
    Public Shared ReadOnly Property GetErrGettingProcesses As String = "Error reading the processes of the object."
    ''' <summary>
    ''' Same text as GetErrorGettingTemplate, but the two are separate properties, so rewording one
    ''' leaves the other unchanged and both must be edited to keep the messages alike.
    ''' </summary>
    Public Shared ReadOnly Property GetErrGettingTemplate As String = "The template could not be read."
    Public Shared ReadOnly Property GetErrGettingViewColumnsNames As String = "The column names of the view could not be read."
    Public Shared ReadOnly Property GetErrNoAccessToObject As String = "You have no access to this object."
    Public Shared ReadOnly Property GetErrObjectCantBeCreated As String = "You may not create this object."
    Public Shared ReadOnly Property GetErrObjectCantBeDeleted As String = "You may not delete this object."
    Public Shared ReadOnly Property GetErrObjectCantBeUpdated As String = "You may not change this object."
    Public Shared ReadOnly Property GetErrObjectTemplateById As String = "Error reading the template of the object by its id."
    Public Shared ReadOnly Property GetErrObjectTemplates As String = "Error reading the templates of the object."
    Public Shared ReadOnly Property GetErrUpdatingObject As String = "Error updating the object."
    Public Shared ReadOnly Property GetErrUserManagementProtected As String = "User management is protected by the license."
    Public Shared ReadOnly Property GetErrorDataReadingView As String = "The data view could not be read."
    ''' <summary>
    ''' Close in wording to GetErrDeletingObject but a separate value; the "Error ..." and "...
    ''' could not be ..." forms sit side by side for several actions, such as adding an object,
    ''' reading the data view and counting its rows.
    ''' </summary>
    Public Shared ReadOnly Property GetErrorDeletingObject As String = "The object could not be deleted."
    Public Shared ReadOnly Property GetErrorGettingTemplate As String = "The template could not be read."
    Public Shared ReadOnly Property GetErrorReadingTemplate As String = "Error reading the template."
    Public Shared ReadOnly Property GetErrorReadingViewCount As String = "The rows of the view could not be counted."
    Public Shared ReadOnly Property GetErrorReadingViewProcesses As String = "The processes could not be read."
    Public Shared ReadOnly Property GetInvalidTimeSpanValue As String = "The value is not a valid time span."
    ''' <summary>
    ''' None of these texts holds a placeholder such as {0}, so passing one through String.Format
    ''' adds no object name or id; the message reads the same on every call.
    ''' </summary>
    Public Shared ReadOnly Property GetNeedObject As String = "An object name is needed."
    Public Shared ReadOnly Property GetNeedTemplate As String = "A template id is needed."
    Public Shared ReadOnly Property GetNeedTemplateType As String = "A template type is needed."

End Class
