' Describes the reports an object can run and loads a full report definition with its parameters
' from the database. ObjectReport carries the shared report fields, and ReportSettings extends it
' with path, filter and parameter data filled by LoadReport from a stored procedure's result set.
' LoadReport reads three tables in a fixed order: report settings, then parameters into Params,
' then dependency rows that link parameters already in Params to each other. The collections key
' reports by ReportName and return False instead of throwing when an add or remove fails.
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Localization


<Serializable()>
Public Class ObjectReport


#Region "Attributes"

    Public ReportName As String
    Public ReportDescrip As String

    Public ReportTypeId As String
    Public Order As Integer
    Public IconClass As String

    Public SqlEnabled As String
    Public SQLEnabledDescrip As String

    ''' <summary>
    ''' Pipe-separated value lists, readable only as arrays through EnabledValues and
    ''' DisabledValues.
    ''' </summary>
    Friend _EnabledValues As String
    Friend _DisabledValues As String

    Public MaxRows As Integer
    Public ReportMode As Reporting.eReportModes

    Public EnabledProperty As String

#End Region
    ''' <summary>
    ''' Filled by LoadReport from a count column, not from Params.Count, and HasParameters depends
    ''' on it alone.
    ''' </summary>
    Public ParamCount As Integer = 0

    Public ParamsTargetId As String
    Public LoadProcessName As String

#Region "Constructor"

    Public Sub New()

    End Sub

#End Region

#Region "Global Functions"

    ''' <summary>
    ''' A blank string yields an empty array; otherwise it splits on "|", keeping empty items, so
    ''' "A||B" gives three entries with an empty middle one. Each call builds a new array.
    ''' </summary>
    Public Function EnabledValues() As String()
        If Util.IsBlank(_EnabledValues) Then
            Return (New String() {})
        Else
            Return _EnabledValues.Split("|"c)
        End If

    End Function

    Public Function DisabledValues() As String()
        If Util.IsBlank(_DisabledValues) Then
            Return (New String() {})
        Else
            Return _DisabledValues.Split("|"c)
        End If

    End Function

#End Region

