Imports System.Web
Imports System.IO
Imports OBRIVIA.Cache
Imports OBRIVIA.Charts
Imports OBRIVIA.Data
Imports OBRIVIA.FFile
Imports OBRIVIA.Forms
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Security
Imports OBRIVIA.Exceptions

''' <summary>
''' Almacena una definicion de un modulo
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class ModuleDefinition

    ''' <summary>
    ''' Nombre del modulo
    ''' </summary>
    ''' <remarks></remarks>
    Public ModuleName As String

    ''' <summary>
    ''' Id del tipo del modulo tipo grid o tipo objetc
    ''' </summary>
    ''' <remarks></remarks>
    Public TypeId As String

    ''' <summary>
    ''' Identificador de la clase asociada al modulo
    ''' </summary>
    Public ClassId As String

    ''' <summary>
    ''' Nombre del objecto a controlar (tabla vista o procedimiento almacenado sobre el que se realiza la operacion
    ''' </summary>
    ''' <remarks></remarks>
    Public ObjectName As String

    ''' <summary>
    ''' filtro del objeto a controlar
    ''' </summary>
    ''' <remarks></remarks>
    Public ObjectFilter As String

    ''' <summary>
    ''' Describe el modulo
    ''' </summary>
    ''' <remarks></remarks>
    Public Descrip As String

    ''' <summary>
    ''' Titulo a mostrar en el modulo (si blanco no se muestra)
    ''' </summary>
    ''' <remarks></remarks>
    Public Title As String

    ''' <summary>
    ''' True si el modulo tendra una boton para ser plegado
    ''' </summary>
    ''' <remarks></remarks>
    Public CollapsibleButton As Boolean

    ''' <summary>
    ''' True si el modulo tendra un boton para ser mostrado a pantalla completa
    ''' </summary>
    ''' <remarks></remarks>
    Public FullScreenButton As Boolean

    ''' <summary>
    ''' True si el modulo tiene un boton de refresco de modulo.
    ''' Solo se aplicara para modulos datagrid
    ''' </summary>
    ''' <remarks></remarks>
    Public RefreshButton As Boolean

    ''' <summary>
    ''' True si el modulo tiene un boton de acceso al panel de busquedas.
    ''' Solo se aplica a modulos datagrid
    ''' </summary>
    ''' <remarks></remarks>
    Public SearchButton As Boolean

    ''' <summary>
    ''' TemplateName del contenedor usado
    ''' </summary>
    ''' <remarks></remarks>
    Public ContainerTemplate As String

    ''' <summary>
    ''' Nombre de la clase CSS para el contenedor
    ''' </summary>
    ''' <remarks></remarks>
    Public ContainerClass As String

    ''' <summary>
    ''' Contiene la consulta sql que hay que ejecutar
    ''' </summary>
    ''' <remarks></remarks>
    Public SQLSentence As String

    ''' <summary>
    ''' Id del tag que debe mostrarse antes del codigo
    ''' </summary>
    ''' <remarks></remarks>
    Public Header As String

    ''' <summary>
    ''' Codigo HTML para mostrar en el modulo
    ''' </summary>
    ''' <remarks></remarks>
    Public HTMLText As String

    ''' <summary>
    ''' Id del tag que debe mostrarse despues del texto de html (cierre)
    ''' </summary>
    ''' <remarks></remarks>
    Public Footer As String


    ''' <summary>
    ''' Codigo html a mostrar cuando no hay datos
    ''' </summary>
    ''' <remarks></remarks>
    Public Empty As String

    ''' <summary>
    ''' Texto css a añadir en las cabeceras de la pagina
    ''' </summary>
    ''' <remarks></remarks>
    Public CssText As String

    ''' <summary>
    ''' Texto de script a mostrar
    ''' </summary>
    ''' <remarks></remarks>
    Public ScriptText As String

    ''' <summary>
    ''' Tipo de chart del modulo (line, bar, stacked, column, stacked-column, polar, bubble, pie, doughnut)
    ''' </summary>
    Public ChartTypeId As String

    ''' <summary>
    ''' Nombre de la configuracion del chart si el tipo es configuracion multiple
    ''' </summary>
    Public ChartSettingName As String

    ''' <summary>
    ''' Parametros pasados al modulo
    ''' </summary>
    ''' <remarks></remarks>
    Public Params As String

    ''' <summary>
    ''' JSON (javascript objetc notation) opciones de configuracion de modulo
    ''' para ElvavelGridView 
    ''' </summary>
    ''' <remarks></remarks>
    Public JsonOptions As String

    ''' <summary>
    ''' Path principal para acceder recursos del modulo
    ''' </summary>
    ''' <remarks></remarks>
    Public Path As String

    ''' <summary>
    ''' Path del fichero que contine la transformacion para el modulo de tipo externo. Depende de su ModuleCode
    ''' </summary>
    ''' <remarks></remarks>
    Public TransformFilePath As String

    ''' <summary>
    ''' indica si el modulo esta marcado para inicializacion manual
    ''' </summary>
    Public ManualInit As Boolean

    ''' <summary>
    ''' codigo de html auxiliar necesario para inicializar el modulo
    ''' </summary>
    Public HTMLInit As String

    ''' <summary>
    ''' Identificador de grupo de viewers a los que pertenece el modulo
    ''' </summary>
    ''' <remarks></remarks>
    Public ModuleViewers As Boolean

    ''' <summary>
    ''' clase css del icono que representa el modulo
    ''' </summary>
    ''' <remarks></remarks>
    Public IconClass As String

    ''' <summary>
    ''' Identificador del modulepager asociado
    ''' </summary>
    ''' <remarks></remarks>
    Public Pager As ModulePager

    ''' <summary>
    ''' Tamaño de la pagina de datos que se va a mostrar.
    ''' si <=0 se muestra todos los datos
    ''' </summary>
    ''' <remarks></remarks>
    Public PageSize As Integer

    ''' <summary>
    ''' Identificador de la conexion
    ''' </summary>
    ''' <remarks></remarks>
    Public ConnStringID As String

    ''' <summary>
    ''' Define el toolbar del modulo
    ''' </summary>
    Public Toolbar As ModuleToolbar

    ''' <summary>
    ''' Define el gridbar del modulo
    ''' </summary>
    Public GridBar As ModuleToolbar

    ''' <summary>
    ''' Template utilizado por el modulo para ser representado
    ''' </summary>
    Public TemplateId As String

    ''' <summary>
    ''' Clase css asociado al header del modulo
    ''' </summary>
    Public HeaderClass As String

    ''' <summary>
    ''' Clase css asociada al body del modulo
    ''' </summary>
    Public ModuleClass As String

    ''' <summary>
    ''' Series del chart (inline)
    ''' </summary>
    Public Series As String

    ''' <summary>
    ''' Labels del chart (inline)
    ''' </summary>
    Public Labels As String

    ''' <summary>
    ''' Valores del chart (inline)
    ''' </summary>
    Public ChartValues As String

    'Searcher
    Public Searcher As Boolean

    ''' <summary>
    ''' Nombre de la configuracion del scheduler
    ''' </summary>
    Public SchedulerName As String

    ''' <summary>
    ''' background del chart
    ''' </summary>
    Public ChartBackground As String

    ''' <summary>
    ''' border del chart
    ''' </summary>
    Public ChartBorder As String

    ''' <summary>
    ''' Nombre de la configuracion del kanban
    ''' </summary>
    Public KanbanSettingsName As String

    ''' <summary>
    ''' Nombre de la configuracion del Timeline
    ''' </summary>
    Public TimelineSettingName As String
    ''' <summary>
    ''' segundos que está el modulo en caché
    ''' </summary>
    ''' <remarks></remarks>
    Public Cache As Integer

    ''' <summary>
    ''' Preset del modulo
    ''' </summary>
    Public PresetName As String
    Public RemovePreset As Boolean

    ''' <summary>
    ''' Diccionario con el objeto a diferenciar según página mostrada
    ''' </summary>
    ''' <remarks></remarks>
    Friend PageFilters As New Dictionary(Of String, String)

    ''' <summary>
    ''' Devuelve el filtro del objeto según el nombre de página que se recibe
    ''' </summary>
    ''' <param name="PageName">Nombre de la página de la cual obtener el filtro</param>
    ''' <returns>Filtro de la página pasada</returns>
    ''' <remarks></remarks>
    Public Function GetPageFilter(ByVal PageName As String) As String

        If PageFilters.Keys.Contains(PageName) Then
            Return PageFilters(PageName)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' string with chartypes mixed
    ''' </summary>
    ''' <remarks></remarks>
    Public MixedChartTypes As String

    ''' <summary>
    ''' string WITH LABELS OF CHARTS
    ''' </summary>
    Public MixedChartLabels As String


    ''' <summary>
    ''' flagging line border dashed
    ''' </summary>
    ''' <remarks></remarks>
    Public ChartLineBorderDash As Boolean

    ''' <summary>
    ''' flagging line fill
    ''' </summary>
    ''' <remarks></remarks>
    Public ChartLineFill As Boolean

End Class
