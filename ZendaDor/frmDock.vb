Imports System.Runtime.Serialization
''' <summary>
''' Base class for the program's docked document tabs. Each instance carries a MetaData record that
''' says which form class it is, what it is called and which icon it shows. The dock panel layout
''' and saved tab files both use the pipe-delimited string built from that record. The same string
''' is parsed again to rebuild the tab.
''' </summary>
Public Class frmDock
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' Shared by every tab. FormClosing pushes a Data snapshot of a closing tab here, and the
    ''' "ReOpen" menu pops the newest one back into the dock panel. Each frmDock constructor sets
    ''' MaxCapacity to 5 again, so the limit is the same no matter which tab was created last.
    ''' </summary>
    Public Shared lastClosedTab As LimitedStack(Of Data) = New LimitedStack(Of Data)()

    ''' <summary>
    ''' Describes one tab independently of the form instance: dock type, icon, creation time, key,
    ''' caption, program version and description. ToPersistString and the string constructor turn it
    ''' into a pipe-delimited string and back, and CreateForm turns it back into a live form.
    ''' </summary>
    <Serializable>
    Public Class MetaData

        ''' <summary>
        ''' Persist strings store these members by name (EnumDockTypeToString) and match them by
        ''' name on load. Renaming a member makes older strings parse to None, and such tabs can no
        ''' longer be recreated. Adding a form type needs matching entries in EnumDockTypeFromForm,
        ''' EnumDockTypeToForm, EnumDockTypeFromString and DockTypeToString.
        ''' </summary>
        Public Enum enumDockType As Byte
            ''' <summary>
            ''' Returned for unrecognised forms or strings. EnumDockTypeToForm has no case for it,
            ''' so CreateForm yields Nothing.
            ''' </summary>
            None
            WebBrowser
            DatabaseBrowser
            SNLBSummary
            SNLCSummary
            SRSSNLBSummary
            UCSSummary
            DatabaseSchema
            Options
            IFICProcessing
            ESAntennaPlotter
            BeamPlotter
            FreqPlotter
            PFD_Downlink
            Appendix8_Downlink
            Appendix8_Uplink
            Appendix8_Bidirectional
            Appendix8_Overall_CaseI
            Appendix8_Overall_CaseII
            Appendix30B_Annex4_Downlink
            Appendix30B_Annex4_Uplink
            Appendix30B_Annex4_Aggregate
            CI_Downlink
            CI_Uplink
            CI_Bi
            Analysis_PFDDownlink
            Analysis_Appendix8
            Analysis_Appendxi30B_A4
            Analysis_CI
            Analysis_TLE
            SpaceTrackUCSSummary
            Article5SummaryFiltered
            Article5Summary
            SNLBIUSummary
            SNLSUSSummary
            SNLRes40Summary
        End Enum

        ''' <summary>
        ''' Chosen separately from the dock type and persisted by name as the fourth field.
        ''' EnumIconTypeFromForm never returns Help or any Database* member, so those values only
        ''' arrive through a persist string or UpdateIcon. EnumIconTypeFromString still accepts
        ''' every member, so such icons survive a save and reload.
        ''' </summary>
        Public Enum enumIconType As Byte
            None
            Help
            ESAntennaPlotter
            BeamPlotter
            FreqPlotter
            Analysis_AP30B
            Analysis_AP8
            Analysis_CI
            Analysis_PFDDownlink
            Calculation
            DatabaseSNS5_2
            DatabaseSNS6_0
            DatabaseSNS6_1
            DatabaseSNS7_0
            DatabaseSNLB
            DatabaseSNLC
            DatabaseUCS
            DatabaseArt5
            DatabaseSpaceTrack
            WebBrowser
            SNLBSummary
            SNLCSummary
            UCSSummary
            Options
            IFICProcessing
            Analysis_TLE
            SpaceTrackUCSSummary
            DatabaseSNLBIU
            SNLBIUSummary
            Article5Summary
            Article5SummaryFiltered
            DatabaseSNLSUS
            SNLSUSSummary
            DatabaseSNS8_0
            DatabaseSNLRes40
            SNLRes40Summary
            DatabaseSNS9_0
            DatabaseSNS9_1
            DatabaseSNS10_0
        End Enum

        ''' <summary>
        ''' Picked by EnumIconTypeFromForm when the metadata is built from a form. ToIcon resolves
        ''' it to an image.
        ''' </summary>
        Public enumIcon As enumIconType
        ''' <summary>
        ''' Decides which form class CreateForm instantiates, and which Can* checks refuse
        ''' (Options).
        ''' </summary>
        Public enumDock As enumDockType
        ''' <summary>
        ''' Nothing survives a round trip: it is written as 0 and 0 is read back as Nothing.
        ''' </summary>
        Public dCreated As Date? = Nothing 'Switched to use a nullable date instead of dimmed.
        ''' <summary>
        ''' A GUID string set by ReGenerateKey. Clone and the persist string copy it unchanged, so
        ''' code that makes a second live tab from either one regenerates it afterwards.
        ''' </summary>
        Public strKey As String
        ''' <summary>
        ''' Tab caption. It must not contain "|" because ToPersistString joins fields with that
        ''' character. A "|" here would shift every later field when the string constructor splits
        ''' it, which is why ValidateRename rejects it.
        ''' </summary>
        Public strText As String = ""
        ''' <summary>
        ''' Filled from Main.VersionToString when the metadata is first built from a form, and
        ''' carried through persist strings as the sixth field.
        ''' </summary>
        Public strVersion As String = ""
        Public strDescription As String = ""

        ''' <summary>
        ''' Used by Clone, which then fills every field. On its own it leaves enumDock at None and
        ''' strKey at Nothing.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds fresh metadata from a live form's exact runtime type. frmDock_Load calls it for
        ''' forms that were not created through CreateForm. As a side effect it also sets that
        ''' form's icon.
        ''' </summary>
        Public Sub New(ByVal frm As frmDock)
            enumDock = EnumDockTypeFromForm(frm)
            enumIcon = EnumIconTypeFromForm(frm)
            ' Local time. DateTimeToCustomFormat turns it into whole seconds from the reference
            ' instant when the string is persisted.
            dCreated = Now
            strText = frm.Text
            strVersion = Main.VersionToString()
            strDescription = ""

            ' Each call of this constructor gives the tab a new GUID, so two forms of the same
            ' type never share a key from here.
            ReGenerateKey()
            ' For a form type that EnumIconTypeFromForm does not list, the icon is None, ToIcon
            ' returns Nothing and the form's icon is set to Nothing.
            frm.Icon = ToIcon()
        End Sub

        ''' <summary>
        ''' Parses the string written by ToPersistString. Fields 0 to 3 (dock type, text, key, icon)
        ''' are required; fields 4 to 6 (created, version, description) are optional. Example:
        ''' "WebBrowser|News|k1|WebBrowser" has four fields, so dCreated stays Nothing and version
        ''' and description become "".
        ''' </summary>
        Public Sub New(ByVal strPersist As String)
            ' Strings.Split keeps empty fields, so "A||B" gives three entries and the positions
            ' stay fixed even when text or description is empty.
            Dim lstVals As List(Of String) = Split(strPersist, "|").ToList
            ' With fewer than four fields nothing is assigned. enumDock stays None, and CreateForm
            ' then returns Nothing.
            If lstVals.Count > 3 Then
                enumDock = EnumDockTypeFromString(lstVals(0))
                strText = lstVals(1)
                strKey = lstVals(2)
                enumIcon = EnumIconTypeFromString(lstVals(3))

                'Parsing these fields a special way as they were not always added. 
                dCreated = Nothing
                ' Holds the seconds count parsed from field 4.
                Dim uVal As UInt32
                ' A missing, non-numeric or zero field leaves dCreated as Nothing. Otherwise, for
                ' example, "86400" becomes one day after the reference instant used by
                ' DateTimeFromCustomFormat.
                If lstVals.Count > 4 AndAlso UInt32.TryParse(lstVals(4), uVal) Then dCreated = DateTimeFromCustomFormat(uVal)

                strVersion = ""
                ' Older strings that stop after the date field get an empty version.
                If lstVals.Count > 5 Then strVersion = lstVals(5)
                strDescription = ""
                ' Same for the description in field 6.
                If lstVals.Count > 6 Then strDescription = lstVals(6)
            End If
        End Sub

        ''' <summary>
        ''' Creates a new instance of the form class for enumDock and hands it this MetaData object
        ''' itself, not a copy. Later edits to the form's metadata therefore also change this
        ''' object.
        ''' </summary>
        Public Function CreateForm() As frmDock
            Dim frm As frmDock = EnumDockTypeToForm(enumDock)
            If frm Is Nothing Then
                Return Nothing
            Else
                ' Assigned before the form loads, so frmDock_Load finds metadata already present
                ' and does not replace it with a fresh key and creation time.
                frm.objMetaData = Me
                frm.Text = strText
                frm.Icon = ToIcon()
                Return frm
            End If
        End Function

        ''' <summary>
        ''' Writes seven fields in the order the string constructor reads them: dock name, text,
        ''' key, icon name, seconds since the reference instant, version, description. Example: a
        ''' WebBrowser tab named "News" with no creation date and empty version and description
        ''' gives "WebBrowser|News|&lt;key&gt;|WebBrowser|0||".
        ''' </summary>
        Public Function ToPersistString() As String
            'Note: If the generation of the Persist key changes, let the form type values remain the same as they were before,
            'and instead create a NEW 'enumDockType'.
            'Also ensure that dCreated is 'Nothing' if the value was nothing. To do this we'll use an unsigned integer.
            'Splitting the dates up means for easier/faster processing at runtime. However, will make it slightly more difficult to add fields/make changes.
            Dim lstString As List(Of String) = New List(Of String)
            ' Stored as the member name, not the Byte value, so reordering the enum does not
            ' affect saved strings.
            lstString.Add(EnumDockTypeToString(enumDock))
            lstString.Add(strText)
            lstString.Add(strKey)
            lstString.Add(EnumIconTypeToString(enumIcon))
            ' 0 stands for both "no date" and "date out of range"; either reads back as Nothing.
            lstString.Add(DateTimeToCustomFormat(dCreated).ToString())
            lstString.Add(strVersion)
            lstString.Add(strDescription)
            ' Join uses the same separator the string constructor splits on, so the field count
            ' stays at seven when no field contains "|".
            Return Join(lstString.ToArray(), "|")
        End Function

        ''' <summary>
        ''' Maps every named icon member to a resource. SpaceTrackUCSSummary and UCSSummary share
        ''' the same image. None, or any number outside the enum, falls to Else and yields Nothing.
        ''' </summary>
        Public Function ToIcon() As Icon
            Select Case enumIcon
                Case enumIconType.Help : Return My.Resources.help_icon
                Case enumIconType.ESAntennaPlotter : Return My.Resources.es_antenna_icon
                Case enumIconType.BeamPlotter : Return My.Resources.beam_icon
                Case enumIconType.FreqPlotter : Return My.Resources.freq_icon
                Case enumIconType.Analysis_AP30B : Return My.Resources.analysis_ap30b_icon
                Case enumIconType.Analysis_AP8 : Return My.Resources.analysis_ap8_icon
                Case enumIconType.Analysis_CI : Return My.Resources.analysis_ci_icon
                Case enumIconType.Calculation : Return My.Resources.calculation_icon
                Case enumIconType.DatabaseSNS5_2 : Return My.Resources.database_SNS5_2_icon
                Case enumIconType.DatabaseSNS6_0 : Return My.Resources.database_SNS6_0_icon
                Case enumIconType.DatabaseSNS6_1 : Return My.Resources.database_SNS6_1_icon
                Case enumIconType.DatabaseSNS7_0 : Return My.Resources.database_SNS7_0_icon
                Case enumIconType.DatabaseSNS8_0 : Return My.Resources.database_SNS8_0_icon
                Case enumIconType.DatabaseSNS9_0 : Return My.Resources.database_SNS9_0_icon
                Case enumIconType.DatabaseSNS9_1 : Return My.Resources.database_SNS9_1_icon
                Case enumIconType.DatabaseSNS10_0 : Return My.Resources.database_SNS10_0_icon
                Case enumIconType.DatabaseSNLB : Return My.Resources.database_snlb_icon
                Case enumIconType.DatabaseSNLC : Return My.Resources.database_snlc_icon
                Case enumIconType.DatabaseUCS : Return My.Resources.database_ucs_icon
                Case enumIconType.DatabaseArt5 : Return My.Resources.database_art5_icon
                Case enumIconType.WebBrowser : Return My.Resources.web_icon
                Case enumIconType.SNLBSummary : Return My.Resources.summary_snlb_icon
                Case enumIconType.SNLCSummary : Return My.Resources.summary_snlc_icon
                Case enumIconType.UCSSummary : Return My.Resources.summary_ucs_icon
                Case enumIconType.Options : Return My.Resources.options_icon
                Case enumIconType.IFICProcessing : Return My.Resources.ific_icon
                Case enumIconType.Analysis_PFDDownlink : Return My.Resources.analysis_pfd_downlink_icon
                Case enumIconType.Analysis_TLE : Return My.Resources.analysis_tle_icon
                Case enumIconType.SpaceTrackUCSSummary : Return My.Resources.summary_ucs_icon
                Case enumIconType.Article5Summary : Return My.Resources.summary_art5_icon
                Case enumIconType.Article5SummaryFiltered : Return My.Resources.summary_art5_criteria_icon
                Case enumIconType.DatabaseSNLBIU : Return My.Resources.database_snlbiu_icon
                Case enumIconType.SNLBIUSummary : Return My.Resources.summary_snlbiu_icon
                Case enumIconType.DatabaseSpaceTrack : Return My.Resources.database_st_icon
                Case enumIconType.SNLSUSSummary : Return My.Resources.summary_snlsus_icon
                Case enumIconType.DatabaseSNLSUS : Return My.Resources.database_snlsus_icon
                Case enumIconType.DatabaseSNLRes40 : Return My.Resources.database_snlres40_icon
                Case enumIconType.SNLRes40Summary : Return My.Resources.summary_snlres40_icon
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Every call replaces the key with a new random GUID. ShowForm and the clone menu call it
        ''' so a restored or copied tab does not carry the key of the tab it came from.
        ''' </summary>
        Public Sub ReGenerateKey()
            Me.strKey = System.Guid.NewGuid.ToString()
        End Sub

        ''' <summary>
        ''' Copies the caption only. The form's icon is not touched here.
        ''' </summary>
        Public Sub UpdateForm(ByVal frm As frmDock)
            frm.Text = strText
        End Sub

        ''' <summary>
        ''' Options is the only dock type that refuses renaming; every other type, including None,
        ''' returns True. context_Opening reads it to enable the rename menu item.
        ''' </summary>
        Public Function CanRename() As Boolean
            Return enumDock <> enumDockType.Options
        End Function

        ''' <summary>
        ''' Read only by context_Opening, to enable the clone menu item.
        ''' </summary>
        Public Function CanClone() As Boolean
            Return enumDock <> enumDockType.Options
        End Function

        ''' <summary>
        ''' Also decides in frmDock_FormClosing whether a closing tab is pushed onto lastClosedTab,
        ''' so Options tabs are never offered for reopening.
        ''' </summary>
        Public Function CanSave() As Boolean
            Return enumDock <> enumDockType.Options
        End Function

        ''' <summary>
        ''' Data's constructor captures per-tab layout Settings only when this is True.
        ''' </summary>
        Public Function CanSaveLayout() As Boolean
            Return enumDock <> enumDockType.Options
        End Function

        ''' <summary>
        ''' Enables the Properties menu item in context_Opening.
        ''' </summary>
        Public Function CanProperties() As Boolean
            Return enumDock <> enumDockType.Options
        End Function

        ''' <summary>
        ''' Copies every field, including strKey. The copy and the original therefore compare as the
        ''' same tab until ReGenerateKey is called on one of them.
        ''' </summary>
        Public Function Clone() As MetaData
            Return New MetaData() With {.enumIcon = Me.enumIcon, .enumDock = Me.enumDock, .dCreated = Me.dCreated, .strKey = Me.strKey, .strText = Me.strText, .strVersion = Me.strVersion, .strDescription = Me.strDescription}
        End Function

        ''' <summary>
        ''' Returns human-readable names for display. Persistence uses EnumDockTypeToString instead,
        ''' so changing these texts does not affect saved data. None returns "".
        ''' </summary>
        Public Function DockTypeToString() As String
            Select Case enumDock
                Case enumDockType.DatabaseSchema : Return "Database Schema"
                Case enumDockType.DatabaseBrowser : Return "Database Browser"
                Case enumDockType.WebBrowser : Return "Web Browser"
                Case enumDockType.SNLBSummary : Return "SNL Part-B Summary"
                Case enumDockType.SNLCSummary : Return "SNL Part-C Summary"
                Case enumDockType.SRSSNLBSummary : Return "Imported SNL Part-B Data Summary"
                Case enumDockType.UCSSummary : Return "UCS Data Summary"
                Case enumDockType.Options : Return "Options"
                Case enumDockType.IFICProcessing : Return "IFIC Processing"
                Case enumDockType.FreqPlotter : Return "Frequency Plotter"
                Case enumDockType.ESAntennaPlotter : Return "Earth Station Antenna Plotter"
                Case enumDockType.PFD_Downlink : Return "PFD Calculation (Downlink)"
                Case enumDockType.Appendix8_Downlink : Return "AP8 Calculation (Downlink)"
                Case enumDockType.Appendix8_Uplink : Return "AP8 Calculation (Uplink)"
                Case enumDockType.Appendix8_Bidirectional : Return "AP8 Calculation (Bidirectional)"
                Case enumDockType.Appendix8_Overall_CaseI : Return "AP8 Calculation (Overall Case I)"
                Case enumDockType.Appendix8_Overall_CaseII : Return "AP8 Calculation (Overall Case II)"
                Case enumDockType.Appendix30B_Annex4_Downlink : Return "AP30B A4 Calculation (Downlink)"
                Case enumDockType.Appendix30B_Annex4_Uplink : Return "AP30B A4 Calculation (Uplink)"
                Case enumDockType.Appendix30B_Annex4_Aggregate : Return "AP30B A4 Calculation (Aggregate)"
                Case enumDockType.CI_Downlink : Return "C/I Calculation (Downlink)"
                Case enumDockType.CI_Uplink : Return "C/I Calculation (Uplink)"
                Case enumDockType.CI_Bi : Return "C/I Calculation (Bidirectional)"
                Case enumDockType.BeamPlotter : Return "Beam Plotter"
                Case enumDockType.Analysis_PFDDownlink : Return "Analysis (PFD Downlink)"
                Case enumDockType.Analysis_Appendix8 : Return "Analysis (Appendix 8)"
                Case enumDockType.Analysis_Appendxi30B_A4 : Return "Analysis (Appendix 30B A4)"
                Case enumDockType.Analysis_CI : Return "Analysis (C/I)"
                Case enumDockType.Analysis_TLE : Return "TLE Analysis"
                Case enumDockType.SpaceTrackUCSSummary : Return "Imported UCS Data Summary"
                Case enumDockType.Article5SummaryFiltered : Return "Article 5 Summary (Filtered)"
                Case enumDockType.Article5Summary : Return "Article 5 Summary"
                Case enumDockType.SNLBIUSummary : Return "SNL Bringing Into Use Summary"
                Case enumDockType.SNLSUSSummary : Return "SNL Suspension Summary"
                Case enumDockType.SNLRes40Summary : Return "SNL Resolution 40 Summary"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' Converts a Date Object to an unsigned integer. Returns 0 if the value is Nothing.
        ''' </summary>
        Private Function DateTimeToCustomFormat(ByVal obj As Date?) As UInt32
            ' Nothing is written as 0 so that DateTimeFromCustomFormat reads it back as Nothing.
            If obj.HasValue Then
                'The first of January 2014. This is the date which all dates that are being serialized, will be relative to.
                Dim dteReferenceDate As DateTime = New DateTime(2014, 1, 1, 0, 0, 0, DateTimeKind.Utc)

                'Represent the DateTime in relation to the Reference DateTime as a double.
                Dim douDeltaS As Double = (CDate(obj) - dteReferenceDate).TotalSeconds
                ' Convert.ToUInt32(Double) rounds to the nearest integer, with halves going to the
                ' even one. For example, 10.6 seconds is stored as 11 and 90.5 as 90. It throws
                ' for values below about -0.5 or above UInt32.MaxValue (about 136 years).
                Try
                    Return Convert.ToUInt32(douDeltaS)
                Catch ex As OverflowException
                    ' Dates before the reference instant, or too far after it, are stored as 0 and
                    ' therefore reload as Nothing. The same happens to a date within half a second
                    ' of the reference.
                    Return 0
                End Try
            Else
                ' Covers the Nothing case described in the summary.
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Converts an unsigned integer to a Date Object. Returns nothing if the supplied value is 0.
        ''' </summary>
        Private Function DateTimeFromCustomFormat(ByVal obj As UInt32) As Date?
            ' Zero is reserved for "no date", so the reference instant itself cannot be
            ' represented.
            If obj = 0 Then
                'Its a base value of 0 for dates that were previously Nothing. 
                Return Nothing
            Else
                ' Must be the same instant DateTimeToCustomFormat subtracts, or every reloaded
                ' date would shift.
                Dim dteReferenceDate As DateTime = New DateTime(2014, 1, 1, 0, 0, 0, DateTimeKind.Utc)
                ' The result has Kind Utc. Example: 3600 gives one hour after the reference.
                Return dteReferenceDate.AddSeconds(obj)
            End If
        End Function

        ''' <summary>
        ''' Compares exact runtime types with =, not assignability. A subclass of any listed form
        ''' therefore maps to None, and CreateForm could not rebuild it.
        ''' </summary>
        Private Function EnumDockTypeFromForm(ByVal obj As frmDock) As enumDockType
            Dim objType As System.Type = obj.GetType()

            If objType = GetType(frmDatabaseSchema) Then : Return enumDockType.DatabaseSchema
            ElseIf objType = GetType(frmDatabaseBrowser) Then : Return enumDockType.DatabaseBrowser
            ElseIf objType = GetType(frmWebBrowser) Then : Return enumDockType.WebBrowser
            ElseIf objType = GetType(frmSNLB_DataSummary) Then : Return enumDockType.SNLBSummary
            ElseIf objType = GetType(frmSNLC_DataSummary) Then : Return enumDockType.SNLCSummary
            ElseIf objType = GetType(frmSRSSNLBSummary) Then : Return enumDockType.SRSSNLBSummary
            ElseIf objType = GetType(frmUCS_DataSummary) Then : Return enumDockType.UCSSummary
            ElseIf objType = GetType(frmOptions) Then : Return enumDockType.Options
            ElseIf objType = GetType(frmIFICProcessing) Then : Return enumDockType.IFICProcessing
            ElseIf objType = GetType(frmFreqPlotter) Then : Return enumDockType.FreqPlotter
            ElseIf objType = GetType(frmESAntennaPlotter) Then : Return enumDockType.ESAntennaPlotter
            ElseIf objType = GetType(frmPFD_Downlink) Then : Return enumDockType.PFD_Downlink
            ElseIf objType = GetType(frmAppendix8_Downlink) Then : Return enumDockType.Appendix8_Downlink
            ElseIf objType = GetType(frmAppendix8_Uplink) Then : Return enumDockType.Appendix8_Uplink
            ElseIf objType = GetType(frmAppendix8_Bi) Then : Return enumDockType.Appendix8_Bidirectional
            ElseIf objType = GetType(frmAppendix8_Overall_CaseI) Then : Return enumDockType.Appendix8_Overall_CaseI
            ElseIf objType = GetType(frmAppendix8_Overall_CaseII) Then : Return enumDockType.Appendix8_Overall_CaseII
            ElseIf objType = GetType(frmAppendix30B_A4_Downlink) Then : Return enumDockType.Appendix30B_Annex4_Downlink
            ElseIf objType = GetType(frmAppendix30B_A4_Uplink) Then : Return enumDockType.Appendix30B_Annex4_Uplink
            ElseIf objType = GetType(frmAppendix30B_A4_Aggregate) Then : Return enumDockType.Appendix30B_Annex4_Aggregate
            ElseIf objType = GetType(frmCI_Downlink) Then : Return enumDockType.CI_Downlink
            ElseIf objType = GetType(frmCI_Uplink) Then : Return enumDockType.CI_Uplink
            ElseIf objType = GetType(frmCI_Bi) Then : Return enumDockType.CI_Bi
            ElseIf objType = GetType(frmBeamPlotter) Then : Return enumDockType.BeamPlotter
            ElseIf objType = GetType(frmAnalysis_PFDDownlink) Then : Return enumDockType.Analysis_PFDDownlink
            ElseIf objType = GetType(frmAnalysis_Appendix8) Then : Return enumDockType.Analysis_Appendix8
            ElseIf objType = GetType(frmAnalysis_Appendix30B_A4) Then : Return enumDockType.Analysis_Appendxi30B_A4
            ElseIf objType = GetType(frmAnalysis_CI) Then : Return enumDockType.Analysis_CI
            ElseIf objType = GetType(frmAnalysis_TLE) Then : Return enumDockType.Analysis_TLE
            ElseIf objType = GetType(frmSpaceTrackUCSSummary) Then : Return enumDockType.SpaceTrackUCSSummary
            ElseIf objType = GetType(frmArticle5_SummaryFiltered) Then : Return enumDockType.Article5SummaryFiltered
            ElseIf objType = GetType(frmArticle5_Summary) Then : Return enumDockType.Article5Summary
            ElseIf objType = GetType(frmSNLBIU_DataSummary) Then : Return enumDockType.SNLBIUSummary
            ElseIf objType = GetType(frmSNLSUS_DataSummary) Then : Return enumDockType.SNLSUSSummary
            ElseIf objType = GetType(frmSNLRes40_DataSummary) Then : Return enumDockType.SNLRes40Summary
            Else : Return enumDockType.None
            End If
        End Function

        ''' <summary>
        ''' Must stay the inverse of EnumDockTypeFromForm, or a tab would reload as a different form
        ''' class than the one saved. Each call returns a new, unshown form.
        ''' </summary>
        Private Function EnumDockTypeToForm(ByVal obj As enumDockType) As frmDock
            Select Case obj
                Case enumDockType.DatabaseSchema : Return New frmDatabaseSchema()
                Case enumDockType.DatabaseBrowser : Return New frmDatabaseBrowser()
                Case enumDockType.WebBrowser : Return New frmWebBrowser()
                Case enumDockType.SNLBSummary : Return New frmSNLB_DataSummary()
                Case enumDockType.SNLCSummary : Return New frmSNLC_DataSummary()
                Case enumDockType.SRSSNLBSummary : Return New frmSRSSNLBSummary()
                Case enumDockType.UCSSummary : Return New frmUCS_DataSummary()
                Case enumDockType.Options : Return New frmOptions()
                Case enumDockType.IFICProcessing : Return New frmIFICProcessing()
                Case enumDockType.FreqPlotter : Return New frmFreqPlotter()
                Case enumDockType.ESAntennaPlotter : Return New frmESAntennaPlotter()
                Case enumDockType.PFD_Downlink : Return New frmPFD_Downlink()
                Case enumDockType.Appendix8_Downlink : Return New frmAppendix8_Downlink()
                Case enumDockType.Appendix8_Uplink : Return New frmAppendix8_Uplink()
                Case enumDockType.Appendix8_Bidirectional : Return New frmAppendix8_Bi()
                Case enumDockType.Appendix8_Overall_CaseI : Return New frmAppendix8_Overall_CaseI()
                Case enumDockType.Appendix8_Overall_CaseII : Return New frmAppendix8_Overall_CaseII()
                Case enumDockType.Appendix30B_Annex4_Downlink : Return New frmAppendix30B_A4_Downlink()
                Case enumDockType.Appendix30B_Annex4_Uplink : Return New frmAppendix30B_A4_Uplink()
                Case enumDockType.Appendix30B_Annex4_Aggregate : Return New frmAppendix30B_A4_Aggregate()
                Case enumDockType.CI_Downlink : Return New frmCI_Downlink()
                Case enumDockType.CI_Uplink : Return New frmCI_Uplink()
                Case enumDockType.CI_Bi : Return New frmCI_Bi()
                Case enumDockType.BeamPlotter : Return New frmBeamPlotter()
                Case enumDockType.Analysis_PFDDownlink : Return New frmAnalysis_PFDDownlink()
                Case enumDockType.Analysis_Appendix8 : Return New frmAnalysis_Appendix8()
                Case enumDockType.Analysis_Appendxi30B_A4 : Return New frmAnalysis_Appendix30B_A4()
                Case enumDockType.Analysis_CI : Return New frmAnalysis_CI()
                Case enumDockType.Analysis_TLE : Return New frmAnalysis_TLE()
                Case enumDockType.SpaceTrackUCSSummary : Return New frmSpaceTrackUCSSummary()
                Case enumDockType.Article5SummaryFiltered : Return New frmArticle5_SummaryFiltered()
                Case enumDockType.Article5Summary : Return New frmArticle5_Summary()
                Case enumDockType.SNLBIUSummary : Return New frmSNLBIU_DataSummary()
                Case enumDockType.SNLSUSSummary : Return New frmSNLSUS_DataSummary()
                Case enumDockType.SNLRes40Summary : Return New frmSNLRes40_DataSummary()
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Matches the stored text against each member's ToString name. Any unknown or misspelt
        ''' name becomes None, and that tab cannot be recreated.
        ''' </summary>
        Private Function EnumDockTypeFromString(ByVal strDockType As String) As enumDockType
            Select Case strDockType
                Case enumDockType.DatabaseSchema.ToString() : Return enumDockType.DatabaseSchema
                Case enumDockType.DatabaseBrowser.ToString() : Return enumDockType.DatabaseBrowser
                Case enumDockType.WebBrowser.ToString() : Return enumDockType.WebBrowser
                Case enumDockType.SNLBSummary.ToString() : Return enumDockType.SNLBSummary
                Case enumDockType.SNLCSummary.ToString() : Return enumDockType.SNLCSummary
                Case enumDockType.SRSSNLBSummary.ToString() : Return enumDockType.SRSSNLBSummary
                Case enumDockType.UCSSummary.ToString() : Return enumDockType.UCSSummary
                Case enumDockType.Options.ToString() : Return enumDockType.Options
                Case enumDockType.IFICProcessing.ToString() : Return enumDockType.IFICProcessing
                Case enumDockType.FreqPlotter.ToString() : Return enumDockType.FreqPlotter
                Case enumDockType.ESAntennaPlotter.ToString() : Return enumDockType.ESAntennaPlotter
                Case enumDockType.PFD_Downlink.ToString() : Return enumDockType.PFD_Downlink
                Case enumDockType.Appendix8_Downlink.ToString() : Return enumDockType.Appendix8_Downlink
                Case enumDockType.Appendix8_Uplink.ToString() : Return enumDockType.Appendix8_Uplink
                Case enumDockType.Appendix8_Bidirectional.ToString() : Return enumDockType.Appendix8_Bidirectional
                Case enumDockType.Appendix8_Overall_CaseI.ToString() : Return enumDockType.Appendix8_Overall_CaseI
                Case enumDockType.Appendix8_Overall_CaseII.ToString() : Return enumDockType.Appendix8_Overall_CaseII
                Case enumDockType.Appendix30B_Annex4_Downlink.ToString() : Return enumDockType.Appendix30B_Annex4_Downlink
                Case enumDockType.Appendix30B_Annex4_Uplink.ToString() : Return enumDockType.Appendix30B_Annex4_Uplink
                Case enumDockType.Appendix30B_Annex4_Aggregate.ToString() : Return enumDockType.Appendix30B_Annex4_Aggregate
                Case enumDockType.CI_Downlink.ToString() : Return enumDockType.CI_Downlink
                Case enumDockType.CI_Uplink.ToString() : Return enumDockType.CI_Uplink
                Case enumDockType.CI_Bi.ToString() : Return enumDockType.CI_Bi
                Case enumDockType.BeamPlotter.ToString() : Return enumDockType.BeamPlotter
                Case enumDockType.Analysis_PFDDownlink.ToString() : Return enumDockType.Analysis_PFDDownlink
                Case enumDockType.Analysis_Appendix8.ToString() : Return enumDockType.Analysis_Appendix8
                Case enumDockType.Analysis_Appendxi30B_A4.ToString() : Return enumDockType.Analysis_Appendxi30B_A4
                Case enumDockType.Analysis_CI.ToString() : Return enumDockType.Analysis_CI
                Case enumDockType.Analysis_TLE.ToString() : Return enumDockType.Analysis_TLE
                Case enumDockType.SpaceTrackUCSSummary.ToString() : Return enumDockType.SpaceTrackUCSSummary
                Case enumDockType.Article5SummaryFiltered.ToString() : Return enumDockType.Article5SummaryFiltered
                Case enumDockType.Article5Summary.ToString() : Return enumDockType.Article5Summary
                Case enumDockType.SNLBIUSummary.ToString() : Return enumDockType.SNLBIUSummary
                Case enumDockType.SNLSUSSummary.ToString() : Return enumDockType.SNLSUSSummary
                Case enumDockType.SNLRes40Summary.ToString() : Return enumDockType.SNLRes40Summary
                Case Else : Return enumDockType.None
            End Select
        End Function

        ''' <summary>
        ''' Writes the member name, which EnumDockTypeFromString reverses.
        ''' </summary>
        Private Function EnumDockTypeToString(ByVal obj As enumDockType) As String
            Return obj.ToString()
        End Function

        ''' <summary>
        ''' Exact type matching again. All twelve PFD, AP8, AP30B and C/I calculation forms share
        ''' the Calculation icon, and frmSRSSNLBSummary reuses the SNLBSummary icon.
        ''' frmDatabaseSchema and frmDatabaseBrowser are not listed, so they get None and a Nothing
        ''' icon.
        ''' </summary>
        Private Function EnumIconTypeFromForm(ByVal obj As frmDock) As enumIconType
            Dim objType As System.Type = obj.GetType()

            If objType = GetType(frmWebBrowser) Then : Return enumIconType.WebBrowser
            ElseIf objType = GetType(frmSNLB_DataSummary) Then : Return enumIconType.SNLBSummary
            ElseIf objType = GetType(frmSNLC_DataSummary) Then : Return enumIconType.SNLCSummary
            ElseIf objType = GetType(frmUCS_DataSummary) Then : Return enumIconType.UCSSummary
            ElseIf objType = GetType(frmOptions) Then : Return enumIconType.Options
            ElseIf objType = GetType(frmIFICProcessing) Then : Return enumIconType.IFICProcessing
            ElseIf objType = GetType(frmFreqPlotter) Then : Return enumIconType.FreqPlotter
            ElseIf objType = GetType(frmESAntennaPlotter) Then : Return enumIconType.ESAntennaPlotter
            ElseIf objType = GetType(frmPFD_Downlink) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmAppendix8_Downlink) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmAppendix8_Uplink) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmAppendix8_Bi) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmAppendix8_Overall_CaseI) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmAppendix8_Overall_CaseII) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmAppendix30B_A4_Downlink) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmAppendix30B_A4_Uplink) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmAppendix30B_A4_Aggregate) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmCI_Downlink) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmCI_Uplink) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmCI_Bi) Then : Return enumIconType.Calculation
            ElseIf objType = GetType(frmBeamPlotter) Then : Return enumIconType.BeamPlotter
            ElseIf objType = GetType(frmAnalysis_PFDDownlink) Then : Return enumIconType.Analysis_PFDDownlink
            ElseIf objType = GetType(frmAnalysis_Appendix8) Then : Return enumIconType.Analysis_AP8
            ElseIf objType = GetType(frmAnalysis_Appendix30B_A4) Then : Return enumIconType.Analysis_AP30B
            ElseIf objType = GetType(frmAnalysis_CI) Then : Return enumIconType.Analysis_CI
            ElseIf objType = GetType(frmAnalysis_TLE) Then : Return enumIconType.Analysis_TLE
            ElseIf objType = GetType(frmSpaceTrackUCSSummary) Then : Return enumIconType.SpaceTrackUCSSummary
            ElseIf objType = GetType(frmArticle5_SummaryFiltered) Then : Return enumIconType.Article5SummaryFiltered
            ElseIf objType = GetType(frmArticle5_Summary) Then : Return enumIconType.Article5Summary
            ElseIf objType = GetType(frmSNLBIU_DataSummary) Then : Return enumIconType.SNLBIUSummary
            ElseIf objType = GetType(frmSNLSUS_DataSummary) Then : Return enumIconType.SNLSUSSummary
            ElseIf objType = GetType(frmSRSSNLBSummary) Then : Return enumIconType.SNLBSummary
            ElseIf objType = GetType(frmSNLRes40_DataSummary) Then : Return enumIconType.SNLRes40Summary
            Else : Return enumIconType.None
            End If
        End Function

        ''' <summary>
        ''' Accepts every named icon member, including those EnumIconTypeFromForm never produces.
        ''' Any other text becomes None.
        ''' </summary>
        Private Function EnumIconTypeFromString(ByVal strIconType As String) As enumIconType
            Select Case strIconType
                Case enumIconType.Help.ToString() : Return enumIconType.Help
                Case enumIconType.ESAntennaPlotter.ToString() : Return enumIconType.ESAntennaPlotter
                Case enumIconType.BeamPlotter.ToString() : Return enumIconType.BeamPlotter
                Case enumIconType.FreqPlotter.ToString() : Return enumIconType.FreqPlotter
                Case enumIconType.Analysis_AP30B.ToString() : Return enumIconType.Analysis_AP30B
                Case enumIconType.Analysis_AP8.ToString() : Return enumIconType.Analysis_AP8
                Case enumIconType.Analysis_CI.ToString() : Return enumIconType.Analysis_CI
                Case enumIconType.Calculation.ToString() : Return enumIconType.Calculation
                Case enumIconType.DatabaseSNS5_2.ToString() : Return enumIconType.DatabaseSNS5_2
                Case enumIconType.DatabaseSNS6_0.ToString() : Return enumIconType.DatabaseSNS6_0
                Case enumIconType.DatabaseSNS6_1.ToString() : Return enumIconType.DatabaseSNS6_1
                Case enumIconType.DatabaseSNS7_0.ToString() : Return enumIconType.DatabaseSNS7_0
                Case enumIconType.DatabaseSNS8_0.ToString() : Return enumIconType.DatabaseSNS8_0
                Case enumIconType.DatabaseSNS9_0.ToString() : Return enumIconType.DatabaseSNS9_0
                Case enumIconType.DatabaseSNS9_1.ToString() : Return enumIconType.DatabaseSNS9_1
                Case enumIconType.DatabaseSNS10_0.ToString() : Return enumIconType.DatabaseSNS10_0
                Case enumIconType.DatabaseSNLB.ToString() : Return enumIconType.DatabaseSNLB
                Case enumIconType.DatabaseSNLC.ToString() : Return enumIconType.DatabaseSNLC
                Case enumIconType.DatabaseUCS.ToString() : Return enumIconType.DatabaseUCS
                Case enumIconType.DatabaseArt5.ToString() : Return enumIconType.DatabaseArt5
                Case enumIconType.WebBrowser.ToString() : Return enumIconType.WebBrowser
                Case enumIconType.SNLBSummary.ToString() : Return enumIconType.SNLBSummary
                Case enumIconType.SNLCSummary.ToString() : Return enumIconType.SNLCSummary
                Case enumIconType.UCSSummary.ToString() : Return enumIconType.UCSSummary
                Case enumIconType.Options.ToString() : Return enumIconType.Options
                Case enumIconType.IFICProcessing.ToString() : Return enumIconType.IFICProcessing
                Case enumIconType.Analysis_PFDDownlink.ToString() : Return enumIconType.Analysis_PFDDownlink
                Case enumIconType.Analysis_TLE.ToString() : Return enumIconType.Analysis_TLE
                Case enumIconType.SpaceTrackUCSSummary.ToString() : Return enumIconType.SpaceTrackUCSSummary
                Case enumIconType.Article5Summary.ToString() : Return enumIconType.Article5Summary
                Case enumIconType.Article5SummaryFiltered.ToString() : Return enumIconType.Article5SummaryFiltered
                Case enumIconType.DatabaseSNLBIU.ToString() : Return enumIconType.DatabaseSNLBIU
                Case enumIconType.DatabaseSpaceTrack.ToString() : Return enumIconType.DatabaseSpaceTrack
                Case enumIconType.DatabaseSNLSUS.ToString() : Return enumIconType.DatabaseSNLSUS
                Case enumIconType.SNLBIUSummary.ToString() : Return enumIconType.SNLBIUSummary
                Case enumIconType.SNLSUSSummary.ToString() : Return enumIconType.SNLSUSSummary
                Case enumIconType.DatabaseSNLRes40.ToString() : Return enumIconType.DatabaseSNLRes40
                Case enumIconType.SNLRes40Summary.ToString() : Return enumIconType.SNLRes40Summary
                Case Else : Return enumIconType.None
            End Select
        End Function

        ''' <summary>
        ''' The name written here is what EnumIconTypeFromString matches on reload.
        ''' </summary>
        Private Function EnumIconTypeToString(ByVal obj As enumIconType) As String
            Return obj.ToString()
        End Function

    End Class

    ''' <summary>
    ''' Serializable snapshot of one tab, used both for .scdata files and for the reopen stack. It
    ''' holds the persist string, the form's SaveData payload and, optionally, its layout Settings.
    ''' ShowForm rebuilds a new form from these.
    ''' </summary>
    <Serializable>
    Public Class Data

        ''' <summary>
        ''' Produced by GetPersistString. It is the only part needed to recreate the right form
        ''' class with its caption, icon and metadata.
        ''' </summary>
        Public persistString As String
        ''' <summary>
        ''' Payload returned by frmDockInterface.SaveData, later handed to Initialize on the
        ''' recreated form. It may be Nothing.
        ''' </summary>
        Public bjj As Object

        ''' <summary>
        ''' OptionalField lets a serialized stream without this field still deserialize. The field
        ''' is then left at Nothing, and ShowForm passes Nothing on to the form.
        ''' </summary>
        <OptionalField(VersionAdded:=2)>
        Public settingsForm As Settings = Nothing 'This field was added in version 2.

        ''' <summary>
        ''' Accepts only forms that are both frmDock and frmDockInterface and throws otherwise. It
        ''' reads the persist string first, then the payload, then, only when CanSaveLayout allows
        ''' it, the layout Settings.
        ''' </summary>
        Public Sub New(ByVal frm As WeifenLuo.WinFormsUI.Docking.IDockContent)

            If TypeOf frm Is frmDock Then
                Me.persistString = CType(frm, frmDock).GetPersistString()
                If TypeOf frm Is frmDockInterface Then
                    Dim Data As Object = CType(frm, frmDockInterface).SaveData()
                    ' A Nothing payload is accepted; a payload whose runtime type is not marked
                    ' serializable aborts the snapshot with an exception.
                    If Data IsNot Nothing AndAlso Data.GetType().IsSerializable = False Then
                        Throw New Exception("Data must be serializable")
                    End If
                    Me.bjj = Data

                    ' Options tabs skip this, so their snapshots carry no Settings.
                    If CType(frm, frmDock).objMetaData.CanSaveLayout = True Then
                        settingsForm = New Settings()
                        settingsForm.SaveFormSettings(CType(frm, frmDock), "", False, False)
                    End If

                Else
                    Throw New Exception("Form passed must be of type frmDockInterface")
                End If
            Else
                Throw New Exception("Form passed must be of type frmDock")
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds a new form from the stored persist string, gives it a new key, attaches the
        ''' saved Settings, docks it in the given panel, and finally passes the payload to
        ''' Initialize.
        ''' </summary>
        Public Sub ShowForm(ByVal dockPanel As WeifenLuo.WinFormsUI.Docking.DockPanel)
            ' Returns Nothing when the stored dock type is unknown or the string is too short. The
            ' type tests below then fail and the frmDock exception is thrown.
            Dim content As WeifenLuo.WinFormsUI.Docking.IDockContent = GetContentFromPersistString(persistString)

            If TypeOf content Is frmDock Then
                If TypeOf content Is frmDockInterface Then
                    ' The persist string still carries the original tab's key, so a new one is
                    ' made before the form is shown.
                    CType(content, frmDock).objMetaData.ReGenerateKey()
                    ' Assigned before Show, so the Settings are already in place when the form's
                    ' Load runs.
                    CType(content, frmDock).settingsForm = Me.settingsForm

                    ' Showing the form raises its Load event, so Initialize below runs on a form
                    ' that has already loaded.
                    CType(content, frmDock).Show(dockPanel)
                    CType(content, frmDockInterface).Initialize(Me.bjj)

                Else
                    Throw New Exception("Form passed must be of type frmDockInterface")
                End If
            Else
                Throw New Exception("Form passed must be of type frmDock")
            End If
        End Sub
    End Class

    ''' <summary>
    ''' frmDock_FormClosing only records a closing tab for reopening when this is True.
    ''' </summary>
    Public Property IsInitialized As Boolean = False
    Public Property IsLocked As Boolean = False
    ''' <summary>
    ''' Set either by CreateForm before the form loads or by frmDock_Load. Key, SetIcon and
    ''' GetPersistString each handle it being Nothing.
    ''' </summary>
    Public Property objMetaData As MetaData
    ''' <summary>
    ''' Per-tab layout Settings handed over by Data.ShowForm. It stays Nothing for tabs opened any
    ''' other way.
    ''' </summary>
    Public Property settingsForm As Settings = Nothing

    ''' <summary>
    ''' The shared stack's capacity is set on every construction, always to the same value.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        lastClosedTab.MaxCapacity = 5
    End Sub

    ''' <summary>
    ''' Does nothing until metadata exists. With enumIcon None it sets the icon to Nothing.
    ''' </summary>
    Public Sub SetIcon()
        If objMetaData IsNot Nothing Then
            'Set the icon.
            Me.Icon = objMetaData.ToIcon()
        End If
    End Sub

    ''' <summary>
    ''' Requires objMetaData to be set, otherwise the assignment throws NullReferenceException.
    ''' Because ToPersistString writes enumIcon, the new icon also survives saving and reopening.
    ''' </summary>
    Public Sub UpdateIcon(ByVal obj As MetaData.enumIconType)
        objMetaData.enumIcon = obj
        SetIcon()
    End Sub

    ''' <summary>
    ''' Empty until metadata exists, which is normally from Load onward.
    ''' </summary>
    ReadOnly Property Key As String
        Get
            If objMetaData Is Nothing Then
                Return ""
            Else
                Return objMetaData.strKey
            End If
        End Get
    End Property

    ''' <summary>
    ''' Stores layout in the application-wide settings under the form's Name. All tabs sharing that
    ''' Name therefore share one saved layout, unlike the per-tab Settings held in Data.
    ''' </summary>
    Public Shared Sub SaveLayout(ByVal obj As frmDock)
        Main.APP_SETTINGS.SaveFormSettings(obj, obj.Name, False, False)
    End Sub

    ''' <summary>
    ''' Parses a persist string into new MetaData and builds the matching form with that metadata
    ''' attached. It returns Nothing for strings with fewer than four fields or an unknown dock
    ''' type.
    ''' </summary>
    Public Shared Function GetContentFromPersistString(ByVal strPersist As String) As WeifenLuo.WinFormsUI.Docking.IDockContent
        Dim objMetaData As MetaData = New MetaData(strPersist)
        Return objMetaData.CreateForm()
    End Function

    ''' <summary>
    ''' Save Content to tab object.
    ''' </summary>
    ''' <param name="obj">Content to save.</param>
    Public Shared Sub SaveTab(ByVal obj As WeifenLuo.WinFormsUI.Docking.IDockContent)
        'Note: Serialization was chosen to allow for maximum flexability with respect to the future format of tabs.
        'i.e. changes within the programmes classes will not effect the saved classes making it backwards compatible.
        Dim strFile As String = ""
        ' Nothing is saved if the dialog is cancelled. The Data constructor throws for forms that
        ' are not frmDockInterface, and that exception is not caught here.
        If Main.SaveFileDialog(strFile, Nothing, "Save " & CType(obj, frmDock).Text, "ZendaDor Data (*.scdata)|*.scdata") Then Main.SaveToSerialization(strFile, New Data(obj))
    End Sub

    ''' <summary>
    ''' Load content into specified dockpanel.
    ''' </summary>
    ''' <param name="dockpanel">Dock panel to load into.</param>
    ''' <param name="owner">Form that is executing the loading tasks.</param>
    Public Shared Sub LoadTab(ByVal dockpanel As WeifenLuo.WinFormsUI.Docking.DockPanel, ByVal owner As Form)
        ' Receives the chosen path from the dialog call; it stays empty when the dialog is
        ' cancelled.
        Dim strFile As String = ""
        If Main.OpenFileDialog(strFile, Nothing, "Load ZendaDor Data", "ZendaDor Data (*.scdata)|*.scdata") Then

            ' The wait cursor is reset in Finally on both the success and the failure path.
            dockpanel.Cursor = Cursors.WaitCursor

            Try
                ' Deserialized content that is not a Data object is ignored without any message.
                Dim objData As Object = Main.LoadFromSerialization(strFile, Nothing)
                If TypeOf objData Is Data Then CType(objData, Data).ShowForm(dockpanel)
            Catch ex As Exception
                ' Any failure, whether in deserializing or in rebuilding the form, lands here.
                ' Button2 is the "Contact Support" choice.
                If Main.MessageBox(owner,
                                   "frmDock.LoadTab.Error",
                                   "Error Loading Tab",
                                   frmMessage.enumMessage.typError,
                                   "An error occurred trying to load the tab." & vbCrLf & vbCrLf & "This can happen with ZendaDor data created in previous versions of ZendaDor where that data is no longer compatible. Please contact support if you require help with this.",
                                   frmMessage.enumButton.Button2,
                                   "Cancel",
                                   "Contact Support",
                                   "",
                                   "",
                                   False) = frmMessage.enumButton.Button2 Then

                    ' The support request carries only the fixed error id and the exception
                    ' message.
                    Dim strSubject As String = "ZendaDor Support Request"
                    Dim strBody As String = "Error Message: frmDock.LoadTab.Error. " & vbCrLf & "Error: " & ex.Message
                    Main.ContactSupport(strSubject, strBody)
                End If
            Finally
                dockpanel.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Updates both the form caption and strText, so the new name is also written into later
    ''' persist strings.
    ''' </summary>
    Public Shared Sub RenameTab(ByVal obj As frmDock)
        Using frm As frmInputText = New frmInputText()
            ' Attached before ShowDialog so the dialog validates every entry against the "|" rule.
            AddHandler frm.ValidateData, AddressOf ValidateRename
            frm.Initialize("Rename " & obj.Text, "Tab Name", obj.Text, "")
            If frm.ShowDialog(obj) = DialogResult.OK Then
                obj.Text = frm.Data
                obj.objMetaData.strText = frm.Data
            End If
        End Using
    End Sub

    ''' <summary>
    ''' "|" is the persist-string separator. Example: the name "A|B" would save as
    ''' "...|A|B|&lt;key&gt;|..." and reload with text "A", key "B", and the real key read as the
    ''' icon name, giving None.
    ''' </summary>
    Private Shared Sub ValidateRename(ByVal sender As Object, ByVal e As frmInputText.ValidateEventArgs)
        If TypeOf (sender) Is frmInputText AndAlso CType(sender, frmInputText).Data.Contains("|") Then
            e.strError = "Cannot specify the following characters: '|'"
        End If
    End Sub

    ''' <summary>
    ''' DockPanelSuite calls this when saving a panel layout. Returning "" before metadata exists
    ''' writes an entry that GetContentFromPersistString cannot turn back into a form.
    ''' </summary>
    Protected Overrides Function GetPersistString() As String
        If objMetaData Is Nothing Then Return ""
        Return objMetaData.ToPersistString()
    End Function

    ''' <summary>
    ''' Forms created by CreateForm arrive with metadata and keep it. Forms created directly with
    ''' New get fresh metadata here, including a new key, the creation time and their icon.
    ''' </summary>
    Private Sub frmDock_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If TypeOf sender Is frmDock Then
            Dim frm As frmDock = CType(sender, frmDock)
            'Generate a new metadata setting if one does not exist.
            If frm.objMetaData Is Nothing Then
                frm.objMetaData = New MetaData(frm)
            End If
        End If

        'Required to make nice docking possible.
        Me.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Document
    End Sub

    ''' <summary>
    ''' Disables the items first and then enables each one whose condition holds, so no state from a
    ''' previous opening carries over. mnuProperties is assigned directly at the end, and mnuLoad is
    ''' not changed here.
    ''' </summary>
    Private Sub context_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles context.Opening
        'Reset All.
        mnuClose.Enabled = False
        mnuCloseOther.Enabled = False
        mnuReOpen.Enabled = False
        mnuNewHorizontal.Enabled = False
        mnuNewVertical.Enabled = False
        mnuSave.Enabled = False
        mnuSaveLayout.Enabled = False
        mnuClone.Enabled = False
        mnuRename.Enabled = False

        ' A tab that is not docked in a panel cannot be closed from this menu.
        If DockPanel IsNot Nothing Then mnuClose.Enabled = True
        ' The count includes this tab, so at least one other content must be present before
        ' closing others or splitting makes sense.
        If DockPanel IsNot Nothing AndAlso DockPanel.Contents.Count > 1 Then
            mnuCloseOther.Enabled = True
            mnuNewHorizontal.Enabled = True
            mnuNewVertical.Enabled = True
        End If
        ' Enabled only while Peek yields an entry on the shared stack, which may come from any
        ' tab.
        mnuReOpen.Enabled = lastClosedTab.Peek() IsNot Nothing
        mnuRename.Enabled = objMetaData.CanRename
        mnuSave.Enabled = objMetaData.CanSave
        mnuSaveLayout.Enabled = objMetaData.CanSaveLayout
        mnuClone.Enabled = objMetaData.CanClone
        mnuProperties.Enabled = objMetaData.CanProperties
    End Sub

    ''' <summary>
    ''' One handler serves every menu item and dispatches on the clicked item's Name.
    ''' </summary>
    Private Sub mnu_Click(sender As Object, e As EventArgs) Handles mnuClose.Click, mnuCloseOther.Click, mnuReOpen.Click, mnuRename.Click, mnuNewHorizontal.Click, mnuNewVertical.Click, mnuSave.Click, mnuLoad.Click, mnuClone.Click, mnuSaveLayout.Click, mnuProperties.Click

        Dim strName As String = CType(sender, ToolStripMenuItem).Name
        If strName = mnuClose.Name Then
            Me.Close()

        ElseIf strName = mnuCloseOther.Name Then
            ' Button2 is the "Yes" choice.
            If Main.MessageBoxChkShow(Me, "frmDock.CloseAllButThis", "Close all tabs but this one", frmMessage.enumMessage.typInformation, "This will close every tab that you have open with the exception of the currently selected tab." & vbCrLf & vbCrLf & "Are you sure you want to do this?", frmMessage.enumButton.Button1, "No", "Yes", "") = frmMessage.enumButton.Button2 Then
                ' ToArray takes a snapshot, because closing a document changes DockPanel.Documents
                ' while the loop is still running.
                For Each frm As Form In DockPanel.Documents.ToArray()
                    If frm IsNot Me Then frm.Close()
                Next
            End If

        ElseIf strName = mnuReOpen.Name Then
            ' Pop removes the entry before ShowForm runs, so a snapshot that fails to rebuild is
            ' lost from the stack.
            If lastClosedTab.Peek() IsNot Nothing Then
                Me.Cursor = Cursors.WaitCursor
                ' The cursor is restored in Finally, and any exception from ShowForm still
                ' propagates to the caller.
                Try
                    lastClosedTab.Pop().ShowForm(DockPanel)
                Catch ex As Exception
                    Throw
                Finally
                    Me.Cursor = Cursors.Default
                End Try
            End If

        ElseIf strName = mnuRename.Name Then
            RenameTab(Me)

        ElseIf strName = mnuNewHorizontal.Name Then
            ' Moves this tab into a new pane placed above its current pane and taking half of its
            ' space, giving a horizontal split.
            Dim DockWindow As frmDock = Me
            Dim dockPaneNew As WeifenLuo.WinFormsUI.Docking.DockPane
            dockPaneNew = DockWindow.Pane
            DockWindow.Show(dockPaneNew, WeifenLuo.WinFormsUI.Docking.DockAlignment.Top, 0.5) 'Looks better.

        ElseIf strName = mnuNewVertical.Name Then
            ' Same as the horizontal case, but the new pane goes to the left, giving a vertical
            ' split.
            Dim DockWindow As frmDock = Me
            Dim dockPaneNew As WeifenLuo.WinFormsUI.Docking.DockPane
            dockPaneNew = DockWindow.Pane
            DockWindow.Show(dockPaneNew, WeifenLuo.WinFormsUI.Docking.DockAlignment.Left, 0.5)

        ElseIf strName = mnuSave.Name Then
            ' Only forms that are frmDockInterface can be saved; SaveTab's Data constructor throws
            ' for others.
            SaveTab(Me)

        ElseIf strName = mnuLoad.Name Then
            ' Loads into this tab's dock panel and uses this tab as the owner for error messages.
            LoadTab(DockPanel, Me)

        ElseIf strName = mnuClone.Name Then
            ' Makes a copy from this tab's SaveData payload plus its persist string. The copy
            ' therefore has the same caption, icon, creation time, version and description, but no
            ' per-tab Settings.
            Dim frm As frmDock = Me
            If TypeOf frm Is frmDockInterface Then
                Dim result = CType(frm, frmDockInterface).SaveData()
                Dim strPersist As String = GetPersistString() 'To copy backgrounds etc.
                Dim frmInt As WeifenLuo.WinFormsUI.Docking.IDockContent = GetContentFromPersistString(strPersist)
                If TypeOf frmInt Is frmDockInterface Then
                    ' The parsed string still holds this tab's key, so the copy gets a new one
                    ' before it is opened.
                    CType(frmInt, frmDock).objMetaData.ReGenerateKey()
                    OpenFormInDockPanel(DockPanel, frmInt, result)
                End If
            End If

        ElseIf strName = mnuSaveLayout.Name Then
            ' Writes to the application-wide settings, not to this tab's settingsForm.
            SaveLayout(Me)

        ElseIf strName = mnuProperties.Name Then
            ' On OK, a MetaData result replaces this tab's metadata, and UpdateForm then copies
            ' its caption onto the form. The icon is left as it was.
            Using frmT As frmProperties = New frmProperties()
                frmT.Initialize(Me, "", Me.DockPanel)
                If frmT.ShowDialog() = DialogResult.OK Then
                    If TypeOf frmT.Result Is frmDock.MetaData Then
                        Me.objMetaData = frmT.Result
                        objMetaData.UpdateForm(Me)
                    End If
                End If

            End Using

        End If

    End Sub

    ''' <summary>
    ''' The snapshot is taken while the form still exists, so SaveData sees its current state.
    ''' Options tabs fail CanSave and are never pushed onto the reopen stack.
    ''' </summary>
    Private Sub frmDock_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If IsInitialized AndAlso objMetaData.CanSave() Then lastClosedTab.Push(New Data(Me))
    End Sub

End Class
