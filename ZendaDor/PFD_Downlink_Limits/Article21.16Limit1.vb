' Defines a fixed Article 21.16 downlink PFD limit: the constructor sets a constant PFD and
' reference bandwidth, and CanApply admits an interferer group only when its frequencies overlap
' 1670–1700 MHz and it carries the Metereological or EarthExploration service class.
Option Strict On
Option Explicit On

Imports ZendaDor.FilingData
Imports ZendaDor.FilingData.ServiceClassData


Namespace PFD_Downlink_Limits
    <Serializable()> _
    Public Class Article21_16Limit1
        Inherits StandardFixed

        Public Sub New()
            Name = "Article 21.16 Limit (Case 1)"
            Description = "1670 - 1700 MHz. Earth exploration-satellite, or Meteorological-satellite service." 'ges.02.a
            PFD = -133 'ges.02.c
            PFD_ReferenceBandwidth = 1500 'ges.02.b
        End Sub
        ''' <summary>
        ''' Frequency is tested before service, so a group outside the band gets the frequency
        ''' message even when its services match. On success the message is cleared.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim nFreq As New Frequency(1670000000, 1700000000)
            If iGroup.Freq.IsOverlap(nFreq) Then
                If iGroup.ServiceClasses.Contains(typClass.Metereological) OrElse iGroup.ServiceClasses.Contains(typClass.EarthExploration) Then
                    strMessage = ""
                    Return True 'code.02
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If
            Return False
        End Function
        Public Overrides Function Clone() As interfaceLimit
            ' The clone takes PFD -133 and bandwidth 1500 from the constructor and copies only
            ' name, description and enabled state.
            Return New Article21_16Limit1() With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
        End Function
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function
        Public Overrides Function SortOrder() As Integer
            Return 600
        End Function
    End Class

End Namespace
