Imports System.IO

''' <summary>Finds the files matching FileMask under InitialDirectory.</summary>
Public Class FileSearch
    Public Property InitialDirectory As DirectoryInfo
    Public Property FileMask As String = "*.*"
    Public Property IncludeSubDirectories As Boolean = False
    Public Property StopOnFirstResult As Boolean = False
    Public ReadOnly Property Files As New List(Of FileInfo)

    ''' <summary>Drops the results of earlier searches.</summary>
    Public Sub Clear()
        Files.Clear()
    End Sub

    ''' <summary>
    ''' Adds the matching files to Files (earlier results stay until Clear). The three arguments
    ''' (every caller passes Nothing) are not used.
    ''' </summary>
    Public Sub Search(ByVal objProgress As Object, ByVal ct As Object, ByVal objState As Object)
        If InitialDirectory IsNot Nothing AndAlso InitialDirectory.Exists Then SearchDirectory(InitialDirectory)
    End Sub

    Private Function SearchDirectory(ByVal di As DirectoryInfo) As Boolean
        For Each fi As FileInfo In di.GetFiles(FileMask)
            Files.Add(fi)
            If StopOnFirstResult Then Return True
        Next
        If IncludeSubDirectories Then
            For Each diSub As DirectoryInfo In di.GetDirectories()
                Try
                    If SearchDirectory(diSub) Then Return True
                Catch ex As UnauthorizedAccessException
                End Try
            Next
        End If
        Return False
    End Function
End Class
