' Builds a Swagger 2.0 description of the application's web API at a GET route and returns it as
' UTF-8 text. It uses the Microsoft.OpenApi object model to assemble the document.
' GetApiGenericDefinition derives the token and server addresses from the referring page, or from
' the request when there is no referrer, and then creates the document header. When a
' configuration flag matches, it calls the generic route helpers and then
' AddCustomObjectsOperations, which walks every configured object from cached settings. Each
' helper registers operations through AddRoute, which creates a path on first use and attaches one
' operation per HTTP method, so a path and method pair must not be registered twice. Request
' bodies are either free-form through FillBody or typed per property through FillBodyCollection,
' with FromFieldTypeToSwaggerType and FromStringToDefaultObject choosing the types and defaults.
Imports System.Net.Http
Imports System.Web.Http
Imports System.Linq.Enumerable
Imports System.Web
Imports System.IO
Imports OBRIVIA.Data
Imports OBRIVIA.Objects.Settings
Imports Microsoft.OpenApi.Models
Imports Microsoft.OpenApi.Writers
Imports Microsoft.OpenApi.Any
Imports System.Net.Http.Headers
Imports System.Text
Imports System.Web.UI
Imports OBRIVIA.Caching
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web
Imports Resources

Namespace WebApiControllers
    ''' <summary>
    ''' Each request builds a new OpenApiDocument, and every helper fills that same instance. The
    ''' only state kept beyond a request is the SystemObjectSettings entry in MyCache, which
    ''' ObtainSOSettings reads and refills.
    ''' </summary>
    Public Class WA_ApiDefinitionController
        Inherits ApiController

        ''' <summary> Obtains the def of the web API REST services </summary>
        <HttpGet, Route("webapi")>
        Public Function GetApiGenericDefinition() As HttpResponseMessage

            ' The initial value is always replaced by one of the two branches. The referrer wins
            ' when present, so the token address follows the page the caller came from rather than
            ' the address this request reached. A trailing '/' is removed before the cut below.
            Dim UrlRoot = StringTable.CachedText56()
            If HttpContext.Current.Request.UrlReferrer IsNot Nothing Then
                UrlRoot = HttpContext.Current.Request.UrlReferrer.AbsoluteUri.TrimEnd("/"c)
            Else
                UrlRoot = HttpContext.Current.Request.Url.AbsoluteUri.TrimEnd("/"c)
            End If

            ' The flag and the tag pair are decided together. When the setting matches, both the
            ' generic and the custom routes are added, and the first document tag keeps the same
            ' name and description that AddRoute gives every generic operation. Otherwise the
            ' first tag takes the alternative texts and Paths stays empty.
            Dim addGenericDefinitions As Boolean = False
            Dim tagName As String = StringTable.CachedText233()
            Dim tagDescri As String = StringTable.CachedText234()

            ' The configured value is lowercased before comparison, so its case does not matter;
            ' the comparison text must itself be lowercase for the branch to ever be taken.
            If Config.AppSettings(StringTable.CachedText235()).Value.ToString.ToLower = StringTable.CachedText1() Then
                addGenericDefinitions = True
            Else
                tagName = StringTable.CachedText236()
                tagDescri = StringTable.CachedText237()
            End If

            ' Everything from the last occurrence of the separator text onward is dropped, and a
            ' fixed suffix is appended. The result becomes both RefreshUrl and TokenUrl of the
            ' password flow declared next.
            UrlRoot = UrlRoot.Substring(0, UrlRoot.LastIndexOf(StringTable.CachedText238()))
            UrlRoot += StringTable.CachedText239()

            ' An OAuth2 scheme with only the password flow. It is stored in Components under the
            ' same text used as its Name, and that key is what the serialized document uses to
            ' refer to it.
            Dim securityScheme As OpenApiSecurityScheme = New OpenApiSecurityScheme() With {
                .Name = StringTable.CachedText240(),
                .Type = SecuritySchemeType.OAuth2,
                .Scheme = StringTable.CachedText241(),
                .Flows = New OpenApiOAuthFlows() With {
                    .Password = New OpenApiOAuthFlow() With {
                        .RefreshUrl = New Uri(UrlRoot),
                        .TokenUrl = New Uri(UrlRoot)
                    }
                }
            }

            ' The server address follows the same referrer-first rule but keeps any trailing '/',
            ' and it gets its own suffix, so it can differ from UrlRoot in more than the appended
            ' text.
            Dim serverUrl = StringTable.CachedText56()
            If HttpContext.Current.Request.UrlReferrer IsNot Nothing Then
                serverUrl = HttpContext.Current.Request.UrlReferrer.AbsoluteUri
            Else
                serverUrl = HttpContext.Current.Request.Url.AbsoluteUri
            End If

            serverUrl = serverUrl.Substring(0, serverUrl.LastIndexOf(StringTable.CachedText238()))
            serverUrl += StringTable.CachedText242()

            ' The second tag's description comes from an optional setting. When the setting is
            ' present and not blank, every occurrence of a placeholder text is replaced by this
            ' request's own URL, cut at its last separator. Unlike the addresses above, this never
            ' uses the referrer. When the key is absent, the initial table text is kept.
            Dim GenericCustomObjectNames As String = StringTable.CachedText56()
            If Config.AppSettings.ContainsKey(StringTable.CachedText243()) Then
                Dim UrlRootForLinks = HttpContext.Current.Request.Url.AbsoluteUri
                UrlRootForLinks = UrlRootForLinks.Substring(0, UrlRootForLinks.LastIndexOf(StringTable.CachedText238()))
                GenericCustomObjectNames = Config.AppSettings(StringTable.CachedText243()).Value
                If Not Util.IsBlank(GenericCustomObjectNames) Then
                    GenericCustomObjectNames = GenericCustomObjectNames.Replace(StringTable.CachedText244(), UrlRootForLinks)
                End If
            End If

            ' Declares one server and one security scheme. The title is the configured application
            ' name plus a fixed suffix, and the version comes from GlobalVars.VersionStr. Paths
            ' starts empty and is filled only inside the flag branch below.
            Dim doc = New OpenApiDocument() With {
                .Info = New OpenApiInfo() With {
                    .Version = GlobalVars.VersionStr,
                    .Title = Config.AppSettings(StringTable.CachedText178()).Value & StringTable.CachedText245()
                },
                .Servers = New List(Of OpenApiServer) From {
                    New OpenApiServer() With {
                        .Url = serverUrl
                    }
                },
                .Components = New OpenApiComponents() With {
                    .SecuritySchemes = New Dictionary(Of String, OpenApiSecurityScheme) From {
                        {StringTable.CachedText240(), securityScheme}
                    }
                },
                .Paths = New OpenApiPaths(),
                .Tags = New List(Of OpenApiTag) From {
                    New OpenApiTag() With {
                        .Name = tagName,
                        .Description = tagDescri
                    },
                    New OpenApiTag() With {
                        .Name = StringTable.CachedText246(),
                        .Description = GenericCustomObjectNames
                    }
                }
            }

            Dim DtmGeneric As DataManager

            ' Generic routes are registered first. Several helpers share a path: the object route
            ' receives GET, POST, PUT and DELETE from four helpers, and the element route receives
            ' GET, PUT and DELETE from three. This works because AddRoute keys operations by
            ' method. Calling a further helper with an existing path and method would make the
            ' dictionary Add in AddRoute throw.
            If addGenericDefinitions = True Then
                ' BEGIN - GENERICS OBJECTS OPERATIONS
                AddCollectionGetDefinition(doc)
                AddDataViewGetDefinition(doc)
                AddViewGetDefinition(doc)
                AddGetObjectDefinitionDefinition(doc)
                AddGetElementDefinition(doc)
                AddElementNewDefinition(doc)
                AddElementsEditDefinition(doc)
                AddElementEditDefinition(doc)
                AddElementsDeleteDefinition(doc)
                AddElementDeleteDefinition(doc)
                AddElementProcessByNameDefinition(doc)
                AddElementProcessDefinition(doc)
                AddElementProcessByIdDefinition(doc)
                AddApiVersionDefinition(doc)
                ' END - GENERICS OBJECTS OPERATIONS
                ' BEGIN - CUSTOM OBJECTS OPERATIONS

                DtmGeneric = New DataManager(StringTable.CachedText23(), False)

                ' Adds routes for each configured object from the cached object settings, after
                ' the generic ones have been placed in doc.Paths.
                AddCustomObjectsOperations(doc, DtmGeneric)
                ' END - CUSTOM OBJECTS OPERATIONS
            End If

            ' SerializeAsV2 writes Swagger 2.0 JSON through the Microsoft.OpenApi V2 writer. That
            ' writer converts the server entry into host, basePath and schemes, and turns request
            ' bodies into body parameters, so the OpenAPI 3 model above becomes a 2.0 document
            ' only at this step.
            Dim txtWriter As TextWriter = New StringWriter()
            Dim jsonD = New OpenApiJsonWriter(txtWriter)
            doc.SerializeAsV2(jsonD)

            ' A table text is spliced in before the last two characters of the serialized output.
            ' It is added as raw text after serialization, so the document model never contains
            ' it. The content is UTF-8 and uses the same media type text that FillBody and
            ' FillBodyCollection use as their content key.
            Return New HttpResponseMessage() With {
                .Content = New StringContent(txtWriter.ToString().Insert(txtWriter.ToString().Length - 2, StringTable.CachedText247()),
                Encoding.UTF8, StringTable.CachedText248())
            }
        End Function

        ''' <summary>
        ''' Registers GET on the object route. AddElementNewDefinition, AddElementsEditDefinition
        ''' and AddElementsDeleteDefinition add POST, PUT and DELETE to this same path. Both
        ''' parameters are required and non-nullable: one sits in the path and one in the query.
        ''' </summary>
        Private Sub AddGetObjectDefinitionDefinition(ByRef doc As OpenApiDocument)
            Dim op = AddRoute(doc, StringTable.CachedText249(), StringTable.CachedText250(), OperationType.Get)
            ' This path parameter recurs in nearly every generic route. Swagger 2.0 requires path
            ' parameters to be marked required, which Required = True satisfies; the route text
            ' needs a matching placeholder.
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText252(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            ' Required query parameter. In AddCollectionGetDefinition and AddDataViewGetDefinition
            ' a parameter with this same name is optional and nullable instead, so clients must
            ' send it on this route but may omit it on the list routes.
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText254(),
                .Required = True,
                .Description = StringTable.CachedText255(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
        End Sub

        ''' <summary>
        ''' Registers GET on the element route, which AddElementEditDefinition and
        ''' AddElementDeleteDefinition reuse for PUT and DELETE. Both parameters are in the path, so
        ''' the route text must hold a placeholder for each name.
        ''' </summary>
        Private Sub AddGetElementDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText256(), StringTable.CachedText257(),
                                                  OperationType.Get)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText252(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText258(),
                .Required = True,
                .Description = StringTable.CachedText259(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
        End Sub

        ''' <summary>
        ''' POST on the object route. It takes only the path parameter, with its own description
        ''' text and no query parameter, and documents a free-form body through FillBody.
        ''' </summary>
        Private Sub AddElementNewDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText249(), StringTable.CachedText260(), OperationType.Post)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText261(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })

            FillBody(op)
        End Sub

        ''' <summary>
        ''' PUT on the object route with the same two parameters as the GET on that path, followed
        ''' by the free-form body.
        ''' </summary>
        Private Sub AddElementsEditDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText249(), StringTable.CachedText262(),
                                                  OperationType.Put)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText252(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText254(),
                .Required = True,
                .Description = StringTable.CachedText255(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            FillBody(op)
        End Sub

        ''' <summary>
        ''' PUT on the element route. Its object parameter carries a description text used nowhere
        ''' else, and FillBody supplies the body.
        ''' </summary>
        Private Sub AddElementEditDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText256(), StringTable.CachedText263(),
                                                  OperationType.Put)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText264(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText258(),
                .Required = True,
                .Description = StringTable.CachedText259(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            FillBody(op)
        End Sub

        ''' <summary>
        ''' DELETE on the object route. The path parameter's description text is shared with the
        ''' element delete and process routes, and no body is attached.
        ''' </summary>
        Private Sub AddElementsDeleteDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText249(), StringTable.CachedText265(),
                                                  OperationType.Delete)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText266(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText254(),
                .Required = True,
                .Description = StringTable.CachedText255(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
        End Sub

        ''' <summary>
        ''' DELETE on the element route with both identifiers in the path and no body; it completes
        ''' the GET, PUT and DELETE set on that path.
        ''' </summary>
        Private Sub AddElementDeleteDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText256(), StringTable.CachedText267(),
                                                  OperationType.Delete)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText266(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText258(),
                .Required = True,
                .Description = StringTable.CachedText259(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
        End Sub

        ''' <summary>
        ''' POST with a process name and an object name in the path, a required query parameter, and
        ''' the free-form body. It uses its own route, so it shares no path with the object or
        ''' element operations.
        ''' </summary>
        Private Sub AddElementProcessDefinition(ByRef doc As OpenApiDocument)

            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText268(), StringTable.CachedText269(),
                                                  OperationType.Post)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText270(),
                .Required = True,
                .Description = StringTable.CachedText271(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText266(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText254(),
                .Required = True,
                .Description = StringTable.CachedText255(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            FillBody(op)
        End Sub

        ''' <summary>
        ''' Same as AddElementProcessDefinition, except that the element key is a third path
        ''' parameter in place of the query parameter, on another route.
        ''' </summary>
        Private Sub AddElementProcessByIdDefinition(ByRef doc As OpenApiDocument)

            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText272(), StringTable.CachedText273(),
                                                  OperationType.Post)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText270(),
                .Required = True,
                .Description = StringTable.CachedText271(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText266(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText258(),
                .Required = True,
                .Description = StringTable.CachedText259(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            FillBody(op)
        End Sub

        ''' <summary>
        ''' A parameterless GET. The returned operation is discarded, but it still carries the
        ''' single response entry and the generic tag from AddRoute.
        ''' </summary>
        Private Sub AddApiVersionDefinition(ByRef doc As OpenApiDocument)
            AddRoute(doc, StringTable.CachedText274(), StringTable.CachedText275(), OperationType.Get)
        End Sub

        ''' <summary>
        ''' POST that carries only the process name in the path plus the free-form body.
        ''' </summary>
        Private Sub AddElementProcessByNameDefinition(ByRef doc As OpenApiDocument)

            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText276(), StringTable.CachedText277(),
                                                  OperationType.Post)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText270(),
                .Required = True,
                .Description = StringTable.CachedText271(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            FillBody(op)
        End Sub

        ''' <summary>
        ''' Collection listing. The object name is the only required parameter. The other four are
        ''' optional query parameters that are nullable and allow empty values. Two use the integer
        ''' type text, with defaults 0 and WA_EntityController.Const_PageSize, so a client omitting
        ''' both is documented to get 0 and that page size.
        ''' </summary>
        Private Sub AddCollectionGetDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText278(), StringTable.CachedText279(),
                                                  OperationType.Get)

            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText252(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText254(),
                .Description = StringTable.CachedText280(),
                .AllowEmptyValue = True,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .Nullable = True,
                    .Type = StringTable.CachedText253()
                }
            })
            ' The default is wrapped in OpenApiInteger, which matches the type text that
            ' FromStringToDefaultObject also maps to integers.
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText281(),
                .Description = StringTable.CachedText282(),
                .AllowEmptyValue = True,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .[Default] = New OpenApiInteger(0),
                    .Nullable = True,
                    .Type = StringTable.CachedText283()
                }
            })
            ' The documented default reads WA_EntityController.Const_PageSize when the document is
            ' built, so it follows that constant when the constant changes.
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText284(),
                .Description = StringTable.CachedText285(),
                .AllowEmptyValue = True,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .[Default] = New OpenApiInteger(WA_EntityController.Const_PageSize),
                    .Nullable = True,
                    .Type = StringTable.CachedText283()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText286(),
                .Description = StringTable.CachedText287(),
                .AllowEmptyValue = True,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .Nullable = True,
                    .Type = StringTable.CachedText253()
                }
            })
        End Sub

        ''' <summary>
        ''' Same four optional query parameters and defaults as AddCollectionGetDefinition. It adds
        ''' a required path parameter naming the data view, on a separate route.
        ''' </summary>
        Private Sub AddDataViewGetDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText288(), StringTable.CachedText289(),
                                                  OperationType.Get)

            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText252(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText290(),
                .Required = True,
                .Description = StringTable.CachedText291(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText254(),
                .Description = StringTable.CachedText280(),
                .AllowEmptyValue = True,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .Nullable = True,
                    .Type = StringTable.CachedText253()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText281(),
                .Description = StringTable.CachedText282(),
                .AllowEmptyValue = True,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .[Default] = New OpenApiInteger(0),
                    .Nullable = True,
                    .Type = StringTable.CachedText283()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText284(),
                .Description = StringTable.CachedText285(),
                .AllowEmptyValue = True,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .[Default] = New OpenApiInteger(WA_EntityController.Const_PageSize),
                    .Nullable = True,
                    .Type = StringTable.CachedText283()
                }
            })
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText286(),
                .Description = StringTable.CachedText287(),
                .AllowEmptyValue = True,
                .[In] = ParameterLocation.Query,
                .Schema = New OpenApiSchema() With {
                    .Nullable = True,
                    .Type = StringTable.CachedText253()
                }
            })
        End Sub

        ''' <summary>
        ''' Adds two GET routes. The first takes only the object path parameter. The second also
        ''' takes a required name in the path, with its own description text.
        ''' </summary>
        Private Sub AddViewGetDefinition(ByRef doc As OpenApiDocument)
            Dim op As OpenApiOperation = AddRoute(doc, StringTable.CachedText292(), StringTable.CachedText293(),
                                                  OperationType.Get)
            op.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText294(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })

            Dim opByName As OpenApiOperation = AddRoute(doc, StringTable.CachedText295(), StringTable.CachedText296(),
                                                        OperationType.Get)
            opByName.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText251(),
                .Required = True,
                .Description = StringTable.CachedText294(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
            opByName.Parameters.Add(New OpenApiParameter() With {
                .Name = StringTable.CachedText290(),
                .Required = True,
                .Description = StringTable.CachedText297(),
                .AllowEmptyValue = False,
                .[In] = ParameterLocation.Path,
                .Schema = New OpenApiSchema() With {
                    .Nullable = False,
                    .Type = StringTable.CachedText253()
                }
            })
        End Sub

        ''' <summary>
        ''' Creates the path item on first use, then stores one operation under the given method.
        ''' Operations is a dictionary keyed by OperationType, so calling again with an existing
        ''' route and method throws ArgumentException. Callers that might repeat a pair must test
        ''' first, as the parent-process loop does. The stored operation is returned so callers can
        ''' add parameters and a body to it.
        ''' </summary>
        Private Function AddRoute(ByRef doc As OpenApiDocument, sRoute As String, sDescription As String, [method] As OperationType,
                                  Optional sObjectname As String = "") As OpenApiOperation
            If Not doc.Paths.ContainsKey(sRoute) Then
                doc.Paths.Add(sRoute, New OpenApiPathItem())
            End If

            ' Each operation gets its description as Summary, a single response entry, and a fresh
            ' empty parameter list. Because of that list, callers can always call Parameters.Add
            ' on the returned operation.
            doc.Paths(sRoute).Operations.Add([method], New OpenApiOperation() With {
            .Summary = sDescription,
            .Responses = New OpenApiResponses() From {
                {StringTable.CachedText298(), New OpenApiResponse() With {
                            .Description = StringTable.CachedText299()
                }}
            },
            .Parameters = New List(Of OpenApiParameter)()
            })
            ' A blank sObjectname, which every generic helper leaves at its default, gives the
            ' generic tag with name and description. Custom object routes pass their object name
            ' and get a tag with a name only, which groups their operations per object. Each
            ' operation ends up with exactly one tag.
            If Util.IsBlank(sObjectname) Then
                doc.Paths(sRoute).Operations([method]).Tags.Add(New OpenApiTag() With {
            .Name = StringTable.CachedText233(),
            .Description = StringTable.CachedText234()
            })
            Else
                doc.Paths(sRoute).Operations([method]).Tags.Add(New OpenApiTag() With {
                    .Name = sObjectname
                })
            End If
            Return doc.Paths(sRoute).Operations([method])
        End Function

        ''' <summary>
        ''' Sets a free-form body with no listed properties. It has one content entry keyed by the
        ''' media type text, one encoding under that same key, an object-typed schema and a string
        ''' example. Any body already on op is replaced.
        ''' </summary>
        Private Sub FillBody(ByRef op As OpenApiOperation)
            op.RequestBody = New OpenApiRequestBody()
            op.RequestBody.Content.Add(StringTable.CachedText248(), New OpenApiMediaType() With {
            .Encoding = New Dictionary(Of String, OpenApiEncoding) From {
                {StringTable.CachedText248(), New OpenApiEncoding() With {.ContentType = StringTable.CachedText248()}}
            },
            .Schema = New OpenApiSchema() With {
                .Type = StringTable.CachedText300(),
                .Example = New OpenApiString(StringTable.CachedText301())
            }
            })
        End Sub

        ''' <summary>
        ''' Builds a typed body from a property collection. Each property for which IsValuableType
        ''' is True becomes a schema property keyed by its Name. Other properties are left out
        ''' entirely rather than marked optional. Content and encoding follow the same layout as
        ''' FillBody, and any earlier body on op is replaced.
        ''' </summary>
        Private Sub FillBodyCollection(Collection As ObjectPropertyCollection, ByRef op As OpenApiOperation)

            Dim bodySchema As OpenApiSchema = New OpenApiSchema() With {.Type = StringTable.CachedText300()}

            For Each instance As ObjectProperty In Collection.Values
                If instance.IsValuableType() Then
                    ' The type is computed once and also passed to FromStringToDefaultObject, so
                    ' the kind of the default value agrees with the declared type.
                    Dim stype As String = FromFieldTypeToSwaggerType(instance.DataType)
                    ' Properties is a dictionary, so two included properties with the same Name
                    ' would throw here. Requiredness is expressed only through Nullable = Not
                    ' IsRequired, because the schema's Required list is never filled.
                    bodySchema.Properties.Add(instance.Name,
                                                   New OpenApiSchema() With {
                                                       .Type = stype,
                                                       .Title = instance.Label,
                                                       .Nullable = Not instance.IsRequired,
                                                       .[Default] = FromStringToDefaultObject(instance.DefaultValue, stype)
                                                  })
                End If
            Next

            op.RequestBody = New OpenApiRequestBody()
            op.RequestBody.Content.Add(StringTable.CachedText248(), New OpenApiMediaType() With {
                .Encoding = New Dictionary(Of String, OpenApiEncoding) From {
                    {StringTable.CachedText248(), New OpenApiEncoding() With {.ContentType = StringTable.CachedText248()}}
                },
                .Schema = bodySchema
            })
        End Sub

        ''' <summary>
        ''' Turns configured default text into a typed value. stype is tested for the integer,
        ''' boolean and number type texts in that order, with a string value as the fallback. Its
        ''' only caller passes the output of FromFieldTypeToSwaggerType. Blank input returns
        ''' Nothing, so no default is written for that property.
        ''' </summary>
        Private Shared Function FromStringToDefaultObject(sIn As String, stype As String) As IOpenApiAny
            Dim ret As IOpenApiAny
            If Util.IsBlank(sIn) Then
                ret = Nothing
            Else
                ' The VB conversions throw InvalidCastException on text that does not parse, and
                ' such a default is left unset. CInt
                ' rounds to even, so "2.5" becomes 2 and "3.5" becomes 4. CDbl parses using the
                ' current culture.
                Try
                    ' Example: an integer-typed property with default text "7" gets
                    ' OpenApiInteger(7). With "abc", CInt throws InvalidCastException, and the
                    ' property gets no default.
                    If stype.Contains(StringTable.CachedText283()) Then
                        ret = New OpenApiInteger(CInt(sIn))
                    ElseIf stype.Contains(StringTable.CachedText302()) Then
                        ret = New OpenApiBoolean(CBool(sIn))
                    ElseIf stype.Contains(StringTable.CachedText303()) Then
                        ret = New OpenApiDouble(CDbl(sIn))
                    Else
                        ret = New OpenApiString(sIn)
                    End If
                Catch ex As InvalidCastException
                    ret = Nothing
                End Try
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Maps a field data type to a Swagger type by substring tests on the lowercased input, and
        ''' the first match wins. The integer text maps to itself, CachedText304 maps to the boolean
        ''' text, any of three texts maps to the number text, and everything else falls back to the
        ''' string type text. A type containing both the integer text and a number text is therefore
        ''' mapped as integer. Because the input is lowercased, a table text containing uppercase
        ''' letters could never match.
        ''' </summary>
        Private Shared Function FromFieldTypeToSwaggerType(sIn As String) As String
            Dim ret As String
            sIn = sIn.ToLower()

            If sIn.Contains(StringTable.CachedText283()) Then
                ret = StringTable.CachedText283()
            ElseIf sIn.Contains(StringTable.CachedText304()) Then
                ret = StringTable.CachedText302()
            ElseIf sIn.Contains(StringTable.CachedText305()) OrElse sIn.Contains(StringTable.CachedText306()) OrElse sIn.Contains(StringTable.CachedText307()) Then
                ret = StringTable.CachedText303()
            Else
                ret = StringTable.CachedText253()
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Returns the shared SystemObjectSettings from MyCache. On a miss it builds the settings
        ''' from the configuration connection string and database type, then stores them. The
        ''' UserConnectionCollection is created on every call, but its values are read only on a
        ''' miss.
        ''' </summary>
        Private Function ObtainSOSettings() As SystemObjectSettings
            Dim ucc As UserConnectionCollection = New UserConnectionCollection(StringTable.CachedText23(), StringTable.CachedText308())
            Dim so As SystemObjectSettings

            so = MyCache.GetItem(StringTable.CachedText309())
            If so Is Nothing Then
                so = New SystemObjectSettings(ucc.ConfConnString, ucc.ConfConnDbType)
                ' The entry is stored with a two-hour TimeSpan. Until it is replaced, every
                ' request's document is built from the same settings instance, so changes to
                ' object settings do not show here before then.
                MyCache.AddItem(StringTable.CachedText309(), so, New TimeSpan(2, 0, 0), True)
            End If

            Return so
        End Function

        ''' <summary>
        ''' For each configured object, adds routes according to its WebAPI flags. These cover
        ''' insert, view, edit and delete, the list and data view GETs, and POSTs for processes of
        ''' the object and of its parent collection. Each of these operations is tagged with the
        ''' current object's name.
        ''' </summary>
        Private Sub AddCustomObjectsOperations(ByRef doc As OpenApiDocument, DtmGeneric As DataManager)
            Dim so As SystemObjectSettings
            so = ObtainSOSettings()

            For Each os As ObjectSettings In so.Objects().Values
                ' Exactly one key field selects the key-in-path layout. With zero or several keys
                ' the query-parameter layout is used, so KeyFields(0) is read only when a key is
                ' known to exist.
                Dim OnlyOnekeyField As Boolean = os.KeyFields.Count = 1
                ' Insert always uses the base route with a body typed from os.Properties, whatever
                ' the key count. In the multi-key branch, GET, PUT and DELETE later join this same
                ' path under other methods, which AddRoute allows.
                If os.WebAPICanInsert Then
                    Dim post = AddRoute(doc, StringTable.CachedText310() & os.ObjectName,
                                          StringTable.CachedText311() & os.Description & StringTable.CachedText312(),
                                          OperationType.Post, os.ObjectName)
                    FillBodyCollection(os.Properties, post)
                End If
                If OnlyOnekeyField Then
                    If os.WebAPICanView Then
                        ' Single-key form: the route gets a suffix, and the path parameter's
                        ' description is KeyFields(0).ToString(). PUT and DELETE below reuse this
                        ' exact path, so AddRoute creates the path item once and adds the other
                        ' methods to it.
                        Dim [get] = AddRoute(doc, StringTable.CachedText310() & os.ObjectName & StringTable.CachedText313(),
                                               StringTable.CachedText314() & os.Description & StringTable.CachedText315(),
                                               OperationType.Get, os.ObjectName)
                        [get].Parameters.Add(New OpenApiParameter() With {
                            .Name = StringTable.CachedText258(),
                            .Required = True,
                            .Description = os.KeyFields(0).ToString(),
                            .AllowEmptyValue = False,
                            .[In] = ParameterLocation.Path,
                            .Schema = New OpenApiSchema() With {
                                .Nullable = False,
                                .Type = StringTable.CachedText253()
                            }
                        })
                    End If
                    ' Only PUT documents a typed body here; DELETE takes none, matching the
                    ' generic delete routes.
                    If os.WebAPICanEdit Then
                        Dim put = AddRoute(doc, StringTable.CachedText310() & os.ObjectName & StringTable.CachedText313(),
                                  StringTable.CachedText316() & os.Description & StringTable.CachedText315(), OperationType.Put, os.ObjectName)
                        put.Parameters.Add(New OpenApiParameter() With {
                            .Name = StringTable.CachedText258(),
                            .Required = True,
                            .Description = os.KeyFields(0).ToString(),
                            .AllowEmptyValue = False,
                            .[In] = ParameterLocation.Path,
                            .Schema = New OpenApiSchema() With {
                                .Nullable = False,
                                .Type = StringTable.CachedText253()
                            }
                        })
                        FillBodyCollection(os.Properties, put)
                    End If
                    If os.WebAPICanDelete Then
                        Dim delete = AddRoute(doc, StringTable.CachedText310() & os.ObjectName & StringTable.CachedText313(),
                                  StringTable.CachedText317() & os.Description & StringTable.CachedText315(), OperationType.Delete, os.ObjectName)
                        delete.Parameters.Add(New OpenApiParameter() With {
                            .Name = StringTable.CachedText258(),
                            .Required = True,
                            .Description = os.KeyFields(0).ToString(),
                            .AllowEmptyValue = False,
                            .[In] = ParameterLocation.Path,
                            .Schema = New OpenApiSchema() With {
                                .Nullable = False,
                                .Type = StringTable.CachedText253()
                            }
                        })
                    End If
                Else
                    ' Multi-key form: the element is identified through the same required query
                    ' parameter the generic object routes use, not through a path segment, and
                    ' every operation goes on the base route.
                    If os.WebAPICanView Then
                        Dim [get] = AddRoute(doc, StringTable.CachedText310() & os.ObjectName,
                                             StringTable.CachedText314() & os.Description & StringTable.CachedText318(),
                                             OperationType.Get, os.ObjectName)

                        [get].Parameters.Add(New OpenApiParameter() With {
                            .Name = StringTable.CachedText254(),
                            .Required = True,
                            .Description = StringTable.CachedText255(),
                            .AllowEmptyValue = False,
                            .[In] = ParameterLocation.Query,
                            .Schema = New OpenApiSchema() With {
                                .Nullable = False,
                                .Type = StringTable.CachedText253()
                            }
                        })
                    End If
                    If os.WebAPICanEdit Then
                        Dim put = AddRoute(doc, StringTable.CachedText310() & os.ObjectName,
                                           StringTable.CachedText316() & os.Description & StringTable.CachedText318(), OperationType.Put,
                                           os.ObjectName)
                        put.Parameters.Add(New OpenApiParameter() With {
                            .Name = StringTable.CachedText254(),
                            .Required = True,
                            .Description = StringTable.CachedText255(),
                            .AllowEmptyValue = False,
                            .[In] = ParameterLocation.Query,
                            .Schema = New OpenApiSchema() With {
                                .Nullable = False,
                                .Type = StringTable.CachedText253()
                            }
                        })
                        FillBodyCollection(os.Properties, put)
                    End If
                    If os.WebAPICanDelete Then
                        Dim delete = AddRoute(doc, StringTable.CachedText310() & os.ObjectName,
                                             StringTable.CachedText317() & os.Description & StringTable.CachedText318(), OperationType.Delete,
                                             os.ObjectName)
                        delete.Parameters.Add(New OpenApiParameter() With {
                            .Name = StringTable.CachedText254(),
                            .Required = True,
                            .Description = StringTable.CachedText255(),
                            .AllowEmptyValue = False,
                            .[In] = ParameterLocation.Query,
                            .Schema = New OpenApiSchema() With {
                                .Nullable = False,
                                .Type = StringTable.CachedText253()
                            }
                        })
                    End If
                End If

                ' A second view GET on another prefix. It has no parameters beyond what AddRoute
                ' gives, and it is added whatever the key count.
                If os.WebAPICanView Then
                    AddRoute(doc, StringTable.CachedText319() & os.ObjectName, StringTable.CachedText314() & os.ObjectName & StringTable.CachedText320(),
                                 OperationType.Get, os.ObjectName)
                End If

                ' Same four optional query parameters and defaults as AddCollectionGetDefinition,
                ' so the custom list documents the same inputs as the generic one.
                If os.WebAPICanViewCollection Then
                    Dim gc = AddRoute(doc, StringTable.CachedText321() & os.ObjectName, StringTable.CachedText314() & os.ObjectName & StringTable.CachedText322(),
                                 OperationType.Get, os.ObjectName)

                    gc.Parameters.Add(New OpenApiParameter() With {
                        .Name = StringTable.CachedText254(),
                        .Description = StringTable.CachedText280(),
                        .AllowEmptyValue = True,
                        .[In] = ParameterLocation.Query,
                        .Schema = New OpenApiSchema() With {
                            .Nullable = True,
                            .Type = StringTable.CachedText253()
                    }
                })
                    gc.Parameters.Add(New OpenApiParameter() With {
                    .Name = StringTable.CachedText281(),
                    .Description = StringTable.CachedText282(),
                    .AllowEmptyValue = True,
                    .[In] = ParameterLocation.Query,
                    .Schema = New OpenApiSchema() With {
                        .[Default] = New OpenApiInteger(0),
                        .Nullable = True,
                        .Type = StringTable.CachedText283()
                    }
                })
                    gc.Parameters.Add(New OpenApiParameter() With {
                    .Name = StringTable.CachedText284(),
                    .Description = StringTable.CachedText285(),
                    .AllowEmptyValue = True,
                    .[In] = ParameterLocation.Query,
                    .Schema = New OpenApiSchema() With {
                        .[Default] = New OpenApiInteger(WA_EntityController.Const_PageSize),
                        .Nullable = True,
                        .Type = StringTable.CachedText283()
                    }
                })
                    gc.Parameters.Add(New OpenApiParameter() With {
                    .Name = StringTable.CachedText286(),
                    .Description = StringTable.CachedText287(),
                    .AllowEmptyValue = True,
                    .[In] = ParameterLocation.Query,
                    .Schema = New OpenApiSchema() With {
                        .Nullable = True,
                        .Type = StringTable.CachedText253()
                    }
                })
                End If

                'Begin of dataviews
                For Each odv As ObjectDataViewSettings In os.DataViews.Values
                    ' Each data view with WebApiCanView gets two GETs. One uses the list prefix
                    ' with the four optional query parameters; the other uses the second prefix
                    ' and takes no parameters. Both append the separator text and the view name to
                    ' the object name. Two views yielding the same route text would repeat a path
                    ' and method and make AddRoute throw.
                    If odv.WebApiCanView Then
                        Dim gv As OpenApiOperation = AddRoute(doc, StringTable.CachedText321() & os.ObjectName & StringTable.CachedText238() & odv.Name, StringTable.CachedText314() & os.ObjectName & StringTable.CachedText323() & odv.Name & StringTable.CachedText324(),
                                                                OperationType.Get, os.ObjectName)

                        gv.Parameters.Add(New OpenApiParameter() With {
                              .Name = StringTable.CachedText254(),
                              .Description = StringTable.CachedText280(),
                              .AllowEmptyValue = True,
                              .[In] = ParameterLocation.Query,
                              .Schema = New OpenApiSchema() With {
                                  .Nullable = True,
                                  .Type = StringTable.CachedText253()
                                }
                            })
                        gv.Parameters.Add(New OpenApiParameter() With {
                              .Name = StringTable.CachedText281(),
                              .Description = StringTable.CachedText282(),
                              .AllowEmptyValue = True,
                              .[In] = ParameterLocation.Query,
                              .Schema = New OpenApiSchema() With {
                                  .[Default] = New OpenApiInteger(0),
                                  .Nullable = True,
                                  .Type = StringTable.CachedText283()
                                }
                            })
                        gv.Parameters.Add(New OpenApiParameter() With {
                              .Name = StringTable.CachedText284(),
                              .Description = StringTable.CachedText285(),
                              .AllowEmptyValue = True,
                              .[In] = ParameterLocation.Query,
                              .Schema = New OpenApiSchema() With {
                                  .[Default] = New OpenApiInteger(WA_EntityController.Const_PageSize),
                                  .Nullable = True,
                                  .Type = StringTable.CachedText283()
                                }
                            })
                        gv.Parameters.Add(New OpenApiParameter() With {
                              .Name = StringTable.CachedText286(),
                              .Description = StringTable.CachedText287(),
                              .AllowEmptyValue = True,
                              .[In] = ParameterLocation.Query,
                              .Schema = New OpenApiSchema() With {
                                  .Nullable = True,
                                  .Type = StringTable.CachedText253()
                                }
                            })

                        AddRoute(doc, StringTable.CachedText319() & os.ObjectName & StringTable.CachedText238() & odv.Name, StringTable.CachedText314() & os.ObjectName & StringTable.CachedText325() & odv.Name & StringTable.CachedText324(),
                              OperationType.Get, os.ObjectName)

                    End If
                Next
                'End of dataviews

                'Begin of processes
                For Each oPro As ObjectProcess In os.ProcessCollection.Values
                    ' A ProcessConfig is built for every process before its exposure is checked.
                    ' Only those with WebApiCanView get a route, and the body comes from the
                    ' config's Params, not from the object properties. The route text uses
                    ' oPro.ObjectName, while the tag uses os.ObjectName.
                    Dim ProcesCfg As ProcessConfig = New ProcessConfig(oPro.ProcessName)
                    If ProcesCfg.WebApiCanView Then
                        ' With a single key, the process route carries the key suffix and a path
                        ' parameter. The parent-collection loop below tests only the route without
                        ' that suffix, so it does not see this POST and may register the same
                        ' process again on the plain route.
                        If OnlyOnekeyField Then
                            Dim post = AddRoute(doc, StringTable.CachedText326() & oPro.ProcessName & StringTable.CachedText238() & oPro.ObjectName & StringTable.CachedText313(),
                                                 StringTable.CachedText273(), OperationType.Post, os.ObjectName)
                            post.Parameters.Add(New OpenApiParameter() With {
                                            .Name = StringTable.CachedText258(),
                                            .Required = True,
                                            .Description = os.KeyFields(0).ToString(),
                                            .AllowEmptyValue = False,
                                            .[In] = ParameterLocation.Path,
                                            .Schema = New OpenApiSchema() With {
                                                .Nullable = False,
                                                .Type = StringTable.CachedText253()
                                        }
                                    })
                            FillBodyCollection(ProcesCfg.Params, post)
                        Else
                            ' This path has the same shape as the one for parent-collection
                            ' processes below. A process that appears in both lists with the same
                            ' names is registered here only, as the loop below skips a path that
                            ' already has a POST.
                            Dim post = AddRoute(doc, StringTable.CachedText326() & oPro.ProcessName & StringTable.CachedText238() & oPro.ObjectName, StringTable.CachedText269(),
                                                                        OperationType.Post, os.ObjectName)
                            post.Parameters.Add(New OpenApiParameter() With {
                    .Name = StringTable.CachedText254(),
                    .Required = True,
                    .Description = StringTable.CachedText255(),
                    .AllowEmptyValue = False,
                    .[In] = ParameterLocation.Query,
                    .Schema = New OpenApiSchema() With {
                        .Nullable = False,
                        .Type = StringTable.CachedText253()
                }
            })
                            FillBodyCollection(ProcesCfg.Params, post)
                        End If
                    End If
                Next

                ' Processes of the parent collection use the plain route rule. A path that already
                ' has a POST, from the loop above or from an earlier object with the same parent,
                ' is skipped because AddRoute would otherwise throw. The tag is the current
                ' object's name, so a process reached first through one object stays grouped under
                ' that object.
                For Each oPro As ObjectProcess In so.Collections(os.ParentName).ProcessCollection().Values
                    Dim ProcesCfg As ProcessConfig = New ProcessConfig(oPro.ProcessName)
                    Dim sProcRoute As String = StringTable.CachedText326() & oPro.ProcessName & StringTable.CachedText238() & oPro.ObjectName
                    If ProcesCfg.WebApiCanView AndAlso Not (doc.Paths.ContainsKey(sProcRoute) AndAlso doc.Paths(sProcRoute).Operations.ContainsKey(OperationType.Post)) Then
                        Dim post = AddRoute(doc, sProcRoute, StringTable.CachedText327(),
                                                                    OperationType.Post, os.ObjectName)
                        post.Parameters.Add(New OpenApiParameter() With {
                    .Name = StringTable.CachedText254(),
                    .Required = True,
                    .Description = StringTable.CachedText255(),
                    .AllowEmptyValue = False,
                    .[In] = ParameterLocation.Query,
                    .Schema = New OpenApiSchema() With {
                        .Nullable = False,
                        .Type = StringTable.CachedText253()
                }
            })
                        FillBodyCollection(ProcesCfg.Params, post)
                    End If
                Next
                'End of processes
            Next
        End Sub

    End Class

End Namespace
