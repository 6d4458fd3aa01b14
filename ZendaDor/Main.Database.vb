Imports System.IO

Partial Public Module Main

    ''' <summary>
    ''' Checks that strPath is a database the program can browse and returns its schema key in strSchemaKey
    ''' (a key of SCHEMAS). An SRS database (also IFIC, SPS and AP30B files, which share its layout) is known by
    ''' SNS.Version from srs_ooak; its split parts are relinked by RunSRSMacro. Any other database takes the
    ''' first schema whose tables it all holds. blnSilent leaves out the message on failure.
    ''' </summary>
    Public Function ValidateSRSDatabase(ByVal owner As Form, ByVal strPath As String, ByRef strSchemaKey As String, ByVal blnSilent As Boolean) As Boolean
        strSchemaKey = ""
        Dim objFile As New FileInfo(strPath)
        Dim strError As String = ""
        If Not objFile.Exists Then
            strError = "The database '" & strPath & "' was not found."
        ElseIf Not New Database.AccessDatabase(objFile.FullName).Test(strError) Then
            strError = "The database '" & strPath & "' could not be opened."
        Else
            Dim strVersion As String = Database.SNS.Version(objFile)
            If strVersion <> "" Then
                If SCHEMAS.ContainsKey(strVersion) Then
                    Database.SNS.RunSRSMacro(objFile, strVersion)
                    strSchemaKey = strVersion
                Else
                    strError = "The database version (" & strVersion & ") is not supported."
                End If
            Else
                Try
                    Dim hshTables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For Each tbl In New Database.AccessDatabase(objFile.FullName).RetrieveTableFieldsFromDB
                        hshTables.Add(tbl.Name)
                    Next
                    For Each kv In SCHEMAS
                        If Not kv.Key.StartsWith("SNS") AndAlso kv.Value.Tables.Count > 0 AndAlso kv.Value.Tables.All(Function(t) hshTables.Contains(t)) Then
                            strSchemaKey = kv.Key
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
                If strSchemaKey = "" Then strError = "The database '" & objFile.Name & "' is not of a known type."
            End If
        End If

        If strSchemaKey = "" AndAlso Not blnSilent Then
            MessageBox(owner, "Main.ValidateSRSDatabase", "Invalid Database", frmMessage.enumMessage.typExclamation, strError, frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End If
        Return strSchemaKey <> ""
    End Function

    ''' <summary>
    ''' Reads a schema shipped as text (Data\&lt;key&gt;.schema.txt): "FIELDS|file" takes the tables and fields from
    ''' that database (relative to the text file), as Debug &gt; Database Schema's Import Database does, and
    ''' LINK / LINKING_TABLE lines are those of its Import Linking. Lines starting with ";" are comments.
    ''' </summary>
    Public Function LoadSchemaText(ByVal objFile As FileInfo) As SQL.Schema
        Dim objSchema As New SQL.Schema
        objSchema.Key = objFile.Name.Substring(0, objFile.Name.Length - ".schema.txt".Length)
        objSchema.Name = If(SQL.Schema.SchemaKeyToString(objSchema.Key) <> "", SQL.Schema.SchemaKeyToString(objSchema.Key), objSchema.Key)
        For Each line As String In File.ReadAllLines(objFile.FullName)
            If line.Trim = "" OrElse line.StartsWith(";") Then Continue For
            Dim arrLine As String() = Split(line, "|")
            Select Case arrLine(0)
                Case "FIELDS"
                    Dim strDB As String = Path.Combine(objFile.DirectoryName, arrLine(1).Replace("\", Path.DirectorySeparatorChar))
                    For Each table In New Database.AccessDatabase(strDB).RetrieveTableFieldsFromDB
                        For Each fld In table.Fields
                            objSchema.TableFields.Add(New SQL.Schema.TableField(table.Name, fld.Name, fld.DataType, fld.Nullable, fld.fieldSize))
                        Next
                    Next
                Case "LINK"
                    objSchema.Links.Add(New SQL.Schema.Link(line))
                Case "LINKING_TABLE"
                    objSchema.LinkingTables.Add(New SQL.Schema.LinkTable(line))
            End Select
        Next
        Return objSchema
    End Function

End Module
