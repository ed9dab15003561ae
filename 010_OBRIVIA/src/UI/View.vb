Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

Namespace UI

    ''' <summary>One record shown through a template of its object.</summary>
    Public NotInheritable Class View

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The template TemplateId (blank: the object's default one) of the record ObjectWhere finds, with the
        ''' properties the user may see and their values in Data and its body filled with them; the view is logged.
        ''' </summary>
        Public Shared Function GetViewTemplate(ObjectName As String, ObjectWhere As String, ModuleName As String, PageName As String, TemplateId As String) As Template
            Dim entity As New EntityObject(ObjectName, ObjectWhere, GlobalVars.ConfToken)
            If Not entity.CanView() Then Throw New Exceptions.LocalizedException(New UnauthorizedAccessException(ObjectName))
            Dim tpl As Template
            If Util.IsBlank(TemplateId) Then
                Dim all As TemplatesCollection = entity.GetTemplateList(Nothing)
                tpl = If(all.Values.FirstOrDefault(Function(t) t.IsDefault), all.Values.First()).Clone()
            Else
                tpl = entity.GetTemplate(TemplateId).Clone()
            End If
            tpl.WhereSentence = ObjectWhere
            tpl.Data = entity.BasicProperties(Nothing, True)
            tpl.Body = entity.ParseString(tpl.Body, False)
            entity.LogView()
            Return tpl
        End Function

    End Class

End Namespace
