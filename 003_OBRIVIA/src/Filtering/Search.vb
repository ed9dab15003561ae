' Builds SQL text for saved searches and ad-hoc filters over configured objects, and reads and
' stores per-user search settings through stored procedures. GetSearchWhere and BuildFilterClause
' follow the same path. Each starts from the object's main table under a fixed alias and adds one
' join for each relation hop named in a filter's object path, plus a derived-table join for each
' lookup property. Each filter then yields one criterion whose parameter tokens are numbered and
' carry type, size and value. getAditionalJoins supplies the extra-table joins for both builders.
' When a search row has no stored filter text, BuildFilterClause builds the text and saves it
' through stored procedure entry 109. The callers then put the find string into the text's
' placeholder.
Imports System.Text
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.Cryptography
Imports OBRIVIA.Utilities.SQL
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Web
Imports Localization

Namespace Filtering
''' <summary>
''' Holds only Shared functions and no fields. Each call creates its own DataManager, so nothing
''' passes between calls except configuration read from GlobalVars.ConfToken and what the stored
''' procedures write.
''' </summary>
Public Class Search
    ''' <summary>
    ''' Returns the criteria text for a search. When SearchType matches entry 3, the text is the
    ''' saved search text for SearchId. Otherwise a complete statement is built from FilterValues,
    ''' with each filter's value embedded in numbered parameter tokens. Any failure is rethrown as a
    ''' LocalizedException naming ObjectName.
    ''' </summary>
    Public Shared Function GetSearchWhere(SearchId As String, SearchType As String, FilterValues As filterHelper(), ObjectName As String, UserId As String) As String
        Try
            Dim result As String = StringTable.GetStringEntry0()
            Dim fromTables As New StringBuilder
            Dim sqlCriteria As New StringBuilder
            ' The main object's table is always referred to through this alias, and each lookup
            ' derived table through searchTablePrefix followed by a running number.
            Dim parentTableName As String = StringTable.GetStringEntry1()
            Dim searchTablePrefix As String = StringTable.GetStringEntry2()
            Dim cnf As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(ObjectName)
            Dim datam As New DataManager(cnf.ConnStringId, False, Nothing)
            Dim objectList As New ArrayList
            ' refCount numbers the lookup aliases and fieldCount numbers the parameter tokens.
            ' Both only grow across all filters, so no two tokens or aliases in one statement
            ' share a number.
            Dim refCount As Integer = 1
            Dim fieldCount As Integer = 1
            Dim searchCriterias As New List(Of String)

            If SearchType = StringTable.GetStringEntry3() Then
                'Es una búsqueda Normal así que retornamos el WHERE de la búsqueda
                Dim sFilterValue As String = FilterValues(0).Value.ToString
                ' Only the first filter's value is used, and it becomes the find string. An empty
                ' FilterValues array fails here and is wrapped by the outer Catch.
                result = GetSearchCriteriasBySearchId(UserId, sFilterValue, SearchId)
            Else
                'Es un filtro así que sí se tiene que generar el where

                'Incluímos el objeto principal
                objectList.Add(ObjectName)
                ' Objects already joined are tracked in objectList, which is seeded with the main
                ' object. Each filter can therefore add joins, then its own lookup join, then one
                ' criterion.
                For Each filter As filterHelper In FilterValues
                    'Gestión de relaciones
                    If filter.ObjectPath.Contains(StringTable.GetStringEntry4()) Then
                        ' A path such as A|B|C is walked as adjacent pairs: i=0 joins A to B and
                        ' i=1 joins B to C. A single-element path gives no iterations.
                        Dim pathObj() As String = filter.ObjectPath.ToString.Split("|"c)
                        For i As Integer = 0 To pathObj.Count - 2
                            Dim parentObj As String = pathObj(i)
                            Dim childObj As String = pathObj(i + 1)
                            Dim relString As String = parentObj & StringTable.GetStringEntry4() & childObj
                            ' The pair key is recorded after the join is written, so several
                            ' filters sharing a hop produce that join only once.
                            If Not objectList.Contains(relString) Then
                                Dim cnfChild As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(childObj)
                                Dim cnfParent As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(parentObj)

                                Dim sOnJoin As New StringBuilder
                                ' The relation string is read as pipe-separated
                                ' "parentColumn=childColumn" pairs, trimmed on both sides. The
                                ' pairs are joined into one ON condition with entry 5 between
                                ' them.
                                For Each rel As String In cnfParent.RelatedObjects(cnfChild.ParentName).Relation.Split("|"c)
                                    If Not Util.IsBlank(sOnJoin.ToString) Then
                                        sOnJoin.Append(StringTable.GetStringEntry5())
                                    End If
                                    ' When the parent is the main object, its column is qualified
                                    ' with the main alias rather than its configured table. This
                                    ' matches the alias given to the main table when the statement
                                    ' is assembled.
                                    If cnfParent.ObjectName.ToLower = ObjectName.ToLower Then
                                        sOnJoin.Append(StringTable.GetStringEntry6() & datam.QuoteName(parentTableName, Trim(rel.Split("="c)(0))) & StringTable.GetStringEntry7() & datam.QuoteName(cnfChild.TableName, Trim(rel.Split("="c)(1)), cnfChild.Schema, cnfChild.ConnStringId))
                                    Else
                                        sOnJoin.Append(StringTable.GetStringEntry6() & datam.QuoteName(cnfParent.Properties(Trim(rel.Split("="c)(0))).TableName, Trim(rel.Split("="c)(0)), cnfParent.Schema, cnfParent.ConnStringId) & StringTable.GetStringEntry7() & datam.QuoteName(cnfChild.Properties(Trim(rel.Split("="c)(1))).TableName, Trim(rel.Split("="c)(1)), cnfChild.Schema, cnfChild.ConnStringId))
                                    End If
                                Next

                                ' The child table's join is followed at once by the joins for the
                                ' child's additional tables, keyed to the child's own table name.
                                fromTables.Append(StringTable.GetStringEntry8() & datam.QuoteName(cnfChild.TableName, cnfChild.Schema, cnfChild.ConnStringId) & StringTable.GetStringEntry9() & sOnJoin.ToString & StringTable.GetStringEntry10())
                                fromTables.Append(getAditionalJoins(cnfChild.TableName, cnfChild, datam))
                                objectList.Add(relString)
                            End If
                        Next
                    End If

                    Dim property_ As ObjectProperty = GlobalVars.ConfToken.ObjectsConfiguration(filter.ObjectName).Properties(filter.ObjectProperty)

                    Dim realTableName As String = property_.TableName.ToLower
                    Dim searchField As String = filter.ObjectProperty
                    Dim useSearchTable As Boolean = False

                    'Si la propiedad del objeto pertenece a la tabla padre entonces la buscamos directamente en la tabla principal
                    'campo a campo
                    If GlobalVars.ConfToken.ObjectsConfiguration(filter.ObjectName).AreParents(ObjectName) AndAlso property_.TableName = GlobalVars.ConfToken.ObjectsConfiguration(filter.ObjectName).TableName Then
                        realTableName = parentTableName
                    End If

                    'Comprobamos en la cadena de conexion si el objeto tenia desde la base de datos y le adjuntamos ya la join a las tablas
                    If property_.ControlType = StringTable.GetStringEntry11() OrElse property_.ControlType = StringTable.GetStringEntry12() Then
                        ' Lookup properties normally get their own derived table, but with filter
                        ' type entry 12 the property is compared directly in its own table.
                        If filter.FilterType <> StringTable.GetStringEntry12() Then
                            useSearchTable = True
                            ' For example, the second lookup filter gets the alias
                            ' searchTablePrefix & "2", and its criterion then compares
                            ' SQLDisplayField in that alias instead of the property column.
                            realTableName = searchTablePrefix & refCount.ToString
                            searchField = property_.SQLDisplayField
                            ' The lookup's configured SQL, passed through RemoveOrderBy, becomes a
                            ' derived table under the new alias. It is joined on SQLValueField
                            ' against the property's column in the property's table.
                            fromTables.Append(String.Format(StringTable.GetStringEntry13() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry16() & datam.CloseQuote & StringTable.GetStringEntry17(),
                                                    SQLUtilities.RemoveOrderBy(property_._SQlSentence),
                                                    realTableName, property_.SQLValueField,
                                                    datam.QuoteName(property_.TableName, property_.Name, GlobalVars.ConfToken.ObjectsConfiguration(property_.ObjectName).Schema, property_.ConnStringId)
                                                ))
                            ' Each extra "lookupColumn=propertyColumn" pair in WhereSentence adds
                            ' one more condition to the same join, placed between entry 18
                            ' separators.
                            If Not Util.IsBlank(property_.WhereSentence) Then
                                For Each cause As String In property_.WhereSentence.Split("|"c)
                                    fromTables.Append(String.Format(StringTable.GetStringEntry18() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry20(),
                                                                    realTableName, cause.Split("="c)(0), datam.QuoteName(property_.TableName, cause.Split("="c)(1),
                                                                    GlobalVars.ConfToken.ObjectsConfiguration(property_.ObjectName).Schema, property_.ConnStringId)))
                                Next
                            End If
                            fromTables.Append(StringTable.GetStringEntry21())
                            refCount += 1
                        End If
                    End If

                    ' A separator is added only once a criterion already exists, so the first
                    ' criterion has no leading separator.
                    If Not Util.IsBlank(sqlCriteria.ToString) Then sqlCriteria.Append(StringTable.GetStringEntry18())

                    Dim fieldType As DbType = DbType.String
                    Dim fieldSize As Integer = 200

                    Dim filterValue As String = filter.Value.ToString
                    ' Typed parameters are used only for direct columns whose data type does not
                    ' contain entry 22. Lookup and entry-22 columns stay String of size 200. A
                    ' size is kept only when MaxNumOfChars is positive.
                    If Not useSearchTable AndAlso Not property_.DataType.ToLower.Contains(StringTable.GetStringEntry22()) Then
                        fieldType = property_.DataTypeSQL
                        If property_.MaxNumOfChars <= 0 Then
                        Else
                            fieldSize = property_.MaxNumOfChars
                        End If
                    End If

                    Dim sCriteria As String = StringTable.GetStringEntry0()
                    ' The filter type is matched case-insensitively against table entries. Each
                    ' branch produces sCriteria and advances fieldCount once per token it emits.
                    Select Case filter.FilterType.ToLower
                        ' Range filters carry "min|max". Entry 24 switches the templates to entry
                        ' 34 and makes the type Date. Entries 25 and 26 switch to entry 37 and
                        ' DateTime. Entry 23 keeps the entry 6 templates and the type chosen
                        ' above.
                        Case StringTable.GetStringEntry23(), StringTable.GetStringEntry24(), StringTable.GetStringEntry25(), StringTable.GetStringEntry26()
                            Dim sSQlComMin As String = StringTable.GetStringEntry6() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry32()
                            Dim sSQlComMax As String = StringTable.GetStringEntry6() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry33()

                            If filter.FilterType.ToLower = StringTable.GetStringEntry24() Then
                                sSQlComMin = StringTable.GetStringEntry34() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry35()
                                sSQlComMax = StringTable.GetStringEntry34() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry36()
                                fieldType = DbType.Date
                            ElseIf filter.FilterType.ToLower = StringTable.GetStringEntry25() Or filter.FilterType.ToLower = StringTable.GetStringEntry26() Then
                                sSQlComMin = StringTable.GetStringEntry37() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry35()
                                sSQlComMax = StringTable.GetStringEntry37() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry36()
                                fieldType = DbType.DateTime
                            End If

                            Dim sqlSearch As New StringBuilder

                            ' Either bound may be blank. "10|" yields only the min token, "|20"
                            ' only the max token, and "10|20" yields both, separated by entry 18.
                            If Not Util.IsBlank(filterValue.Split("|"c)(0)) Then
                                sqlSearch.Append(String.Format(sSQlComMin, realTableName, searchField, StringTable.GetStringEntry38() & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry4() & filterValue.Split("|"c)(0) & StringTable.GetStringEntry39()))
                                fieldCount += 1
                            End If

                            ' Index 1 requires a pipe in the value. A value with no pipe fails
                            ' here and the outer Catch wraps the error.
                            If Not Util.IsBlank(filterValue.Split("|"c)(1)) Then
                                If Not Util.IsBlank(sqlSearch.ToString) Then
                                    sqlSearch.Append(StringTable.GetStringEntry18())
                                End If
                                sqlSearch.Append(String.Format(sSQlComMax, realTableName, searchField, StringTable.GetStringEntry38() & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry4() & filterValue.Split("|"c)(1) & StringTable.GetStringEntry39()))
                                fieldCount += 1
                            End If

                            ' If both bounds are blank, sCriteria stays as entry 0 and this filter
                            ' adds no condition.
                            If Not Util.IsBlank(sqlSearch.ToString) Then
                                sCriteria = StringTable.GetStringEntry40() & sqlSearch.ToString & StringTable.GetStringEntry41()
                            End If
                        Case StringTable.GetStringEntry27(), StringTable.GetStringEntry28()
                            Dim sqlSearch As New StringBuilder
                            ' Each pipe-separated value gets its own token and its own test
                            ' against the column, using the property's Separator. The tests are
                            ' joined with entry 5 and wrapped by template entry 46.
                            For Each val As String In filterValue.Split("|"c)
                                If sqlSearch.ToString <> StringTable.GetStringEntry0() Then sqlSearch.Append(StringTable.GetStringEntry5())
                                sqlSearch.Append(StringTable.GetStringEntry42() & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry4() & val & StringTable.GetStringEntry43() & datam.OpenQuote & realTableName & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & searchField & datam.CloseQuote & StringTable.GetStringEntry44() & property_.Separator & StringTable.GetStringEntry45())
                                fieldCount += 1
                            Next
                            If Not Util.IsBlank(sqlSearch) Then
                                sCriteria = String.Format(StringTable.GetStringEntry46(), sqlSearch.ToString)
                            End If
                        Case StringTable.GetStringEntry29(), StringTable.GetStringEntry30()
                            Dim sqlSearch As New StringBuilder
                            For Each val As String In filterValue.Split("|"c)
                                If sqlSearch.ToString <> StringTable.GetStringEntry0() Then sqlSearch.Append(StringTable.GetStringEntry47())
                                ' Values are collected as a list of tokens joined by entry 47.
                                ' Template entry 50 then applies the list to the column together
                                ' with the property's Separator.
                                sqlSearch.Append(StringTable.GetStringEntry48() & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry4() & val & StringTable.GetStringEntry49())
                                fieldCount += 1
                            Next
                            If Not Util.IsBlank(sqlSearch) Then
                                sCriteria = String.Format(StringTable.GetStringEntry50() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry51(), realTableName, searchField, property_.Separator, sqlSearch)
                            End If
                        Case StringTable.GetStringEntry12()
                            Dim sqlSearch As New StringBuilder
                            For Each val As String In filterValue.Split("|"c)
                                If sqlSearch.ToString <> StringTable.GetStringEntry0() Then sqlSearch.Append(StringTable.GetStringEntry47())
                                ' The same token list as the previous branch, applied to the
                                ' column through template entry 52 with no Separator.
                                sqlSearch.Append(StringTable.GetStringEntry48() & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry4() & val & StringTable.GetStringEntry49())
                                fieldCount += 1
                            Next
                            If Not Util.IsBlank(sqlSearch) Then
                                sCriteria = String.Format(StringTable.GetStringEntry6() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry52(), realTableName, searchField, sqlSearch)
                            End If
                        Case StringTable.GetStringEntry31()
                            ' Boolean filters ignore the property's type and size and always send
                            ' one Boolean token of size 1.
                            fieldType = DbType.Boolean
                            fieldSize = 1
                            sCriteria = String.Format(StringTable.GetStringEntry6() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry53(),
                                               realTableName, searchField,
                                               StringTable.GetStringEntry38() & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry4() & filterValue & StringTable.GetStringEntry39()) & StringTable.GetStringEntry21()
                            fieldCount += 1

                        Case Else
                            Dim sControlType As String = StringTable.GetStringEntry0()
                            ' The entry 54 application setting, when present and non-blank, adds
                            ' an entry 56 suffix to text-like comparisons. It applies only to data
                            ' types containing entry 55.
                            If (Config.AppSettings.Contains(StringTable.GetStringEntry54()) AndAlso Not Util.IsBlank(Config.AppSettings(StringTable.GetStringEntry54()).Value)) And property_.DataType.ToLower.Contains(StringTable.GetStringEntry55()) Then
                                sControlType = StringTable.GetStringEntry56() & Config.AppSettings(StringTable.GetStringEntry54()).Value
                            End If
                            Dim sSQlCom As String = StringTable.GetStringEntry0()

                            If property_.DataType.ToLower.Contains(StringTable.GetStringEntry55()) OrElse property_.DataType.ToLower.Contains(StringTable.GetStringEntry22()) Then
                                sSQlCom = StringTable.GetStringEntry6() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry6() & sControlType & StringTable.GetStringEntry57()
                                ' The value is wrapped in entry 58 on both sides, and the size
                                ' grows by 2 with it. The guard keeps the sum within
                                ' Int32.MaxValue (2147483647); for example, 50 becomes 52.
                                filterValue = StringTable.GetStringEntry58() & filterValue & StringTable.GetStringEntry58()
                                If fieldSize <= 2147483645 Then
                                    fieldSize = fieldSize + 2
                                End If
                            Else
                                ' Types containing entry 59 use the entry 34 template and a Date
                                ' token. All other types use an equality-style template entry 53
                                ' with the type chosen earlier.
                                If property_.DataType.ToLower.Contains(StringTable.GetStringEntry59()) Then
                                    sSQlCom = StringTable.GetStringEntry34() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry60()
                                    fieldType = DbType.Date
                                Else
                                    sSQlCom = StringTable.GetStringEntry6() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry53()
                                End If
                            End If

                            sCriteria = String.Format(sSQlCom, realTableName, searchField, StringTable.GetStringEntry38() & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry4() & filterValue & StringTable.GetStringEntry39()) & StringTable.GetStringEntry21()
                            fieldCount += 1
                    End Select

                    ' An empty sCriteria still appends nothing here, so the order of conditions
                    ' follows the order of FilterValues.
                    sqlCriteria.Append(sCriteria)
                Next

                'Se agrega la lista de campos a seleccionar
                Dim sFieldSel As New StringBuilder

                ' The selected columns are the main object's key fields, each formatted with its
                ' own table, the field name and the main alias, and joined by entry 5.
                For Each field As FieldSettings In cnf.Keys.Values
                    If Not Util.IsBlank(sFieldSel.ToString) Then sFieldSel.Append(StringTable.GetStringEntry5())
                    sFieldSel.Append(String.Format(StringTable.GetStringEntry6() & datam.OpenQuote & StringTable.GetStringEntry19() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry61() & datam.OpenQuote & StringTable.GetStringEntry16() & datam.CloseQuote & StringTable.GetStringEntry15() & datam.OpenQuote & StringTable.GetStringEntry14() & datam.CloseQuote & StringTable.GetStringEntry6(), field.TableName, field.FieldName, parentTableName) & StringTable.GetStringEntry21())
                Next

                'Unimos sqlSelect + ObjectFields + ObjectJoin + where
                result &= StringTable.GetStringEntry62()

                ' Assembly order is fixed: the prefix, then the main table under its alias with
                ' the main object's additional joins, then the relation and lookup joins in filter
                ' order. The criteria follow, wrapped by entries 64 and 41, then the key fields
                ' and entry 65.
                result = result & String.Format(StringTable.GetStringEntry63(), datam.QuoteName(cnf.TableName), datam.QuoteName(parentTableName)) & StringTable.GetStringEntry21()

                result &= getAditionalJoins(parentTableName, cnf, datam)

                result = result & fromTables.ToString & StringTable.GetStringEntry21()

                result = result & StringTable.GetStringEntry64() & sqlCriteria.ToString & StringTable.GetStringEntry41()

                result = result & StringTable.GetStringEntry5() & sFieldSel.ToString & StringTable.GetStringEntry21()

                result &= StringTable.GetStringEntry65()
            End If


            Return result
        Catch ex As Exception
            ' Every error, including configuration lookups of unknown object or property names,
            ' surfaces as this localized exception with ObjectName as its argument.
            Throw New LocalizedException(ex, StringTable.GetStringEntry66(), New String() {ObjectName})
        End Try

    End Function
    ''' <summary>
    ''' Returns the user's searches for ObjectName, keyed by search id, each with encrypted filter
    ''' text in which findString has been placed. Stored procedure entry 71 returns two tables:
    ''' entry 74 holds one row per search, and entry 73 holds the criteria rows for all of them.
    ''' </summary>
    Public Shared Function GetSearchCriterias(UserId As String, findString As String, ObjectName As String) As BaseCollection
        Dim datam As New DataManager(StringTable.GetStringEntry67(), False, Nothing)
        Dim dset As New DataSet

        Dim dict As New BaseCollection
        Dim result As New BaseCollection

        Try

            dict.Add(StringTable.GetStringEntry68(), UserId)
            dict.Add(StringTable.GetStringEntry69(), ObjectName)
            dict.Add(StringTable.GetStringEntry70(), DBNull.Value)

            ' A False result from the procedure becomes its last exception. That exception is
            ' caught below and wrapped with the user id.
            If Not datam.ExecuteStoredResult(StringTable.GetStringEntry71(), dict, dset, StringTable.GetStringEntry72()) Then Throw datam.LastException

            ' One DataView serves all search rows. Its RowFilter is reset for each row, so it only
            ' shows that search's criteria when BuildFilterClause reads it.
            Dim data As New DataView(dset.Tables(StringTable.GetStringEntry73()))
            Dim iOrder As Integer = 0
            Dim encrypter As New Encryption ' create crypto object

            For Each row As DataRow In dset.Tables(StringTable.GetStringEntry74()).Rows
                Dim item As New SearchCriteria
                ' The filter is rebuilt for each row from the search id, so data.Count below
                ' counts only this search's criteria.
                data.RowFilter = StringTable.GetStringEntry75() & row(StringTable.GetStringEntry70()).ToString & StringTable.GetStringEntry76()
                Dim EnableByDefault = CBool(row(StringTable.GetStringEntry77()))
                'Asignamos los atributos
                Dim cnf As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(row(StringTable.GetStringEntry69()).ToString)
                ' For a collection object, the row's name is the collection and its DefaultChild
                ' is the object. Otherwise the row names the object and ParentName gives the
                ' collection. Visibility is then checked on the object name.
                If cnf.IsCollection Then
                    item.CollectionName = row(StringTable.GetStringEntry69()).ToString
                    item.ObjectName = cnf.DefaultChild
                Else
                    item.CollectionName = cnf.ParentName
                    item.ObjectName = row(StringTable.GetStringEntry69()).ToString
                End If
                'Solamente devolvemos en el listado los objetos que el usuario visibles(Según políticas de seguridad del coleccionable asociado)
                If GlobalVars.ConfToken.UserSecurity.CanViewCollection(item.ObjectName) Then
                    ' iOrder advances only for visible rows, so Order runs 1, 2, 3 with no gaps
                    ' even when some searches are hidden.
                    iOrder += 1
                    item.SearchId = row(StringTable.GetStringEntry70()).ToString
                    item.Descrip = row(StringTable.GetStringEntry78()).ToString
                    item.IconClass = row(StringTable.GetStringEntry79()).ToString
                    item.Count = 0
                    item.Order = iOrder

                    ' Stored filter text in column entry 80 is used as it is. Only when it is
                    ' blank is the text built from the criteria rows, and a search with neither
                    ' stored text nor criteria raises error entry 84.
                    If Util.IsBlank(row(StringTable.GetStringEntry80())) Then
                        If data.Count > 0 Then
                            ' Every occurrence of the entry 81 placeholder is replaced by
                            ' findString between entries 82 and 83. This puts one find string into
                            ' every criterion token.
                            item.Filter = BuildFilterClause(row(StringTable.GetStringEntry69()).ToString, data, EnableByDefault).ToString.Replace(StringTable.GetStringEntry81(), StringTable.GetStringEntry82() & findString & StringTable.GetStringEntry83())
                        Else
                            Throw New LocalizedException(StringTable.GetStringEntry84(), LocalizedException.SeverityTypes.Error, Nothing)
                        End If
                    Else
                        item.Filter = row(StringTable.GetStringEntry80()).ToString.Replace(StringTable.GetStringEntry81(), StringTable.GetStringEntry82() & findString & StringTable.GetStringEntry83())
                    End If

                    ' Only the filter text is encrypted. The other fields of the item are returned
                    ' as read.
                    item.Filter = encrypter.Encrypt(item.Filter)  ' encrypt the sensitive data

                    ' Items are added in row order under their search id, and rows the user cannot
                    ' view are left out.
                    result.Add(row(StringTable.GetStringEntry70()).ToString, item)
                End If
            Next

            Return result

        Catch ex As Exception
            Throw New LocalizedException(ex, StringTable.GetStringEntry85(), New String() {UserId})
        Finally
            dset.Dispose()
            datam.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns the filter text for one SearchId, with findString placed as in GetSearchCriterias
    ''' but not encrypted. GetSearchWhere passes it on as it is.
    ''' </summary>
    Public Shared Function GetSearchCriteriasBySearchId(UserId As String, findString As String, SearchId As String) As String
        Dim datam As New DataManager(StringTable.GetStringEntry67(), False, Nothing)
        Dim dset As New DataSet

        Dim dict As New BaseCollection

        Try

            dict.Add(StringTable.GetStringEntry68(), UserId)
            dict.Add(StringTable.GetStringEntry69(), DBNull.Value)
            dict.Add(StringTable.GetStringEntry70(), SearchId)

            If Not datam.ExecuteStoredResult(StringTable.GetStringEntry71(), dict, dset, StringTable.GetStringEntry72()) Then Throw datam.LastException

            Dim data As New DataView(dset.Tables(StringTable.GetStringEntry73()))
            Dim encrypter As New Encryption ' create crypto object

            ' Only the first search row is read. If the procedure returns no rows, this index
            ' fails and the error is wrapped with the user id.
            Dim tbRow As DataRow = dset.Tables(StringTable.GetStringEntry74()).Rows(0)


            Dim result As String = StringTable.GetStringEntry0()
            Dim EnableByDefault = CBool(tbRow(StringTable.GetStringEntry77()))
            'Asignamos los atributos

            If Util.IsBlank(tbRow(StringTable.GetStringEntry80())) Then
                ' The criteria view has no row filter here, so every criteria row returned for
                ' this SearchId is used.
                If data.Count > 0 Then
                    result = BuildFilterClause(tbRow(StringTable.GetStringEntry69()).ToString, data, EnableByDefault).ToString.Replace(StringTable.GetStringEntry81(), StringTable.GetStringEntry82() & findString & StringTable.GetStringEntry83())
                Else
                    Throw New LocalizedException(StringTable.GetStringEntry84(), LocalizedException.SeverityTypes.Error, Nothing)
                End If
            Else
                result = tbRow(StringTable.GetStringEntry80()).ToString.Replace(StringTable.GetStringEntry81(), StringTable.GetStringEntry82() & findString & StringTable.GetStringEntry83())
            End If

            Return result

        Catch ex As Exception
            Throw New LocalizedException(ex, StringTable.GetStringEntry85(), New String() {UserId})
        Finally
            dset.Dispose()
            datam.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns every search configured for the user through stored procedure entry 86, keyed by
    ''' search id, with its Active flag from column entry 87.
    ''' </summary>
    Public Shared Function GetUserSearchCriteriaSettings(UserId As String) As BaseCollection
        Dim datam As New DataManager(StringTable.GetStringEntry67(), False, Nothing)
        Dim dt As New DataTable

        Dim dict As New BaseCollection
        Dim result As New BaseCollection

        Try

            dict.Add(StringTable.GetStringEntry68(), UserId)

            If Not datam.ExecuteStoredResult(StringTable.GetStringEntry86(), dict, dt) Then Throw datam.LastException

            Dim iOrder As Integer = 0
            For Each row As DataRow In dt.Rows
                ' Unlike GetSearchCriterias, the counter advances before the visibility check.
                ' Hidden rows therefore leave gaps: if the first row is hidden, the second visible
                ' item gets Order 2.
                iOrder += 1
                Dim item As New SearchCriteria
                'Asignamos los atributos
                If GlobalVars.ConfToken.ObjectsConfiguration(row(StringTable.GetStringEntry69()).ToString).IsCollection Then
                    item.CollectionName = GlobalVars.ConfToken.ObjectsConfiguration(row(StringTable.GetStringEntry69()).ToString).DefaultChild
                Else
                    item.CollectionName = row(StringTable.GetStringEntry69()).ToString
                End If
                'Solamente devolvemos en el listado los objetos que el usuario visibles(Según políticas de seguridad del coleccionable asociado)
                If GlobalVars.ConfToken.UserSecurity.CanViewCollection(item.CollectionName) Then
                    item.SearchId = row(StringTable.GetStringEntry70()).ToString
                    item.ObjectName = row(StringTable.GetStringEntry69()).ToString
                    item.Descrip = row(StringTable.GetStringEntry78()).ToString
                    item.IconClass = row(StringTable.GetStringEntry79()).ToString
                    item.Order = iOrder
                    item.Active = CBool(row(StringTable.GetStringEntry87()))
                    result.Add(item.SearchId, item)
                End If
            Next

            Return result

        Catch ex As Exception
            Throw New LocalizedException(ex, StringTable.GetStringEntry88(), New String() {UserId})
        Finally
            dt.Dispose()
            datam.Close()
        End Try

    End Function

    ''' <summary>
    ''' Sends the whole table as one JSON parameter to stored procedure entry 90. It returns True or
    ''' throws, and never returns False.
    ''' </summary>
    Public Shared Function SaveUserSearchCriteriaOrder(UserId As String, OrderedObjects As DataTable) As Boolean
        Dim datam As New DataManager(StringTable.GetStringEntry67(), False, Nothing)

        Dim dict As New BaseCollection
        Dim result As Boolean = False

        Try
            dict.Add(StringTable.GetStringEntry68(), UserId)
            ' The whole table goes to the procedure as one JSON string produced by Json.NET.
            dict.Add(StringTable.GetStringEntry89(), Newtonsoft.Json.JsonConvert.SerializeObject(OrderedObjects))
            If datam.ExecuteStored(StringTable.GetStringEntry90(), dict) Then
                result = True
            Else
                Throw datam.LastException
            End If
            Return result
        Catch ex As Exception
            Throw New LocalizedException(ex, StringTable.GetStringEntry91(), New String() {UserId})
        Finally
            datam.Close()
        End Try
    End Function

    Public Shared Function SaveUserSearchCriteriaCheck(UserId As String, SearchId As String, Enabled As Boolean) As Boolean
        Dim datam As New DataManager(StringTable.GetStringEntry67(), False, Nothing)

        Dim dict As New BaseCollection
        Dim result As Boolean = False

        Try
            dict.Add(StringTable.GetStringEntry68(), UserId)
            ' SearchId must parse as a Guid. A non-GUID string throws FormatException, which
            ' becomes error entry 93 like a database failure.
            dict.Add(StringTable.GetStringEntry70(), Guid.Parse(SearchId))
            dict.Add(StringTable.GetStringEntry87(), Enabled)
            If datam.ExecuteStored(StringTable.GetStringEntry92(), dict) Then
                result = True
            Else
                Throw datam.LastException
            End If
            Return result
        Catch ex As Exception
            Throw New LocalizedException(ex, StringTable.GetStringEntry93(), New String() {UserId})
        Finally
            datam.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds the stored filter text for one search from its criteria rows and saves it through
    ''' stored procedure entry 109 before returning it. fview must hold at least one row, because
    ''' the search id is read from its first row. Both callers check this before calling.
    ''' </summary>
    Friend Shared Function BuildFilterClause(ObjectName As String, fview As DataView, withCheck As Boolean) As String

        Try
            Dim result As String = StringTable.GetStringEntry0()
            Dim fromTables As New StringBuilder
            Dim criterias As New StringBuilder
            Dim selectFields As New StringBuilder
            Dim parentTableName As String = StringTable.GetStringEntry1()
            Dim searchTablePrefix As String = StringTable.GetStringEntry2()
            Dim cnf As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(ObjectName)
            Dim datam As New DataManager(cnf.ConnStringId, False, Nothing)
            Dim objectList As New ArrayList
            Dim refCount As Integer = 1
            Dim fieldCount As Integer = 1
            ' withCheck chooses which entry, 95 or 94, is placed between each token's prefix and
            ' its number. The two forms are distinguished in the saved text.
            Dim fieldpos As String = If(withCheck, StringTable.GetStringEntry95(), StringTable.GetStringEntry94())

            'Incluímos el objeto principal
            objectList.Add(ObjectName)
            ' Each criteria row supplies an object path (entry 96), an object (entry 69) and a
            ' property (entry 98). Path joins are de-duplicated through objectList exactly as in
            ' GetSearchWhere.
            For Each view As DataRowView In fview
                'Gestión de relaciones
                If view(StringTable.GetStringEntry96()).ToString.Contains(StringTable.GetStringEntry4()) Then
                    Dim pathObj() As String = view(StringTable.GetStringEntry96()).ToString.Split("|"c)
                    For i As Integer = 0 To pathObj.Count - 2
                        Dim parentObj As String = pathObj(i)
                        Dim childObj As String = pathObj(i + 1)
                        Dim relString As String = parentObj & StringTable.GetStringEntry4() & childObj
                        If Not objectList.Contains(relString) Then
                            Dim cnfChild As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(childObj)
                            Dim cnfParent As ObjectSettings = GlobalVars.ConfToken.ObjectsConfiguration(parentObj)

                            Dim sOnJoin As New StringBuilder
                            For Each rel As String In cnfParent.RelatedObjects(cnfChild.ParentName).Relation.Split("|"c)
                                If Not Util.IsBlank(sOnJoin.ToString) Then
                                    sOnJoin.Append(StringTable.GetStringEntry5())
                                End If
                                Dim fTableName As String = cnfParent.TableName
                                If cnfParent.ObjectName.ToLower = ObjectName.ToLower Then
                                    ' Relation columns are not trimmed here, unlike
                                    ' GetSearchWhere. The main object's side is qualified with the
                                    ' main alias, and other parents use their configured table and
                                    ' schema.
                                    fTableName = datam.QuoteName(parentTableName, rel.Split("="c)(0))
                                Else
                                    fTableName = datam.QuoteName(fTableName, rel.Split("="c)(0), cnfParent.Schema, cnfParent.ConnStringId)

                                End If
                                sOnJoin.Append(StringTable.GetStringEntry6() & fTableName & StringTable.GetStringEntry7() & datam.QuoteName(cnfChild.TableName, rel.Split("="c)(1), cnfChild.Schema, cnfChild.ConnStringId) & StringTable.GetStringEntry6())

                            Next

                            ' The join uses template entry 97, the same one getAditionalJoins
                            ' uses. It is followed by the child's additional-table joins.
                            fromTables.Append(String.Format(StringTable.GetStringEntry97(),
                                datam.QuoteName(cnfChild.TableName, cnfChild.Schema, cnfChild.ConnStringId), sOnJoin.ToString) & StringTable.GetStringEntry21())
                            fromTables.Append(getAditionalJoins(cnfChild.TableName, cnfChild, datam))
                            objectList.Add(relString)
                        End If
                    Next
                End If

                Dim property_ As ObjectProperty = GlobalVars.ConfToken.ObjectsConfiguration(view(StringTable.GetStringEntry69()).ToString).Properties(view(StringTable.GetStringEntry98()).ToString)

                Dim realTableName As String = property_.TableName
                Dim searchField As String = view(StringTable.GetStringEntry98()).ToString
                Dim useSearchTable As Boolean = False

                'Si la tabla que contiene la propiedad es la tabla principal del objeto en el que estamos gestionando
                'cambiamos la tabla original por el alias de la tabla principal
                If view(StringTable.GetStringEntry69()).ToString.ToLower = ObjectName.ToLower Then
                    ' Here the main alias is chosen only when the row's object is ObjectName
                    ' itself. Other objects keep the property's own table name, which is not
                    ' lowercased.
                    realTableName = parentTableName
                End If

                'Comprobamos en la cadena de conexion si el objeto tenia desde la base de datos y le adjuntamos ya la join a las tablas
                If property_.ControlType = StringTable.GetStringEntry11() OrElse property_.ControlType = StringTable.GetStringEntry12() Then
                    ' Lookup properties always get a derived table here; there is no filter-type
                    ' exception. The derived table and its extra WhereSentence conditions are
                    ' quoted through QuoteName.
                    useSearchTable = True
                    realTableName = searchTablePrefix & refCount.ToString
                    searchField = property_.SQLDisplayField
                    fromTables.Append(String.Format(StringTable.GetStringEntry99(),
                                                    SQLUtilities.RemoveOrderBy(property_._SQlSentence), datam.QuoteName(realTableName), datam.QuoteName(property_.SQLValueField), datam.QuoteName(property_.TableName, property_.Name, GlobalVars.ConfToken.ObjectsConfiguration(property_.ObjectName).Schema, property_.ConnStringId)
                                                ))
                    If Not Util.IsBlank(property_.WhereSentence) Then
                        For Each cause As String In property_.WhereSentence.Split("|"c)
                            fromTables.Append(String.Format(StringTable.GetStringEntry100(), datam.QuoteName(realTableName, cause.Split("="c)(0)), datam.QuoteName(property_.TableName, cause.Split("="c)(1), GlobalVars.ConfToken.ObjectsConfiguration(property_.ObjectName).Schema, property_.ConnStringId)))
                        Next
                    End If
                    fromTables.Append(StringTable.GetStringEntry21())
                    refCount += 1
                End If

                ' Criteria are joined with entry 101, not the entry 18 separator used in
                ' GetSearchWhere.
                If Not Util.IsBlank(criterias.ToString) Then
                    criterias.Append(StringTable.GetStringEntry101())
                End If

                Dim fieldType As DbType = DbType.String
                Dim fieldSize As Integer = 200

                Dim sFieldSel As String = StringTable.GetStringEntry0()
                ' The entry 54 suffix applies to lookup columns as well as entry-55 types, and is
                ' empty when the setting is missing or blank.
                If Config.AppSettings.Contains(StringTable.GetStringEntry54()) AndAlso Not Util.IsBlank(Config.AppSettings(StringTable.GetStringEntry54()).Value) Then
                    If useSearchTable OrElse property_.DataType.ToLower.Contains(StringTable.GetStringEntry55()) Then
                        sFieldSel = StringTable.GetStringEntry56() & Config.AppSettings(StringTable.GetStringEntry54()).Value
                    End If
                End If

                ' Lookup columns keep String 200. Direct entry-55 columns take their SQL type, and
                ' their size grows by 2 when MaxNumOfChars is positive, so a limit of 30 becomes
                ' 32. The guard keeps the sum within Int32.MaxValue.
                If useSearchTable OrElse property_.DataType.ToLower.Contains(StringTable.GetStringEntry55()) Then
                    If Not useSearchTable Then
                        fieldType = property_.DataTypeSQL
                        If property_.MaxNumOfChars > 0 Then
                            fieldSize = property_.MaxNumOfChars
                            If fieldSize <= 2147483645 Then
                                fieldSize = fieldSize + 2
                            End If
                        End If
                    End If
                    ' Each token ends with the entry 81 placeholder instead of a value. The
                    ' callers later replace that placeholder with the find string, so one input
                    ' searches every criterion.
                    criterias.Append(String.Format(StringTable.GetStringEntry102(), datam.QuoteName(realTableName, searchField), sFieldSel, StringTable.GetStringEntry103() & fieldpos & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry81()) & StringTable.GetStringEntry21())
                Else
                    Dim quotedField As String = datam.QuoteName(realTableName, searchField)
                    ' Non-text columns are first passed through ConvertFunctionString with entry
                    ' 105 and then compared through template entry 104, using a String token of
                    ' size 200.
                    criterias.Append(String.Format(StringTable.GetStringEntry104(), datam.ConvertFunctionString(StringTable.GetStringEntry105(), quotedField), sFieldSel, StringTable.GetStringEntry103() & fieldpos & fieldCount & StringTable.GetStringEntry4() & fieldType & StringTable.GetStringEntry4() & fieldSize & StringTable.GetStringEntry81()) & StringTable.GetStringEntry21())
                End If

                fieldCount += 1
            Next

            For Each field As FieldSettings In cnf.Keys.Values
                If Not Util.IsBlank(selectFields.ToString) Then selectFields.Append(StringTable.GetStringEntry5())
                ' Key fields are selected from the main table with its schema and connection, and
                ' named by the main alias with the same field name.
                selectFields.Append(String.Format(StringTable.GetStringEntry106(), datam.QuoteName(cnf.TableName, field.FieldName, cnf.Schema, cnf.ConnStringId), datam.QuoteName(parentTableName, field.FieldName)) & StringTable.GetStringEntry21())
            Next

            'Unimos sqlSelect + ObjectFields + ObjectJoin + where
            result &= StringTable.GetStringEntry62()

            result = result & String.Format(StringTable.GetStringEntry107(), datam.QuoteName(cnf.TableName, cnf.Schema, cnf.ConnStringId), parentTableName) & StringTable.GetStringEntry21()

            result &= getAditionalJoins(parentTableName, cnf, datam)

            result = result & fromTables.ToString & StringTable.GetStringEntry21()

            result = result & StringTable.GetStringEntry64() & criterias.ToString & StringTable.GetStringEntry41()

            result = result & StringTable.GetStringEntry5() & selectFields.ToString & StringTable.GetStringEntry21()

            result &= StringTable.GetStringEntry65()

            ' Saving uses a separate DataManager on connection entry 67. The text is returned only
            ' after the save succeeds.
            Dim dmSave As New DataManager(StringTable.GetStringEntry67(), False, Nothing)
            Dim saveParams As New BaseCollection
            Try
                saveParams.Add(StringTable.GetStringEntry70(), fview(0)(StringTable.GetStringEntry70()).ToString)
                saveParams.Add(StringTable.GetStringEntry108(), result)
                If Not dmSave.ExecuteStored(StringTable.GetStringEntry109(), saveParams) Then Throw dmSave.LastException
                Return result
            Catch ex As Exception
                ' A save failure is wrapped as error entry 110. The outer Catch then wraps that
                ' again as error entry 66 with ObjectName.
                Throw New LocalizedException(ex, StringTable.GetStringEntry110(), LocalizedException.SeverityTypes.Error, Nothing)
            Finally
                dmSave.Close()
            End Try
        Catch ex As Exception
            Throw New LocalizedException(ex, StringTable.GetStringEntry66(), New String() {ObjectName})
        End Try
    End Function
    ''' <summary>
    ''' Returns the joins for an object's additional tables relative to ParentTableName, as one
    ''' string in which each join ends with entry 21. Callers pass either the main alias or a
    ''' related child's table name.
    ''' </summary>
    Public Shared Function getAditionalJoins(ParentTableName As String, cnf As ObjectSettings, dm As DataManager) As String
        Dim result As New StringBuilder
        ' A collection is replaced by its DefaultChild's settings, so the tables and keys used are
        ' always the child's.
        If cnf.IsCollection Then cnf = GlobalVars.ConfToken.ObjectsConfiguration(cnf.DefaultChild)
        ' When ParentTableName is itself one of the additional tables, and not the object's own
        ' table, the object's main table is first joined back to it. The name comparison here
        ' ignores case.
        If Not ParentTableName.ToString.ToLower = cnf.TableName.ToString.ToLower AndAlso cnf.AdditionalTables.Contains(ParentTableName) Then
            Dim parentTable As ObjectAditionalTableSettings = cnf.AdditionalTables(ParentTableName)
            Dim onjoin As New StringBuilder
            ' With no KeyMap, each key field is matched by the same name on both sides. With a
            ' KeyMap such as "Id = RefId|Code=Code", each pair is trimmed and gives one condition,
            ' and the conditions are joined by entry 5.
            If Util.IsBlank(parentTable.KeyMap) Then
                For Each key As String In cnf.KeyFields
                    If Not Util.IsBlank(onjoin.ToString) Then onjoin.Append(StringTable.GetStringEntry5())
                    onjoin.Append(dm.QuoteName(cnf.TableName, key, cnf.Schema, cnf.ConnStringId) & StringTable.GetStringEntry7() & dm.QuoteName(parentTable.TableName, key, parentTable.Schema, parentTable.ConnStringId))
                Next
            Else
                For Each map As String In parentTable.KeyMap.Split("|"c)
                    If Not Util.IsBlank(onjoin.ToString) Then onjoin.Append(StringTable.GetStringEntry5())
                    onjoin.Append(dm.QuoteName(cnf.TableName, Trim(map.Split("="c)(0)), cnf.Schema, cnf.ConnStringId) & StringTable.GetStringEntry7() & dm.QuoteName(parentTable.TableName, Trim(map.Split("="c)(1)), parentTable.Schema, parentTable.ConnStringId))
                Next
            End If
            result.Append(String.Format(StringTable.GetStringEntry97(),
                                                    dm.QuoteName(cnf.TableName, cnf.Schema, cnf.ConnStringId), onjoin.ToString) & StringTable.GetStringEntry21())
        End If

        ' Every other additional table is then joined to ParentTableName, whose side is qualified
        ' with the object's schema and connection.
        For Each table As ObjectAditionalTableSettings In cnf.AdditionalTables.Values
            ' This skip compares names case-sensitively, unlike the check above, so only an exact
            ' match with ParentTableName is left out.
            If Not table.TableName = ParentTableName Then
                Dim onjoin As New StringBuilder
                If Util.IsBlank(table.KeyMap) Then
                    For Each key As String In cnf.KeyFields
                        If Not Util.IsBlank(onjoin.ToString) Then onjoin.Append(StringTable.GetStringEntry5())
                        onjoin.Append(dm.QuoteName(ParentTableName, key, cnf.Schema, cnf.ConnStringId) & StringTable.GetStringEntry7() & dm.QuoteName(table.TableName, key, table.Schema, table.ConnStringId))
                    Next
                Else
                    For Each map As String In table.KeyMap.Split("|"c)
                        If Not Util.IsBlank(onjoin.ToString) Then onjoin.Append(StringTable.GetStringEntry5())
                        onjoin.Append(dm.QuoteName(ParentTableName, Trim(map.Split("="c)(0)), cnf.Schema, cnf.ConnStringId) & StringTable.GetStringEntry7() & dm.QuoteName(table.TableName, Trim(map.Split("="c)(1)), table.Schema, table.ConnStringId))
                    Next
                End If
                result.Append(String.Format(StringTable.GetStringEntry97(),
                                                        dm.QuoteName(table.TableName, table.Schema, table.ConnStringId), onjoin.ToString) & StringTable.GetStringEntry21())
            End If
        Next
        ' When there are no additional tables, and the first join does not apply, the result is an
        ' empty string.
        Return result.ToString
    End Function

End Class
End Namespace
