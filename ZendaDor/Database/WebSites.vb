Imports System.Text.RegularExpressions

Namespace Database

    ''' <summary>
    ''' The ITU and UCS pages the web updates read, moved to the sites set in the options (Browse:ITUAddress and
    ''' Browse:UCSAddress, whose defaults are the real sites), so that a run can point them at a stand-in.
    ''' </summary>
    Friend Module WebSites

        Friend Function ITUUrl(strURL As String) As String
            Return Regex.Replace(strURL, "^https?://www\.itu\.int/", Options.Options.ITUAddress)
        End Function

        Friend Function UCSUrl(strURL As String) As String
            Return Regex.Replace(strURL, "^https?://www\.ucsusa\.org/", Options.Options.UCSAddress)
        End Function

    End Module

End Namespace
