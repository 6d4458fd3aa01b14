' Wraps a copy of an affected-network record and attaches a Space_Coordination_Provision to it,
' exposed through interfaceSpaceCoordinationProvision.
Imports ZendaDor.FilingData, ZendaDor.Coordination.Space_Coordination_Provision

Namespace Coordination
    ''' <summary>
    ''' Extension of AffectedNetworkData class to associate the Coordination provision to it
    ''' </summary>
    <Serializable()> Public Class ITU_Identified_AffectedNetworksList
        Inherits FilingData.AffectedNetworkData
        Implements interfaceSpaceCoordinationProvision

#Region "Properties"
        ''' <summary>
        ''' Starts as None; the constructor replaces it.
        ''' </summary>
        Private _SpaceProvision As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.None)
        Public ReadOnly Property SpaceProvision() As Space_Coordination_Provision Implements interfaceSpaceCoordinationProvision.SpaceProvision
            Get
                Return _SpaceProvision
            End Get
        End Property
#End Region

#Region "Constructors"
        Public Sub New(ByVal obj As FilingData.AffectedNetworkData)
            MyBase.New(obj)
            ' Built after the base copy constructor, so it derives from the Provision value copied
            ' from obj.
            _SpaceProvision = New Space_Coordination_Provision(MyBase.Provision)
        End Sub
#End Region


    End Class
End Namespace
