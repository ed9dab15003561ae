' Names the translation areas as an enumeration, each member tagged with a StringValue attribute
' whose text equals the member's own name, casing included.
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Xml
Imports OBRIVIA.Collections
Imports System.Web
Imports System.Web.Caching
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Security.Validators

Namespace Localization
''' <summary>
''' Members carry no explicit values, so they are numbered 0 to 33 in declaration order, Properties
''' being 0 and tArea_Depending 33; inserting a member anywhere but the end shifts the number of
''' every later one.
''' </summary>
Public Enum eTranslation_Areas
    <StringValue("Properties")> Properties
    <StringValue("Objects")> Objects
    <StringValue("Nodes")> Nodes
    <StringValue("Menus")> Menus
    <StringValue("Modules")> Modules
    <StringValue("Buttons")> Buttons
    <StringValue("Reports")> Reports
    <StringValue("ViewFields")> ViewFields
    <StringValue("Exceptions")> Exceptions
    <StringValue("XSL")> XSL
    <StringValue("Templates")> Templates
    <StringValue("ProcessParams")> ProcessParams
    <StringValue("ReportsParams")> ReportsParams
    <StringValue("Messages")> Messages
    <StringValue("Process")> Process
    <StringValue("FilterNames")> FilterNames
    <StringValue("TemplateNames")> TemplateNames
    <StringValue("Timeline")> Timeline
    <StringValue("ChildTabs")> ChildTabs
    <StringValue("Commerce")> Commerce
    <StringValue("Errors")> Errors
    <StringValue("FEICustomProperty")> FEICustomProperty
    <StringValue("Field")> Field
    <StringValue("General")> General
    <StringValue("LogSystem")> LogSystem
    <StringValue("Presets")> Presets
    <StringValue("Searches")> Searches
    <StringValue("Security")> Security
    <StringValue("SettingsDb")> SettingsDb
    <StringValue("Toolbars")> Toolbars
    <StringValue("UserInterface")> UserInterface
    <StringValue("Web")> Web
    ''' <summary>
    ''' The attribute text is not derived from the member, so renaming a member leaves its string
    ''' unchanged unless both are edited.
    ''' </summary>
    <StringValue("project")> project
    <StringValue("tArea_Depending")> tArea_Depending
End Enum
End Namespace
