' Holds one skin's identity, its CSS and LESS file lists, its LESS variables and its override
' text, and writes the variables' current values back to the configuration database. Code
' elsewhere in the assembly fills the Friend fields, while outside callers see read-only
' properties. updateCachedVars reads Variables and SkinId to build its statements.
Imports System.Web
Imports OBRIVIA.Data
Imports System.Text
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Utilities.General
<Serializable> _
Public Class Skin
    Friend _skinId As String
    Public ReadOnly Property SkinId() As String
        Get
            Return Me._skinId
        End Get
    End Property

    Friend _descrip As String
    Public ReadOnly Property Descrip() As String
        Get
            Return Me._descrip
        End Get
    End Property
    Public CssFiles As New List(Of LessFile)
    Friend _lessFiles As New List(Of LessFile)
    Friend _variables As New SkinVariables
    Friend _skinName As String
    Friend _dbType As eDBType
    Friend _cssOverrides As String
    Friend _scriptOverrides As String

    ''' <summary>
    ''' Returns the list itself, so any change the caller makes affects this skin.
    ''' </summary>
    Friend Function GetLessFiles() As List(Of LessFile)
        Return Me._lessFiles
    End Function

    Public ReadOnly Property Variables As SkinVariables
        Get
            Return Me._variables
        End Get
    End Property

    Public ReadOnly Property CssOverrides As String
        Get
            Return Me._cssOverrides
        End Get
    End Property

    Public ReadOnly Property ScriptOverrides As String
        Get
            Return Me._scriptOverrides
        End Get
    End Property
    ''' <summary>
    ''' Builds one UPDATE per variable into a single batch and runs it with one ExecuteSql call; the
    ''' result is True only when ExecuteSql reports a count above zero. A failure becomes a
    ''' High-severity LocalizedException, and the Finally block closes the connection in every case.
    ''' </summary>
    Public Function updateCachedVars(ConfConnstr As String, ConfDBType As eDBType) As Boolean

        Dim oDmConf As New DataManager(ConfConnstr, ConfDBType, 0)

        Try
            Dim sbSQL As New StringBuilder
            ' Each statement targets the variable row whose skin timestamp equals the VT_Timestamp
            ' of the SK_Skin row with this Skin_Id, found by a subquery.
            Dim sSQLGen As String = "UPDATE SK_SkinVariable SET Variable_Value = '{0}' WHERE VariableName = '{1}' AND Skin_VTS =(SELECT VT_Timestamp FROM SK_Skin WHERE Skin_Id = '{2}');"
            For Each oUserSkinVariable As LessVariable In Variables.Values
                ' Nulls become empty strings and single quotes are doubled so each value stays
                ' inside its SQL literal; for example, the value it's is written as 'it''s'.
                sbSQL.AppendLine(String.Format(sSQLGen, _
                                           If(oUserSkinVariable.VarValue, "").Replace("'", "''"), _
                                           If(oUserSkinVariable.VarName, "").Replace("'", "''"), _
                                           If(Me.SkinId, "").Replace("'", "''")))
            Next

            If (oDmConf.ExecuteSql(sbSQL.ToString()) > 0) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, "UpdateSkinError", LocalizedException.SeverityTypes.High, Nothing)
        Finally
            If oDmConf IsNot Nothing Then
                oDmConf.Close()
            End If
        End Try
    End Function
End Class

<Serializable> _
Public Class LessVariable
    Public VarValue As String
    Public VarName As String
    Public VarType As String

End Class

<Serializable> _
Public Class LessFile

    Public FileName As String
    Public CssId As String
    Public SkinId As String
    Public InBundle As Boolean
End Class

<Serializable> _
Public Class SkinVariables
    Inherits ClassCollection(Of LessVariable)

End Class