#Region "Properties"


    ''' <summary>
    ''' True only for a count above zero; zero or a negative count reads as no parameters.
    ''' </summary>
    Public ReadOnly Property HasParameters() As Boolean
        Get
            If ParamCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region


End Class

<Serializable()>
Public Class ObjectReportCollection
    Inherits ClassCollection(Of ObjectReport)

    Public Sub New()
    End Sub

    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub


    Public Overloads Function Add(ByVal ObjectReport As ObjectReport) As Boolean

        Try
            ' Keys by ReportName; a duplicate or failed add becomes False rather than an
            ' exception.
            Add(ObjectReport.ReportName, ObjectReport)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Overloads Function Remove(ByVal ObjectReport As ObjectReport) As Boolean

        Try
            Remove(ObjectReport.ReportName)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Overloads Function Contains(ByVal ObjectName As String) As Boolean

        Try
            ' Despite the parameter name, this matches report names, since Add keys entries by
            ' ReportName.
            Return Keys.Contains(ObjectName)
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class

'=====================================================================================
'=====================================================================================

<Serializable()>
Public Class ReportSettings
    Inherits ObjectReport

#Region "Attributes"
    Public ReportPath As String
    ''' <summary>
    ''' Stays False unless the loaded result set has this column; UseTLS1_2 works the same way.
    ''' </summary>
    Public FilterReportReplacingSentence As Boolean = False
    Public AdditionalWhere As String

    Public NoFilter As Boolean

    ''' <summary>
    ''' Created with the object so LoadReport can add parameters straight away.
    ''' </summary>
    Public Params As ObjectReportsParamCollection = New ObjectReportsParamCollection
    Public UseTLS1_2 As Boolean = False
#End Region
#Region "Constructor"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads the named report at construction and throws a LocalizedException if it cannot.
    ''' </summary>
    Public Sub New(ReportName As String)
        LoadReport(ReportName)
    End Sub

    ''' <summary>
    ''' The order of the three loops matters: the dependency loop looks up parameters by name in
    ''' Params, so the parameter rows must already be loaded.
    ''' </summary>
    Private Sub LoadReport(ByVal ReportName As String)

        Dim dm As Data.DataManager = Nothing
        Dim col As New OBRIVIA.Utilities.General.BaseCollection

        Dim ds As New DataSet

        Try

            ' Created inside Try so a failing connection is wrapped like any other error; dm
            ' starts as Nothing so Finally can tell whether it exists.
            dm = New Data.DataManager(Tags.cDataBase_Config, False, Nothing)
            col.Add(Tags.ReportName, ReportName)

            ' A False result means the call failed; its LastException is thrown and then wrapped
            ' in the Catch below.
            If dm.ExecuteStoredResult(Tags.GetReport, col, ds, Tags.cRead) Then

                ' Every row overwrites the same fields, so with several rows the last one wins and
                ' with none the fields keep their defaults.
                For Each r As DataRow In ds.Tables(Tags.cReportSettingsTable).Rows

                    Me.ReportName = r(Tags.ReportName).ToString
                    Me.ReportDescrip = r(Tags.ReportDescrip).ToString
                    Me.ReportTypeId = r(Tags.ReportTypeId).ToString

                    Me.ReportPath = r(Tags.ReportPath).ToString
                    Me.AdditionalWhere = r(Tags.AdditionalWhere).ToString
                    ' A DBNull in a column converted straight to Boolean or Integer like this one
                    ' throws, and the error surfaces as the wrapped exception.
                    Me.NoFilter = r(Tags.NoFilter)

                    Me.ParamCount = r(Tags.ParamsCount)

                    Me.Order = r(Tags.Order)
                    Me.IconClass = r(Tags.IconClass).ToString

                    Me.ReportMode = Reporting.CrystalReportModes.getReportMode(r(Tags.ReportMode).ToString)

                    Me.ParamsTargetId = r(Tags.ParamsTargetId).ToString()
                    ' Columns that may be absent from the result set are checked first, so a
                    ' result without them still loads and keeps the field defaults.
                    If r.Table.Columns.Contains(Tags.LoadProcessName) Then
                        Me.LoadProcessName = r(Tags.LoadProcessName).ToString
                    End If
                    If r.Table.Columns.Contains(Tags.FilterReportReplacingSentence) Then
                        Me.FilterReportReplacingSentence = r(Tags.FilterReportReplacingSentence)
                    End If
                    If r.Table.Columns.Contains(Tags.UseTLS1_2) Then
                        Me.UseTLS1_2 = r(Tags.UseTLS1_2)
                    End If
                Next

                Dim Param As ObjectReportsParam

                For Each r As DataRow In ds.Tables(TablesAndViews.ReportsParametersView).Rows

                    Param = New ObjectReportsParam
                    With Param

                        .ReportName = r(Tags.ReportName).ToString
                        .Name = r(Tags.PropertyName).ToString
                        .ClientReadOnly = r(Tags.ReadOnly)
                        ' The table stores visibility, so Hide is its negation.
                        .Hide = Not CBool(r(Tags.Visible))
                        .PropertyTypeId = r(Tags.PropertyTypeId).ToString
                        ._SQlSentence = r(Tags.SqlComboSentence).ToString
                        ._SQLValueField = r(Tags.SqlValueField).ToString
                        If r.Table.Columns.Contains(Tags.OnChangeFunction) Then
                            ._OnChangeJsFunction = r(Tags.OnChangeFunction).ToString
                        End If
                        .Label = r(Tags.PropertyLabel).ToString
                        .IsRequired = r(Tags.IsRequired)
                        ._Mask = r(Tags.Mask).ToString
                        ._DecimalPlaces = r(Tags.DecimalPositions).ToString
                        .LabelStyle = r(Tags.LabelStyle).ToString
                        If r.Table.Columns.Contains(Tags.Placeholder) Then
                            .Placeholder = r(Tags.Placeholder).ToString
                        End If
                        .DefaultValue = r(Tags.DefaultValue).ToString
                        If r.Table.Columns.Contains(Tags.ControlClass) Then
                            .CssClass = r(Tags.ControlClass).ToString
                        End If
                        If r.Table.Columns.Contains(Tags.HelpId) Then
                            .HelpId = r(Tags.HelpId).ToString
                        End If
                        .ControlType = r(Tags.ControlType).ToString
                        ._WebComponent = r(Tags.WebComponent).ToString
                        ._IconClass = r(Tags.IconClass).ToString
                        .Style = r(Tags.Style).ToString
                        ._ValidatorMessage = r(Tags.ValidatorMessage).ToString
                        ._RegExp = r(Tags.RegExp).ToString
                        ._RegExpText = r(Tags.RegExpText).ToString
                        ._SQLValidator = r(Tags.SQLValidator).ToString
                        ._SQLFilter = r(Tags.SqlFilter).ToString
                        .ConnStringId = r(Tags.ConnStringId).ToString
                        ._Autoselect = r(Tags.AutoSelect)
                        ._SearchFunction = r(Tags.SearchFunction).ToString
                        ._SQLDisplayField = r(Tags.DisplayField).ToString
                        ._FormatString = r(Tags.Format).ToString
                        .TargetIdLink = r(Tags.TargetId).ToString
                        ._ExtensionId = r(Tags.ExtensionId).ToString
                        .ObjNameLink = r(Tags.ObjNameLink).ToString
                        .ObjWhereLink = r(Tags.ObjWhereLink).ToString
                        ' Must follow the PropertyTypeId assignment, because the data type is
                        ' derived from it.
                        ._DataType = GetDataType(.PropertyTypeId)
                        ._ToolbarName = r(Tags.ToolbarName).ToString
                        ' These optional fields are set only when the column exists and holds a
                        ' non-blank value, so a blank cell leaves the property's own default.
                        If r.Table.Columns.Contains(Tags.MaxLength) AndAlso Not Util.IsBlank(r(Tags.MaxLength)) Then
                            ._MaxNumOfChars = r(Tags.MaxLength)
                        End If
                        If r.Table.Columns.Contains(Tags.ControlWidth) AndAlso Not Util.IsBlank(r(Tags.ControlWidth)) Then
                            .Width = r(Tags.ControlWidth)
                        End If
                        If r.Table.Columns.Contains(Tags.MinValue) AndAlso Not Util.IsBlank(r(Tags.MinValue)) Then
                            ._MinValue = r(Tags.MinValue).ToString
                        End If
                        If r.Table.Columns.Contains(Tags.MaxValue) AndAlso Not Util.IsBlank(r(Tags.MaxValue)) Then
                            ._MaxValue = r(Tags.MaxValue).ToString
                        End If
                        ' Blankness is tested on the string form here, unlike the checks above.
                        If r.Table.Columns.Contains(Tags.DropDownRows) AndAlso Not Util.IsBlank(r(Tags.DropDownRows).ToString) Then
                            .DropDownRows = r(Tags.DropDownRows)
                        End If

                    End With
                    Params.Add(Param)
                Next

                ' Each dependant row produces two mirrored entries. Take a row whose property
                ' is "Country" and whose dependant is "City". Country's DependingProperties gets
                ' an entry pointing at City, and City's DependingFrom gets an entry pointing back
                ' at Country.
                Dim d As ObjectDependantProperty
                Dim f As ObjectDependantProperty
                ' Both lookups expect the parameter rows above to include the named property and
                ' its dependant.
                For Each r As DataRow In ds.Tables(TablesAndViews.ReportDependantsPropertiesView).Rows
                    d = New ObjectDependantProperty
                    d.ConnStringId = r(Tags.ConnStringId).ToString
                    d.ObjectName = r(Tags.ReportName).ToString
                    Dim ParentProperty As String = r(Tags.PropertyName).ToString
                    d.SQLValue = r(Tags.DependantSqlValue).ToString
                    d.SQLComboSentence = r(Tags.DependantSqlCombo).ToString
                    d.SQLComboFilter = r(Tags.DependentComboFilter).ToString
                    d.SQLEnabled = r(Tags.DependantSqlEnabled).ToString
                    d.EnabledValues = r(Tags.DependantEnabledValues).ToString
                    d.DisabledValues = r(Tags.DependantDisabledValues).ToString
                    d.SQLVisible = r(Tags.DependentSqlVisible).ToString
                    d.VisibleValues = r(Tags.DependentVisibleValues).ToString
                    d.HiddenValues = r(Tags.DependentHiddenValues).ToString
                    d.SQLClass = r(Tags.DependentSqlClass).ToString
                    d.SQLRequired = r(Tags.DependentSqlRequired).ToString
                    d.RequiredValues = r(Tags.DependantRequiredValues).ToString
                    d.NotRequiredValues = r(Tags.DependantNotRequiredValues).ToString
                    d.PropertyValue = r(Tags.DependantValue).ToString
                    d.CusPropName = r(Tags.DependentCusPropName).ToString
                    d.SQLCustomProperty = r(Tags.DependentCusPropValue).ToString
                    d.PropertyName = ParentProperty

                    d.DependantPropertyName = r(Tags.DependantProperty).ToString
                    Params.Item(d.PropertyName).DependingProperties.Add(d)

                    f = New ObjectDependantProperty
                    ' f starts as a copy of d; the two lines below swap property and dependant so
                    ' the same link is stored from the dependant's side.
                    f.CloneFrom(d)
                    f.PropertyName = r(Tags.DependantProperty).ToString
                    f.DependantPropertyName = ParentProperty
                    Params.Item(f.PropertyName).DependingFrom.Add(f)
                Next
            Else
                Throw dm.LastException
            End If

        Catch ex As Exception

            ' Every failure, including a missing column or bad conversion, is rethrown with the
            ' report name as message argument and the original as inner exception.
            Throw New OBRIVIA.Exceptions.LocalizedException(ex, Tags.UnableToGetReportingInfo, New String() {ReportName})

        Finally
            ' Runs on success and failure alike, so the dataset is always disposed and an opened
            ' DataManager closed.
            ds.Dispose()
            If dm IsNot Nothing Then
                dm.Close()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Matches a lowercased type id against the tag constants, mapping the integer type to Long and
    ''' anything unmatched to String. PropertyTypeId comes from ToString, so it is never Nothing
    ''' here.
    ''' </summary>
    Private Function GetDataType(ByVal PropType As String) As System.Type

        Select Case PropType.ToLower
            Case Tags.cBoolType, Tags.cBit

                Return GetType(Boolean)
            Case Tags.cDateTimeType, Tags.cDateType
                Return GetType(DateTime)
            Case Tags.cDecimalType
                Return GetType(Decimal)
            Case Tags.cInteger
                Return GetType(Long)
            Case Else
                Return GetType(String)
        End Select

    End Function

#End Region


End Class

<Serializable()>
Public Class ReportsCollection
    Inherits ClassCollection(Of ReportSettings)

    Public Overloads Function Add(ByVal aReportSettings As ReportSettings) As Boolean

        Try
            ' A Nothing ReportName makes ToString throw, and the Catch turns that into False.
            Add(aReportSettings.ReportName.ToString, aReportSettings)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Public Overloads Function Remove(ByVal aReportSettings As ReportSettings) As Boolean

        Try
            Remove(aReportSettings.ReportName.ToString)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Overloads Function Contains(ByVal ReportName As String) As Boolean

        Try
            ' Matches keys, which are the report names used by Add.
            Return Keys.Contains(ReportName)
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class


#Region "Report Parameters"
''' <summary>
''' A report parameter: an ObjectProperty plus the report it belongs to and the raw type id
''' GetDataType reads.
''' </summary>
<Serializable()>
Public Class ObjectReportsParam
    Inherits ObjectProperty

    Private _ReportName As String
    Public Property ReportName As String
        Get
            Return _ReportName
        End Get
        Set(value As String)
            _ReportName = value
        End Set
    End Property

    ''' <summary>
    ''' Type id of the parameter's value (bool, bit, datetime, date, decimal, integer, ...), from
    ''' which LoadReport derives its DataType.
    ''' </summary>
    Public Property PropertyTypeId As String

End Class

''' <summary>
''' Adds nothing to ObjectPropertyCollection; LoadReport uses its Item lookup by property name.
''' </summary>
<Serializable()>
Public Class ObjectReportsParamCollection
    Inherits ObjectPropertyCollection

End Class

#End Region
