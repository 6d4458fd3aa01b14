Imports System.IO

Namespace FileOperations
    ''' <summary>
    ''' Output and temporary file names, backup copies of the program's files, and the small file
    ''' type images shown on export buttons.
    ''' </summary>
    Public Module FileOperations

        Private Const BACKUP_EXTENSION As String = ".bak"
        Private dictImages As New Dictionary(Of String, Image)

        ''' <summary>
        ''' A file in Options.OutputFiles (or in the folder objFolder names), named strName.strExt,
        ''' with the date and time added when blnTimeStamp is set so that earlier output is kept.
        ''' </summary>
        Public Function ConstructOutputFileName(ByVal strName As String, ByVal strExt As String, ByVal blnTimeStamp As Boolean, ByVal objFolder As Object) As FileInfo
            Dim strFolder As String = If(TypeOf objFolder Is String, CStr(objFolder), Options.OutputFiles)
            Directory.CreateDirectory(strFolder)
            For Each c As Char In Path.GetInvalidFileNameChars
                strName = strName.Replace(c, "_"c)
            Next
            If blnTimeStamp Then strName &= " " & Now.ToString("yyyy-MM-dd HH-mm-ss")
            Return New FileInfo(Path.Combine(strFolder, strName & "." & strExt.TrimStart("."c)))
        End Function

        Public Function ConstructTempFileName(ByVal strPrefix As String, ByVal strExt As String) As FileInfo
            Return New FileInfo(Path.Combine(Path.GetTempPath, strPrefix & "_" & Guid.NewGuid.ToString("N") & "." & strExt.TrimStart("."c)))
        End Function

        Private Function BackupOf(ByVal f As FileInfo) As FileInfo
            Return New FileInfo(f.FullName & BACKUP_EXTENSION)
        End Function

        Public Sub CreateBackup(ByVal f As FileInfo)
            f.Refresh()
            If f.Exists Then f.CopyTo(BackupOf(f).FullName, True)
        End Sub

        ''' <summary>Puts the backup copy back in place of the file; False when there is none.</summary>
        Public Function RestoreBackup(ByVal f As FileInfo) As Boolean
            Dim bak As FileInfo = BackupOf(f)
            If Not bak.Exists Then Return False
            bak.CopyTo(f.FullName, True)
            f.Refresh()
            Return True
        End Function

        Public Sub RemoveBackup(ByVal f As FileInfo)
            Dim bak As FileInfo = BackupOf(f)
            If bak.Exists Then bak.Delete()
        End Sub

        Public ReadOnly Property ImageTXT As Image
            Get
                Return FileImage("TXT", Color.DimGray)
            End Get
        End Property
        Public ReadOnly Property ImageCSV As Image
            Get
                Return FileImage("CSV", Color.ForestGreen)
            End Get
        End Property
        Public ReadOnly Property ImageHTML As Image
            Get
                Return FileImage("HTM", Color.RoyalBlue)
            End Get
        End Property
        Public ReadOnly Property ImagePDF As Image
            Get
                Return FileImage("PDF", Color.Firebrick)
            End Get
        End Property

        ''' <summary>A 16x16 page with the file type written on it, made once per type.</summary>
        Private Function FileImage(ByVal strType As String, ByVal col As Color) As Image
            SyncLock dictImages
                If Not dictImages.ContainsKey(strType) Then
                    Dim bmp As New Bitmap(16, 16)
                    Using g As Graphics = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 5.0!, FontStyle.Bold, GraphicsUnit.Pixel), br As New SolidBrush(col)
                        g.FillRectangle(Brushes.White, 2, 0, 12, 15)
                        g.DrawRectangle(Pens.Gray, 2, 0, 11, 15)
                        g.FillRectangle(br, 0, 8, 16, 7)
                        g.DrawString(strType, f, Brushes.White, 0, 8)
                    End Using
                    dictImages.Add(strType, bmp)
                End If
                Return dictImages(strType)
            End SyncLock
        End Function
    End Module
End Namespace
