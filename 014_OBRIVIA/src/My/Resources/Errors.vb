Namespace My.Resources

    ''' <summary>
    ''' Messages of UserProfile. The ones with placeholders are String.Format patterns.
    ''' </summary>
    Friend Module Errors
        ' {0} profile name, {1} user id.
        Public Const Error_Getting_Profile_for_name___user_id__ As String = "Could not get the profile {0} for the user id {1}."
        ' {0} profile name.
        Public Const Error_Loading_the_User_Profile_for_the_user__profile_name__ As String = "Could not load the user profile {0}."
        ' {0} interface level (Negative3 web, Negative2 mobile).
        Public Const Error_Loading_Resources__eInterface_ As String = "Could not load the scripts of the interface {0}."
        Public Const Error_loading_the_plugins As String = "Could not load the plugins."
    End Module

End Namespace
