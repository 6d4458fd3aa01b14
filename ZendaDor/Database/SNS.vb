' Reads a version label from an Access database and repoints the linked tables inside part 1 of a
' multi-file SRS database so they refer to its sibling part files in the same folder. RunSRSMacro
' picks a routine from the part marker in the file name. Each routine derives the sibling paths
' from part 1's name, opens part 1 through ADODB and walks its tables with an ADOX catalog. For
' each table it knows, it compares the table's Jet link data source with the expected sibling path
' and writes the new path only when they differ. Missing sibling files, and one specific COM error
' reported as a read-only part 1, are shown to the user as messages instead of being thrown; other
' COM errors propagate.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.text
Imports System.IO

Namespace Database

    ''' <summary>
    ''' Has only shared members and no fields, so callers use it without creating an instance.
    ''' </summary>
    <Serializable()> Public Class SNS

        ''' <summary>
        ''' Builds a label from the first row of the srs_ooak table: "SNS" plus version_no, then "_"
        ''' plus version_no_sub when that column is present. For example, version_no 10 and
        ''' version_no_sub 0 give "SNS10_0", the same form that SRSIn4Parts compares its schema
        ''' against. Returns an empty string when the file is missing, the table is absent or has no
        ''' rows, version_no is missing, or an OleDbException is raised.
        ''' </summary>
        Public Shared Function Version(objPath As FileInfo) As String
            If objPath.Exists Then
                ' Only OleDbException is swallowed here, which turns an unreadable file into the
                ' empty result at the end. Any other exception type propagates to the caller.
                Try
                    Dim objAccess = New AccessDatabase(objPath.FullName)
                    If objAccess.DoesTableExist("srs_ooak") Then
                        Dim objLookup = New AccessDatabase.LookupTable("srs_ooak", objAccess)
                        Dim MyDictionaryList As List(Of Dictionary(Of String, Object)) = objLookup.Lookup()
                        If MyDictionaryList.Count > 0 Then
                            ' Only the first row is used; any further rows in srs_ooak are
                            ' ignored.
                            Dim MyDictionary As Dictionary(Of String, Object) = MyDictionaryList(0)
                            If MyDictionary.ContainsKey("version_no") Then
                                ' version_no_sub is optional. Without it the label stops at
                                ' version_no, so version_no 9 alone gives "SNS9".
                                If MyDictionary.ContainsKey("version_no_sub") Then
                                    Return "SNS" & MyDictionary("version_no").ToString & "_" & MyDictionary("version_no_sub").ToString
                                Else
                                    Return "SNS" & MyDictionary("version_no").ToString
                                End If
                            End If
                        End If
                    End If
                Catch ex As OleDb.OleDbException
                End Try
            End If
            ' Reached in every case that did not return a label above.
            Return ""
        End Function

        ''' <summary>
        ''' Chooses the relinking routine from the part marker in the file name, testing part1of2,
        ''' then part1of3, then part1of4, so the first marker found wins. String.Contains is
        ''' case-sensitive, and a name with none of the markers does nothing. strSchema is passed
        ''' only to the four-part routine. The result is always True, whether or not relinking
        ''' happened or a message was shown.
        ''' </summary>
        Public Shared Function RunSRSMacro(ByVal objPath As System.IO.FileInfo, strSchema As String) As Boolean
            If objPath.Name.Contains("part1of2") Then
                SRSIn2Parts(objPath)
            ElseIf objPath.Name.Contains("part1of3") Then
                SRSIn3Parts(objPath)
            ElseIf objPath.Name.Contains("part1of4") Then
                SRSIn4Parts(objPath, strSchema)
            Else
            End If
            Return True
        End Function

        ''' <summary>
        ''' Relinks the tables of a two-part database so they point at part 2. Only freq, history,
        ''' provn, all_aff_ntw and grp_aff_rec are touched; every other table keeps its current
        ''' link. Part 1 is the file that gets changed, since the link paths are stored in it.
        ''' </summary>
        Private Shared Sub SRSIn2Parts(ByVal objPath As System.IO.FileInfo)
            Dim cat As New ADOX.Catalog
            Dim conn As New ADODB.Connection

            ' The part 2 path is built by swapping the part marker in part 1's file name, so
            ' both files must share the same folder and base name. For example,
            ' SRS123_part1of2.mdb gives SRS123_part2of2.mdb.
            Dim strPart2 As String = System.IO.Path.Combine(objPath.DirectoryName, objPath.Name.Replace("part1of2", "part2of2"))
            Dim objPath2 As New System.IO.FileInfo(strPart2)
            ' When part 2 is missing, nothing is opened and the user gets an error message
            ' instead, so part 1 keeps whatever links it already had.
            If objPath2.Exists Then
                Try
                    ' The connection opens part 1 itself, not part 2, because the link settings
                    ' live in the file that holds the linked tables.
                    conn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objPath.FullName & ";")
                    ' Binding the catalog to the open connection exposes part 1's tables along
                    ' with their provider-specific properties.
                    cat.ActiveConnection = conn
                    ' Every table in part 1 is visited once; names not listed below fall through
                    ' to Case Else and are left alone.
                    For Each tbl As ADOX.Table In cat.Tables
                        Select Case tbl.Name
                            Case "freq"
                                ' The path is written only when it differs, so a part 1 whose
                                ' links already match is not modified. The comparison is an exact
                                ' string match, so a path that differs only in letter case is
                                ' still rewritten.
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = strPart2 Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = strPart2
                                End If
                            Case "history"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = strPart2 Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = strPart2
                                End If
                            Case "provn"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = strPart2 Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = strPart2
                                End If
                            Case "all_aff_ntw"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = strPart2 Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = strPart2
                                End If
                            Case "grp_aff_rec"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = strPart2 Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = strPart2
                                End If
                            Case Else
                        End Select
                    Next
                    ' Closing here on success means the Finally check finds the connection already
                    ' closed.
                    conn.Close()
                Catch ex As System.Runtime.InteropServices.COMException
                    ' This one COM error code is reported as a read-only part 1 and then
                    ' swallowed, so the caller carries on. Any other COMException is rethrown
                    ' unchanged.
                    If ex.ErrorCode = -2147467259 Then
                        Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMaco.ReadOnly", "SRS Part 1 is read-only", frmMessage.enumMessage.typExclamation,
                                             "Unable to update SRSxxx_part1of2.mdb file as it is set to read-only. Please remove the read-only flag the first time you move this database to a new folder location." & vbCrLf & vbCrLf & "Please note that some searches will not be able to be performed on this database until it is updated correctly.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        ' Finally still runs and closes the connection before the exception leaves
                        ' the method.
                        Throw
                    End If
                Finally
                    ' Runs on every path, including after a rethrow, so the connection is closed
                    ' even when the loop fails partway through.
                    If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then conn.Close()
                    cat = Nothing
                    conn = Nothing
                End Try
            Else
                ' Only a message is shown here; RunSRSMacro still returns True afterwards.
                Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMacro.Part2DoesNotExist", "SRS Part2 File Not Found", frmMessage.enumMessage.typError,
                                             "Part 2 of the SRS database was not found. Please ensure that SRSxxxx_part2of2.mdb is in the same folder location as SRSxxxx_part1of2.mdb.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End Sub

        ''' <summary>
        ''' Relinks a three-part database in two independent passes over part 1. freq, history,
        ''' all_aff_ntw, grp_aff_rec and emiss go to part 2, while gpub, assgn and provn go to part
        ''' 3. Each pass has its own existence check, connection and error handling, so a missing
        ''' part 2 only shows a message and the part 3 pass still runs. A rethrown COMException from
        ''' the first pass ends the method before the second pass starts.
        ''' </summary>
        Private Shared Sub SRSIn3Parts(ByVal objpath As System.IO.FileInfo)
            ' Both sibling paths come from the same part-marker swap in part 1's file name.
            ' SRS123_part1of3.mdb gives SRS123_part2of3.mdb and SRS123_part3of3.mdb.
            Dim part2Path As String = System.IO.Path.Combine(objpath.DirectoryName, objpath.Name.Replace("part1of3", "part2of3"))
            ' part3Path is computed up front even though it is used only after the part 2 pass.
            Dim part3Path As String = System.IO.Path.Combine(objpath.DirectoryName, objpath.Name.Replace("part1of3", "part3of3"))

            Dim objpath2 = New System.IO.FileInfo(part2Path)
            If objpath2.Exists Then
                Dim cat As New ADOX.Catalog
                Dim conn As New ADODB.Connection
                Try
                    ' Unlike the two-part case, provn is not in this pass's list; it is linked to
                    ' part 3 in the second pass.
                    conn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objpath.FullName & ";")
                    cat.ActiveConnection = conn
                    For Each tbl As ADOX.Table In cat.Tables
                        Select Case tbl.Name
                            Case "freq"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case "history"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case "all_aff_ntw"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case "grp_aff_rec"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case "emiss"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case Else
                        End Select
                    Next
                    conn.Close()
                Catch ex As System.Runtime.InteropServices.COMException
                    If ex.ErrorCode = -2147467259 Then
                        Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMaco.ReadOnly", "SRS Part 1 is read-only", frmMessage.enumMessage.typExclamation,
                                             "Unable to update SRSxxx_part1of3.mdb file as it is set to read-only. Please remove the read-only flag the first time you move this database to a new folder location." & vbCrLf & vbCrLf & "Please note that some searches will not be able to be performed on this database until it is updated correctly.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        Throw
                    End If
                Finally
                    If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then conn.Close()
                    cat = Nothing
                    conn = Nothing
                End Try

            Else
                Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMacro.Part2DoesNotExist", "SRS Part2 File Not Found", frmMessage.enumMessage.typError,
                                             "Part 2 of the SRS database was not found. Please ensure that SRSxxxx_part2of3.mdb is in the same folder location as SRSxxxx_part1of3.mdb.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If

            ' The second pass reopens part 1 with a fresh catalog and connection, since the first
            ' pair was released in its Finally block.
            Dim objpath3 = New System.IO.FileInfo(part3Path)
            If objpath3.Exists Then
                Dim cat As New ADOX.Catalog
                Dim conn As New ADODB.Connection
                Try
                    ' Part 1 is opened again; part 3 only supplies the value written into each
                    ' link property.
                    conn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objpath.FullName & ";")
                    cat.ActiveConnection = conn
                    For Each tbl As ADOX.Table In cat.Tables
                        Select Case tbl.Name
                            Case "gpub"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part3Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part3Path
                                End If
                            Case "assgn"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part3Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part3Path
                                End If
                            Case "provn"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part3Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part3Path
                                End If
                            Case Else
                        End Select
                    Next
                    conn.Close()
                Catch ex As System.Runtime.InteropServices.COMException
                    ' A read-only part 1 can trigger this message once per pass, so the user may
                    ' see it more than once for the same file.
                    If ex.ErrorCode = -2147467259 Then
                        Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMaco.ReadOnly", "SRS Part 1 is read-only", frmMessage.enumMessage.typExclamation,
                                             "Unable to update SRSxxx_part1of3.mdb file as it is set to read-only. Please remove the read-only flag the first time you move this database to a new folder location." & vbCrLf & vbCrLf & "Please note that some searches will not be able to be performed on this database until it is updated correctly.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        Throw
                    End If
                Finally
                    If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then conn.Close()
                    cat = Nothing
                    conn = Nothing
                End Try
            Else
                Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMacro.Part3DoesNotExist", "SRS Part3 File Not Found", frmMessage.enumMessage.typError,
                                             "Part 3 of the SRS database was not found. Please ensure that SRSxxxx_part3of3.mdb is in the same folder location as SRSxxxx_part1of3.mdb.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End Sub

        ''' <summary>
        ''' Relinks a four-part database in three independent passes over part 1, one per sibling
        ''' file. The part 2 tables match the three-part routine, part 3 takes gpub, assgn, grp and,
        ''' conditionally, orbit_lnk, and part 4 takes only provn. strSchema decides whether
        ''' orbit_lnk is touched. As in the three-part routine, a missing sibling only shows a
        ''' message and the later passes still run.
        ''' </summary>
        Private Shared Sub SRSIn4Parts(ByVal objPath As System.IO.FileInfo, strSchema As String)
            ' Same marker swap as the other routines: SRS123_part1of4.mdb gives
            ' SRS123_part2of4.mdb, SRS123_part3of4.mdb and SRS123_part4of4.mdb in the same folder.
            Dim part2Path As String = System.IO.Path.Combine(objPath.DirectoryName, objPath.Name.Replace("part1of4", "part2of4"))
            Dim part3Path As String = System.IO.Path.Combine(objPath.DirectoryName, objPath.Name.Replace("part1of4", "part3of4"))
            Dim part4Path As String = System.IO.Path.Combine(objPath.DirectoryName, objPath.Name.Replace("part1of4", "part4of4"))

            Dim objPath2 As New System.IO.FileInfo(part2Path)
            If objPath2.Exists Then
                Dim cat As New ADOX.Catalog
                Dim conn As New ADODB.Connection
                Try
                    conn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objPath.FullName & ";")
                    cat.ActiveConnection = conn
                    For Each tbl As ADOX.Table In cat.Tables
                        Select Case tbl.Name
                            Case "freq"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case "history"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case "all_aff_ntw"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case "grp_aff_rec"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case "emiss"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part2Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part2Path
                                End If
                            Case Else
                        End Select
                    Next
                    conn.Close()
                Catch ex As System.Runtime.InteropServices.COMException
                    If ex.ErrorCode = -2147467259 Then
                        Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMaco.ReadOnly", "SRS Part 1 is read-only", frmMessage.enumMessage.typExclamation,
                                             "Unable to update SRSxxx_part1of4.mdb file as it is set to read-only. Please remove the read-only flag the first time you move this database to a new folder location." & vbCrLf & vbCrLf & "Please note that some searches will not be able to be performed on this database until it is updated correctly.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        Throw
                    End If
                Finally
                    If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then conn.Close()
                    cat = Nothing
                    conn = Nothing
                End Try
            Else
                Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMacro.Part2DoesNotExist", "SRS Part2 File Not Found", frmMessage.enumMessage.typError,
                                             "Part 2 of the SRS database was not found. Please ensure that SRSxxxx_part2of4.mdb is in the same folder location as SRSxxxx_part1of4.mdb.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If

            Dim objPath3 As New System.IO.FileInfo(part3Path)
            ' Second pass, for part 3. It runs whether or not the part 2 pass found its file.
            If objPath3.Exists Then
                Dim cat As New ADOX.Catalog
                Dim conn As New ADODB.Connection
                Try
                    conn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objPath.FullName & ";")
                    cat.ActiveConnection = conn
                    For Each tbl As ADOX.Table In cat.Tables
                        Select Case tbl.Name
                            Case "gpub"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part3Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part3Path
                                End If
                            Case "assgn"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part3Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part3Path
                                End If
                            Case "grp"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part3Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part3Path
                                End If
                            Case "orbit_lnk"
                                ' orbit_lnk is relinked only when the schema label is exactly
                                ' "SNS10_0", the form Version returns for version_no 10 with
                                ' version_no_sub 0. For any other label, including "SNS10", the
                                ' table keeps its current link.
                                If strSchema = "SNS10_0" Then
                                    If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part3Path Then
                                    Else
                                        tbl.Properties("Jet OLEDB:Link Datasource").Value = part3Path
                                    End If
                                End If
                            Case Else
                        End Select
                    Next
                    conn.Close()
                Catch ex As System.Runtime.InteropServices.COMException
                    If ex.ErrorCode = -2147467259 Then
                        Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMaco.ReadOnly", "SRS Part 1 is read-only", frmMessage.enumMessage.typExclamation,
                                             "Unable to update SRSxxx_part1of4.mdb file as it is set to read-only. Please remove the read-only flag the first time you move this database to a new folder location." & vbCrLf & vbCrLf & "Please note that some searches will not be able to be performed on this database until it is updated correctly.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        Throw
                    End If
                Finally
                    If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then conn.Close()
                    cat = Nothing
                    conn = Nothing
                End Try
            Else
                Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMacro.Part3DoesNotExist", "SRS Part3 File Not Found", frmMessage.enumMessage.typError,
                                             "Part 3 of the SRS database was not found. Please ensure that SRSxxxx_part3of4.mdb is in the same folder location as SRSxxxx_part1of4.mdb.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If

            ' Third pass. Only provn points at part 4 in this layout, so the loop has a single
            ' matching case.
            Dim objPath4 As New System.IO.FileInfo(part4Path)
            If objPath4.Exists Then
                Dim cat As New ADOX.Catalog
                Dim conn As New ADODB.Connection
                Try
                    conn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & objPath.FullName & ";")
                    cat.ActiveConnection = conn
                    For Each tbl As ADOX.Table In cat.Tables
                        Select Case tbl.Name
                            Case "provn"
                                If tbl.Properties("Jet OLEDB:Link Datasource").Value.ToString = part4Path Then
                                Else
                                    tbl.Properties("Jet OLEDB:Link Datasource").Value = part4Path
                                End If
                            Case Else
                        End Select
                    Next
                    conn.Close()
                Catch ex As System.Runtime.InteropServices.COMException
                    If ex.ErrorCode = -2147467259 Then
                        Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMaco.ReadOnly", "SRS Part 1 is read-only", frmMessage.enumMessage.typExclamation,
                                             "Unable to update SRSxxx_part1of4.mdb file as it is set to read-only. Please remove the read-only flag the first time you move this database to a new folder location." & vbCrLf & vbCrLf & "Please note that some searches will not be able to be performed on this database until it is updated correctly.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        Throw
                    End If
                Finally
                    If conn.State <> ADODB.ObjectStateEnum.adStateClosed Then conn.Close()
                    cat = Nothing
                    conn = Nothing
                End Try
            Else
                Call Main.MessageBox(Nothing, "Database.SNS.RunSRSMacro.Part3DoesNotExist", "SRS Part4 File Not Found", frmMessage.enumMessage.typError,
                                             "Part 4 of the SRS database was not found. Please ensure that SRSxxxx_part4of4.mdb is in the same folder location as SRSxxxx_part1of4.mdb.",
                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If
        End Sub

    End Class

End Namespace
