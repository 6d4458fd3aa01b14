' Holds a named data source (one or more Access database files) as a search-result tree item.
' Clone builds a deep copy: each database and the search are cloned, and the sort map is copied
' into a new dictionary. The item's ImageKey gets a criteria-specific key once a search with
' criteria is attached. Exists checks the files on disk and can report missing paths to the user.
Imports System.IO

Namespace OutputTreeObjects
<Serializable()>
Public Class DataSourceItem
    Inherits SearchResult
    Public Name As String = "New Database"
    Public blnEditable As Boolean = False
    Public SCHEMAKEY As String = Nothing
    ''' <summary>
    ''' Several databases can stand behind one data source; Exists treats the source as present if
    ''' any one of their files exists.
    ''' </summary>
    Public Data As New List(Of Database.AccessDatabase)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The passed list is stored by reference, not copied, so later changes the caller makes to
    ''' objData show up in this item.
    ''' </summary>
    Public Sub New(strName As String, objData As List(Of Database.AccessDatabase), _SCHEMAKEY As String)
        Name = strName
        Data = objData
        SCHEMAKEY = _SCHEMAKEY
    End Sub

    ''' <summary>
    ''' Wraps a single database in the item's list so the rest of the class can always work on Data
    ''' as a list.
    ''' </summary>
    Public Sub New(strName As String, objData As Database.AccessDatabase, _SCHEMAKEY As String)
        Name = strName
        Data.Clear()
        Data.Add(objData)
        SCHEMAKEY = _SCHEMAKEY
    End Sub

    ''' <summary>
    ''' Repeats the SearchResult field copying here rather than calling SearchResult.Clone, because
    ''' that overload creates a plain SearchResult. threadKey is not copied, so the clone starts
    ''' without one. The filled instance is passed to the TreeItem overload, and its result is
    ''' returned.
    ''' </summary>
    Public Overrides Function Clone() As TreeItem
        Dim objClone As New DataSourceItem

        With objClone
            .Name = Name
            .blnEditable = blnEditable
            .SCHEMAKEY = SCHEMAKEY
            For Each objData In Data
                .Data.Add(objData.Clone)
            Next

            If Not Search Is Nothing Then .Search = Search.Clone
            .startTime = startTime
            .endTime = endTime
            If Not dictSort Is Nothing Then
                objClone.dictSort = New Dictionary(Of Integer, SortOrder)
                For Each objSort In dictSort
                    objClone.dictSort.Add(objSort.Key, objSort.Value)
                Next
            End If

        End With

        Return MyBase.Clone(objClone)
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' The key gets a "CRITERIA" suffix only when a search is attached and that search has
    ''' criteria; otherwise the base key is used, so plain and filtered sources can show different
    ''' icons.
    ''' </summary>
    Public Overrides Function ImageKey() As String
        If Search Is Nothing Then Return MyBase.ImageKey()
        If Search.Criteria Is Nothing Then Return MyBase.ImageKey()
        Return GetType(DataSourceItem).FullName & "CRITERIA"
    End Function

    Public Overrides Function SelectedImageKey() As String
        Return ImageKey()
    End Function

    ''' <summary>
    ''' Returns True as soon as any database path is an existing file, and the remaining paths are
    ''' not checked. If none exists, it returns False and can first show an error whose text depends
    ''' on how many paths there are.
    ''' </summary>
    Public Function Exists(Optional parentForm As Form = Nothing,
                           Optional blnShowErrorMessage As Boolean = False) As Boolean
        For Each objData In Data
            If System.IO.File.Exists(objData.Path) Then Return True
        Next

        If blnShowErrorMessage Then
            Dim lstPaths As New List(Of String)
            For Each objData In Data
                lstPaths.Add(objData.Path)
            Next
            ' An empty Data list takes this branch; with one path the message names it, and with
            ' several the message lists them one per line.
            If lstPaths.Count = 0 Then
                Call Main.MessageBox(parentForm, "OutputTreeObjects.DataSourceItem.Exists.NoPath", "Database Does Not Exist", frmMessage.enumMessage.typError, _
                                "There is no path associated with the database.", _
                                frmMessage.enumButton.Button1, "OK", "", "", "", False)
            ElseIf lstPaths.Count = 1 Then
                Call Main.MessageBox(parentForm, "OutputTreeObjects.DataSourceItem.Exists.OnePath", "Database Does Not Exist", frmMessage.enumMessage.typError, _
                               "The database: '" & lstPaths(0) & "' does not exist.", _
                               frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Else
                Call Main.MessageBox(parentForm, "OutputTreeObjects.DataSourceItem.Exists.NonePaths", "Database Does Not Exist", frmMessage.enumMessage.typError, _
                               "None of the database paths associated with this data source exist: " & vbNewLine & vbNewLine & Join(lstPaths.ToArray, vbNewLine), _
                               frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End If

        End If

        Return False
    End Function


End Class
End Namespace
