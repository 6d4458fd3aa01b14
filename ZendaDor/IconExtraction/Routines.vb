Namespace IconExtraction
    ''' <summary>Icons for files and colours, as shown on buttons and tabs.</summary>
    Public Module Routines
        ''' <summary>
        ''' The icon the system shows for a file (strPath may be a file or just an extension such as
        ''' ".pdf"); the plain application icon when there is none. blnLinkOverlay and strIconPath are
        ''' not used here.
        ''' </summary>
        Public Function GetDefaultIcon(ByVal strPath As String, ByVal size As IconSize, ByVal blnLinkOverlay As Boolean, ByVal strIconPath As String) As Icon
            Dim ico As Icon = Nothing
            Try
                If IO.File.Exists(strPath) Then ico = Icon.ExtractAssociatedIcon(strPath)
            Catch ex As Exception
            End Try
            If ico Is Nothing Then ico = SystemIcons.Application
            Dim sz As Size = If(size = IconSize.SmallIcon, SystemInformation.SmallIconSize, SystemInformation.IconSize)
            Return New Icon(ico, sz)
        End Function

        ''' <summary>A square of the colour with a dark border, for colour buttons.</summary>
        Public Function CreateIconFromColour(ByVal col As Color, ByVal sz As Size) As Bitmap
            Dim bmp As New Bitmap(sz.Width, sz.Height)
            Using g As Graphics = Graphics.FromImage(bmp), br As New SolidBrush(col)
                g.FillRectangle(br, 1, 1, sz.Width - 2, sz.Height - 2)
                g.DrawRectangle(Pens.DimGray, 1, 1, sz.Width - 3, sz.Height - 3)
            End Using
            Return bmp
        End Function
    End Module
End Namespace
