' Wraps a single coordination provision code in an object that converts between the code's text
' spellings and an enumerated member, and groups members into fixed lists. Text enters through the
' string constructor, which calls FromString to pick a member and keeps the raw text only when
' nothing matched; ToString turns the member back into one fixed spelling. Equals, GetHashCode and
' CompareTo let instances be found in lists and sorted, and List.Contains on the shared lists goes
' through Equals. The shared functions build new lists on every call, and RequireSpaceCom tests
' the held member against a fixed set of its own.
Namespace Coordination

    ''' <summary>
    ''' Holds one provision as the public Data field, plus strOther for text that matched no known
    ''' spelling. Both fields are public and writable, so an instance can change after it has been
    ''' put in a list. Being serializable, a stored instance keeps its member by its underlying byte
    ''' value, which is why member order in the enum matters.
    ''' </summary>
    <Serializable()> _
    Public Class Space_Coordination_Provision
        Implements IComparable(Of Space_Coordination_Provision)

        '''' ITU space services coordination provision.
        Public Enum enumSpace_Coordination_Provision As Byte
            ''' <summary>
            ''' Members take values by position from None at 0, so No9_3 is 1, No9_41 is 14 and
            ''' No9_52_1 is 82, and the later block runs from AFF_SN at 83 to Subsequent_finding at
            ''' 112, inside the 0 to 255 range of a Byte. CompareTo sorts by these numbers and
            ''' serialized instances hold them, so inserting or reordering a member above an
            ''' existing one changes both the sort order and what stored data reads back as.
            ''' </summary>
            None
            No9_3
            No9_5B
            No9_7
            No9_7A
            No9_7B
            No9_11
            No9_12
            No9_12A
            No9_13
            No9_14
            No9_21A
            No9_21B
            No9_21C
            No9_41
            AP307_1
            AP30A7_1
            AP304_1_1A
            AP304_1_1B
            AP304_1_1C
            AP304_1_1D
            AP304_1_1E
            AP304_2_3A
            AP304_2_3B
            AP304_2_3C
            AP304_2_3D
            AP304_2_3E6
            AP304_2_3E7
            AP304_2_3F
            AP30A4_1_1A4
            AP30A4_1_1A7
            AP30A4_1_1B4
            AP30A4_1_1B7
            AP30A4_1_1C
            AP30A4_1_1D
            AP30A4_2_2A
            AP30A4_2_2B
            AP30A4_2_2C
            AP30B_6_5A1_1
            AP30B_6_5A1_2
            AP30B_6_5A2_1
            AP30B_6_5A2_2
            AP30B_6_5A3_1
            AP30B_6_5A3_2
            AP30B_6_5B1_1
            AP30B_6_5B1_2
            AP30B_6_5B2_1
            AP30B_6_5B2_2
            AP30B_6_5B3_1
            AP30B_6_5B3_2
            AP30B_6_5C1_1
            AP30B_6_5C1_2
            AP30B_6_5C2_1
            AP30B_6_5C2_2
            AP30B_6_5C3_1
            AP30B_6_5C3_2
            AP30B_6_6
            AP30B_6_21A1_1
            AP30B_6_21A1_2
            AP30B_6_21A2_1
            AP30B_6_21A2_2
            AP30B_6_21A3_1
            AP30B_6_21A3_2
            AP30B_6_21B1_1
            AP30B_6_21B1_2
            AP30B_6_21B2_1
            AP30B_6_21B2_2
            AP30B_6_21B3_1
            AP30B_6_21B3_2
            AP30B_6_21C1_1
            AP30B_6_21C1_2
            AP30B_6_21C2_1
            AP30B_6_21C2_2
            AP30B_6_21C3_1
            AP30B_6_21C3_2
            ''' <summary>
            ''' AP30B_6_22_1 and AP30B_6_22_2 have no spelling in FromString and no case in
            ''' ToString, so only the enum constructor or a direct write to Data sets them, and they
            ''' print as "Not identified: AP30B_6_22_1" and "Not identified: AP30B_6_22_2".
            ''' </summary>
            AP30B_6_22_1
            AP30B_6_22_2
            RES33_2_1
            RES33_3
            No23_13B
            No11_28_1
            Other
            No9_52_1
            ' Provisions the IFIC tabs and analyses name, after No9_52_1 so the values above stay; then names of the ones above.
            AFF_SN
            AP30A_Annex4
            AP30_4_1_1AB14G
            AP30_4_1_1AB17G
            AP30_4_2_3Cmspace
            AP30_A4
            AP30_A_14GHz_only
            AP30_A_17GHz_only
            AP30_A_4_1_1AB14
            AP30_A_4_1_1AB17
            AP30_A_4_2_2Cmspace
            Administration
            Item33_411C
            Item34_411D
            Item35_422A
            Item36_422B
            No4_5_4
            No9_11A
            No9_7Causing
            NotApplicable
            RRBFM84
            Resolution_554
            SCP_30B12c_Appendix30_Annex1_4_a
            SCP_A_30A3anx1_2_e
            SCP_A_30B11g_Appendix30_Annex1_4_a
            SCP_A_30B11i_e_Appendix30_Annex1_4_a
            SCP_Draft_30B13c_Appendix30_Annex1_4_a
            SCP_RR_12_Appendix30_Annex1_4_a
            SCP_RR_13_Appendix30_Annex1_4_a
            Subsequent_finding
        End Enum

        ''' <summary>
        ''' Both constructors assign this, so the None default is replaced as soon as an instance is
        ''' built.
        ''' </summary>
        Public Data As enumSpace_Coordination_Provision = enumSpace_Coordination_Provision.None
        ''' <summary>
        ''' Holds the unmatched input text when Data is Other, and is what ToString returns in that
        ''' case. It starts as the word "Other", so an instance built from the enum member Other
        ''' prints "Other" and equals any other instance built that way.
        ''' </summary>
        Public strOther As String = "Other"

        ''' <summary>
        ''' Takes the member as given and leaves strOther at its "Other" default; any member,
        ''' including those FromString never returns, can be set this way.
        ''' </summary>
        Public Sub New(_data As enumSpace_Coordination_Provision) 'update 25 avril 2018 (add Public)
            Data = _data
        End Sub

        ''' <summary>
        ''' Parses the text through FromString; a Nothing argument throws on the Trim call inside
        ''' FromString, so no instance is returned.
        ''' </summary>
        Public Sub New(str As String) 'update 25 avril 2018 (add Public)
            Data = FromString(str)
            ' Only unmatched text is kept, and it is kept untrimmed: "  X1 " gives Data Other and
            ' strOther "  X1 " with its spaces, while " 9.3 " is trimmed for matching and stored
            ' only as No9_3. An empty string matches no case, so it becomes Other with an empty
            ' strOther.
            If Data = enumSpace_Coordination_Provision.Other Then
                strOther = str
            End If
        End Sub

        ''' <summary>
        ''' Answers from Data alone and ignores strOther. It returns True for No9_3, the nine
        ''' members of ProvCRD, No9_41, the seven AP304_2_3 members and the three AP30A4_2_2
        ''' members; every other member, including None and Other, gives False.
        ''' </summary>
        Public Function RequireSpaceCom() As Boolean
            ' Each Case returns at once and no member is named twice, so the order of the groups
            ' does not change the result.
            Select Case Data
                ' No9_3 alone matches ProvAPIB, the next group is the same set as ProvCRD, and
                ' No9_41 alone matches ProvCRE; these cases and those lists agree only as long as
                ' they are changed together.
                Case enumSpace_Coordination_Provision.No9_3
                    Return True
                Case enumSpace_Coordination_Provision.No9_12, _
                    enumSpace_Coordination_Provision.No9_12A, _
                    enumSpace_Coordination_Provision.RES33_2_1, _
                    enumSpace_Coordination_Provision.No9_11, _
                    enumSpace_Coordination_Provision.No9_13, _
                    enumSpace_Coordination_Provision.No9_14, _
                    enumSpace_Coordination_Provision.No9_21A, _
                    enumSpace_Coordination_Provision.No9_21B, _
                    enumSpace_Coordination_Provision.No9_21C
                    Return True
                Case enumSpace_Coordination_Provision.No9_41
                    Return True
                ' These seven members, with the three AP30A4_2_2 members below, make up
                ' ProvAP30_30AED apart from AP30A4_1_1D, which is in that list but gets False
                ' here.
                Case enumSpace_Coordination_Provision.AP304_2_3A, _
                    enumSpace_Coordination_Provision.AP304_2_3B, _
                    enumSpace_Coordination_Provision.AP304_2_3C, _
                    enumSpace_Coordination_Provision.AP304_2_3D, _
                    enumSpace_Coordination_Provision.AP304_2_3E6, _
                    enumSpace_Coordination_Provision.AP304_2_3E7, _
                    enumSpace_Coordination_Provision.AP304_2_3F
                    Return True
                Case enumSpace_Coordination_Provision.AP30A4_2_2A, _
                enumSpace_Coordination_Provision.AP30A4_2_2B, _
                enumSpace_Coordination_Provision.AP30A4_2_2C
                    Return True
                ' A member not named in any Case, including one newly added to the enum, answers
                ' False.
                Case Else : Return False
            End Select
        End Function

        ''' <summary>
        ''' Matches the trimmed text against fixed spellings and returns the member whose Case lists
        ''' it. Any spelling not written out below, such as one with an extra inner space or a
        ''' different prefix, falls through to Other.
        ''' </summary>
        Private Function FromString(strCoordProv As String) As enumSpace_Coordination_Provision
            ' Trim removes only leading and trailing white space, so " 9.12 " matches "9.12"; a
            ' Nothing argument throws a NullReferenceException here.
            Select Case strCoordProv.Trim
                Case "(none)" : Return enumSpace_Coordination_Provision.None
                Case "9.3" : Return enumSpace_Coordination_Provision.No9_3
                Case "9.5B" : Return enumSpace_Coordination_Provision.No9_5B
                Case "9.7" : Return enumSpace_Coordination_Provision.No9_7
                ' These three suffixed spellings all become No9_7, and ToString gives back only
                ' "9.7", so the suffix is lost and the original text is not reproduced.
                Case "9.7-CI", "9.7-CII", "9.7-FO" : Return enumSpace_Coordination_Provision.No9_7
                Case "9.7A" : Return enumSpace_Coordination_Provision.No9_7A
                Case "9.7B" : Return enumSpace_Coordination_Provision.No9_7B
                Case "9.11" : Return enumSpace_Coordination_Provision.No9_11
                Case "9.12" : Return enumSpace_Coordination_Provision.No9_12
                Case "9.12A" : Return enumSpace_Coordination_Provision.No9_12A
                Case "9.13" : Return enumSpace_Coordination_Provision.No9_13
                Case "9.14" : Return enumSpace_Coordination_Provision.No9_14
                ' The 9.21 spellings put a slash before the letter, and ToString writes them the
                ' same way, so "9.21/A" and No9_21A convert into each other.
                Case "9.21/A" : Return enumSpace_Coordination_Provision.No9_21A
                Case "9.21/B" : Return enumSpace_Coordination_Provision.No9_21B
                Case "9.21/C" : Return enumSpace_Coordination_Provision.No9_21C
                Case "9.41" : Return enumSpace_Coordination_Provision.No9_41
                ''Appendix 30#' AP30#
                Case "A30#7.1", "AP30#7.1" : Return enumSpace_Coordination_Provision.AP307_1
                ' Five spellings, one with a space after the # and two with suffixes, all reduce
                ' to AP30A7_1, which ToString writes as "A30A#7.1"; the case above likewise
                ' accepts "A30#7.1" and "AP30#7.1" for AP307_1 and prints the first.
                Case "A30A#7.1", "AP30A#7.1", "A30A# 7.1", "A30A#7.1-CI", "A30A#7.1-CII" : Return enumSpace_Coordination_Provision.AP30A7_1
                ' The A30# and A30A# groups accept one spelling each, with no "AP" prefixed form,
                ' so "AP30#4.1.1A" becomes Other rather than AP304_1_1A.
                Case "A30#4.1.1A" : Return enumSpace_Coordination_Provision.AP304_1_1A
                Case "A30#4.1.1B" : Return enumSpace_Coordination_Provision.AP304_1_1B
                Case "A30#4.1.1C" : Return enumSpace_Coordination_Provision.AP304_1_1C
                Case "A30#4.1.1D" : Return enumSpace_Coordination_Provision.AP304_1_1D
                Case "A30#4.1.1E" : Return enumSpace_Coordination_Provision.AP304_1_1E
                Case "A30#4.2.3A" : Return enumSpace_Coordination_Provision.AP304_2_3A
                Case "A30#4.2.3B" : Return enumSpace_Coordination_Provision.AP304_2_3B
                Case "A30#4.2.3C" : Return enumSpace_Coordination_Provision.AP304_2_3C
                Case "A30#4.2.3D" : Return enumSpace_Coordination_Provision.AP304_2_3D
                Case "A30#4.2.3E6" : Return enumSpace_Coordination_Provision.AP304_2_3E6
                Case "A30#4.2.3E7" : Return enumSpace_Coordination_Provision.AP304_2_3E7
                Case "A30#4.2.3F" : Return enumSpace_Coordination_Provision.AP304_2_3F

                Case "A30A#4.1.1A4" : Return enumSpace_Coordination_Provision.AP30A4_1_1A4
                Case "A30A#4.1.1A7" : Return enumSpace_Coordination_Provision.AP30A4_1_1A7
                Case "A30A#4.1.1B4" : Return enumSpace_Coordination_Provision.AP30A4_1_1B4
                Case "A30A#4.1.1B7" : Return enumSpace_Coordination_Provision.AP30A4_1_1B7
                Case "A30A#4.1.1C" : Return enumSpace_Coordination_Provision.AP30A4_1_1C
                Case "A30A#4.1.1D" : Return enumSpace_Coordination_Provision.AP30A4_1_1D
                ''----------------------------------
                Case "A30A#4.2.2A" : Return enumSpace_Coordination_Provision.AP30A4_2_2A
                ' The AP30A4_2_2 spellings map one to one, and ToString writes back the same text,
                ' so these three convert without loss.
                Case "A30A#4.2.2B" : Return enumSpace_Coordination_Provision.AP30A4_2_2B
                Case "A30A#4.2.2C" : Return enumSpace_Coordination_Provision.AP30A4_2_2C
                ''----------------------------------
                Case "AP30B#6.21A1_1", "30B#6.21A1_1" : Return enumSpace_Coordination_Provision.AP30B_6_21A1_1
                ' Most AP30B members accept both an "AP30B#" and a "30B#" spelling, but 6.21A3_1,
                ' 6.21B1_1, 6.21B2_1 and 6.6 accept only the "30B#" form. ToString writes every
                ' AP30B member in the "30B#" form, so its output parses back to the same member.
                Case "AP30B#6.21A1_2", "30B#6.21A1_2" : Return enumSpace_Coordination_Provision.AP30B_6_21A1_2
                Case "AP30B#6.21A2_1", "30B#6.21A2_1" : Return enumSpace_Coordination_Provision.AP30B_6_21A2_1
                Case "AP30B#6.21A2_2", "30B#6.21A2_2" : Return enumSpace_Coordination_Provision.AP30B_6_21A2_2
                Case "30B#6.21A3_1" : Return enumSpace_Coordination_Provision.AP30B_6_21A3_1
                Case "AP30B#6.21A3_2", "30B#6.21A3_2" : Return enumSpace_Coordination_Provision.AP30B_6_21A3_2
                Case "30B#6.21B1_1" : Return enumSpace_Coordination_Provision.AP30B_6_21B1_1
                Case "AP30B#6.21B1_2", "30B#6.21B1_2" : Return enumSpace_Coordination_Provision.AP30B_6_21B1_2
                Case "30B#6.21B2_1" : Return enumSpace_Coordination_Provision.AP30B_6_21B2_1
                Case "AP30B#6.21B2_2", "30B#6.21B2_2" : Return enumSpace_Coordination_Provision.AP30B_6_21B2_2
                Case "AP30B#6.21B3_1", "30B#6.21B3_1" : Return enumSpace_Coordination_Provision.AP30B_6_21B3_1
                Case "AP30B#6.21B3_2", "30B#6.21B3_2" : Return enumSpace_Coordination_Provision.AP30B_6_21B3_2
                Case "AP30B#6.21C1_1", "30B#6.21C1_1" : Return enumSpace_Coordination_Provision.AP30B_6_21C1_1
                Case "AP30B#6.21C1_2", "30B#6.21C1_2" : Return enumSpace_Coordination_Provision.AP30B_6_21C1_2
                Case "AP30B#6.21C2_1", "30B#6.21C2_1" : Return enumSpace_Coordination_Provision.AP30B_6_21C2_1
                Case "AP30B#6.21C2_2", "30B#6.21C2_2" : Return enumSpace_Coordination_Provision.AP30B_6_21C2_2
                Case "AP30B#6.21C3_1", "30B#6.21C3_1" : Return enumSpace_Coordination_Provision.AP30B_6_21C3_1
                Case "AP30B#6.21C3_2", "30B#6.21C3_2" : Return enumSpace_Coordination_Provision.AP30B_6_21C3_2
                ' The 6.5 cases come after the 6.21 cases here although the enum declares 6.5
                ' first; each spelling appears in only one Case, so reordering these lines does
                ' not change any result.
                Case "AP30B#6.5A1_1", "30B#6.5A1_1" : Return enumSpace_Coordination_Provision.AP30B_6_5A1_1
                Case "AP30B#6.5A1_2", "30B#6.5A1_2" : Return enumSpace_Coordination_Provision.AP30B_6_5A1_2
                Case "AP30B#6.5A2_1", "30B#6.5A2_1" : Return enumSpace_Coordination_Provision.AP30B_6_5A2_1
                Case "AP30B#6.5A2_2", "30B#6.5A2_2" : Return enumSpace_Coordination_Provision.AP30B_6_5A2_2
                Case "AP30B#6.5A3_1", "30B#6.5A3_1" : Return enumSpace_Coordination_Provision.AP30B_6_5A3_1
                Case "AP30B#6.5A3_2", "30B#6.5A3_2" : Return enumSpace_Coordination_Provision.AP30B_6_5A3_2
                Case "AP30B#6.5B1_1", "30B#6.5B1_1" : Return enumSpace_Coordination_Provision.AP30B_6_5B1_1
                Case "AP30B#6.5B1_2", "30B#6.5B1_2" : Return enumSpace_Coordination_Provision.AP30B_6_5B1_2
                Case "AP30B#6.5B2_1", "30B#6.5B2_1" : Return enumSpace_Coordination_Provision.AP30B_6_5B2_1
                Case "AP30B#6.5B2_2", "30B#6.5B2_2" : Return enumSpace_Coordination_Provision.AP30B_6_5B2_2
                Case "AP30B#6.5B3_1", "30B#6.5B3_1" : Return enumSpace_Coordination_Provision.AP30B_6_5B3_1
                Case "AP30B#6.5B3_2", "30B#6.5B3_2" : Return enumSpace_Coordination_Provision.AP30B_6_5B3_2
                Case "AP30B#6.5C1_1", "30B#6.5C1_1" : Return enumSpace_Coordination_Provision.AP30B_6_5C1_1
                Case "AP30B#6.5C1_2", "30B#6.5C1_2" : Return enumSpace_Coordination_Provision.AP30B_6_5C1_2
                Case "AP30B#6.5C2_1", "30B#6.5C2_1" : Return enumSpace_Coordination_Provision.AP30B_6_5C2_1
                Case "AP30B#6.5C2_2", "30B#6.5C2_2" : Return enumSpace_Coordination_Provision.AP30B_6_5C2_2
                Case "AP30B#6.5C3_1", "30B#6.5C3_1" : Return enumSpace_Coordination_Provision.AP30B_6_5C3_1
                Case "AP30B#6.5C3_2", "30B#6.5C3_2" : Return enumSpace_Coordination_Provision.AP30B_6_5C3_2
                Case "30B#6.6" : Return enumSpace_Coordination_Provision.AP30B_6_6
                '' RESOL 33.2.1
                Case "RS33#2.1" : Return enumSpace_Coordination_Provision.RES33_2_1
                '' RESOL 33.3
                Case "RS33#3" : Return enumSpace_Coordination_Provision.RES33_3
                ' RES33 members use an "RS33#" prefix both here and in ToString, while these last
                ' members use their plain dotted form.
                Case "23.13B" : Return enumSpace_Coordination_Provision.No23_13B
                '' 11.28.1
                Case "11.28.1" : Return enumSpace_Coordination_Provision.No11_28_1
                ' No9_52_1 is the last member this function can return; AP30B_6_22_1, AP30B_6_22_2
                ' and the block declared after No9_52_1 are never produced here.
                Case "9.52.1" : Return enumSpace_Coordination_Provision.No9_52_1
                ' Every unmatched input lands on Other, including the "Not identified: ..." text
                ' that ToString writes for members it has no case for, so such text read back
                ' gives Other with that text kept, not the original member.
                Case Else : Return enumSpace_Coordination_Provision.Other
            End Select
        End Function

        'Update 15 mars 2018
        Public Overrides Function ToString() As String
            ' Gives one fixed spelling per member. For every member FromString can return, that
            ' spelling parses back to the same member, so text written here and read through the
            ' string constructor keeps its value, though the extra input spellings such as
            ' "9.7-CI" are never produced.
            Select Case Data
                Case enumSpace_Coordination_Provision.None : Return "(none)"
                Case enumSpace_Coordination_Provision.No9_3 : Return "9.3"
                Case enumSpace_Coordination_Provision.No9_5B : Return "9.5B"
                Case enumSpace_Coordination_Provision.No9_7 : Return "9.7"
                Case enumSpace_Coordination_Provision.No9_7A : Return "9.7A"
                Case enumSpace_Coordination_Provision.No9_7B : Return "9.7B"
                Case enumSpace_Coordination_Provision.No9_11 : Return "9.11"
                Case enumSpace_Coordination_Provision.No9_12 : Return "9.12"
                Case enumSpace_Coordination_Provision.No9_12A : Return "9.12A"
                Case enumSpace_Coordination_Provision.No9_13 : Return "9.13"
                Case enumSpace_Coordination_Provision.No9_14 : Return "9.14"
                Case enumSpace_Coordination_Provision.No9_21A : Return "9.21/A"
                Case enumSpace_Coordination_Provision.No9_21B : Return "9.21/B"
                Case enumSpace_Coordination_Provision.No9_21C : Return "9.21/C"
                Case enumSpace_Coordination_Provision.No9_41 : Return "9.41"
                Case enumSpace_Coordination_Provision.AP307_1 : Return "A30#7.1"
                Case enumSpace_Coordination_Provision.AP30A7_1 : Return "A30A#7.1"
                Case enumSpace_Coordination_Provision.AP304_1_1A : Return "A30#4.1.1A"
                Case enumSpace_Coordination_Provision.AP304_1_1B : Return "A30#4.1.1B"
                Case enumSpace_Coordination_Provision.AP304_1_1C : Return "A30#4.1.1C"
                Case enumSpace_Coordination_Provision.AP304_1_1D : Return "A30#4.1.1D"
                Case enumSpace_Coordination_Provision.AP304_1_1E : Return "A30#4.1.1E"
                Case enumSpace_Coordination_Provision.AP304_2_3A : Return "A30#4.2.3A"
                Case enumSpace_Coordination_Provision.AP304_2_3B : Return "A30#4.2.3B"
                Case enumSpace_Coordination_Provision.AP304_2_3C : Return "A30#4.2.3C"
                Case enumSpace_Coordination_Provision.AP304_2_3D : Return "A30#4.2.3D"
                Case enumSpace_Coordination_Provision.AP304_2_3E6 : Return "A30#4.2.3E6"
                Case enumSpace_Coordination_Provision.AP304_2_3E7 : Return "A30#4.2.3E7"
                Case enumSpace_Coordination_Provision.AP304_2_3F : Return "A30#4.2.3F"
                Case enumSpace_Coordination_Provision.AP30A4_1_1A4 : Return "A30A#4.1.1A4"
                Case enumSpace_Coordination_Provision.AP30A4_1_1A7 : Return "A30A#4.1.1A7"
                Case enumSpace_Coordination_Provision.AP30A4_1_1B4 : Return "A30A#4.1.1B4"
                Case enumSpace_Coordination_Provision.AP30A4_1_1B7 : Return "A30A#4.1.1B7"
                Case enumSpace_Coordination_Provision.AP30A4_1_1C : Return "A30A#4.1.1C"
                Case enumSpace_Coordination_Provision.AP30A4_1_1D : Return "A30A#4.1.1D"
                Case enumSpace_Coordination_Provision.AP30A4_2_2A : Return "A30A#4.2.2A"
                Case enumSpace_Coordination_Provision.AP30A4_2_2B : Return "A30A#4.2.2B"
                Case enumSpace_Coordination_Provision.AP30A4_2_2C : Return "A30A#4.2.2C"
                Case enumSpace_Coordination_Provision.AP30B_6_21A1_1 : Return "30B#6.21A1_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21A1_2 : Return "30B#6.21A1_2"
                Case enumSpace_Coordination_Provision.AP30B_6_21A2_1 : Return "30B#6.21A2_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21A2_2 : Return "30B#6.21A2_2"
                Case enumSpace_Coordination_Provision.AP30B_6_21A3_1 : Return "30B#6.21A3_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21A3_2 : Return "30B#6.21A3_2"
                Case enumSpace_Coordination_Provision.AP30B_6_21B1_1 : Return "30B#6.21B1_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21B1_2 : Return "30B#6.21B1_2"
                Case enumSpace_Coordination_Provision.AP30B_6_21B2_1 : Return "30B#6.21B2_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21B2_2 : Return "30B#6.21B2_2"
                Case enumSpace_Coordination_Provision.AP30B_6_21B3_1 : Return "30B#6.21B3_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21B3_2 : Return "30B#6.21B3_2"
                Case enumSpace_Coordination_Provision.AP30B_6_21C1_1 : Return "30B#6.21C1_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21C1_2 : Return "30B#6.21C1_2"
                Case enumSpace_Coordination_Provision.AP30B_6_21C2_1 : Return "30B#6.21C2_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21C2_2 : Return "30B#6.21C2_2"
                Case enumSpace_Coordination_Provision.AP30B_6_21C3_1 : Return "30B#6.21C3_1"
                Case enumSpace_Coordination_Provision.AP30B_6_21C3_2 : Return "30B#6.21C3_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5A1_1 : Return "30B#6.5A1_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5A1_2 : Return "30B#6.5A1_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5A2_1 : Return "30B#6.5A2_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5A2_2 : Return "30B#6.5A2_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5A3_1 : Return "30B#6.5A3_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5A3_2 : Return "30B#6.5A3_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5B1_1 : Return "30B#6.5B1_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5B1_2 : Return "30B#6.5B1_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5B2_1 : Return "30B#6.5B2_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5B2_2 : Return "30B#6.5B2_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5B3_1 : Return "30B#6.5B3_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5B3_2 : Return "30B#6.5B3_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5C1_1 : Return "30B#6.5C1_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5C1_2 : Return "30B#6.5C1_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5C2_1 : Return "30B#6.5C2_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5C2_2 : Return "30B#6.5C2_2"
                Case enumSpace_Coordination_Provision.AP30B_6_5C3_1 : Return "30B#6.5C3_1"
                Case enumSpace_Coordination_Provision.AP30B_6_5C3_2 : Return "30B#6.5C3_2"
                Case enumSpace_Coordination_Provision.AP30B_6_6 : Return "30B#6.6"
                Case enumSpace_Coordination_Provision.RES33_2_1 : Return "RS33#2.1"
                Case enumSpace_Coordination_Provision.RES33_3 : Return "RS33#3"
                Case enumSpace_Coordination_Provision.No23_13B : Return "23.13B"
                Case enumSpace_Coordination_Provision.No11_28_1 : Return "11.28.1"
                Case enumSpace_Coordination_Provision.No9_52_1 : Return "9.52.1"
                ' Returns the kept text: the untrimmed original input when built from a string, or
                ' the word "Other" when built from the enum member.
                Case enumSpace_Coordination_Provision.Other : Return strOther
                ' Reached by AP30B_6_22_1, AP30B_6_22_2, the block after No9_52_1 and any byte
                ' value outside the enum. Enum ToString gives the member name, so AFF_SN prints
                ' "Not identified: AFF_SN", and an undefined value such as 200 prints as its
                ' number, "Not identified: 200".
                Case Else : Return "Not identified: " & Data.ToString
            End Select
        End Function 'FIN update 15 mars 2018

        ''' <summary>
        ''' Compares the members, and the kept text as well only when this instance holds Other. Two
        ''' Other instances built from "X" and "Y" differ, while two No9_3 instances are equal
        ''' whatever their strOther holds. Nothing or an object of any other type gives False.
        ''' List.Contains and IndexOf on the shared lists use this method.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is Space_Coordination_Provision Then
                If Data = enumSpace_Coordination_Provision.Other Then
                    Return (Data = CType(obj, Space_Coordination_Provision).Data) AndAlso (strOther = CType(obj, Space_Coordination_Provision).strOther)
                Else
                    Return Data = CType(obj, Space_Coordination_Provision).Data
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' A constant hash keeps equal instances on equal hashes in every case, including Other
        ''' instances whose equality depends on strOther; hash-based collections then tell instances
        ''' apart through Equals alone.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Orders by the enum's byte value, which is declaration order, and ignores strOther, so
        ''' two Other instances with different text compare as 0 even though Equals tells them
        ''' apart. No9_3 (1) sorts before No9_41 (14). A Nothing argument throws because other.Data
        ''' is read directly.
        ''' </summary>
        Public Function CompareTo(other As Space_Coordination_Provision) As Integer Implements IComparable(Of Space_Coordination_Provision).CompareTo
            Return Data.CompareTo(other.Data)
        End Function

        ''' <summary>
        ''' Builds a new list of 64 new instances on every call, so callers may add, remove or sort
        ''' without affecting later calls. Of the members FromString can return, it leaves out None,
        ''' Other, No9_11, No9_14, No9_21C, AP304_1_1A, AP304_1_1B, AP304_1_1D, AP304_2_3C,
        ''' AP304_2_3D, the four A4, A7, B4 and B7 AP30A4_1_1 members, AP30A4_2_2C and both RES33
        ''' members.
        ''' </summary>
        Public Shared Function AnalysedByZendaDor() As List(Of Space_Coordination_Provision)
            ' Entries follow a hand-chosen order, for example 6_5A1_1, 6_5A2_1, 6_5A3_1 before
            ' 6_5A1_2, not enum order; List.Sort without a comparer would reorder them through
            ' CompareTo.
            Return {New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_3),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_5B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_7),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_7A),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_7B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_12),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_12A),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_13),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_21A),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_21B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_41),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP307_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A7_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_1_1C),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_1_1E),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3A),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3E6),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3E7),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3F),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1C),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1D),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_2_2A),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_2_2B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5A1_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5A2_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5A3_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5A1_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5A2_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5A3_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5B1_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5B2_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5B3_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5B1_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5B2_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5B3_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5C1_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5C2_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5C3_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5C1_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5C2_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_5C3_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21A1_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21A2_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21A3_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21A1_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21A2_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21A3_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21B1_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21B2_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21B3_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21B1_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21B2_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21B3_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21C1_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21C2_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21C3_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21C1_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21C2_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_21C3_2),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30B_6_6),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No23_13B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No11_28_1),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_52_1)}.ToList
        End Function 'OK 22 mars 2017


        ''''''''''''''''''''''''''''''
        'Définition des conditions
        ''''''''''''''''''''''''''''''

        Public Shared Function ProvAPIB() As List(Of Space_Coordination_Provision)
            ' Like each list builder below, returns a new list of new instances on each call; this
            ' one holds only No9_3.
            Return {New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_3)}.ToList
        End Function

        ''' <summary>
        ''' Nine members, the same set as the second group in RequireSpaceCom in a different order;
        ''' a membership test through Contains uses Equals, so the order does not affect it.
        ''' </summary>
        Public Shared Function ProvCRD() As List(Of Space_Coordination_Provision)
            Return {New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_11),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_12),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_12A),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_13),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_14),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_21A),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_21B),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_21C),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.RES33_2_1)}.ToList
        End Function

        ''' <summary>
        ''' Holds only No9_41, the member RequireSpaceCom checks on its own in its third case.
        ''' </summary>
        Public Shared Function ProvCRE() As List(Of Space_Coordination_Provision)
            Return {New Space_Coordination_Provision(enumSpace_Coordination_Provision.No9_41)}.ToList
        End Function

        ''' Délais D4
        Public Shared Function ProvAP30ED() As List(Of Space_Coordination_Provision)
            ' All five AP304_1_1 members, none of which RequireSpaceCom accepts; AP304_1_1D is
            ' also in ProvAP30_30AFD, so one instance can belong to both lists.
            Return {New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_1_1A),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_1_1B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_1_1C),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_1_1D),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_1_1E)}.ToList
        End Function

        '''' CASE A30A#.ED and A30A#.FD
        Public Shared Function ProvAP30AED() As List(Of Space_Coordination_Provision)
            ' All six AP30A4_1_1 members; AP30A4_1_1D is also in ProvAP30_30AED, so a caller
            ' checking both lists finds it in each.
            Return {New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1A4),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1A7),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1B4),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1B7),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1C),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1D)}.ToList
        End Function
        '''' Délais D6
        Public Shared Function ProvAP30_30AED() As List(Of Space_Coordination_Provision)
            ' Eleven members mixing the AP30A4_2_2 and AP304_2_3 groups with AP30A4_1_1D, in no
            ' enum order; a caller that needs them sorted must sort, which goes through CompareTo.
            Return {New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_2_2A),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_2_2B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3A),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3B),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3C),
                    New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_2_2C),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3D),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3E6),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3E7),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3F),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP30A4_1_1D)}.ToList
        End Function
        '''' Délais D11
        Public Shared Function ProvAP30_30AFD() As List(Of Space_Coordination_Provision)
            ' Two members, each also in one of the lists above: AP304_1_1D in ProvAP30ED and
            ' AP304_2_3D in ProvAP30_30AED.
            Return {New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_1_1D),
                     New Space_Coordination_Provision(enumSpace_Coordination_Provision.AP304_2_3D)}.ToList
        End Function

    End Class
End Namespace
