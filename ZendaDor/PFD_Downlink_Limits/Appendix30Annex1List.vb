' Groups the eight Appendix 30 Annex 1 limit objects into one named list behind
' interfaceLimitList. They are kept in the order the constructor adds them. Clone builds a new
' list with the same name and description and one cloned entry per original.
Namespace PFD_Downlink_Limits
    <Serializable>
    Public Class Appendix30Annex1List
        Inherits List(Of interfaceLimit)
        Implements interfaceLimitList
        Sub New()
            Me.Name = "Appendix 30 Annex 1 Limits"
            Me.Description = "The hard limits and coordination triggers detailed in Appendix 30 Annex 1"
            Dim tmp As New List(Of interfaceLimit)

            tmp.Add(New Appendix30Annex1Case1a)
            tmp.Add(New Appendix30Annex1Case1b)
            tmp.Add(New Appendix30Annex1Case1c)
            tmp.Add(New Appendix30Annex1Case3a)
            tmp.Add(New Appendix30Annex1Case3b)
            tmp.Add(New Appendix30Annex1Case4)
            tmp.Add(New Appendix30Annex1Case6a)
            tmp.Add(New Appendix30Annex1Case6b)

            Me.AddRange(tmp.ToArray)

        End Sub

        Public Property Name As String Implements interfaceLimitList.Name
        Public Property Description As String Implements interfaceLimitList.Description

        Public Function Clone() As interfaceLimitList Implements interfaceLimitList.Clone
            Dim result As New Appendix30Annex1List
            With result
                .Name = Me.Name
                .Description = Me.Description
                ' The new list's constructor has already added eight fresh entries. Without Clear
                ' the copy would hold sixteen.
                .Clear()
                For Each L As interfaceLimit In Me
                    ' Each entry comes from its own Clone, so the copy keeps settings such as the
                    ' enabled flag rather than defaults.
                    .Add(L.Clone())
                Next
            End With
            Return result
        End Function

    End Class

End Namespace
