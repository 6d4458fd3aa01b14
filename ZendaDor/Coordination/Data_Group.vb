' Adds tree-view and text helpers to the associated earth station data class and defines the
' associated space station data class. Each object writes its Name into a TreeNode's text and
' stores itself in the node's Tag, so a node picked in the tree leads straight back to its object.
' ToStringWithChildren walks upward through Parent, so Parent must be assigned before it is
' called. The earth station part also derives a default antenna gain from a peak gain and an
' off-axis angle.
Namespace Coordination
    Partial Public Class Data
        Partial Public Class cAssociatedEarthStationData
            Implements interfaceData, ICloneable

            ''' <summary>
            ''' Refreshes an existing node in place rather than building a new one; the Tag is reset
            ''' too, so the node keeps pointing at this instance.
            ''' </summary>
            Public Sub UpdateNode(ByVal node As TreeNode)

                node.Text = ToString()
                node.Tag = Me

            End Sub
            Public Overrides Function ToString() As String
                Return Name
            End Function
            ''' <summary>
            ''' Builds a slash-separated path by asking the parent for its own path first, giving
            ''' "&lt;parent path&gt; / Name"; a Nothing Parent makes this throw.
            ''' </summary>
            Public Function ToStringWithChildren() As String Implements interfaceData.ToStringWithChildren
                Return Parent.ToStringWithChildren & " / " & ToString()
            End Function
            ''' <summary>
            ''' Chooses one of two piecewise patterns by SSD, which is derived from gmax as
            ''' 10^((gmax - 7.7) / 20); for example gmax = 47.7 gives SSD = 100 and so the
            ''' large-dish branch.
            ''' </summary>
            Private Function DefaultES(ByVal gmax As Double, ByVal offaxisangle As Double) As Double

                'Returns the default earth station antenn gain, based on PS1503-0, section 4.1.4.
                Dim g As Double
                Dim SSD As Double = 10 ^ ((gmax - 7.7) / 20)
                ' The angle bounds are tested in rising order, so each ElseIf only sees angles
                ' already past the previous bound; anything above 180 degrees throws.
                If SSD >= 100 Then
                    'large dish antenna gain pattern (SSD >= 100)
                    '4.1.4.1
                    Dim Gm As Double = 2 + 15 * Math.Log10(SSD)
                    '4.1.4.2
                    Dim theta_m As Double = 20 / SSD * ((gmax - Gm) ^ 0.5)
                    '4.1.4.3
                    Dim theta_r As Double = 15.85 * SSD ^ -0.6
                    ' With gmax = 47.7: Gm = 32, theta_m = 0.2 * sqrt(15.7) ≈ 0.79 and theta_r =
                    ' 15.85 * 100^-0.6 ≈ 1.0. If gmax is below Gm the square root is NaN, this
                    ' test is false and the main-lobe formula is skipped.
                    If offaxisangle < theta_m Then
                        g = gmax - 0.0025 * (SSD * offaxisangle) ^ 2
                    ElseIf offaxisangle < theta_r Then
                        g = Gm
                    ElseIf offaxisangle < 48 Then
                        ' At 48 degrees this gives 32 - 25 * 1.681 ≈ -10.0, so it meets the
                        ' constant -10 used from 48 up to 180.
                        g = 32 - 25 * Math.Log10(offaxisangle)
                    ElseIf offaxisangle <= 180 Then
                        g = -10
                    Else
                        Throw New Exception("Invalid offaxis angle")
                    End If
                Else
                    'small dish antenna gain pattern (SSD < 100)
                    '4.1.4.4
                    Dim Gm As Double = 2 + 15 * Math.Log10(SSD)
                    '4.1.4.5
                    Dim theta_m As Double = 20 / SSD * ((gmax - Gm) ^ 0.5)
                    ' With gmax = 37.7: SSD ≈ 31.6, Gm = 24.5, theta_m ≈ 0.632 * sqrt(13.2) ≈ 2.3,
                    ' and the next bound 100 / SSD ≈ 3.16 takes the place of theta_r.
                    If offaxisangle < theta_m Then
                        g = gmax - 0.0025 * (SSD * offaxisangle) ^ 2
                    ElseIf offaxisangle < 100 / SSD Then
                        g = Gm
                    ElseIf offaxisangle < 48 Then
                        g = 52 - 10 * Math.Log10(SSD) - 25 * Math.Log10(offaxisangle)
                    ElseIf offaxisangle <= 180 Then
                        ' Beyond 48 degrees the gain is constant but still depends on SSD; for SSD
                        ' ≈ 31.6 it is 10 - 15 = -5.
                        g = 10 - 10 * Math.Log10(SSD)
                    Else
                        Throw New Exception("Invalid offaxis angle")
                    End If
                End If
                Return g
            End Function
        End Class
        ''' <summary>
        ''' Holds one space station from the filing data plus a link to the group that owns it.
        ''' </summary>
        <Serializable()> Public Class cAssociatedSpaceStationData
            Implements interfaceData, ICloneable

            Public Name As String = "Space Station"
            Public BeamName As String = ""
            Public Type As FilingData.AssociatedSpaceStationData.typStationType = FilingData.AssociatedSpaceStationData.typStationType.None
            Public OrbitalPosition As Single? = Nothing
            Public Parent As cGroupData
            Public Tag As Object


            Public Sub New()
            End Sub
            ''' <summary>
            ''' Copies the four descriptive values from a filing record; Parent and Tag stay unset,
            ''' so Parent must be set before ToStringWithChildren is called.
            ''' </summary>
            Public Sub New(ByVal es As FilingData.AssociatedSpaceStationData)
                Me.Name = es.Name
                Me.BeamName = es.BeamName
                Me.Type = es.StationType
                Me.OrbitalPosition = es.OrbitalPosition

            End Sub
            ''' <summary>
            ''' Copy constructor behind Clone. Tag is assigned, so the copy shares the same Tag
            ''' object. Parent is not copied, so a clone starts detached from any group.
            ''' </summary>
            Public Sub New(ByVal obj As cAssociatedSpaceStationData)

                With obj
                    Me.Name = .Name
                    Me.BeamName = .BeamName
                    Me.Type = .Type
                    Me.OrbitalPosition = .OrbitalPosition
                    Me.Tag = .Tag
                End With
            End Sub

            Public Overloads Function Clone() As cAssociatedSpaceStationData
                Return New cAssociatedSpaceStationData(Me)
            End Function
            ''' <summary>
            ''' Explicit ICloneable member that forwards to the typed Clone, so both ways of cloning
            ''' give the same kind of copy.
            ''' </summary>
            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Clone()
            End Function

            ''' <summary>
            ''' Builds a new node that uses the space station icon for both the normal and the
            ''' selected image; UpdateNode can later refresh such a node.
            ''' </summary>
            Public Function ToNode() As TreeNode
                Return New TreeNode(ToString) With {.Tag = Me,
                                                    .ImageKey = "SS_ANTENNA",
                                                    .SelectedImageKey = "SS_ANTENNA"}
            End Function
            Public Sub UpdateNode(ByVal node As TreeNode)

                node.Text = ToString()
                node.Tag = Me

            End Sub
            Public Overrides Function ToString() As String
                Return Name
            End Function
            Public Function ToStringWithChildren() As String Implements interfaceData.ToStringWithChildren
                Return Parent.ToStringWithChildren & " / " & ToString()
            End Function
        End Class


    End Class
End Namespace
