' Contract for a coordination-requirements view that keeps an administration, a network
' organisation and a tabState, and reaches its host only through events. These events browse to
' home or interferer data, request home, all-home or index data, show forms, announce state
' changes, and raise errors, warnings and messages.
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data
Imports ZendaDor.IFIC_Processing
Imports SourceGrid.Cells.Editors

Namespace IFIC_Processing

    Public Interface CoordinationRequirements

        Property Admin As String
        Property NetworkOrganisation As String

        Property State As tabState

        Event BrowseToHomeData As EventHandler(Of HomeDataEventArgs)
        Event BrowseToInterfererData As EventHandler(Of InterfererDataEventArgs)

        Event RequestAllHomeData As EventHandler(Of RequestAllHomeDataEventArgs)
        Event RequestHomeData As EventHandler(Of RequestHomeDataEventArgs)

        Event RequestIndexData As EventHandler(Of RequestIndexDataEventArgs)

        Event ShowForm As EventHandler(Of ShowFormEventArgs)

        Event StateChanged As EventHandler(Of StateChangedEventArgs)

        Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
        Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
        Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)

    End Interface

    ''' <summary>
    ''' Members run A to E in order; apart from E_NoData, each name pairs an SC variant with ITU or
    ''' notITU.
    ''' </summary>
    Public Enum tabState As Byte
        A_SC_notITU
        B_SC_ITU
        C_SCoptional_notITU
        D_notSC_ITU
        E_NoData
    End Enum

End Namespace
