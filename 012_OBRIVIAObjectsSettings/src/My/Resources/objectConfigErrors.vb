Namespace My.Resources

    ''' <summary>
    ''' Messages of the errors ObjectSettings raises (translated in the Exceptions area). Those
    ''' raised with arguments are formats: {0} and {1} as noted.
    ''' </summary>
    Friend NotInheritable Class objectConfigErrors

        ''' <summary>
        ''' Private constructor keeps the class from being instantiated, so callers read the
        ''' constants through the class name.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' No message from here through ErrorConversionType has a placeholder, so each reads the
        ''' same whether or not arguments reach a formatter.
        ''' </summary>
        Public Const ErrorGetBasic As String = "The basic configuration of the object could not be read."
        Public Const ErrorGetDataViews As String = "The data views of the object could not be read."
        Public Const ErrorGetGridViews As String = "The grid views of the object could not be read."
        Public Const ErrorGetTemplates As String = "The templates of the object could not be read."
        ''' <summary>
        ''' This message and ErrorGetRelatedBy name the two directions of a relation;
        ''' ErrorLoadingRelation and ErrorLoadingRelatedBy below cover the same pair and add the
        ''' object name.
        ''' </summary>
        Public Const ErrorGetRelatedObjects As String = "The related objects of the object could not be read."
        Public Const ErrorGetRelatedBy As String = "The objects related to the object could not be read."
        Public Const ErrorGetFields As String = "The fields of the object could not be read."
        Public Const ErrorGetProcesses As String = "The processes of the object could not be read."
        Public Const ErrorGetReports As String = "The reports of the object could not be read."
        Public Const ErrorGetSearchSettings As String = "The search settings of the object could not be read."
        Public Const ErrorLoadingProperties As String = "The properties of the object could not be loaded."
        Public Const ErrorLoadingViews As String = "The data views of the object could not be loaded."
        Public Const ErrorGeneratingSql As String = "The default value of a field could not be read."
        Public Const ErrorConversionType As String = "A field type could not be converted."
        ' {0} table.
        Public Const ErrorGeneratingSelect As String = "The select sentence of table {0} could not be built."
        ''' <summary>
        ''' This message and the next two take the table name as {0}, as ErrorGeneratingSelect does.
        ''' </summary>
        Public Const ErrorFieldString As String = "The field list of table {0} could not be built."
        Public Const ErrorFieldStringDemand As String = "The field list of table {0} could not be read."
        Public Const ErrorLoadingDefaults2 As String = "The default values of table {0} could not be loaded."
        ' {0} an entry of the fields to load.
        Public Const ErrorViewKeys As String = "The view key {0} is not a field of the object."
        ' {0} object.
        Public Const ErrorLoadingFields As String = "The fields of object {0} could not be loaded."
        ''' <summary>
        ''' Through ErrorLoadingReports, each message takes only the object name as {0}, as
        ''' ErrorLoadingFields does.
        ''' </summary>
        Public Const ErrorLoadingDependencies As String = "The property dependencies of object {0} could not be loaded."
        Public Const ErrorLoadingSearchSettings As String = "The search settings of object {0} could not be loaded."
        Public Const ErrorLoadingRelation As String = "The related objects of object {0} could not be loaded."
        Public Const ErrorLoadingRelatedBy As String = "The objects related to object {0} could not be loaded."
        Public Const ErrorLoadingTemplates As String = "The templates of object {0} could not be loaded."
        Public Const ErrorLoadingProcess As String = "The processes of object {0} could not be loaded."
        Public Const ErrorLoadingReports As String = "The reports of object {0} could not be loaded."
        ' {0} object, {1} field or property.
        Public Const ErrorLoadingProperties_specific1 As String = "The property of field {1} of object {0} could not be built."
        ''' <summary>
        ''' The arguments are positional: {0} is the object and {1} the property, even where the
        ''' text names {1} first, as the message above does.
        ''' </summary>
        Public Const ErrorLoadingProperties_specific2 As String = "The definition of property {1} of object {0} could not be loaded."
        ''' <summary>
        ''' {1} is the property named by the dependency, which the object lacks; String.Format
        ''' throws FormatException if the caller supplies no second argument.
        ''' </summary>
        Public Const ErrorDependencyProperty As String = "Object {0} has a dependency of property {1}, which it does not have."

    End Class

End Namespace
