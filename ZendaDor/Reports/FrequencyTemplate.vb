' Defines named sets of frequency bands, each paired with an emission direction, plus a built-in
' list of band plans. Each template gets a GUID key at construction, and Clone copies Name, Key
' and a fresh list of cloned Frequency objects. ToFrequencies drops the directions and passes only
' the band ranges to a Frequencies collection. DefaultTemplates builds six templates from band
' edges in hertz, e.g. 3400000000 to 3700000000 is 3.4 to 3.7 GHz. Valid requires only that at
' least one band is present.
Namespace Reports
<Serializable()> _
Public Class FrequencyTemplate
    Public Name As String
    ''' <summary>
    ''' Each entry is a band plus its downlink or uplink direction. Because of the initializer, a
    ''' template built with the parameterless constructor starts with an empty list, not Nothing.
    ''' </summary>
    Public Data As List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)) = New List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
    Public Key As String

    Sub New()
        Name = "New Frequency Template"
        GenerateNewKey()
    End Sub
    ''' <summary>
    ''' The caller's list is stored itself, not copied, so later changes to that list show up in the
    ''' template.
    ''' </summary>
    Sub New(ByVal strName As String, ByVal objData As List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)))
        Name = strName
        Data = objData
        GenerateNewKey()
    End Sub
    Sub GenerateNewKey()
        Key = System.Guid.NewGuid.ToString
    End Sub
    ''' <summary>
    ''' Directions are discarded here. A band listed once per direction, such as 18.1–18.4 GHz in
    ''' the Ka set, therefore yields two entries with the same range.
    ''' </summary>
    Function ToFrequencies() As ZendaDor.Frequencies
        Dim lstFreq As New List(Of ZendaDor.Frequency)
        For Each obj In Data
            lstFreq.Add(obj.Item1)
        Next

        Return New Frequencies(lstFreq, True, 0)
    End Function
    Function Clone() As FrequencyTemplate
        Dim objNew As New FrequencyTemplate
        With objNew
            .Name = Me.Name
            ' If Data is Nothing, the clone keeps the empty list from the field initializer, so it
            ' comes back empty rather than Nothing.
            If Me.Data IsNot Nothing Then
                .Data = New List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
                For Each obj In Me.Data
                    ' Each Frequency is cloned, so editing a band on the copy leaves the
                    ' original's bands untouched.
                    .Data.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(obj.Item1.Clone, obj.Item2))
                Next
            End If

            ' Key is kept, so the clone and the original share an identifier; call GenerateNewKey
            ' to give the copy its own.
            .Key = Me.Key
        End With
        Return objNew
    End Function
    ''' <summary>
    ''' Convert to a string representation
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Name
    End Function
    Public Function Valid() As Boolean
        ' A Nothing or empty list makes the template invalid; the bands themselves are not
        ' checked.
        If Data Is Nothing OrElse Data.Count = 0 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' New objects are built on every call, so callers can change the returned templates without
    ''' affecting later calls. Each call also produces new keys.
    ''' </summary>
    Public Shared Function DefaultTemplates() As List(Of FrequencyTemplate)
        Dim lstFreqTemplate As New List(Of FrequencyTemplate)

        ' C-band has downlink 3.4–4.2 GHz in two adjacent pieces split at 3.7 GHz, and uplink
        ' 5.725–6.725 GHz in three pieces. Adjacent pieces share an edge: the first ends and the
        ' second starts at 3700000000.
        Dim lstCbandData As New List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
        lstCbandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(3400000000, 3700000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstCbandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(3700000000, 4200000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstCbandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(5725000000, 5850000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstCbandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(5850000000, 6425000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstCbandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(6425000000, 6725000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstFreqTemplate.Add(New FrequencyTemplate("C-Band", lstCbandData))

        ' X-band has one downlink, 7.25–7.75 GHz, and one uplink, 7.9–8.4 GHz, leaving 7.75–7.9
        ' GHz uncovered.
        Dim lstXbandData As New List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
        lstXbandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(7250000000, 7750000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstXbandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(7900000000, 8400000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstFreqTemplate.Add(New FrequencyTemplate("X-Band", lstXbandData))

        ' Ku downlink runs 10.95–11.2 GHz, then 11.45–12.75 GHz in four pieces, then 13.4–13.65
        ' GHz. Ku uplink runs continuously from 13.75 to 14.8 GHz in five pieces. The 11.2–11.45
        ' and 12.75–13.25 GHz ranges left out here, and 10.7–10.95 GHz just below, appear in the
        ' Appendix 30B template instead.
        Dim lstKuUpDownBandData As New List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(10950000000, 11200000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(11450000000, 11700000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(11700000000, 12200000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(12200000000, 12500000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(12500000000, 12750000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(13400000000, 13650000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(13750000000, 14000000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(14000000000, 14250000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(14250000000, 14500000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(14500000000, 14750000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKuUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(14750000000, 14800000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstFreqTemplate.Add(New FrequencyTemplate("Ku-Band (unplanned)", lstKuUpDownBandData))

        ' Ka downlink runs continuously from 17.3 to 21.2 GHz in ten pieces, plus 21.4–22 GHz. The
        ' 18.1–18.4 GHz range is listed twice, once per direction. Ka uplink covers 24.65–25.25
        ' GHz in two pieces, then runs continuously from 27 to 31 GHz in seven pieces.
        Dim lstKaUpDownBandData As New List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(17300000000, 17700000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(17700000000, 18100000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(18100000000, 18400000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(18100000000, 18400000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(18400000000, 18600000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(18600000000, 18800000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(18800000000, 19300000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(19300000000, 19700000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(19700000000, 20100000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(20100000000, 20200000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(20200000000, 21200000000), FilingData.BeamData.typEmissionDirection.Downlink))
        ' This is the same 21.4–22 GHz range that Resolution554Limit tests the interferer's
        ' frequencies against.
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(21400000000, 22000000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(24650000000, 24750000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(24750000000, 25250000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(27000000000, 27500000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(27500000000, 28500000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(28500000000, 29100000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(29100000000, 29500000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(29500000000, 29900000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(29900000000, 30000000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstKaUpDownBandData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(30000000000, 31000000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstFreqTemplate.Add(New FrequencyTemplate("Ka-Band (unplanned)", lstKaUpDownBandData))

        ' Appendix 30/30A has downlink 11.7–12.7 GHz in three pieces, and uplink 14.5–14.8 and
        ' 17.3–18.1 GHz. Part of 17.3–18.1 GHz is uplink here but downlink in the Ka template, so
        ' direction belongs to each template, not to the range.
        Dim lstAppendix30Data As New List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
        lstAppendix30Data.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(11700000000, 12200000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstAppendix30Data.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(12200000000, 12500000000), FilingData.BeamData.typEmissionDirection.Downlink))
        ' This piece stops at 12.7 GHz, whereas the matching Ku piece runs to 12.75 GHz.
        lstAppendix30Data.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(12500000000, 12700000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstAppendix30Data.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(14500000000, 14800000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstAppendix30Data.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(17300000000, 17800000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstAppendix30Data.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(17800000000, 18100000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstFreqTemplate.Add(New FrequencyTemplate("Appendix 30 / Appendix 30A", lstAppendix30Data))

        ' Appendix 30B has downlinks 4.5–4.8, 10.7–10.95 and 11.2–11.45 GHz, and uplinks
        ' 6.725–7.025 and 12.75–13.25 GHz. Its 6.725 GHz edge starts exactly where the C-band
        ' uplink ends, so the two templates meet without overlapping.
        Dim lstAppendix30BData As New List(Of Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection))
        lstAppendix30BData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(4500000000, 4800000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstAppendix30BData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(6725000000, 7025000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstAppendix30BData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(10700000000, 10950000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstAppendix30BData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(11200000000, 11450000000), FilingData.BeamData.typEmissionDirection.Downlink))
        lstAppendix30BData.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(12750000000, 13250000000), FilingData.BeamData.typEmissionDirection.Uplink))
        lstFreqTemplate.Add(New FrequencyTemplate("Appendix 30B", lstAppendix30BData))

        ' Templates come back in the order they were added: C, X, Ku, Ka, Appendix 30/30A, then
        ' Appendix 30B.
        Return lstFreqTemplate
    End Function
End Class
End Namespace
