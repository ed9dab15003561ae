''' <summary>
''' The messages of FormRecognizer's errors (translated by LocalizedException). Here in namespace OBRIVIA, where the
''' callers find it before the framework's own SR.
''' </summary>
Friend NotInheritable Class SR
    ''' <summary>No file came to analyse (also used when the files of the storage can't be listed).</summary>
    Friend Const CannotAnalyzeEmptyFile As String = "There is no file to analyse."
    ''' <summary>One of the five settings AzureCOG* is blank.</summary>
    Friend Const AzureCOGError As String = "The settings AzureCOGEndpoint, AzureCOGSubscriptionKey, AzureCOGStorageName, AzureCOGStorageKey and AzureCOGContainerName must all be set."
End Class
