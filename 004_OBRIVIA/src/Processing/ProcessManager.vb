Imports System.Reflection
Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Objects
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Utilities.General

Namespace Processing

    ''' <summary>
    ''' Runs a configured process (012's ProcessConfig): the method cpr_method_name of the class cpr_class_name, found
    ''' in the assembly cpr_file or else in any assembly of the program, called by reflection with the entity, the
    ''' process's parameters and ByRef the ProcessHelper that it fills.
    ''' </summary>
    Public Class ProcessManager

        ''' <summary>What a process hands back; its replies (Json.NET) hold its public properties but the token.</summary>
        <Serializable, Newtonsoft.Json.JsonObject>
        Public Class ProcessHelper
            Public Property Success As Boolean
            Public Property LastException As Exception
            Public Property JSCode As String
            Public Property Data As New BaseCollection()
            <NonSerialized> Private _token As ConfToken
            <Newtonsoft.Json.JsonIgnore>
            Public Property ConfToken As ConfToken
                Get
                    Return _token
                End Get
                Set(value As ConfToken)
                    _token = value
                End Set
            End Property
            Public Property WarningMessage As String
            Public Property SuccessMessage As String

            Public Sub New()
            End Sub
        End Class

        ''' <summary>The form that sent a process its values (the entity, the values by name, the property changed).</summary>
        Public Class FormSender
            Public Property Entity As IEntity
            Public Property FormValues As BaseCollection
            Public Property PropertyName As String
        End Class

        ''' <summary>What a form process asks the form to change on one property.</summary>
        Public Class FormAction
            Public Property PropertyName As String
            Public Property changeEnabled As Boolean
            Public Property newEnabled As Boolean
            Public Property changeValue As Boolean
            Public Property newValue As Object
            Public Property changeSQL As Boolean
            Public Property newSQL As String
            Public Property newSqlItems As Object
            Public Property changeVisibility As Boolean
            Public Property newVisibility As Boolean
            Public Property changeRequired As Boolean
            Public Property newRequired As Boolean
        End Class

        ''' <summary>A parameter of a process: its name, value type and control type.</summary>
        Public Class BasicParam
            Public Property Name As String
            Public Property ParamType As String
            Public Property ControlType As String
        End Class

        Private ReadOnly _token As ConfToken

        Public ReadOnly Property Config As ProcessConfig

        ''' <summary>What the last run of a form process (one that takes run's FormSender) returned for its form.</summary>
        Public Property FormActions As List(Of FormAction)

        Public Sub New(processName As String, token As ConfToken)
            _token = token
            Config = New ProcessConfig(processName)
            If String.IsNullOrEmpty(Config.ProcessName) Then Config.ProcessName = processName
        End Sub

        ''' <summary>Runs the process by name on the object ObjectName (an entity, or a collection) met by ObjectWhere.</summary>
        Public Shared Function execProcess(processName As String, objectName As String, objectWhere As String, params As KeyValuePairs(), token As ConfToken) As ProcessHelper
            Dim entity As IEntity = Nothing
            If Not String.IsNullOrWhiteSpace(objectName) Then
                If token.ObjectsConfiguration(objectName).IsCollection Then
                    entity = New EntityCollection(objectName, objectWhere, token)
                Else
                    entity = New EntityObject(objectName, objectWhere, token)
                End If
            End If
            Return New ProcessManager(processName, token).run(entity, params, True)
        End Function

        ''' <summary>Runs the process; the chain's later steps are not configured anywhere yet, so this is the one step.</summary>
        Public Function runProcessChain(entity As IEntity, params As KeyValuePairs(), Optional lastProcessName As String = Nothing) As ProcessHelper
            Return run(entity, params, True)
        End Function

        ''' <summary>
        ''' Calls the configured method. A parameter of an entity type gets the entity, a ByRef ProcessHelper the helper,
        ''' any other the value of params with its name (else the one in its place whose key names no parameter), converted
        ''' to its type (JSON text read into a type that is not a simple one). Success is the method's Boolean result (for
        ''' other results, True unless the process set it); an exception gives Success False and the exception. Each other
        ''' ByRef argument comes back in Data under its parameter's name (a REST reply as its StatusCode and Content).
        ''' </summary>
        Public Function run(entity As IEntity, params As KeyValuePairs(), Optional checkSecurity As Boolean = True, Optional sender As FormSender = Nothing) As ProcessHelper
            Dim ret As New ProcessHelper With {.ConfToken = _token}
            Try
                If checkSecurity AndAlso entity IsNot Nothing AndAlso _token IsNot Nothing AndAlso
                   Not _token.UserSecurity.CanRunProcess(entity.Configuration, Config.ProcessName) Then
                    Throw New UnauthorizedAccessException("Process " & Config.ProcessName & " denied on " & entity.Name)
                End If
                Dim method As MethodInfo = FindMethod(Nothing)
                Dim ps As ParameterInfo() = method.GetParameters()
                Dim args(ps.Length - 1) As Object
                Dim given As KeyValuePairs() = If(params, New KeyValuePairs() {})
                Dim position As Integer = 0
                Dim retIndex As Integer = -1
                For i As Integer = 0 To ps.Length - 1
                    Dim t As Type = If(ps(i).ParameterType.IsByRef, ps(i).ParameterType.GetElementType(), ps(i).ParameterType)
                    If t Is GetType(ProcessHelper) Then
                        args(i) = ret
                        retIndex = i
                    ElseIf GetType(IEntity).IsAssignableFrom(t) Then
                        args(i) = entity
                    ElseIf t Is GetType(FormSender) Then
                        args(i) = sender
                    Else
                        Dim kv As KeyValuePairs = given.FirstOrDefault(Function(p) p IsNot Nothing AndAlso String.Equals(p.Key, ps(i).Name, StringComparison.OrdinalIgnoreCase))
                        If kv Is Nothing AndAlso position < given.Length AndAlso given(position) IsNot Nothing AndAlso
                           Not ps.Any(Function(p) String.Equals(p.Name, given(position).Key, StringComparison.OrdinalIgnoreCase)) Then kv = given(position)
                        position += 1
                        args(i) = ConvertTo(If(kv Is Nothing, If(ps(i).HasDefaultValue, ps(i).DefaultValue, Nothing), kv.Value), t)
                    End If
                Next
                Dim target As Object = If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType))
                ret.Success = True
                Dim result As Object = method.Invoke(target, args)
                FormActions = TryCast(result, List(Of FormAction))
                If retIndex >= 0 AndAlso args(retIndex) IsNot Nothing Then ret = DirectCast(args(retIndex), ProcessHelper)
                If TypeOf result Is Boolean Then ret.Success = CBool(result)
                For i As Integer = 0 To ps.Length - 1
                    If Not ps(i).ParameterType.IsByRef OrElse i = retIndex Then Continue For
                    Dim rest As RestSharp.IRestResponse = TryCast(args(i), RestSharp.IRestResponse)
                    ret.Data(ps(i).Name) = If(rest Is Nothing, args(i), New BaseCollection From {{"StatusCode", rest.StatusCode}, {"Content", rest.Content}})
                Next
            Catch ex As TargetInvocationException
                ret.Success = False
                ret.LastException = If(ex.InnerException, ex)
            Catch ex As Exception
                ret.Success = False
                ret.LastException = ex
            End Try
            Return ret
        End Function

        Private Shared Function ConvertTo(value As Object, t As Type) As Object
            Dim token As Newtonsoft.Json.Linq.JToken = TryCast(value, Newtonsoft.Json.Linq.JToken)
            If token IsNot Nothing AndAlso Not t.IsInstanceOfType(token) Then value = If(TypeOf token Is Newtonsoft.Json.Linq.JValue, DirectCast(token, Newtonsoft.Json.Linq.JValue).Value, token.ToString(Newtonsoft.Json.Formatting.None))
            If value Is Nothing OrElse TypeOf value Is DBNull OrElse
               (TypeOf value Is String AndAlso Not t.IsInstanceOfType(value) AndAlso String.IsNullOrWhiteSpace(CStr(value))) Then Return If(t.IsValueType, Activator.CreateInstance(t), Nothing)
            If t.IsInstanceOfType(value) Then Return value
            Dim u As Type = If(Nullable.GetUnderlyingType(t), t)
            If TypeOf value Is String AndAlso Type.GetTypeCode(u) = TypeCode.Object Then Return Newtonsoft.Json.JsonConvert.DeserializeObject(CStr(value), u)
            Return Convert.ChangeType(value, u, System.Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The process's parameters, other than the entity and the ByRef ProcessHelper, by name as BasicParam (type
        ''' name as ParamType); False when the method is not found. assembliesPath: where generated assemblies are.
        ''' </summary>
        Public Function GetParamList(ByRef coll As BaseCollection, assembliesPath As String) As Boolean
            Try
                If coll Is Nothing Then coll = New BaseCollection()
                For Each p As ParameterInfo In FindMethod(assembliesPath).GetParameters()
                    Dim t As Type = If(p.ParameterType.IsByRef, p.ParameterType.GetElementType(), p.ParameterType)
                    If t Is GetType(ProcessHelper) OrElse GetType(IEntity).IsAssignableFrom(t) Then Continue For
                    coll(p.Name) = New BasicParam With {.Name = p.Name, .ParamType = t.Name}
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Compiles C# source (CodeDom's C# compiler; under Mono that is mcs) against the program's loaded assemblies into
        ''' path, as Process_&lt;hash of the code&gt;.dll, and returns that file. Throws with the compiler's errors.
        ''' </summary>
        Public Shared Function generateAssemblyFromCode(code As String, path As String) As String
            Dim hash As String
            Using sha As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()
                hash = BitConverter.ToString(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(code))).Replace("-", "").Substring(0, 16)
            End Using
            IO.Directory.CreateDirectory(path)
            Dim target As String = System.IO.Path.Combine(path, "Process_" & hash & ".dll")
            If IO.File.Exists(target) Then Return target
            Dim options As New CodeDom.Compiler.CompilerParameters() With {.OutputAssembly = target, .GenerateInMemory = False}
            For Each a As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                If Not a.IsDynamic AndAlso Not String.IsNullOrEmpty(a.Location) Then options.ReferencedAssemblies.Add(a.Location)
            Next
            Using provider As New Microsoft.CSharp.CSharpCodeProvider()
                Dim result As CodeDom.Compiler.CompilerResults = provider.CompileAssemblyFromSource(options, code)
                If result.Errors.HasErrors Then
                    Throw New InvalidOperationException(String.Join(System.Environment.NewLine, result.Errors.Cast(Of CodeDom.Compiler.CompilerError)().Where(Function(e) Not e.IsWarning).Select(Function(e) e.ToString())))
                End If
            End Using
            Return target
        End Function

        ''' <summary>
        ''' The configured method: its class in the assembly cpr_file (loaded from the program's folder when needed), in
        ''' the assembly generated from cpr_code when there is code and no file, or in any loaded one.
        ''' </summary>
        Private Function FindMethod(assembliesPath As String) As MethodInfo
            If String.IsNullOrWhiteSpace(Config.ClassName) OrElse String.IsNullOrWhiteSpace(Config.MethodName) Then
                Throw New InvalidOperationException("Process " & Config.ProcessName & " names no class and method")
            End If
            Dim assemblies As IEnumerable(Of Assembly) = AppDomain.CurrentDomain.GetAssemblies()
            If String.IsNullOrWhiteSpace(Config.File) AndAlso Not String.IsNullOrWhiteSpace(Config.Code) Then
                Dim folder As String = If(assembliesPath, IO.Path.Combine(IO.Path.GetTempPath(), "obrivia-processes"))
                assemblies = {Assembly.LoadFrom(generateAssemblyFromCode(Config.Code, folder))}
            ElseIf Not String.IsNullOrWhiteSpace(Config.File) Then
                Dim asmName As String = IO.Path.GetFileNameWithoutExtension(Config.File)
                Dim found As Assembly = assemblies.FirstOrDefault(Function(a) String.Equals(a.GetName().Name, asmName, StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then
                    Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, IO.Path.GetFileName(Config.File))
                    If Not IO.File.Exists(path) Then path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin", IO.Path.GetFileName(Config.File))
                    found = Assembly.LoadFrom(path)
                End If
                assemblies = {found}
            End If
            For Each a As Assembly In assemblies
                Dim t As Type = Nothing
                Try
                    t = a.GetType(Config.ClassName, False, True)
                    If t Is Nothing Then t = a.GetTypes().FirstOrDefault(Function(x) String.Equals(x.Name, Config.ClassName, StringComparison.OrdinalIgnoreCase) OrElse
                                                                                      x.FullName.EndsWith("." & Config.ClassName, StringComparison.OrdinalIgnoreCase))
                Catch ex As ReflectionTypeLoadException
                    Continue For
                End Try
                If t Is Nothing Then Continue For
                Dim m As MethodInfo = t.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance).
                    FirstOrDefault(Function(x) String.Equals(x.Name, Config.MethodName, StringComparison.OrdinalIgnoreCase))
                If m IsNot Nothing Then Return m
            Next
            Throw New MissingMethodException(Config.ClassName, Config.MethodName)
        End Function

    End Class

End Namespace
