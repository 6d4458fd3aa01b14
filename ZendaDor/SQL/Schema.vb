' Holds a database schema: the known table fields, link definitions that say which columns join
' tables, and linking tables that must be brought in when certain tables appear together.
' ConstructLinking is the main path. It collects the tables used by a set of fields, adds any
' linking tables those tables call for, and then turns each Link into "a=b" join strings for every
' pair of its columns whose tables are present. The nested TableField, Link and LinkTable classes
' carry the data, parse pipe-delimited definition lines and can be cloned. Lookup helpers find
' fields by name, list tables or fields, and write the field list to a text file.
Imports System.IO
Imports System.Data.OleDb

Namespace SQL
    <Serializable>
    Public Class Schema
        Public Name As String = "New Schema"
        Public Description As String = ""
        Public Key As String

        Public TableFields As List(Of TableField) = New List(Of TableField)
        Public Links As List(Of Link) = New List(Of Link)
        Public LinkingTables As List(Of LinkTable) = New List(Of LinkTable)

        ''' <summary>
        ''' lstTables is cleared and refilled from the tables of the given fields, with Nothing
        ''' entries skipped. lstLinks is replaced outright by a new set, not merged into.
        ''' strForceAddTable lets a caller include a table that none of the fields belong to.
        ''' </summary>
        Public Sub ConstructLinking(inputTableFields As HashSet(Of TableField), ByRef lstTables As HashSet(Of String), ByRef lstLinks As HashSet(Of String), Optional strForceAddTable As String = "")
            lstTables.Clear()
            For Each tblField In inputTableFields
                If Not tblField Is Nothing Then
                    lstTables.Add(tblField.Table)
                End If
            Next

            If strForceAddTable <> "" Then lstTables.Add(strForceAddTable)

            lstLinks = ConstructLinking(lstTables)
        End Sub

        ''' <summary>
        ''' lstTables is changed in place: linking tables are added to the caller's set before the
        ''' links are built. Each join is written as "left=right". A join involving a conditional
        ''' column (two alternatives joined by "!") is written as "alt1=other|alt2=other". For
        ''' example, a Link with "A.x!A.y" and "B.z" and tables {A,B} gives "A.x=B.z|A.y=B.z".
        ''' </summary>
        Private Function ConstructLinking(ByRef lstTables As HashSet(Of String)) As HashSet(Of String)
            Dim lstLinks As New HashSet(Of String)

            'Add the required linking tables
            For Each linkingTable In LinkingTables
                If linkingTable.NeedToAdd(lstTables) Then
                    lstTables.Add(linkingTable.strTableToAdd)
                End If
            Next

            For Each linkItem In Links
                Dim linkTables As HashSet(Of String) = linkItem.RetrieveLinks(lstTables)

                ' Every unordered pair of selected columns is joined. With "A.id", "B.aid" and
                ' "C.aid" all present, this gives three join strings.
                For i = 0 To linkTables.Count - 2
                    For j = i + 1 To linkTables.Count - 1
                        If linkTables(i).Contains("!") AndAlso linkTables(j).Contains("!") Then
                            Throw New Exception("Cannot link two conditional fields together")
                        ElseIf linkTables(i).Contains("!") Then
                            Dim strConditionals() As String = Split(linkTables(i), "!")
                            ' A conditional entry that does not split into exactly two parts adds
                            ' no join for this pair, and no error is raised.
                            If strConditionals.Count = 2 Then
                                lstLinks.Add(strConditionals(0) & "=" & linkTables(j) & "|" & strConditionals(1) & "=" & linkTables(j))
                            End If
                        ElseIf linkTables(j).Contains("!") Then
                            Dim strConditionals() As String = Split(linkTables(j), "!")
                            If strConditionals.Count = 2 Then
                                lstLinks.Add(linkTables(i) & "=" & strConditionals(0) & "|" & linkTables(i) & "=" & strConditionals(1))
                            End If
                        Else
                            lstLinks.Add(linkTables(i) & "=" & linkTables(j))
                        End If
                    Next
                Next
            Next

            Return lstLinks
        End Function

        ''' <summary>
        ''' Square brackets are stripped before splitting, so "[T].[F]" and "T.F" both resolve to
        ''' table "T", field "F". Input with no delimiter or with more than one, such as "a.b.c",
        ''' returns Nothing.
        ''' </summary>
        Public Function FindTableField(strTableField As String) As TableField
            Dim strField() As String = Split(strTableField.Replace("[", "").Replace("]", ""), TableField.DELIMITER)
            If strField.Count = 2 Then
                Return FindTableField(strField(0), strField(1))
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Passing "*" as the field returns a new nullable WChar TableField with size -1 for the
        ''' first entry of that table. This happens unless an earlier entry of that table is
        ''' literally named "*". If the table has no entries, the result is Nothing.
        ''' </summary>
        Public Function FindTableField(ByVal strTable As String, ByVal strField As String) As TableField
            For Each field In TableFields
                If field.Table = strTable Then
                    If field.Field = strField Then
                        Return field
                    ElseIf strField = "*" Then
                        Return New TableField(strTable, strField, OleDbType.WChar, True, -1)
                    End If
                End If
            Next

            Return Nothing
        End Function

        Public Function Tables() As HashSet(Of String)
            Dim lstTables As New HashSet(Of String)
            For Each Field In TableFields
                lstTables.Add(Field.Table)
            Next

            Return lstTables
        End Function

        ''' <summary>
        ''' Returns clones, so callers can change the results without touching the schema's own
        ''' TableFields. FieldList, by contrast, returns the stored instances.
        ''' </summary>
        Public Function Fields(ByVal strTable As String) As HashSet(Of TableField)
            Dim lstFields As New HashSet(Of TableField)
            For Each Field In TableFields
                If Field.Table = strTable Then
                    lstFields.Add(Field.Clone)
                End If
            Next

            Return lstFields
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' Deep copy: each field, link and linking table is cloned, so edits to the copy do not
        ''' reach the original's list items.
        ''' </summary>
        Public Function Clone() As Schema
            Dim newSchema As New Schema
            With newSchema
                .Name = Name
                .Description = Description
                For Each fieldItem In TableFields
                    .TableFields.Add(fieldItem.Clone)
                Next
                For Each linkEntry In Links
                    .Links.Add(linkEntry.Clone)
                Next
                For Each linkingEntry In LinkingTables
                    .LinkingTables.Add(linkingEntry.Clone)
                Next
            End With

            Return newSchema
        End Function

        ''' <summary>
        ''' The file has two ";" header lines describing the record layouts. Then each table gets a
        ''' FOLDER line, one SEARCH line per field as "Table.Field|type|Name", and a blank line. The
        ''' name column is written as the literal text "Name".
        ''' </summary>
        Public Sub OutputTableFieldToFile(strFileName As String)
            Using writer As New StreamWriter(strFileName)
                writer.WriteLine(";FOLDER|FOLDER NAME")
                writer.WriteLine(";SEARCH|SQL|oledbType|NAME|OPTIONAL FAVOURITE (0 or 1, 0 default)|OPTIONAL USER GENERATED (0 or 1, 0 default)")
                Dim this_tables = TableList()
                For Each table_string In this_tables
                    writer.WriteLine("FOLDER" & "|" & table_string)
                    Dim this_fields = FieldList(table_string)
                    For Each field In this_fields
                        writer.WriteLine("SEARCH" & "|" & field.ToString() & "|" & field.Type & "|Name")
                    Next
                    writer.WriteLine("")
                Next
            End Using
        End Sub

        Public Function TableList() As HashSet(Of String)
            Dim listreturn = New HashSet(Of String)
            For Each thistable In TableFields
                listreturn.Add(thistable.Table)
            Next
            Return listreturn
        End Function

        Public Function FieldList(strTable As String) As HashSet(Of TableField)
            Dim listreturn = New HashSet(Of TableField)
            For Each thistable In TableFields
                If thistable.Table = strTable Then
                    listreturn.Add(thistable)
                End If
            Next
            Return listreturn
        End Function

        ''' <summary>
        ''' Maps a fixed set of schema keys to display labels. Any unrecognised key, including
        ''' differently cased input, yields an empty string.
        ''' </summary>
        Public Shared Function SchemaKeyToString(ByVal strSchemaKey As String) As String
            Select Case strSchemaKey
                Case "SNS10_0"
                    Return "SNS Version 10.0"
                Case "SNS9_1"
                    Return "SNS Version 9.1"
                Case "SNS9_0"
                    Return "SNS Version 9.0"
                Case "SNS8_0"
                    Return "SNS Version 8.0"
                Case "SNS7_0"
                    Return "SNS Version 7.0"
                Case "SNS6_1"
                    Return "SNS Version 6.1"
                Case "SNS6_0"
                    Return "SNS Version 6.0"
                Case "SNS5_2"
                    Return "SNS Version 5.2"
                Case "SNL_C"
                    Return "SNL Part C"
                Case "SNL_B"
                    Return "SNL Part B"
                Case "UCS"
                    Return "UCS Satellite Database"
                Case "SPACETRACK"
                    Return "Space-Track Database"
                Case "ART5"
                    Return "Article 5 Database"
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Describes one column: its table, name, OLE DB type, nullability and size. The default
        ''' size of -1 is what the parameterless constructor leaves.
        ''' </summary>
        <Serializable>
        Public Class TableField
            Implements IEquatable(Of TableField)

            Public Table As String
            Public Field As String
            Public Type As OleDbType
            Public isNullable As Boolean

            Public fieldSize As Long = -1

            Public Sub New()

            End Sub

            Public Sub New(strTable As String, strField As String, typ As OleDbType, blnNullable As Boolean, lngFieldSize As Long)
                Table = strTable
                Field = strField
                Type = typ
                isNullable = blnNullable
                fieldSize = lngFieldSize
            End Sub

            Public Function Clone() As TableField
                Return New TableField(Table, Field, Type, isNullable, fieldSize)
            End Function

            ''' <summary>
            ''' Equality compares table, field, type and nullability only. Two fields that differ
            ''' only in fieldSize count as equal here.
            ''' </summary>
            Public Shadows Function Equals(ByVal other As TableField) As Boolean Implements IEquatable(Of TableField).Equals
                If Table = other.Table AndAlso
                        Field = other.Field AndAlso
                        Type = other.Type AndAlso
                        isNullable = other.isNullable Then
                    Return True
                Else
                    Return False
                End If
            End Function

            ''' <summary>
            ''' Shared and public, so it can be reassigned for every instance. FindTableField splits
            ''' on it, but ToString always joins with ".".
            ''' </summary>
            Public Shared DELIMITER As String = "."
            Public Overrides Function ToString() As String
                Return Table & "." & Field
            End Function

            Public Function IsLongText() As Boolean
                ' A WChar field with size 0 is what this method reports as long text. The -1
                ' default does not count.
                Return Type = OleDbType.WChar AndAlso fieldSize = 0
            End Function

            Public Function ToSQL() As String
                Return "[" & Table & "].[" & Field & "]"
            End Function

            ''' <summary>
            ''' The plain field name is tried first and "Table.Field" second. If the plain-name
            ''' column exists but holds DBNull, the method returns Nothing without trying the
            ''' qualified name.
            ''' </summary>
            Public Function ValueFromDataRow(row As DataRow) As Object
                If ColumnExists(row, Field) Then
                    If Not IsDBNull(row(Field)) Then
                        Return row(Field)
                    End If
                ElseIf ColumnExists(row, ToString) Then
                    If Not IsDBNull(row(ToString)) Then
                        Return row(ToString)
                    End If
                End If

                Return Nothing
            End Function

            ''' <summary>
            ''' A linear scan over the row's table columns, comparing names with the language's
            ''' string equality.
            ''' </summary>
            Private Function ColumnExists(row As DataRow, strColName As String) As Boolean
                For Each col As DataColumn In row.Table.Columns
                    If col.ColumnName = strColName Then
                        Return True
                    End If
                Next
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Names a group of "Table.Field" columns that join to one another. An entry may hold two
        ''' alternatives separated by "!" to mark a conditional column.
        ''' </summary>
        <Serializable>
        Public Class Link
            Public Name As String
            Public TableFields As New HashSet(Of String)

            Public Sub New()

            End Sub

            ''' <summary>
            ''' The line is pipe-delimited: part 0 is skipped, part 1 is the name and part 2 is a
            ''' comma list of columns. A line with fewer than three parts leaves Name as Nothing and
            ''' the column set empty.
            ''' </summary>
            Public Sub New(ByVal strLine As String)
                Dim arr() As String = Split(strLine, "|")
                If arr.Count > 2 Then
                    Name = arr(1)

                    Dim arrTables() As String = Split(arr(2), ",")
                    For Each strTable In arrTables
                        TableFields.Add(strTable)
                    Next
                End If
            End Sub

            Public Function RetrieveLinks(ByVal lstTable As HashSet(Of String)) As HashSet(Of String)
                Dim lstSeletedLinks As New HashSet(Of String)

                For Each strTableField In TableFields
                    ' The table is the text before the first ".", so for "A.x!A.y" the check is
                    ' against "A".
                    If lstTable.Contains(Split(strTableField, ".")(0)) Then
                        lstSeletedLinks.Add(strTableField)
                    End If
                Next

                Return lstSeletedLinks
            End Function

            Public Function Clone() As Link
                Dim newLink As New Link
                With newLink
                    .Name = Name
                    For Each strTableField In TableFields
                        .TableFields.Add(strTableField)
                    Next
                End With

                Return newLink
            End Function
        End Class

        ''' <summary>
        ''' A table to pull into a query when at least one table from list A and one from list B are
        ''' both present. It can be suppressed by an optional table that is already included.
        ''' </summary>
        <Serializable>
        Public Class LinkTable
            Public Name As String
            Public strTableToAdd As String
            Public strTableIgnoreIfIncluded As String = Nothing
            Public lstTableA As New HashSet(Of String)
            Public lstTableB As New HashSet(Of String)

            Public Sub New()

            End Sub

            ''' <summary>
            ''' Needs at least five pipe-delimited parts: name, table to add, comma list A, comma
            ''' list B, and optionally a sixth part for the ignore table. Shorter lines leave every
            ''' field at its default.
            ''' </summary>
            Public Sub New(ByVal strLine As String)
                Dim arr() As String = Split(strLine, "|")
                If arr.Count > 4 Then
                    Name = arr(1)
                    strTableToAdd = arr(2)

                    Dim arrTables() As String = Split(arr(3), ",")
                    For Each strTable In arrTables
                        lstTableA.Add(strTable)
                    Next

                    arrTables = Split(arr(4), ",")
                    For Each strTable In arrTables
                        lstTableB.Add(strTable)
                    Next

                    If arr.Count > 5 Then
                        strTableIgnoreIfIncluded = arr(5)
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Example: with A={X}, B={Y} and table to add Z, the set {X,Y} returns True, while
            ''' {X,Y,Z} or {X} returns False.
            ''' </summary>
            Public Function NeedToAdd(lstTable As HashSet(Of String)) As Boolean
                If lstTable.Contains(strTableToAdd) OrElse (Not strTableIgnoreIfIncluded Is Nothing AndAlso lstTable.Contains(strTableIgnoreIfIncluded)) Then Return False

                Dim blnContainsA As Boolean = False
                For Each strTable In lstTable
                    ' An A list of exactly "*" matches any table. Since the check sits inside the
                    ' loop, an empty lstTable still yields False.
                    If lstTableA.Count = 1 AndAlso lstTableA(0) = "*" Then
                        blnContainsA = True : Exit For
                    ElseIf lstTableA.Contains(strTable) Then
                        blnContainsA = True : Exit For
                    End If
                Next

                Dim blnContainsB As Boolean = False
                For Each strTable In lstTable
                    If lstTableB.Contains(strTable) Then
                        blnContainsB = True : Exit For
                    End If
                Next

                If blnContainsA AndAlso blnContainsB Then
                    Return True
                Else
                    Return False
                End If
            End Function

            ''' <summary>
            ''' Copies the name, the target and ignore tables, and both table lists into new sets,
            ''' so the clone's lists are independent of the original's.
            ''' </summary>
            Public Function Clone() As LinkTable
                Dim newLinkTable As New LinkTable
                With newLinkTable
                    .Name = Name
                    .strTableToAdd = strTableToAdd
                    .strTableIgnoreIfIncluded = strTableIgnoreIfIncluded

                    For Each tableA In lstTableA
                        .lstTableA.Add(tableA)
                    Next
                    For Each tableB In lstTableB
                        .lstTableB.Add(tableB)
                    Next
                End With

                Return newLinkTable
            End Function
        End Class
    End Class
End Namespace
