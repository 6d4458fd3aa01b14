' Turns a user-built search into SQL SELECT DISTINCT text for a given Schema. A search is a list
' of output expressions plus a tree of criteria. The tree is made of SQLLogical groups (AND, OR,
' EQV, XOR) and SQLCriteria leaves. Each leaf compares an SQLExpression with a value object
' (SQLValue, SQLList, SQLRange or another SQLExpression), and that value object writes its own SQL
' through ToCriteriaSQL. Table fields are found by scanning the expression SQL for bracketed
' [table].[field] text and are resolved through the Schema, which supplies the FROM tables and the
' join links. SQLCriteria also parses typed user text into those value objects, checking the
' operator, lists, ranges and prompts against the expression's type.
Imports System.Text.RegularExpressions

Namespace SQL
    ''' <summary>
    ''' Holds one search: the columns to return and the root of the filter tree. Clone gives an
    ''' independent deep copy, because the fields are public and shared by reference.
    ''' </summary>
    <System.Serializable()> Public Class Search
        ''' <summary>
        ''' The expressions become the SELECT column list in this order, and the table fields they
        ''' mention also decide which tables are joined.
        ''' </summary>
        Public Output As List(Of SQLExpression)
        ''' <summary>
        ''' Root of the WHERE tree. Nothing means no filter, and ToSQL, Validate, ContainsPrompt and
        ''' Clone all accept that.
        ''' </summary>
        Public Criteria As interfaceCriteria
        ''' <summary>
        ''' Output is created here, so the loops over it never need a Nothing check.
        ''' </summary>
        Sub New()
            Output = New List(Of SQLExpression)
        End Sub
        ''' <summary>
        ''' Builds one SELECT DISTINCT statement, or two joined by UNION. From the schema, lstTables
        ''' gets the tables for FROM and lstLinks the join conditions for WHERE.
        ''' </summary>
        Public Function ToSQL(ByVal schema As Schema) As String
            Dim outputSQL As String
            ' Fields come from both the outputs and the criteria, so a table used only in a filter
            ' is still joined.
            Dim lstTableField = RetrieveTableFields()
            'convert the list of tablefields to Schema.TableField
            Dim lstSchemaTableField As New HashSet(Of Schema.TableField)
            ' The HashSet drops duplicates, so a field used in several places is resolved and
            ' linked once.
            For Each tableField In lstTableField
                lstSchemaTableField.Add(schema.FindTableField(tableField))
            Next
            Dim lstTables As New HashSet(Of String)
            Dim lstLinks As New HashSet(Of String)
            ' ConstructLinking fills lstTables and lstLinks in place. The last argument is empty
            ' here; the all-orbit branch below passes "s_beam".
            schema.ConstructLinking(lstSchemaTableField, lstTables, lstLinks, "")

            'check each link in lstLinks if it contains an "|" character
            Dim booRepeatingFields As Boolean = False
            ' A link holding "|" carries two alternatives written as "left|right". A single such
            ' link turns the whole query into a two-part UNION.
            For Each strLink In lstLinks
                If strLink.Contains("|") Then
                    booRepeatingFields = True
                End If
            Next

            ' The first half keeps the left side of every "|" link and the second half keeps the
            ' right side; plain links go into both. For example, links {"A", "B|C"} give {"A",
            ' "B"} and then {"A", "C"}, with the same table set for both.
            If booRepeatingFields Then
                'implementation of the repeating fields
                'construct a list of the field names
                Dim lstOutput As New HashSet(Of String)
                For Each strLink In lstLinks
                    If strLink.Contains("|") Then
                        lstOutput.Add(Split(strLink, "|")(0))
                    Else
                        lstOutput.Add(strLink)
                    End If
                Next
                ' Only the link set differs between the two SELECTs; both use lstTables unchanged.
                Dim firstPart As String = ToSQL(lstTables, lstOutput)

                lstOutput = New HashSet(Of String)
                For Each strLink In lstLinks
                    If strLink.Contains("|") Then
                        lstOutput.Add(Split(strLink, "|")(1))
                    Else
                        lstOutput.Add(strLink)
                    End If
                Next
                Dim secondPart As String = ToSQL(lstTables, lstOutput)

                ' The private ToSQL ends each statement with ";", so the last character of the
                ' first part is cut before " UNION ". "SELECT ... WHERE p;" and "SELECT ... WHERE
                ' q;" become one statement with a single trailing semicolon, and UNION also
                ' removes duplicate rows across the two parts.
                outputSQL = firstPart.Substring(0, firstPart.Length - 1) & " UNION " & secondPart

            Else
                'no repeating fields
                'check the existence of the s_beam.[f_all_orbit]
                If schema.FindTableField("s_beam", "f_all_orbit") IsNot Nothing Then
                    'implementation of the "All Orbit Satellites" flag
                    If lstTables.Contains("sat_lnk") OrElse (lstTables.Contains("orbit") AndAlso (lstTables.Contains("s_beam") OrElse lstTables.Contains("grp"))) Then
                        ' Data needs to be duplicated for both "Y" and "N" flag
                        If Not lstTables.Contains("s_beam") Then
                            ' Reached only when the schema has s_beam.f_all_orbit, the tables
                            ' include sat_lnk (or orbit together with s_beam or grp), and s_beam
                            ' is not yet joined. This second call reuses the same sets, so
                            ' whatever it adds is seen by both the "Y" and the "N" parts below.
                            schema.ConstructLinking(lstSchemaTableField, lstTables, lstLinks, "s_beam")
                        End If

                        'firstpart is the "Y" part
                        Dim firsttablePart As New HashSet(Of String)
                        ' The "Y" part leaves out the orbit_lnk and sat_lnk tables, so those rows
                        ' are not limited through those link tables.
                        For Each table In lstTables
                            If table <> "orbit_lnk" AndAlso table <> "sat_lnk" Then
                                firsttablePart.Add(table)
                            End If
                        Next

                        Dim firstlinkPart As New HashSet(Of String)
                        For Each strLink In lstLinks
                            ' The test is a substring match on the whole link text. Any link
                            ' naming either table is dropped, so no condition points at a table
                            ' missing from FROM.
                            If Not strLink.Contains("orbit_lnk") AndAlso Not strLink.Contains("sat_lnk") Then
                                firstlinkPart.Add(strLink)
                            End If
                        Next

                        ' Bracketed form matches the column text used elsewhere, and this filter
                        ' is ANDed with the remaining links.
                        firstlinkPart.Add("[s_beam].[f_all_orbit]='Y'")
                        Dim firstPart As String = ToSQL(firsttablePart, firstlinkPart)

                        'second part is the "N" part 
                        Dim secondtablePart As New HashSet(Of String)
                        ' These are fresh copies, so adding the "N" filter does not change lstTables
                        ' or lstLinks.
                        For Each table In lstTables
                            ' The "N" part keeps every table and every link, including those
                            ' through orbit_lnk and sat_lnk.
                            secondtablePart.Add(table)
                        Next

                        Dim secondlinkPart As New HashSet(Of String)
                        For Each strLink In lstLinks
                            secondlinkPart.Add(strLink)
                        Next

                        secondlinkPart.Add("[s_beam].[f_all_orbit]='N'")
                        Dim secondPart As String = ToSQL(secondtablePart, secondlinkPart)

                        ' Same trimming of the first statement's ";" as in the repeating-field
                        ' case, giving a "Y" SELECT UNION an "N" SELECT.
                        outputSQL = firstPart.Substring(0, firstPart.Length - 1) & " UNION " & secondPart
                    Else
                        ' The flag column exists but none of the table combinations that need it
                        ' are present, so one plain statement is enough.
                        outputSQL = ToSQL(lstTables, lstLinks)
                    End If
                Else
                    ' Schema without the flag column: one plain statement.
                    outputSQL = ToSQL(lstTables, lstLinks)
                End If

            End If
            Return outputSQL
        End Function
        ''' <summary>
        ''' The first set fills the FROM list and the second set is ANDed into the WHERE clause after
        ''' the criteria. The public ToSQL therefore passes the linked tables first and the join
        ''' conditions second.
        ''' </summary>
        Private Function ToSQL(ByVal lstTables As HashSet(Of String), ByVal lstLinks As HashSet(Of String)) As String
            Dim OutputList As New List(Of String)
            ' Each output expression gives one column from its own ToSQL, in Output order.
            ' Frequency expressions give their concatenated min|max text.
            For Each expr In Output
                OutputList.Add(expr.ToSQL)
            Next
            Dim CriteriaList As New List(Of String)
            Dim CriteriaSQL As String
            CriteriaSQL = ""
            ' The criteria SQL comes before the links. An empty string, such as from a logical
            ' group with no rendered children, is left out so no stray " AND " appears.
            If Criteria IsNot Nothing Then
                CriteriaSQL = Criteria.ToSQL()
            End If
            If CriteriaSQL <> "" Then
                CriteriaList.Add(CriteriaSQL)
            End If

            For Each lnk In lstLinks
                CriteriaList.Add(lnk)
            Next
            ' HashSet order is not defined, so the tables are sorted to give a stable FROM list.
            ' For example, {"b", "a"} gives "FROM a,b".
            Dim TableList As List(Of String) = lstTables.ToList()
            TableList.Sort()

            ' Example: outputs ["[a].[x]"], tables {a, b}, criteria "[a].[x] = 1" and link
            ' "[a].[id]=[b].[id]" give "SELECT DISTINCT [a].[x] FROM a,b WHERE [a].[x] = 1 AND
            ' [a].[id]=[b].[id];".
            If CriteriaList.Count > 0 Then
                Return "SELECT DISTINCT " & Join(OutputList.ToArray, ",") & " FROM " & Join(TableList.ToArray, ",") _
                    & " WHERE " & Join(CriteriaList.ToArray, " AND ") & ";"
            Else
                ' With no criteria and no links, the WHERE clause is left out entirely rather than
                ' left empty.
                Return "SELECT DISTINCT " & Join(OutputList.ToArray, ",") & " FROM " & Join(TableList.ToArray, ",") & ";"
            End If

        End Function
        ''' <summary>
        ''' The function name is the result variable. A fresh set is built on each call, so callers
        ''' may change it, and it merges the fields of every output expression and of the whole
        ''' criteria tree.
        ''' </summary>
        Public Function RetrieveTableFields() As HashSet(Of String)
            RetrieveTableFields = New HashSet(Of String)
            For Each expr In Output
                RetrieveTableFields.UnionWith(expr.RetrieveTableFields)
            Next
            If Criteria IsNot Nothing Then
                RetrieveTableFields.UnionWith(Criteria.RetrieveTableFields)
            End If
        End Function
        ''' <summary>
        ''' Stops at the first field the schema cannot resolve. A search that mentions no fields
        ''' counts as compatible. ToSQL resolves fields through the same FindTableField, so this
        ''' tells whether every field of the search resolves there.
        ''' </summary>
        Public Function CompatibleWithSchema(ByVal objSchema As Schema) As Boolean
            For Each strTableField In RetrieveTableFields()
                If objSchema.FindTableField(strTableField) Is Nothing Then
                    Return False
                End If
            Next
            Return True
        End Function
        ''' <summary>
        ''' Only output expressions are looked at, not criteria fields. Fields the schema cannot
        ''' resolve are skipped rather than making the result False.
        ''' </summary>
        Public Function ContainsLongText(ByVal schema As Schema) As Boolean
            Dim lstAll As New HashSet(Of String)
            For Each expr In Output
                lstAll.UnionWith(expr.RetrieveTableFields)
            Next

            Dim lstTableField As New HashSet(Of Schema.TableField)
            For Each strTableField In lstAll
                Dim fld As Schema.TableField = schema.FindTableField(strTableField)
                If fld IsNot Nothing Then
                    lstTableField.Add(fld)
                End If
            Next

            For Each fld In lstTableField
                If fld.IsLongText Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' True when at least one criterion in the tree holds the prompt marker as its value.
        ''' </summary>
        Public Function ContainsPrompt() As Boolean
            Dim objCriteria As SQLCriteria = Nothing
            RecFindPrompt(Criteria, objCriteria)
            Return objCriteria IsNot Nothing
        End Function
        ''' <summary>
        ''' Returns the first prompting criterion in depth-first order, with children in list order,
        ''' or Nothing when the tree has none.
        ''' </summary>
        Public Function FindPrompt() As SQLCriteria
            Dim objCriteria As SQLCriteria = Nothing
            RecFindPrompt(Criteria, objCriteria)
            Return objCriteria
        End Function
        ''' <summary>
        ''' objCriteria is ByRef and shared by every level, so once a prompt is found the early exit
        ''' skips all later siblings. The GetType comparisons match only those exact classes, so
        ''' other interfaceCriteria implementations are neither searched nor tested.
        ''' </summary>
        Private Sub RecFindPrompt(ByVal obj As interfaceCriteria, ByRef objCriteria As SQLCriteria)
            If objCriteria IsNot Nothing Then Exit Sub
            If obj Is Nothing Then Exit Sub
            Dim typ As Type = obj.GetType

            If typ Is GetType(SQLLogical) Then
                With DirectCast(obj, SQLLogical)
                    ' Children are visited in list order, which decides which prompt FindPrompt
                    ' returns when there are several.
                    For Each child In .Children
                        RecFindPrompt(child, objCriteria)
                    Next
                End With
            ElseIf typ Is GetType(SQLCriteria) Then
                With DirectCast(obj, SQLCriteria)
                    If .IsPrompt Then
                        objCriteria = DirectCast(obj, SQLCriteria)
                    End If
                End With
            End If
        End Sub
        ''' <summary>
        ''' A search with no criteria is valid. Otherwise the tree appends its messages to lstError,
        ''' which it may create when it is Nothing.
        ''' </summary>
        Public Function Validate(ByRef lstError As List(Of String)) As Boolean
            If Criteria Is Nothing Then
                Return True
            End If
            Return Criteria.Validate(lstError)
        End Function
        ''' <summary>
        ''' Deep copy: each output expression and the criteria tree are cloned, so editing the copy
        ''' leaves this search unchanged.
        ''' </summary>
        Public Function Clone() As Search
            Clone = New Search
            With Clone
                For Each expr In Output
                    .Output.Add(expr.Clone)
                Next
                If Criteria IsNot Nothing Then
                    .Criteria = Criteria.Clone
                End If
            End With
        End Function


        ''' <summary>
        ''' A column or computed expression. Name is its display text, Value its SQL text and Type
        ''' its data type. It serves as an output column, as the left side of a criterion, and as a
        ''' right-hand value when two columns are compared.
        ''' </summary>
        <System.Serializable()> Public Class SQLExpression : Implements interfaceCriteriaValue, System.IComparable
            Public Name As String
            Public Value As String
            Public Type As typExpression
            ''' <summary>
            ''' Joins min and max into one text column in the SQL of the frequency types. For
            ''' example, 100 and 200 come out as "100|200".
            ''' </summary>
            Public Const CUSTOMDELIMITER As String = "|"
            'We provide the database field in the output when output frequency band to know the 
            'maxium and minimum value in generating the table. It will not be displayed on the criteria value.
            Sub New()

            End Sub
            ''' <summary>
            ''' Used for the fixed frequency expressions built in SQLRange and for direct
            ''' construction with a known expression type.
            ''' </summary>
            Sub New(ByVal strName As String, ByVal strValue As String, ByVal typtype As typExpression)
                Name = strName
                Value = strValue
                Type = typtype
            End Sub
            ''' <summary>
            ''' Maps an OleDb column type to an expression type. Only WChar, Boolean, Date,
            ''' SmallInt, Integer, UnsignedTinyInt, Double, Single and Numeric are mapped; any other
            ''' OleDb type throws, so no expression exists for it.
            ''' </summary>
            Sub New(ByVal strName As String, ByVal strValue As String, ByVal typtype As OleDb.OleDbType)
                Name = strName
                Value = strValue

                Select Case typtype
                    Case OleDb.OleDbType.WChar
                        Type = typExpression.typString
                    Case OleDb.OleDbType.Boolean
                        Type = typExpression.typBoolean
                    Case OleDb.OleDbType.Date
                        Type = typExpression.typDate
                    Case OleDb.OleDbType.SmallInt, OleDb.OleDbType.Integer, OleDb.OleDbType.UnsignedTinyInt
                        Type = typExpression.typInteger
                    Case OleDb.OleDbType.Double, OleDb.OleDbType.Single, OleDb.OleDbType.Numeric
                        Type = typExpression.typNumeric
                    Case Else
                        Throw New Exception("Data type is not supported")
                End Select
            End Sub
            ''' <summary>
            ''' Returns the display name, which SQLCriteria.ToString puts in criterion descriptions.
            ''' </summary>
            Public Overrides Function ToString() As String Implements interfaceCriteriaValue.ToString
                Return Name
            End Function
            ''' <summary>
            ''' The three frequency types ignore Value and always give the concatenation of
            ''' [freq].[freq_min] and [freq].[freq_max]. Because RetrieveTableFields scans this
            ''' text, any such expression pulls the freq table into the joins.
            ''' </summary>
            Public Function ToSQL() As String
                Select Case Type
                    Case typExpression.typCUSTOMFREQBAND, typExpression.typCUSTOMFREQRANGE, typExpression.typCUSTOMFREQRANGEMERGE
                        Return "[freq].[freq_min] & '" & CUSTOMDELIMITER & "' & [freq].[freq_max]"
                    Case Else
                        Return Value
                End Select

            End Function
            ''' <summary>
            ''' Used when the right-hand side is itself an expression: input is the left side and Me
            ''' the right. For example, input "[a].[x]" with greaterthan and Me "[b].[y]" gives
            ''' "[a].[x] &gt; [b].[y]". Only the six comparisons are handled; the text-matching
            ''' operators throw because there is no literal to wrap in wildcards.
            ''' </summary>
            Public Function ToCriteriaSQL(ByVal input As SQLExpression, ByVal typOp As SQLCriteria.typCompOperator) As String Implements interfaceCriteriaValue.ToCriteriaSQL
                Select Case typOp
                    Case SQLCriteria.typCompOperator.equals
                        Return input.ToSQL & " = " & ToSQL()
                    Case SQLCriteria.typCompOperator.doesnotequal
                        Return input.ToSQL & " <> " & ToSQL()
                    Case SQLCriteria.typCompOperator.greaterthan
                        Return input.ToSQL & " > " & ToSQL()
                    Case SQLCriteria.typCompOperator.greaterthanorequalto
                        Return input.ToSQL & " >= " & ToSQL()
                    Case SQLCriteria.typCompOperator.lessthan
                        Return input.ToSQL & " < " & ToSQL()
                    Case SQLCriteria.typCompOperator.lessthanorequalto
                        Return input.ToSQL & " <= " & ToSQL()
                    Case Else
                        Throw New Exception("Unknown comparison operator type found.")
                End Select
            End Function
            Public Function RetrieveTableFields() As HashSet(Of String) Implements interfaceCriteriaValue.RetrieveTableFields
                RetrieveTableFields = New HashSet(Of String)
                ' Matches a bracketed word, a dot, then a bracketed word or "*", ignoring case.
                ' The fallback pattern below catches the unbracketed "[table].*" form.
                Dim rgxTableField As New Regex("\[[\w]+\]\.\[[\w\*]+\]", RegexOptions.IgnoreCase)
                Dim strValue As String = ToSQL()
                Dim m As Match = rgxTableField.Match(strValue)
                ' Each match is recorded, then every occurrence of it is removed from the working
                ' text before the next search. Duplicates are therefore recorded once and the loop
                ' ends once no match is left. A frequency expression yields "[freq].[freq_min]"
                ' and "[freq].[freq_max]".
                While m.Success
                    RetrieveTableFields.Add(m.Groups.Item(0).Value)
                    strValue = Replace(strValue, m.Groups.Item(0).Value, "")
                    m = rgxTableField.Match(strValue)
                End While
                ' The "[table].*" form is tried only when no bracketed field was found at all, and
                ' it scans the already reduced text.
                If RetrieveTableFields.Count = 0 Then
                    rgxTableField = New Regex("\[[\w]+\]\.\*", RegexOptions.IgnoreCase)
                    m = rgxTableField.Match(strValue)
                    While m.Success
                        RetrieveTableFields.Add(m.Groups.Item(0).Value)
                        strValue = Replace(strValue, m.Groups.Item(0).Value, "")
                        m = rgxTableField.Match(strValue)
                    End While
                End If
            End Function
            ''' <summary>
            ''' Copies the three fields into a new object. The strings are immutable, so the copy
            ''' does not change when the original is edited.
            ''' </summary>
            Public Function Clone() As interfaceCriteriaValue Implements interfaceCriteriaValue.Clone
                Return New SQLExpression With {.Name = Name, .Value = Value, .Type = Type}
            End Function
            ''' <summary>
            ''' The operator set for each type; the SQLCriteria constructors reject any operator
            ''' outside it. Integer and numeric expressions include the text-matching operators
            ''' because OutputType parses their values as strings for those operators. Unlisted
            ''' types throw.
            ''' </summary>
            Public Function CompatibleOperators() As List(Of SQLCriteria.typCompOperator)
                Select Case Type
                    Case typExpression.typBoolean
                        Return New List(Of SQLCriteria.typCompOperator) From {SQLCriteria.typCompOperator.equals, _
                            SQLCriteria.typCompOperator.doesnotequal}
                    Case typExpression.typDate
                        Return New List(Of SQLCriteria.typCompOperator) From {SQLCriteria.typCompOperator.doesnotequal, _
                            SQLCriteria.typCompOperator.equals, _
                            SQLCriteria.typCompOperator.greaterthan, _
                            SQLCriteria.typCompOperator.greaterthanorequalto, _
                            SQLCriteria.typCompOperator.lessthan, _
                            SQLCriteria.typCompOperator.lessthanorequalto}
                    Case typExpression.typInteger, typExpression.typNumeric
                        Return New List(Of SQLCriteria.typCompOperator) From {SQLCriteria.typCompOperator.beginswith, _
                            SQLCriteria.typCompOperator.contains, _
                            SQLCriteria.typCompOperator.doesnotbeginwith, _
                            SQLCriteria.typCompOperator.doesnotcontain, _
                            SQLCriteria.typCompOperator.doesnotendwith, _
                            SQLCriteria.typCompOperator.doesnotequal, _
                            SQLCriteria.typCompOperator.endswith, _
                            SQLCriteria.typCompOperator.equals, _
                            SQLCriteria.typCompOperator.greaterthan, _
                            SQLCriteria.typCompOperator.greaterthanorequalto, _
                            SQLCriteria.typCompOperator.islike, _
                            SQLCriteria.typCompOperator.isnotlike, _
                            SQLCriteria.typCompOperator.lessthan, _
                            SQLCriteria.typCompOperator.lessthanorequalto
                            }
                    Case typExpression.typString
                        Return New List(Of SQLCriteria.typCompOperator) From {SQLCriteria.typCompOperator.beginswith, _
                            SQLCriteria.typCompOperator.contains, _
                            SQLCriteria.typCompOperator.doesnotbeginwith, _
                            SQLCriteria.typCompOperator.doesnotcontain, _
                            SQLCriteria.typCompOperator.doesnotendwith, _
                            SQLCriteria.typCompOperator.doesnotequal, _
                            SQLCriteria.typCompOperator.endswith, _
                            SQLCriteria.typCompOperator.equals, _
                            SQLCriteria.typCompOperator.islike, _
                            SQLCriteria.typCompOperator.isnotlike
                            }
                    Case typExpression.typCUSTOMFREQRANGE, typExpression.typCUSTOMFREQBAND, typExpression.typCUSTOMFREQRANGEMERGE
                        Return New List(Of SQLCriteria.typCompOperator) From {SQLCriteria.typCompOperator.equals, _
                            SQLCriteria.typCompOperator.doesnotequal
                            }
                    Case Else
                        Throw New Exception("Unknown expression type")
                End Select
            End Function
            Public Function CompatibleOperatorsWithRange() As List(Of SQLCriteria.typCompOperator)
                ' Ranges work only with equals and doesnotequal. Intersect keeps the order of
                ' CompatibleOperators, so typDate gives {doesnotequal, equals}. Strings pass here
                ' too; AllowRange refuses them separately in CheckListItem.
                Return CompatibleOperators.Intersect(New List(Of SQLCriteria.typCompOperator) From {SQLCriteria.typCompOperator.equals, _
                            SQLCriteria.typCompOperator.doesnotequal}).ToList
            End Function
            Public Function CompatibleOperatorsWithEmpty() As List(Of SQLCriteria.typCompOperator)
                ' The same two operators are the only ones that accept an empty value, which
                ' SQLValue writes as Is Null or Is Not Null.
                Return CompatibleOperators.Intersect(New List(Of SQLCriteria.typCompOperator) From {SQLCriteria.typCompOperator.equals, _
                            SQLCriteria.typCompOperator.doesnotequal}).ToList
            End Function
            ''' <summary>
            ''' Decides the type the user's value is parsed as. Frequency types are settled before
            ''' the operator is looked at: ranges become numeric bounds and bands a string band
            ''' name. Otherwise text operators give typString and comparisons give the expression's
            ''' own type. For example, typInteger with contains parses "12" as a string and renders
            ''' Like '%12%'.
            ''' </summary>
            Public Function OutputType(ByVal typOp As SQLCriteria.typCompOperator) As typExpression
                Select Case Type
                    Case typExpression.typCUSTOMFREQRANGE, typExpression.typCUSTOMFREQRANGEMERGE
                        Return typExpression.typNumeric
                    Case typExpression.typCUSTOMFREQBAND
                        Return typExpression.typString
                    Case Else
                        'Nothing to do
                End Select
                Select Case typOp
                    Case SQLCriteria.typCompOperator.beginswith, SQLCriteria.typCompOperator.contains, _
                        SQLCriteria.typCompOperator.doesnotbeginwith, SQLCriteria.typCompOperator.doesnotcontain, SQLCriteria.typCompOperator.doesnotendwith, _
                        SQLCriteria.typCompOperator.endswith, SQLCriteria.typCompOperator.islike, SQLCriteria.typCompOperator.isnotlike
                        Return typExpression.typString
                    Case SQLCriteria.typCompOperator.doesnotequal, SQLCriteria.typCompOperator.equals, SQLCriteria.typCompOperator.greaterthan, _
                        SQLCriteria.typCompOperator.greaterthanorequalto, SQLCriteria.typCompOperator.lessthan, SQLCriteria.typCompOperator.lessthanorequalto
                        Return Type
                    Case Else
                        Throw New Exception("Unknown operator")
                End Select
            End Function
            Public Function OutputTypeCompatible(ByVal typ As typExpression) As Boolean
                ' Tests another expression's type against this one's equals output type, so a
                ' frequency range expression counts as numeric and a band as string. Integer and
                ' numeric accept each other; the other types must match exactly.
                Select Case OutputType(SQLCriteria.typCompOperator.equals)
                    Case typExpression.typBoolean
                        If typ = typExpression.typBoolean Then
                            Return True
                        Else
                            Return False
                        End If
                    Case typExpression.typDate
                        If typ = typExpression.typDate Then
                            Return True
                        Else
                            Return False
                        End If
                    Case typExpression.typInteger
                        If typ = typExpression.typInteger Or typ = typExpression.typNumeric Then
                            Return True
                        Else
                            Return False
                        End If
                    Case typExpression.typNumeric
                        If typ = typExpression.typInteger Or typ = typExpression.typNumeric Then
                            Return True
                        Else
                            Return False
                        End If
                    Case typExpression.typString
                        If typ = typExpression.typString Then
                            Return True
                        Else
                            Return False
                        End If
                    Case Else
                        Throw New Exception("Unknown operator")
                End Select
            End Function
            ''' <summary>
            ''' Range types need a "min..max" value; CheckListItem rejects a single value for them.
            ''' </summary>
            Public Function MustRange() As Boolean
                Select Case Type
                    Case typExpression.typCUSTOMFREQRANGE, _
                        typExpression.typCUSTOMFREQRANGEMERGE
                        Return True
                    Case Else
                        Return False
                End Select
            End Function
            ''' <summary>
            ''' Always False, so a single value is never rejected for lacking a list.
            ''' </summary>
            Public Function MustList() As Boolean
                Return False
            End Function
            ''' <summary>
            ''' Strings, booleans and bands cannot take a range. Dates, integers, numerics and the
            ''' two frequency range types can.
            ''' </summary>
            Public Function AllowRange() As Boolean
                Select Case Type
                    Case typExpression.typString, typExpression.typBoolean, typExpression.typCUSTOMFREQBAND
                        Return False
                    Case Else
                        Return True
                End Select
            End Function
            ''' <summary>
            ''' Always True, so every expression accepts a separator-delimited list of values.
            ''' </summary>
            Public Function AllowList() As Boolean
                Return True
            End Function
            ''' <summary>
            ''' Every pair compares as equal, so this gives no ordering between expressions.
            ''' </summary>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
                Return 0
            End Function
            ''' <summary>
            ''' Equality uses Type and Value only and ignores Name, so two expressions with
            ''' different display names but the same SQL are equal.
            ''' </summary>
            Public Overrides Function Equals(ByVal obj As Object) As Boolean
                If TypeOf obj Is SQLExpression Then
                    Dim objSQLExpression As SQLExpression = CType(obj, SQLExpression)
                    If objSQLExpression.Type.Equals(Type) Then
                        If objSQLExpression.Value.Equals(Value) Then
                            Return True
                        End If
                    End If
                End If
                Return False
            End Function
            ''' <summary>
            ''' Starting value for a new criterion. A band defaults to the first configured band
            ''' name, which needs at least one band to exist. Range types get fixed default bounds.
            ''' Plain types get an empty SQLValue, which displays as "(none)". Any other type gives
            ''' Nothing.
            ''' </summary>
            Public Function DefaultValue() As interfaceCriteriaValue
                Select Case Type
                    Case typExpression.typBoolean
                        Return New SQLValue(True, typExpression.typBoolean)
                    Case typExpression.typCUSTOMFREQBAND
                        Return New SQLValue(Options.Options.FreqBands.Bands(0).Name, typExpression.typString)
                    Case typExpression.typCUSTOMFREQRANGE
                        Return New SQLRange(3400, 4200, typExpression.typNumeric)
                    Case typExpression.typCUSTOMFREQRANGEMERGE
                        Return New SQLRange(3400, 4200, typExpression.typNumeric)
                    Case typExpression.typDate
                        Return New SQLValue(Nothing, typExpression.typDate)
                    Case typExpression.typInteger
                        Return New SQLValue(Nothing, typExpression.typInteger)
                    Case typExpression.typNumeric
                        Return New SQLValue(Nothing, typExpression.typNumeric)
                    Case typExpression.typString
                        Return New SQLValue(Nothing, typExpression.typString)
                    Case Else
                        Return Nothing
                End Select
            End Function
            ''' <summary>
            ''' The fixed choices for a type: "True" and "False" for booleans, and every configured
            ''' band name in configured order for bands. Other types return Nothing, having no fixed
            ''' list.
            ''' </summary>
            Public Function AcceptableValues() As List(Of String)
                Dim objList As New List(Of String)
                Select Case Type
                    Case typExpression.typBoolean
                        objList.Add("True")
                        objList.Add("False")
                        Return objList
                    Case typExpression.typCUSTOMFREQBAND
                        For Each item In Options.Options.FreqBands.Bands
                            objList.Add(item.Name)
                        Next
                        Return objList
                    Case Else
                        Return Nothing
                End Select
            End Function
            ''' <summary>
            ''' Converts each member of the enum type to text with its component-model type
            ''' converter, in the order GetValues returns them.
            ''' </summary>
            Private Function ListFromEnum(ByVal typ As Type) As List(Of String)
                Dim objList As New List(Of String)
                For Each iObj In System.Enum.GetValues(typ)
                    Dim obj = System.ComponentModel.TypeDescriptor.GetConverter(typ).ConvertTo(iObj, GetType(String))
                    objList.Add(obj.ToString)
                Next
                Return objList
            End Function
        End Class
        ''' <summary>
        ''' A single literal. ToSQL accepts Value only as Date for typDate, Boolean or Int16 for
        ''' typBoolean, Int32 or Int16 for typInteger, Double, Single or Int32 for typNumeric, and
        ''' String for typString. Nothing means empty, and the string "?" means a prompt whatever
        ''' the Type.
        ''' </summary>
        <System.Serializable()> Public Class SQLValue : Implements interfaceCriteriaValue, System.IComparable
            Public Value As Object
            Public Type As typExpression
            ''' <summary>
            ''' The quoted separators make "/" and ":" literal, so SQL dates always come out
            ''' month/day/year with those separators, whatever the current culture uses.
            ''' </summary>
            Private Const DATETIME_FORMAT_SQL As String = "MM'/'dd'/'yyyy HH':'mm':'ss"
            ''' <summary>
            ''' Standard "d" (short date) and "G" (general date-time) formats follow the current
            ''' culture and are used only for display in ToString.
            ''' </summary>
            Private Const DATE_FORMAT_OUTPUT As String = "d"
            Private Const DATETIME_FORMAT_OUTPUT As String = "G"
            ''' <summary>
            ''' Display text for an empty value; CheckListItem compares typed input against it to
            ''' recognize an empty entry.
            ''' </summary>
            Private Const NothingString As String = "(none)"
            Private Const PromptString As String = "?"
            Sub New()

            End Sub
            Sub New(ByVal objValue As Object, ByVal typType As typExpression)
                Value = objValue
                Type = typType
            End Sub
            ''' <summary>
            ''' Parses text into a typed value. On failure Value and Type keep their defaults,
            ''' Nothing and typString (the first enum member), and strError is set. The generic
            ''' message is written only when strError is still "", which keeps a more specific one
            ''' such as "Cannot specify prompt.". Callers must pass "" and test strError afterwards.
            ''' </summary>
            Sub New(ByVal strValue As String, ByVal typType As typExpression, ByRef strError As String, _
                Optional ByVal blnAllowPrompt As Boolean = True)
                Dim objNew As Object = New Object
                If CanConvert(strValue, typType, objNew, blnAllowPrompt, strError) Then
                    Value = objNew
                    Type = typType
                Else
                    If strError = "" Then
                        strError = "Incorrect data type specified, need to be of type: " & typType.ToString
                    End If
                    Exit Sub
                End If
            End Sub
            ''' <summary>
            ''' The new object holds the same Value reference, and Type is copied.
            ''' </summary>
            Public Function Clone() As interfaceCriteriaValue Implements interfaceCriteriaValue.Clone
                Return New SQLValue(Value, Type)
            End Function
            ''' <summary>
            ''' Only the exact string "?" counts as a prompt.
            ''' </summary>
            Public Function IsPrompt() As Boolean
                If TypeOf Value Is String Then
                    Return DirectCast(Value, String) = PromptString
                Else
                    Return False
                End If
            End Function
            ''' <summary>
            ''' Returns Nothing rather than an empty set; SQLList and SQLCriteria test for Nothing
            ''' before merging.
            ''' </summary>
            Public Function RetrieveTableFields() As HashSet(Of String) Implements interfaceCriteriaValue.RetrieveTableFields
                Return Nothing
            End Function
            Public Function ToCriteriaSQL(ByVal input As SQLExpression, ByVal typOp As SQLCriteria.typCompOperator) As String Implements interfaceCriteriaValue.ToCriteriaSQL
                'Handling for string values
                Select Case input.Type
                    ' A band is turned into a range criterion on the band's bounds in MHz, so the
                    ' band name must resolve through RetrieveBand. For a band of 100 to 200 with
                    ' equals, SQLRange gives "([freq].[freq_max] > 100 AND [freq].[freq_min] <
                    ' 200)". Operators other than equals and doesnotequal give "".
                    Case typExpression.typCUSTOMFREQBAND
                        Dim criteriaSearch As New SQLCriteria
                        ' Only this Type matters: SQLRange's frequency branch ignores the text of
                        ' the left expression and uses the freq columns directly.
                        criteriaSearch.ExpressionA.Type = typExpression.typCUSTOMFREQRANGE
                        criteriaSearch.typOperator = typOp
                        Dim Freq As Frequency = Options.Options.FreqBands.RetrieveBand(Value.ToString)
                        criteriaSearch.ExpressionB = New SQLRange(Convert.ToDouble(Freq.Minimum(Frequency.enumType.MHz)), Convert.ToDouble(Freq.Maximum(Frequency.enumType.MHz)), typExpression.typNumeric)
                        Return criteriaSearch.ToSQL
                    Case Else
                        Select Case typOp
                            Case SQLCriteria.typCompOperator.beginswith
                                ' The wildcard operators put % around the escaped text inside
                                ' single quotes. For example, beginswith "ab" gives "x Like
                                ' 'ab%'", and contains gives "x Like '%ab%'".
                                Return input.ToSQL & " Like '" & ToSQLForWildcard() & "%'"
                            Case SQLCriteria.typCompOperator.contains
                                Return input.ToSQL & " Like '%" & ToSQLForWildcard() & "%'"
                            Case SQLCriteria.typCompOperator.doesnotbeginwith
                                Return input.ToSQL & " Not Like '" & ToSQLForWildcard() & "%'"
                            Case SQLCriteria.typCompOperator.doesnotcontain
                                Return input.ToSQL & " Not Like '%" & ToSQLForWildcard() & "%'"
                            Case SQLCriteria.typCompOperator.doesnotendwith
                                Return input.ToSQL & " Not Like '%" & ToSQLForWildcard() & "'"
                            Case SQLCriteria.typCompOperator.endswith
                                Return input.ToSQL & " Like '%" & ToSQLForWildcard() & "'"
                            Case SQLCriteria.typCompOperator.islike
                                Return input.ToSQL & " Like '" & ToSQLForWildcard() & "'"
                            Case SQLCriteria.typCompOperator.isnotlike
                                Return input.ToSQL & " Not Like '" & ToSQLForWildcard() & "'"
                            Case SQLCriteria.typCompOperator.equals
                                ' An empty value becomes Is Null, because "= NULL" is never true
                                ' in SQL. doesnotequal becomes Is Not Null for the same reason.
                                If Value Is Nothing Then
                                    Return input.ToSQL & " Is Null"
                                Else
                                    Return input.ToSQL & " = " & ToSQL()
                                End If
                            Case SQLCriteria.typCompOperator.doesnotequal
                                If Value Is Nothing Then
                                    Return input.ToSQL & " Is Not Null"
                                Else
                                    Return input.ToSQL & " <> " & ToSQL()
                                End If
                            Case SQLCriteria.typCompOperator.greaterthan
                                Return input.ToSQL & " > " & ToSQL()
                            Case SQLCriteria.typCompOperator.greaterthanorequalto
                                Return input.ToSQL & " >= " & ToSQL()
                            Case SQLCriteria.typCompOperator.lessthan
                                Return input.ToSQL & " < " & ToSQL()
                            Case SQLCriteria.typCompOperator.lessthanorequalto
                                Return input.ToSQL & " <= " & ToSQL()
                            Case Else
                                Throw New Exception("Unknown comparison operator type found.")
                        End Select
                End Select
            End Function
            ''' <summary>
            ''' Like ToSQL but without quote or # delimiters, so the text can sit inside a Like
            ''' pattern, and without trimming. Booleans cannot be pattern matched and throw.
            ''' typInteger accepts only Int32 here.
            ''' </summary>
            Private Function ToSQLForWildcard() As String
                'return the string represntation of the type
                Select Case Type
                    Case typExpression.typDate
                        If TypeOf Value Is DateTime Then
                            Return CType(Value, DateTime).ToString(DATETIME_FORMAT_SQL)
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case typExpression.typBoolean
                        Throw New Exception("Invalid value type")
                    Case typExpression.typInteger
                        If TypeOf Value Is Int32 Then
                            Return CType(Value, Int32).ToString
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case typExpression.typNumeric
                        If TypeOf Value Is Int32 Then
                            Return CType(Value, Int32).ToString
                        ElseIf TypeOf Value Is Double Then
                            Return CType(Value, Double).ToString(System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case typExpression.typString
                        If TypeOf Value Is String Then
                            Return Replace(CType(Value, String), "'", "''")
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case Else
                        Throw New Exception("Unknown expression type found.")
                End Select
            End Function
            ''' <summary>
            ''' Writes the value as an SQL literal and throws when the CLR type of Value does not
            ''' fit Type, which also covers an empty or prompt value.
            ''' </summary>
            Public Function ToSQL() As String
                Select Case Type
                    Case typExpression.typDate
                        If TypeOf Value Is DateTime Then
                            ' Dates are wrapped in # with the fixed month/day/year format.
                            Return "#" & CType(Value, DateTime).ToString(DATETIME_FORMAT_SQL) & "#"
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case typExpression.typBoolean
                        If TypeOf Value Is Boolean Then
                            ' Boolean text is "True" or "False"; an Int16 flag is written as its
                            ' number.
                            Return CType(Value, Boolean).ToString
                        ElseIf TypeOf Value Is Int16 Then 'Obtain frm UK MS-Access
                            Return CType(Value, Int16).ToString
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case typExpression.typInteger
                        If TypeOf Value Is Int32 OrElse TypeOf Value Is Int16 Then
                            Return CType(Value, Int32).ToString
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case typExpression.typNumeric
                        If TypeOf Value Is Double Then
                            ' Invariant culture keeps "." as the decimal point, so 2.5 gives "2.5"
                            ' even where the current culture uses a comma.
                            Return CType(Value, Double).ToString(System.Globalization.CultureInfo.InvariantCulture)
                        ElseIf TypeOf Value Is Single Then
                            Return CType(Value, Single).ToString(System.Globalization.CultureInfo.InvariantCulture)
                        ElseIf TypeOf Value Is Int32 Then
                            Return CType(Value, Int32).ToString(System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case typExpression.typString
                        If TypeOf Value Is String Then
                            ' Trimmed, with quotes doubled, then wrapped: "O'Neil " gives
                            ' "'O''Neil'".
                            Return "'" & Replace(CType(Value, String).Trim, "'", "''") & "'"
                        Else
                            Throw New Exception("Invalid value type")
                        End If
                    Case Else
                        Throw New Exception("Unknown expression type found.")
                End Select
            End Function
            ''' <summary>
            ''' Display text. For booleans and dates the prompt test comes before the cast, because
            ''' a prompt is stored as the string "?". A date at exactly midnight shows as a short
            ''' date only.
            ''' </summary>
            Public Overrides Function ToString() As String Implements interfaceCriteriaValue.ToString
                Select Case Type
                    Case typExpression.typBoolean
                        If Value Is Nothing Then
                            Return NothingString
                        ElseIf IsPrompt() Then
                            Return PromptString
                        Else
                            Return CType(Value, Boolean).ToString
                        End If
                    Case typExpression.typDate
                        If Value Is Nothing Then
                            Return NothingString
                        ElseIf IsPrompt() Then
                            Return PromptString
                        Else
                            Dim dat As Date = CType(Value, Date)
                            If dat.Hour = 0 AndAlso dat.Minute = 0 AndAlso dat.Second = 0 Then
                                Return dat.ToString(DATE_FORMAT_OUTPUT) 'Return short date only, not date time
                            Else
                                Return dat.ToString(DATETIME_FORMAT_OUTPUT)
                            End If
                        End If
                    Case Else
                        If Value Is Nothing Then
                            Return NothingString
                        Else
                            Return Value.ToString
                        End If
                End Select
            End Function
            ''' <summary>
            ''' Compares the values with CaseInsensitiveComparer, so strings order without regard to
            ''' case. A non-SQLValue compares as 0.
            ''' </summary>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
                If TypeOf obj Is SQLValue Then
                    Return (New System.Collections.CaseInsensitiveComparer).Compare(Value, CType(obj, SQLValue).Value)
                Else
                    Return 0
                End If
            End Function
            ''' <summary>
            ''' Compares Value only and ignores Type. Two empty values are equal, and an empty value
            ''' never equals a non-empty one.
            ''' </summary>
            Public Overrides Function Equals(ByVal obj As Object) As Boolean
                If TypeOf obj Is SQLValue Then
                    Dim other As SQLValue = CType(obj, SQLValue)
                    If other Is Nothing Then
                        Return False
                    End If
                    If other Is Me Then
                        Return True
                    End If
                    If Value Is Nothing Then
                        If other.Value Is Nothing Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        If other.Value Is Nothing Then
                            Return False
                        Else
                            Return other.Value.Equals(Value)
                        End If
                    End If
                End If
                Return False
            End Function
            ''' <summary>
            ''' Checks in a fixed order: the "(none)" text, then the prompt "?", then parsing by
            ''' type. Plain parse failures return False with no message, leaving the constructor to
            ''' supply the generic one.
            ''' </summary>
            Private Function CanConvert(ByVal str As String, ByVal typ As typExpression, ByRef obj As Object, _
                ByVal blnAllowPrompt As Boolean, ByRef strError As String) As Boolean
                ' "(none)" means empty for every type except boolean, which has no empty value and
                ' fails instead.
                If str = NothingString Then
                    If typ = typExpression.typBoolean Then
                        Return False
                    Else
                        obj = Nothing
                        Return True
                    End If
                End If

                If str = PromptString Then
                    If blnAllowPrompt Then
                        obj = str
                        Return True
                    Else
                        strError = "Cannot specify prompt."
                    End If

                    ' Reached only when prompts are not allowed. Exit Function returns the Boolean
                    ' default, False, with strError already set.
                    Exit Function
                End If

                Select Case typ
                    Case typExpression.typDate
                        Dim dat As Date
                        ' Date.TryParse uses the current culture, so accepted date text depends on
                        ' the machine's settings.
                        If Date.TryParse(str, dat) Then
                            obj = dat
                            Return True
                        End If
                    Case typExpression.typBoolean
                        Dim boo As Boolean
                        If Boolean.TryParse(str, boo) Then
                            obj = boo
                            Return True
                        End If
                    Case typExpression.typInteger
                        Dim int As Int32
                        ' The round-trip test rejects text that parses but is not in canonical
                        ' form. "007" parses to 7, but "7" is not "007", so it fails; "+5" and "
                        ' 5" fail the same way.
                        If Int32.TryParse(str, int) Then
                            If int.ToString = str Then
                                obj = int
                            Else
                                Return False
                            End If
                            Return True
                        End If
                    Case typExpression.typNumeric
                        Dim dbl As Double
                        ' Double.TryParse uses the current culture and its default styles, so the
                        ' decimal and thousands separators follow local settings.
                        If Double.TryParse(str, dbl) Then
                            obj = dbl
                            Return True
                        End If
                    Case typExpression.typString
                        ' Any text is a valid string value, including an empty one.
                        obj = str
                        Return True
                    Case Else
                        Throw New Exception("Unknown typExpression found.")
                End Select
                Return False
            End Function
        End Class
        ''' <summary>
        ''' A list of values that are all compared with the same operator. ConstructValue fills it
        ''' with SQLValue and SQLRange items.
        ''' </summary>
        <System.Serializable()> Public Class SQLList : Implements interfaceCriteriaValue, System.IComparable
            Public Value As List(Of interfaceCriteriaValue)
            Sub New()
                Value = New List(Of interfaceCriteriaValue)
            End Sub
            ''' <summary>
            ''' Items are added in argument order and are not cloned.
            ''' </summary>
            Sub New(ByVal ParamArray objValue() As interfaceCriteriaValue)
                Value = New List(Of interfaceCriteriaValue)
                For Each obj In objValue
                    Value.Add(obj)
                Next
            End Sub
            ''' <summary>
            ''' Deep copy: each item is cloned through its own Clone.
            ''' </summary>
            Public Function Clone() As interfaceCriteriaValue Implements interfaceCriteriaValue.Clone
                Clone = New SQLList
                For Each val As interfaceCriteriaValue In Value
                    CType(Clone, SQLList).Value.Add(val.Clone)
                Next
            End Function
            ''' <summary>
            ''' Items returning Nothing, as plain values and ranges do, are skipped.
            ''' </summary>
            Public Function RetrieveTableFields() As HashSet(Of String) Implements interfaceCriteriaValue.RetrieveTableFields
                RetrieveTableFields = New HashSet(Of String)
                For Each val As interfaceCriteriaValue In Value
                    If val.RetrieveTableFields IsNot Nothing Then
                        RetrieveTableFields.UnionWith(val.RetrieveTableFields)
                    End If
                Next
            End Function
            Public Function ToCriteriaSQL(ByVal input As SQLExpression, ByVal typOp As SQLCriteria.typCompOperator) As String Implements interfaceCriteriaValue.ToCriteriaSQL
                ' Every item is compared with the same operator, and the items are joined with OR,
                ' or with AND for the negative operators.
                ' For example, equals with 1 and 2 gives (x = 1 OR x = 2).
                Dim sqlLogical As New Search.SQLLogical()
                ' Starts as OR. The negative operators switch to AND so the result means "none of
                ' these": doesnotequal with 1 and 2 gives (x <> 1 AND x <> 2).
                sqlLogical.Type = Search.SQLLogical.typLogical.typOR
                Select Case typOp
                    Case SQLCriteria.typCompOperator.doesnotequal, SQLCriteria.typCompOperator.doesnotbeginwith, _
                        SQLCriteria.typCompOperator.doesnotendwith, SQLCriteria.typCompOperator.doesnotcontain, _
                        SQLCriteria.typCompOperator.isnotlike
                        sqlLogical.Type = Search.SQLLogical.typLogical.typAND
                End Select
                For Each obj In Value
                    Dim newCriteria As New Search.SQLCriteria
                    ' Each item writes its own SQL, so a range item becomes a nested group. For
                    ' example, items 1..3 and 7 with equals give "((x >= 1 AND x <= 3) OR x = 7)".
                    newCriteria.ExpressionA = input.Clone
                    newCriteria.typOperator = typOp
                    newCriteria.ExpressionB = obj.Clone
                    sqlLogical.Children.Add(newCriteria)
                Next
                ' A single item comes back without parentheses and an empty list gives "",
                ' following SQLLogical.ToSQL.
                Return sqlLogical.ToSQL()
            End Function
            Public Overrides Function ToString() As String Implements interfaceCriteriaValue.ToString
                Dim lstStr As New List(Of String)
                For Each obj In Value
                    lstStr.Add(obj.ToString)
                Next
                ' Items are joined with the current culture's list separator, the same one
                ' SQLCriteria uses to split input, so the display text parses back into the same
                ' items.
                Return Join(lstStr.ToArray, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
            End Function
            ''' <summary>
            ''' Every pair compares as equal.
            ''' </summary>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
                Return 0
            End Function
            ''' <summary>
            ''' Order matters: the counts must match and the items are compared pairwise by
            ''' position, so {1, 2} does not equal {2, 1}.
            ''' </summary>
            Public Overrides Function Equals(ByVal other As Object) As Boolean
                If TypeOf other Is SQLList Then
                    Dim objLst As SQLList = CType(other, SQLList)
                    If Value.Count = objLst.Value.Count Then
                        For i As Int32 = 0 To Value.Count - 1
                            If Not Value(i).Equals(objLst.Value(i)) Then
                                Return False
                            End If
                        Next
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
                Return True
            End Function
        End Class
        ''' <summary>
        ''' A pair of bounds. Plain types are tested inclusively between min and max; frequency
        ''' types are tested for overlap with the stored band.
        ''' </summary>
        <System.Serializable()> Public Class SQLRange : Implements interfaceCriteriaValue, System.IComparable
            ''' <summary>
            ''' Same text as SQLCriteria's RANGE_DELIMITER, so ToString output splits back into the
            ''' same two bounds.
            ''' </summary>
            Public Const OutputSeparator As String = ".."
            Public ValueMax As Object
            Public ValueMin As Object
            Public Type As typExpression
            Sub New()

            End Sub
            ''' <summary>
            ''' The arguments are in min, max order, while the fields are assigned max first.
            ''' </summary>
            Sub New(ByVal objMin As Object, ByVal objMax As Object, ByVal typType As typExpression)
                ValueMax = objMax
                ValueMin = objMin
                Type = typType
            End Sub
            ''' <summary>
            ''' strError must be "" on entry. The minimum is parsed first, and the maximum only if
            ''' the minimum succeeded; either bound may be the prompt "?". On failure the unparsed
            ''' bounds stay Nothing while Type is still set.
            ''' </summary>
            Sub New(ByVal strMin As String, ByVal strMax As String, ByVal typType As typExpression, ByRef strError As String)
                Dim sqlMinValue As New SQLValue(strMin, typType, strError, True)
                Type = typType
                If strError = "" Then
                    ValueMin = sqlMinValue.Value
                    Dim sqlMaxValue As New SQLValue(strMax, typType, strError, True)
                    If strError = "" Then
                        ValueMax = sqlMaxValue.Value
                    End If
                End If
            End Sub
            Public Function Clone() As interfaceCriteriaValue Implements interfaceCriteriaValue.Clone
                ' The bound objects are shared with the original and Type is copied.
                Return New SQLRange With {.ValueMax = ValueMax, .ValueMin = ValueMin, .Type = Type}
            End Function
            Public Function RetrieveTableFields() As HashSet(Of String) Implements interfaceCriteriaValue.RetrieveTableFields
                Return Nothing
            End Function
            Public Function ToCriteriaSQL(ByVal input As SQLExpression, ByVal typOp As SQLCriteria.typCompOperator) As String Implements interfaceCriteriaValue.ToCriteriaSQL
                Dim objLogical As New SQLLogical
                ' One clone of the input serves both generated criteria in the non-frequency
                ' branch, so the caller's expression is not stored in the new tree.
                Dim exprInput As SQLExpression = input.Clone
                Select Case exprInput.Type
                    ' For the frequency types, each record's stored band is tested for overlap
                    ' with the range, not for containment. For range 100..200, a record of
                    ' 150..300 matches (300 > 100 and 150 < 200), but 200..300 does not, because
                    ' edges that only touch are excluded.
                    Case typExpression.typCUSTOMFREQRANGE, typExpression.typCUSTOMFREQRANGEMERGE
                        Select Case typOp
                            Case SQLCriteria.typCompOperator.equals
                                Dim newCriteriaMAX As New SQLCriteria
                                newCriteriaMAX.ExpressionA = New SQLExpression("Frequency Maximum (MHz)", "[freq].[freq_max]", typExpression.typNumeric)
                                newCriteriaMAX.typOperator = SQLCriteria.typCompOperator.greaterthan
                                Dim sqlMin As New SQLValue(ValueMin, typExpression.typNumeric)
                                newCriteriaMAX.ExpressionB = sqlMin
                                Dim newCriteriaMin As New SQLCriteria
                                newCriteriaMin.ExpressionA = New SQLExpression("Frequency Minimum (MHz)", "[freq].[freq_min]", typExpression.typNumeric)
                                newCriteriaMin.typOperator = SQLCriteria.typCompOperator.lessthan
                                Dim sqlMax As New SQLValue(ValueMax, typExpression.typNumeric)
                                newCriteriaMin.ExpressionB = sqlMax
                                objLogical.Type = SQLLogical.typLogical.typAND
                                objLogical.Children.Add(newCriteriaMAX)
                                objLogical.Children.Add(newCriteriaMin)
                            ' The complement of the overlap: freq_max <= min OR freq_min >= max,
                            ' so it matches exactly the non-empty bands that equals would reject.
                            Case SQLCriteria.typCompOperator.doesnotequal
                                Dim newCriteriaMAX As New SQLCriteria
                                newCriteriaMAX.ExpressionA = New SQLExpression("Frequency Maximum (MHz)", "[freq].[freq_max]", typExpression.typNumeric)
                                newCriteriaMAX.typOperator = SQLCriteria.typCompOperator.lessthanorequalto
                                Dim sqlMin As New SQLValue(ValueMin, typExpression.typNumeric)
                                newCriteriaMAX.ExpressionB = sqlMin
                                Dim newCriteriaMin As New SQLCriteria
                                newCriteriaMin.ExpressionA = New SQLExpression("Frequency Minimum (MHz)", "[freq].[freq_min]", typExpression.typNumeric)
                                newCriteriaMin.typOperator = SQLCriteria.typCompOperator.greaterthanorequalto
                                Dim sqlMax As New SQLValue(ValueMax, typExpression.typNumeric)
                                newCriteriaMin.ExpressionB = sqlMax
                                objLogical.Type = SQLLogical.typLogical.typOR
                                objLogical.Children.Add(newCriteriaMAX)
                                objLogical.Children.Add(newCriteriaMin)
                            ' Any other operator leaves the group with no children, so "" is
                            ' returned and a parent SQLLogical drops it.
                            Case Else
                                'Nothing to do
                        End Select
                    Case Else
                        Select Case typOp
                            ' Inclusive between: 1..5 gives "(x >= 1 AND x <= 5)".
                            Case SQLCriteria.typCompOperator.equals
                                Dim newCriteria As New SQLCriteria
                                newCriteria.ExpressionA = exprInput
                                newCriteria.typOperator = SQLCriteria.typCompOperator.greaterthanorequalto
                                ' The bounds are wrapped with the range's own Type, so
                                ' SQLValue.ToSQL requires bound objects of the matching CLR type.
                                Dim sqlMin As New SQLValue(ValueMin, Type)
                                newCriteria.ExpressionB = sqlMin

                                Dim newCriteria2 As New SQLCriteria
                                newCriteria2.ExpressionA = exprInput
                                newCriteria2.typOperator = SQLCriteria.typCompOperator.lessthanorequalto
                                Dim sqlMax As New SQLValue(ValueMax, Type)
                                newCriteria2.ExpressionB = sqlMax
                                objLogical.Type = SQLLogical.typLogical.typAND
                                objLogical.Children.Add(newCriteria)
                                objLogical.Children.Add(newCriteria2)
                            ' Strictly outside: 1..5 gives "(x < 1 OR x > 5)", so the bounds
                            ' themselves never match.
                            Case SQLCriteria.typCompOperator.doesnotequal
                                Dim newCriteria As New SQLCriteria
                                newCriteria.ExpressionA = exprInput
                                newCriteria.typOperator = SQLCriteria.typCompOperator.lessthan
                                Dim sqlMin As New SQLValue(ValueMin, Type)
                                newCriteria.ExpressionB = sqlMin

                                Dim newCriteria2 As New SQLCriteria
                                newCriteria2.ExpressionA = exprInput
                                newCriteria2.typOperator = SQLCriteria.typCompOperator.greaterthan
                                Dim sqlMax As New SQLValue(ValueMax, Type)
                                newCriteria2.ExpressionB = sqlMax
                                objLogical.Type = SQLLogical.typLogical.typOR
                                objLogical.Children.Add(newCriteria)
                                objLogical.Children.Add(newCriteria2)
                            Case Else
                                'Nothing to do
                        End Select
                End Select
                Return objLogical.ToSQL
            End Function
            Public Overrides Function ToString() As String Implements interfaceCriteriaValue.ToString
                ' Shows "min..max" with SQLValue display formatting, for example "1..5". An empty
                ' bound shows as "(none)".
                Return New SQLValue(ValueMin, Type).ToString & OutputSeparator & New SQLValue(ValueMax, Type).ToString
            End Function
            ''' <summary>
            ''' Orders by minimum first and breaks ties on the maximum, both case-insensitively. A
            ''' non-range compares as 0.
            ''' </summary>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
                If TypeOf obj Is SQLRange Then
                    Dim int1 As Integer = (New System.Collections.CaseInsensitiveComparer).Compare(ValueMin, CType(obj, SQLRange).ValueMin)
                    If int1 <> 0 Then
                        Return int1
                    Else
                        Return (New System.Collections.CaseInsensitiveComparer).Compare(ValueMax, CType(obj, SQLRange).ValueMax)
                    End If
                End If
                Return 0
            End Function
            ''' <summary>
            ''' Both bounds must be equal through their own Equals; Type is ignored.
            ''' </summary>
            Public Overrides Function Equals(ByVal other As Object) As Boolean
                If TypeOf other Is SQLRange Then
                    Dim objRange As SQLRange = CType(other, SQLRange)
                    If ValueMax.Equals(objRange.ValueMax) AndAlso ValueMin.Equals(objRange.ValueMin) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End Function
        End Class
        ''' <summary>
        ''' A group node that joins its children's SQL with one logical operator; groups may nest to
        ''' any depth.
        ''' </summary>
        <System.Serializable()> Public Class SQLLogical : Implements interfaceCriteria
            ''' <summary>
            ''' New groups default to AND, which is also what ToString falls back to.
            ''' </summary>
            Public Type As typLogical = typLogical.typAND
            Public Children As List(Of interfaceCriteria)
            Public Enum typLogical
                typAND
                typOR
                typEQV
                typXOR
            End Enum
            ''' <summary>
            ''' The keywords FromString accepts, the same text ToString writes. A new set is
            ''' returned on each call.
            ''' </summary>
            Public Shared Function List() As HashSet(Of String)
                Return New HashSet(Of String) From {"AND", "OR", "EQV", "XOR"}
            End Function
            ''' <summary>
            ''' Matching is exact and case-sensitive after trimming, so "and" throws.
            ''' </summary>
            Public Sub FromString(ByVal str As String)
                Select Case Trim(str)
                    Case "AND"
                        Type = typLogical.typAND
                    Case "OR"
                        Type = typLogical.typOR
                    Case "EQV"
                        Type = typLogical.typEQV
                    Case "XOR"
                        Type = typLogical.typXOR
                    Case Else
                        Throw New Exception("Unknown typLogical")
                End Select
            End Sub
            Public Overrides Function ToString() As String Implements interfaceCriteria.ToString
                Select Case Type
                    Case typLogical.typAND
                        Return "AND"
                    Case typLogical.typEQV
                        Return "EQV"
                    Case typLogical.typOR
                        Return "OR"
                    Case typLogical.typXOR
                        Return "XOR"
                    Case Else
                        Return "AND"
                End Select
            End Function
            Sub New()
                Children = New List(Of interfaceCriteria)
            End Sub
            Sub New(ByVal str As String)
                Children = New List(Of interfaceCriteria)
                FromString(str)
            End Sub
            ''' <summary>
            ''' Nothing arguments are skipped, so callers can pass optional criteria without
            ''' checking them first.
            ''' </summary>
            Sub New(ByVal ParamArray objCriteria() As interfaceCriteria)
                Children = New List(Of interfaceCriteria)
                For Each obj In objCriteria
                    If obj IsNot Nothing Then
                        Children.Add(obj)
                    End If
                Next
            End Sub
            ''' <summary>
            ''' Children whose SQL is empty, such as empty groups or range criteria with unsupported
            ''' operators, are left out. Parentheses are added only when two or more parts remain:
            ''' [a, b] with AND gives "(a AND b)", one part is returned as is, and none gives "".
            ''' Since each nested group brackets itself, precedence is kept.
            ''' </summary>
            Public Function ToSQL() As String Implements interfaceCriteria.ToSQL
                Dim mylist As New List(Of String)
                Dim result As String = ""
                For Each child In Children
                    If child.ToSQL() <> "" Then
                        mylist.Add(child.ToSQL())
                    End If

                Next
                Select Case Type
                    Case typLogical.typAND
                        result = Join(mylist.ToArray, " AND ")
                    Case typLogical.typEQV
                        result = Join(mylist.ToArray, " EQV ")
                    Case typLogical.typOR
                        result = Join(mylist.ToArray, " OR ")
                    Case typLogical.typXOR
                        result = Join(mylist.ToArray, " XOR ")
                    Case Else
                        Throw New Exception("Unknown logical type found.")
                End Select
                If mylist.Count > 1 Then
                    Return "(" & result & ")"
                Else
                    Return result
                End If

            End Function
            ''' <summary>
            ''' Each child must return a set rather than Nothing; the SQLLogical and SQLCriteria
            ''' implementations here both build a new set.
            ''' </summary>
            Public Function RetrieveTableFields() As HashSet(Of String) Implements interfaceCriteria.RetrieveTableFields
                RetrieveTableFields = New HashSet(Of String)
                For Each objCriteria In Children
                    RetrieveTableFields.UnionWith(objCriteria.RetrieveTableFields)
                Next
            End Function
            Public Function Clone() As interfaceCriteria Implements interfaceCriteria.Clone
                Clone = New SQLLogical
                With CType(Clone, SQLLogical)
                    .Type = Type
                    For Each child In Children
                        .Children.Add(child.Clone)
                    Next
                End With
            End Function
            ''' <summary>
            ''' Every child is validated even after one fails, so all messages are collected in one
            ''' pass. The result is True only when no child failed.
            ''' </summary>
            Public Function Validate(ByRef lstError As List(Of String)) As Boolean Implements interfaceCriteria.Validate
                Dim blnError As Boolean = False
                For Each child In Children
                    If Not child.Validate(lstError) Then
                        blnError = True
                    End If
                Next
                Return blnError = False
            End Function
        End Class
        ''' <summary>
        ''' A leaf criterion: ExpressionA on the left, typOperator, and ExpressionB as the value.
        ''' The value object decides the SQL form.
        ''' </summary>
        <System.Serializable()> Public Class SQLCriteria : Implements interfaceCriteria
            ''' <summary>
            ''' Starts as a blank expression. ExpressionB stays Nothing until set, and ToSQL and
            ''' ToString need it to be set.
            ''' </summary>
            Public ExpressionA As New SQLExpression
            Public typOperator As typCompOperator = typCompOperator.equals
            Public ExpressionB As interfaceCriteriaValue
            Public Const CHAR_WILDCARD As String = "%"
            Public Enum typCompOperator
                equals
                doesnotequal
                greaterthan
                greaterthanorequalto
                lessthan
                lessthanorequalto
                beginswith
                doesnotbeginwith
                endswith
                doesnotendwith
                contains
                doesnotcontain
                islike
                isnotlike
            End Enum
            ''' <summary>
            ''' Splits one list item into "min..max" bounds.
            ''' </summary>
            Private Const RANGE_DELIMITER As String = ".."
            ''' <summary>
            ''' The current culture's list separator, read when the criterion is created, splits
            ''' user text into list items and matches SQLList.ToString.
            ''' </summary>
            Private ITEM_DELIMITER As String = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
            ''' <summary>
            ''' Quote characters are refused before any parsing.
            ''' </summary>
            Private BANNED_CHARS As New List(Of String) From {"""", "'"}
            Sub New()

            End Sub
            Sub New(ByVal objExpression As SQLExpression)
                ' The expression is cloned so later edits to the caller's object do not reach this
                ' criterion.
                ExpressionA = objExpression.Clone()
            End Sub
            Sub New(ByVal objExpression As SQLExpression, ByVal typType As typCompOperator, ByVal objValue As interfaceCriteriaValue)
                ExpressionA = objExpression.Clone()
                typOperator = typType
                ' Unlike the expression, the value is stored as given, not cloned.
                ExpressionB = objValue
            End Sub
            ''' <summary>
            ''' For comparing two expressions. The type check comes first, so a type mismatch
            ''' reports "Output expression of wrong data type." even when the operator is also
            ''' wrong. strError is written only on error, so it must be "" beforehand.
            ''' </summary>
            Sub New(ByVal objExpression As SQLExpression, ByVal typType As typCompOperator, ByVal objValue As SQLExpression, ByRef strError As String)
                ExpressionA = objExpression.Clone()
                typOperator = typType
                ExpressionB = objValue.Clone
                If objExpression.OutputTypeCompatible(objValue.Type) Then
                    If Not ExpressionA.CompatibleOperators.Contains(typType) Then
                        strError = "Incompatible operator"
                    End If
                Else
                    strError = "Output expression of wrong data type."
                End If
            End Sub
            ''' <summary>
            ''' ExpressionA and typOperator must be set before ConstructValue, which reads both to
            ''' pick the parse type and the list, range and empty rules. ConstructValue clears
            ''' strError first, and an incompatible operator then replaces any parse message.
            ''' </summary>
            Sub New(ByVal objExpression As SQLExpression, ByVal typType As typCompOperator, ByVal strValue As String, ByRef strError As String, _
                Optional ByVal blnAllowPrompt As Boolean = True)
                ExpressionA = objExpression.Clone()
                typOperator = typType
                ExpressionB = ConstructValue(strValue, strError, blnAllowPrompt)
                If Not objExpression.CompatibleOperators.Contains(typType) Then
                    strError = "Incompatible operator"
                End If
            End Sub
            ''' <summary>
            ''' Turns the lower-case display phrase back into the operator; it is the exact inverse
            ''' of OperatorToString, and any other text throws.
            ''' </summary>
            Public Shared Function OperatorFromString(ByVal str As String) As typCompOperator
                Select Case str
                    Case "equals"
                        Return typCompOperator.equals
                    Case "does not equal"
                        Return typCompOperator.doesnotequal
                    Case "greater than"
                        Return typCompOperator.greaterthan
                    Case "greater than or equal to"
                        Return typCompOperator.greaterthanorequalto
                    Case "less than"
                        Return typCompOperator.lessthan
                    Case "less than or equal to"
                        Return typCompOperator.lessthanorequalto
                    Case "begins with"
                        Return typCompOperator.beginswith
                    Case "does not begin with"
                        Return typCompOperator.doesnotbeginwith
                    Case "ends with"
                        Return typCompOperator.endswith
                    Case "does not end with"
                        Return typCompOperator.doesnotendwith
                    Case "contains"
                        Return typCompOperator.contains
                    Case "does not contain"
                        Return typCompOperator.doesnotcontain
                    Case "is like"
                        Return typCompOperator.islike
                    Case "is not like"
                        Return typCompOperator.isnotlike
                    Case Else
                        Throw New Exception("Unknown typOperator")
                End Select
            End Function
            Public Shared Function OperatorToString(ByVal obj As typCompOperator) As String
                Select Case obj
                    Case typCompOperator.equals
                        Return "equals"
                    Case typCompOperator.doesnotequal
                        Return "does not equal"
                    Case typCompOperator.greaterthan
                        Return "greater than"
                    Case typCompOperator.greaterthanorequalto
                        Return "greater than or equal to"
                    Case typCompOperator.lessthan
                        Return "less than"
                    Case typCompOperator.lessthanorequalto
                        Return "less than or equal to"
                    Case typCompOperator.beginswith
                        Return "begins with"
                    Case typCompOperator.doesnotbeginwith
                        Return "does not begin with"
                    Case typCompOperator.endswith
                        Return "ends with"
                    Case typCompOperator.doesnotendwith
                        Return "does not end with"
                    Case typCompOperator.contains
                        Return "contains"
                    Case typCompOperator.doesnotcontain
                        Return "does not contain"
                    Case typCompOperator.islike
                        Return "is like"
                    Case typCompOperator.isnotlike
                        Return "is not like"
                    Case Else
                        Throw New Exception("Unknown typOperator")
                End Select
            End Function
            ''' <summary>
            ''' Only a single SQLValue can count as a prompt; a "?" inside a list or range is not
            ''' reported.
            ''' </summary>
            Public Function IsPrompt() As Boolean
                If TypeOf ExpressionB Is SQLValue Then
                    Return CType(ExpressionB, SQLValue).IsPrompt()
                End If
                Return False
            End Function
            ''' <summary>
            ''' The value object picks the SQL form: SQLValue writes a comparison or Like, SQLList
            ''' an OR/AND group, SQLRange a between or overlap test, and SQLExpression a column
            ''' comparison.
            ''' </summary>
            Public Function ToSQL() As String Implements interfaceCriteria.ToSQL
                Return ExpressionB.ToCriteriaSQL(ExpressionA, typOperator)
            End Function
            ''' <summary>
            ''' ExpressionA always returns a set, but ExpressionB may return Nothing, so both are
            ''' tested before merging.
            ''' </summary>
            Public Function RetrieveTableFields() As HashSet(Of String) Implements interfaceCriteria.RetrieveTableFields
                RetrieveTableFields = New HashSet(Of String)
                If ExpressionA.RetrieveTableFields IsNot Nothing Then
                    RetrieveTableFields.UnionWith(ExpressionA.RetrieveTableFields)
                End If
                If ExpressionB.RetrieveTableFields IsNot Nothing Then
                    RetrieveTableFields.UnionWith(ExpressionB.RetrieveTableFields)
                End If
            End Function
            ''' <summary>
            ''' Each part is cloned only when present, so a half-built criterion can still be
            ''' copied.
            ''' </summary>
            Public Function Clone() As interfaceCriteria Implements interfaceCriteria.Clone
                Clone = New SQLCriteria
                With CType(Clone, SQLCriteria)
                    If ExpressionA IsNot Nothing Then
                        .ExpressionA = ExpressionA.Clone
                    End If
                    .typOperator = typOperator
                    If ExpressionB IsNot Nothing Then
                        .ExpressionB = ExpressionB.Clone
                    End If
                End With
            End Function
            ''' <summary>
            ''' Display form such as "Name equals 5", using the expression name and the operator
            ''' phrase.
            ''' </summary>
            Public Overrides Function ToString() As String Implements interfaceCriteria.ToString
                Return ExpressionA.ToString & " " & OperatorToString(typOperator) & " " & ExpressionB.ToString
            End Function
            ''' <summary>
            ''' Only band criteria with a single SQLValue are checked: the band name must resolve
            ''' among the configured bands. Lists leave through Exit Select, and other expression
            ''' types always pass. The error list is created when Nothing.
            ''' </summary>
            Public Function Validate(ByRef lstError As List(Of String)) As Boolean Implements interfaceCriteria.Validate
                Select Case ExpressionA.Type
                    Case typExpression.typCUSTOMFREQBAND
                        Dim stBand As String
                        If TypeOf ExpressionB Is SQLValue Then
                            stBand = CType(ExpressionB, SQLValue).ToString
                        Else
                            Exit Select
                        End If
                        If Options.Options.FreqBands.RetrieveBand(stBand) Is Nothing Then
                            If lstError Is Nothing Then
                                lstError = New List(Of String)
                            End If
                            lstError.Add("Frequency Band '" & stBand & "' is not defined")
                            Return False
                        End If
                End Select
                Return True
            End Function
            ''' <summary>
            ''' The steps run in order: banned characters, then splitting into items on
            ''' ITEM_DELIMITER, then each item through CheckListItem. With "," as separator,
            ''' "1,3..5" for an integer equals criterion gives an SQLList of SQLValue 1 and SQLRange
            ''' 3..5.
            ''' </summary>
            Private Function ConstructValue(ByVal strValue As String, ByRef strError As String, _
                ByVal blnAllowPrompt As Boolean) As interfaceCriteriaValue
                strError = ""
                'First check for banned characters
                For Each ch In BANNED_CHARS
                    If strValue.Contains(ch) Then
                        strError = "Cannot include quote marks."
                        ' On error an empty SQLValue of the output type is returned, so
                        ' ExpressionB is never Nothing; the error travels in strError.
                        Return New SQLValue(Nothing, ExpressionA.OutputType(typOperator))
                    End If
                Next
                Dim lstValues As List(Of String) = Split(strValue, ITEM_DELIMITER).ToList
                ' Split returns at least one element, so empty text becomes a single empty item
                ' and takes this path.
                If lstValues.Count = 1 Then 'Only one value
                    If ExpressionA.MustList Then 'Not permitted
                        strError = "Must include a list for this criteria"
                        Return New SQLValue(Nothing, ExpressionA.OutputType(typOperator))
                    Else
                        Return CheckListItem(lstValues(0), ExpressionA, typOperator, strError, blnAllowPrompt)
                    End If
                Else 'More than one value specified - need a list
                    If ExpressionA.AllowList Then 'Permitted
                        Dim objSQLList As New SQLList
                        For Each strListItem In lstValues
                            ' CheckListItem shares strError. The loop stops at the first bad item
                            ' and returns the partial list together with the error.
                            Dim newValue As interfaceCriteriaValue = CheckListItem(strListItem, ExpressionA, typOperator, strError, blnAllowPrompt)
                            If strError = "" Then
                                objSQLList.Value.Add(newValue)
                            Else
                                Exit For
                            End If
                        Next
                        Return objSQLList
                    Else 'Error
                        strError = "Cannot specify a list with this criteria"
                        Return New SQLValue(Nothing, ExpressionA.OutputType(typOperator))
                    End If
                End If
            End Function
            Private Function CheckListItem(ByVal strListItem As String, ByVal ExpressionA As SQLExpression, ByVal typOp As SQLCriteria.typCompOperator, ByRef strError As String, _
                ByVal blnAllowPrompt As Boolean) As interfaceCriteriaValue
                ' The parse type comes from OutputType, so with text operators numeric input is
                ' kept as a string.
                Dim typ As typExpression = ExpressionA.OutputType(typOp)
                Dim lstValues As List(Of String) = Split(strListItem, RANGE_DELIMITER).ToList
                If lstValues.Count = 1 Then 'Single value
                    If ExpressionA.MustRange Then 'Not permitted 
                        strError = "Range must be specified"
                        Return New SQLValue(Nothing, typ)
                    Else 'Single value
                        ' An item equal to the empty display text "(none)" means an empty value,
                        ' which only equals and doesnotequal accept, as Is Null or Is Not Null.
                        If lstValues(0) = New SQLValue(Nothing, typ).ToString Then
                            'Check if empty is allowed
                            If ExpressionA.CompatibleOperatorsWithEmpty.Contains(typOp) Then
                                Return New SQLValue(Nothing, typ)
                            Else
                                strError = "Cannot specify an empty value with this operator."
                                Return New SQLValue(Nothing, typ)
                            End If
                        Else
                            ' A normal single value is parsed through SQLValue, which fills
                            ' strError on failure.
                            Return New SQLValue(lstValues(0), typ, strError, blnAllowPrompt)
                        End If
                    End If
                ElseIf lstValues.Count = 2 Then 'Range
                    ' The operator is checked before AllowRange, so its message wins. For example,
                    ' "1..5" with greaterthan gives "Cannot specify a range with this operator."
                    If ExpressionA.CompatibleOperatorsWithRange.Contains(typOp) Then
                        If ExpressionA.AllowRange Then 'Permitted
                            Return New SQLRange(lstValues(0), lstValues(1), typ, strError)
                        Else 'Not permitted
                            strError = "Cannot specify a range with this criteria."
                        End If
                    Else
                        strError = "Cannot specify a range with this operator."
                    End If
                Else 'Range incorrectly specified
                    ' Three or more parts, such as "1..5..9", are refused.
                    strError = "Range incorrectly specified"
                End If
                ' Exception - return nothing
                Return New SQLValue(Nothing, typ)
            End Function
        End Class
        ''' <summary>
        ''' The data type of an expression or value. typString is the first member and therefore the
        ''' default for an unset field.
        ''' </summary>
        Public Enum typExpression
            typString
            typBoolean
            typInteger
            typNumeric
            typDate
            typCUSTOMFREQRANGE
            typCUSTOMFREQRANGEMERGE
            typCUSTOMFREQBAND
        End Enum
        ''' <summary>
        ''' Nodes of the criteria tree, SQLLogical groups and SQLCriteria leaves, which write their
        ''' SQL, list their fields, copy themselves and validate.
        ''' </summary>
        Public Interface interfaceCriteria
            Function ToString() As String
            Function ToSQL() As String
            Function RetrieveTableFields() As HashSet(Of String)
            Function Clone() As interfaceCriteria
            Function Validate(ByRef lstError As List(Of String)) As Boolean
        End Interface
        ''' <summary>
        ''' Right-hand values of a criterion. Each writes the comparison SQL given the left
        ''' expression and operator, and RetrieveTableFields may return Nothing.
        ''' </summary>
        Public Interface interfaceCriteriaValue
            Function ToString() As String
            Function ToCriteriaSQL(ByVal input As SQLExpression, ByVal typOp As SQLCriteria.typCompOperator) As String
            Function RetrieveTableFields() As HashSet(Of String)
            Function Clone() As interfaceCriteriaValue
        End Interface

    End Class

End Namespace
