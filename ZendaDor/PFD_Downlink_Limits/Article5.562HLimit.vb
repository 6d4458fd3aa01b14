' Defines a fixed PFD limit for geostationary inter-satellite links, with a constant limit and
' reference bandwidth set in the constructor. CanApply walks from the interferer group up to its
' notice and requires a geostationary notice type. It then checks band overlap and the
' InterSatellite service class, setting a message for the first check that fails.
Option Strict On
Option Explicit On

Imports ZendaDor.FilingData
Imports ZendaDor.FilingData.ServiceClassData


Namespace PFD_Downlink_Limits
    <Serializable()> _
    Public Class Article5_562HLimit
        Inherits StandardFixed

        Public Sub New()
            Name = "Article 5, Footnote 5.562H"
            Description = "This limit applies to the bands 174.8-182 GHz and 185-190 GHz in the inter-satellite service for satellites in the geostationary-satellite orbit. Note that the limit applies at all altitudes from 0km to 100km above the Earth's surface, but this limit only checks on the Earth's surface." 'ges.02.a
            PFD_ReferenceBandwidth = 1000 'ges.02.b
            PFD = -144 'ges.02.c
        End Sub
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' The group, its parent and its grandparent notice must all exist before NoticeType is
            ' read. A missing link yields "Interferer data required" rather than an exception.
            If Not iGroup Is Nothing AndAlso Not iGroup.Parent Is Nothing AndAlso Not iGroup.Parent.Parent Is Nothing Then
                If iGroup.Parent.Parent.NoticeType = NoticeData.typNoticeType.Geo Then
                    ' Frequencies are in Hz, so 174800000000 is 174.8 GHz. These literals exceed
                    ' the Integer range and are typed Long.
                    Dim nFreq As New Frequencies(New List(Of Frequency) From {New Frequency(174800000000, 182000000000), New Frequency(185000000000, 190000000000), New Frequency(59000000000, 59300000000)}, False) 'code.01 - allow ISL Earth-to-Space at 59GHz
                    If iGroup.Freq.IsOverlap(nFreq) Then
                        If iGroup.ServiceClasses.Contains(typClass.InterSatellite) Then
                            strMessage = ""
                            Return True 'code.02
                        Else
                            strMessage = "Does not apply to interferer services"
                        End If
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Only applies to geostationary interferer notices"
                End If
            Else
                strMessage = "Interferer data required"
            End If
            Return False
        End Function
        Public Overrides Function Clone() As interfaceLimit
            ' The clone takes PFD -144 and bandwidth 1000 from the constructor.
            Return New Article5_562HLimit() With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 507
        End Function
    End Class

End Namespace
