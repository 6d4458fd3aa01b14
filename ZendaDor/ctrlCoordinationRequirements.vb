''' <summary>
''' Host panel for one special-section item. It is itself a CoordinationRequirements and holds one
''' child view per provision tab, each also a CoordinationRequirements. Every child event is
''' re-raised from here with this control as sender, so listeners cannot tell which tab raised it.
''' </summary>
Public Class ctrlCoordinationRequirements
    Implements IFIC_Processing.CoordinationRequirements

#Region "Public Properties"
    ''' <summary>
    ''' Replaced by UpdateData on every call and passed to the 23.13B and AP30B 6.6 group views.
    ''' </summary>
    Public Countries As New List(Of String)
#End Region

#Region "Browse Events"
    ''' <summary>
    ''' Declared with Implements, so a parent that holds this control as a CoordinationRequirements
    ''' subscribes exactly as it would to a single child view. Inside the class it is raised only
    ''' through OnBrowseToHomeData, which in turn is called only when a registered child raises the
    ''' same event.
    ''' </summary>
    Public Event BrowseToHomeData As EventHandler(Of IFIC_Processing.HomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData As EventHandler(Of IFIC_Processing.InterfererDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.BrowseToInterfererData

    ''' <summary>
    ''' The three request events carry a child's demand for home or index data outward. This control
    ''' only passes them on and supplies no data itself, so any reply has to come from whoever
    ''' handles them on the parent side, using the args object the child created.
    ''' </summary>
    Public Event RequestAllHomeData As EventHandler(Of IFIC_Processing.RequestAllHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData As EventHandler(Of IFIC_Processing.RequestHomeDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData As EventHandler(Of IFIC_Processing.RequestIndexDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.RequestIndexData

    ''' <summary>
    ''' Raised only on behalf of a child. No method in this class raises ShowForm for itself, even
    ''' though GenerateOutputForm and GenerateAnalysisForm below produce a frmDock with an init
    ''' object.
    ''' </summary>
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs) Implements IFIC_Processing.CoordinationRequirements.ShowForm

    ''' <summary>
    ''' Two sources feed this event: the State setter of this control, and every child state change
    ''' passed on by ctrl_StateChanged. The sender is always this control, so listeners can tell the
    ''' two apart only from the StateChangedEventArgs.
    ''' </summary>
    Public Event StateChanged As EventHandler(Of IFIC_Processing.StateChangedEventArgs) Implements IFIC_Processing.CoordinationRequirements.StateChanged

    ''' <summary>
    ''' The error, warning and message events all carry InterfaceDataEventArgs and are passed
    ''' through from children unchanged. This control raises none of them for reasons of its own.
    ''' </summary>
    Public Event ErrorOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred As EventHandler(Of Coordination.InterfaceDataEventArgs) Implements IFIC_Processing.CoordinationRequirements.MessageOccurred
#End Region

#Region "Special Section Properties"
    ''' <summary>
    ''' Set by UpdateData only once an item has passed all status checks.
    ''' </summary>
    Dim iNotice As FilingData.NoticeData   ' I Notice to which this form refers to

    ''' <summary>
    ''' All tab pages and child views are created once with this control and reused for every item.
    ''' UpdateData only adds and removes pages and reinitialises the views.
    ''' </summary>
    Dim tabSummary As New TabPage("Summary")
    ''' <summary>
    ''' None of the WithEvents child fields is named in a Handles clause; tabData.DrawItem is the
    ''' only event handled that way in this class. Child events reach this control solely through
    ''' the AddHandler loop at the end of New.
    ''' </summary>
    Private WithEvents ctrlSummary As New ctrlCoordinationRequirements_Summary

    ''' <summary>
    ''' The asterisk in some captions is part of the displayed text only; nothing here parses it.
    ''' </summary>
    Dim tab93Networks As New TabPage("9.3 Affected Networks*")
    ''' <summary>
    ''' ctrl93Networks and ctrl95BNetworks are two instances of ctrl9_1_AffectedNetworks. Only the
    ''' provision passed to Initialize, No9_3 or No9_5B, tells them apart, and each has its own page
    ''' and therefore its own tab colour.
    ''' </summary>
    Private WithEvents ctrl93Networks As New ctrl9_1_AffectedNetworks
    Dim tab95BNetworks As New TabPage("9.5B Affected Networks*")
    Private WithEvents ctrl95BNetworks As New ctrl9_1_AffectedNetworks

    Dim tab97Networks As New TabPage("9.7 Affected Networks")
    ''' <summary>
    ''' The generic 9.7 pair serves the AP30-30A/F/C and /D sections and every CR section except
    ''' CR/F. It is always initialised with provision No9_7, for both the networks view and the
    ''' group view.
    ''' </summary>
    Private WithEvents ctrl97Networks As New ctrl9_7_AffectedNetworks
    Dim tab97Group As New TabPage("9.7 Group Analysis")
    Private WithEvents ctrl97Group As New ctrl9_7_GroupLevel

    ''' <summary>
    ''' Same captions as the generic 9.7 pair; UpdateData never shows both pairs together.
    ''' </summary>
    Dim tab97Res554Networks As New TabPage("9.7 Affected Networks")
    ''' <summary>
    ''' Unlike the generic pair, both Resolution 554 views are initialised with admin, organisation
    ''' and itemTag only, with no provision argument, although group data for No9_7 decides whether
    ''' they appear.
    ''' </summary>
    Private WithEvents ctrl97Res554Networks As New ctrl9_7_Res554_AffectedNetworks
    Dim tab97Res554Group As New TabPage("9.7 Group Analysis")
    Private WithEvents ctrl97Res554Group As New ctrl9_7_Res554_GroupLevel

    Dim tab941Networks As New TabPage("9.41 Affected Networks")
    ''' <summary>
    ''' Provision 9.41 gets its own instances of the 9.7 view types instead of sharing the 9.7 pair.
    ''' Each instance therefore keeps a separate state, which ctrl_StateChanged copies into its own
    ''' page Tag and so into its own tab colour.
    ''' </summary>
    Private WithEvents ctrl941Networks As New ctrl9_7_AffectedNetworks
    Dim tab941Group As New TabPage("9.41 Group Analysis")
    Private WithEvents ctrl941Group As New ctrl9_7_GroupLevel

    Dim tab97ANetworks As New TabPage("9.7A Affected Networks")
    ''' <summary>
    ''' Only CR sections add the 9.7A and 9.7B pairs. Each view receives its own provision, No9_7A
    ''' or No9_7B, and each pair appears only when group-level data exists for that provision.
    ''' </summary>
    Private WithEvents ctrl97ANetworks As New ctrl9_7A_AffectedNetworks
    Dim tab97AGroup As New TabPage("9.7A Group Analysis")
    Private WithEvents ctrl97AGroup As New ctrl9_7A_GroupLevel

    Dim tab97BNetworks As New TabPage("9.7B Affected Networks")
    Private WithEvents ctrl97BNetworks As New ctrl9_7B_AffectedNetworks
    Dim tab97BGroup As New TabPage("9.7B Group Analysis")
    Private WithEvents ctrl97BGroup As New ctrl9_7B_GroupLevel

    Dim tab2313BGroup As New TabPage("23.13B Group Analysis*")
    ''' <summary>
    ''' ctrl2313BGroup and ctrlAP30B66Group share the type ctrlSA_GroupLevel. They are the only
    ''' views whose Initialize also receives the Countries list: this one with provision No23_13B,
    ''' the other with AP30B_6_6.
    ''' </summary>
    Private WithEvents ctrl2313BGroup As New ctrlSA_GroupLevel

    Dim tabAP3071Networks As New TabPage("AP30#7.1 Affected Networks")
    ''' <summary>
    ''' The AP30#7.1 and AP30A#7.1 pairs take no provision argument in Initialize. Each pair appears
    ''' for AP30-30A/F/C and /D items and for CR items, and only when group-level data exists for
    ''' AP307_1 or AP30A7_1 respectively.
    ''' </summary>
    Private WithEvents ctrlAP3071Networks As New ctrlAP30_A4_AffectedNetworks
    Dim tabAP30Group As New TabPage("AP30#7.1 Group Analysis")
    Private WithEvents ctrlAP30Group As New ctrlAP30_A4_GroupLevel

    Dim tabAP30A71Networks As New TabPage("AP30A#7.1 Affected Networks")
    Private WithEvents ctrlAP30A71Networks As New ctrlAP30A_A4_AffectedNetworks
    Dim tabAP30AGroup As New TabPage("AP30A#7.1 Group Analysis")
    Private WithEvents ctrlAP30AGroup As New ctrlAP30A_A4_GroupLevel

    Dim tab912Networks As New TabPage("9.12 Affected Networks*")
    ''' <summary>
    ''' 9.12, 9.12A and 9.13 each own a separate networks and group instance of the 9.11A types. A
    ''' state reported by one provision's view therefore colours only that provision's tab and never
    ''' another's.
    ''' </summary>
    Private WithEvents ctrl912Networks As New ctrl9_11A_AffectedNetworks
    Dim tab912Group As New TabPage("9.12 Group Analysis")
    Private WithEvents ctrl912Group As New ctrl9_11A_GroupLevel

    Dim tab912ANetworks As New TabPage("9.12A Affected Networks*")
    Private WithEvents ctrl912ANetworks As New ctrl9_11A_AffectedNetworks
    Dim tab912AGroup As New TabPage("9.12A Group Analysis")
    Private WithEvents ctrl912AGroup As New ctrl9_11A_GroupLevel

    Dim tab913Networks As New TabPage("9.13 Affected Networks*")
    Private WithEvents ctrl913Networks As New ctrl9_11A_AffectedNetworks
    Dim tab913Group As New TabPage("9.13 Group Analysis")
    Private WithEvents ctrl913Group As New ctrl9_11A_GroupLevel

    Dim tab921ANetworks As New TabPage("9.21/A Affected Networks*")
    ''' <summary>
    ''' The 9.21/A and 9.21/B views are distinct instances of the 9.21 types, initialised with
    ''' No9_21A and No9_21B respectively. They are tested independently, so both pairs can be on
    ''' screen together.
    ''' </summary>
    Private WithEvents ctrl921ANetworks As New ctrl9_21_AffectedNetworks
    Dim tab921AGroup As New TabPage("9.21/A Group Analysis")
    Private WithEvents ctrl921AGroup As New ctrl9_21_GroupLevel

    Dim tab921BNetworks As New TabPage("9.21/B Affected Networks*")
    Private WithEvents ctrl921BNetworks As New ctrl9_21_AffectedNetworks
    Dim tab921BGroup As New TabPage("9.21/B Group Analysis")
    Private WithEvents ctrl921BGroup As New ctrl9_21_GroupLevel

    Dim tabAP30411ABNetworks As New TabPage("AP30#4.1.1AB Affected Networks")
    ''' <summary>
    ''' The mspace views for AP30#4.1.1AB and AP30#4.2.3C are initialised with a frequency band,
    ''' enumFreqBand.None, instead of a provision. Their tabs depend on the ITU SPS notice list
    ''' together with summary data, not on notice-level data.
    ''' </summary>
    Private WithEvents ctrlAP30411ABNetworks As New ctrlAP30_A1MSpace_AffectedNetworks
    Dim tabAP30411CNetworks As New TabPage("AP30#4.1.1C Affected Networks")
    ''' <summary>
    ''' Six AP30 views share ctrlAP30_A1PFD_AffectedNetworks: 4.1.1C, 4.1.1E, 4.2.3A, 4.2.3B,
    ''' 4.2.3E6 and 4.2.3F. Each is told its provision at Initialize and appears only when
    ''' notice-level data exists for that provision.
    ''' </summary>
    Private WithEvents ctrlAP30411CNetworks As New ctrlAP30_A1PFD_AffectedNetworks
    Dim tabAP30411ENetworks As New TabPage("AP30#4.1.1E Affected Networks")
    Private WithEvents ctrlAP30411ENetworks As New ctrlAP30_A1PFD_AffectedNetworks

    Dim tabAP30423ANetworks As New TabPage("AP30#4.2.3A Affected Networks")
    Private WithEvents ctrlAP30423ANetworks As New ctrlAP30_A1PFD_AffectedNetworks
    Dim tabAP30423BNetworks As New TabPage("AP30#4.2.3B Affected Networks")
    Private WithEvents ctrlAP30423BNetworks As New ctrlAP30_A1PFD_AffectedNetworks
    Dim tabAP30423CNetworks As New TabPage("AP30#4.2.3C Affected Networks")
    Private WithEvents ctrlAP30423CNetworks As New ctrlAP30_A1MSpace_AffectedNetworks
    Dim tabAP30423E6Networks As New TabPage("AP30#4.2.3E6 Affected Networks")
    Private WithEvents ctrlAP30423E6Networks As New ctrlAP30_A1PFD_AffectedNetworks
    Dim tabAP30423E7Networks As New TabPage("AP30#4.2.3E7 Affected Networks")
    ''' <summary>
    ''' The 4.2.3E7 view is the only AP30 view of type ctrlAP30_A1AP8_AffectedNetworks. Its
    ''' Initialize takes no provision, although the tab decision tests AP304_2_3E7.
    ''' </summary>
    Private WithEvents ctrlAP30423E7Networks As New ctrlAP30_A1AP8_AffectedNetworks
    Dim tabAP30423FNetworks As New TabPage("AP30#4.2.3F Affected Networks")
    Private WithEvents ctrlAP30423FNetworks As New ctrlAP30_A1PFD_AffectedNetworks

    Dim tabAP30A411AB14Networks As New TabPage("AP30A#4.1.1AB 14G Affected Networks")
    ''' <summary>
    ''' The AP30A 14G and 17G views are two mspace instances, told apart only by the band passed at
    ''' Initialize, Band14G or Band17G. Each tab has its own pair of summary provisions that can
    ''' enable it.
    ''' </summary>
    Private WithEvents ctrlAP30A411AB14Networks As New ctrlAP30A_A1MSpace_AffectedNetworks
    Dim tabAP30A411AB17Networks As New TabPage("AP30A#4.1.1AB 17G Affected Networks")
    Private WithEvents ctrlAP30A411AB17Networks As New ctrlAP30A_A1MSpace_AffectedNetworks
    Dim tabAP30A411CNetworks As New TabPage("AP30A#4.1.1C Affected Networks")
    ''' <summary>
    ''' Four AP30A views share ctrlAP30A_A1_AffectedNetworks: 4.1.1C, 4.1.1D, 4.2.2A and 4.2.2B.
    ''' Each is initialised with its own provision and decided by notice-level data for that
    ''' provision.
    ''' </summary>
    Private WithEvents ctrlAP30A411CNetworks As New ctrlAP30A_A1_AffectedNetworks
    Dim tabAP30A411DNetworks As New TabPage("AP30A#4.1.1D Affected Networks")
    Private WithEvents ctrlAP30A411DNetworks As New ctrlAP30A_A1_AffectedNetworks
    Dim tabAP30A422ANetworks As New TabPage("AP30A#4.2.2A Affected Networks")
    Private WithEvents ctrlAP30A422ANetworks As New ctrlAP30A_A1_AffectedNetworks
    Dim tabAP30A422BNetworks As New TabPage("AP30A#4.2.2B Affected Networks")
    Private WithEvents ctrlAP30A422BNetworks As New ctrlAP30A_A1_AffectedNetworks
    Dim tabAP30A422CNetworks As New TabPage("AP30A#4.2.2C Affected Networks")
    ''' <summary>
    ''' AP30A#4.2.2C is the third AP30A mspace view. It is initialised with band None and shown only
    ''' when the ITU SPS list is non-empty and the AP30_A_4_2_2Cmspace summary has data.
    ''' </summary>
    Private WithEvents ctrlAP30A422CNetworks As New ctrlAP30A_A1MSpace_AffectedNetworks

    Dim tabAP30BAnnex4Networks As New TabPage("AP30B Annex 4 Affected Networks")
    ''' <summary>
    ''' Shown only for AP30B/A6A items with entries in either AP30B notice list; its Initialize
    ''' takes no provision.
    ''' </summary>
    Private WithEvents ctrlAP30BAnnex4Networks As New ctrlAP30B_A4_AffectedNetworks
    Dim tabAP30B66Group As New TabPage("AP30B 6.6 Group Analysis*")
    Private WithEvents ctrlAP30B66Group As New ctrlSA_GroupLevel

    Dim tab11_28_1Networks As New TabPage("11.28.1 Affected Networks*")
    ''' <summary>
    ''' PART I-S is the only section type that adds this tab, and only when notice-level data for
    ''' No11_28_1 exists.
    ''' </summary>
    Private WithEvents ctrl11_28_1Networks As New ctrl11_28_1_AffectedNetworks

    Dim tab9_52_1Networks As New TabPage("9.52.1 Affected Networks*")
    ''' <summary>
    ''' Added for CR items only, after all the group-level pairs, when notice-level data for
    ''' No9_52_1 exists.
    ''' </summary>
    Private WithEvents ctrl9_52_1Networks As New ctrl9_52_1_AffectedNetworks


    ''' <summary>
    ''' Starts as E_NoData, the same value ResetData gives every child.
    ''' </summary>
    Dim _state As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData

    ''' <summary>
    ''' Only this control's own state is stored here. Child states stay with the children and are
    ''' copied into page Tags by ctrl_StateChanged, never into _state.
    ''' </summary>
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(ByVal value As IFIC_Processing.tabState)
            ' The field is written before the event is raised, so a handler that reads State
            ' during the event sees the new value.
            _state = value
            ' StateChanged is raised on every assignment, even when the value is unchanged.
            OnStateChanged(New IFIC_Processing.StateChangedEventArgs(value))
        End Set
    End Property

    ''' <summary>
    ''' Holds every child view, including the summary. New wires their events through this list and
    ''' ResetData resets their states through it. A child placed on a tab but not added here would
    ''' raise events nobody receives.
    ''' </summary>
    Dim lstCR As New List(Of IFIC_Processing.CoordinationRequirements)

#End Region

#Region "Special Section Addition Properties"
    '' for some special sections we are going to be using CoordSearch for processing. However, we want to allow the user
    '' to specify whether satellite networks should be compared to planning area special sections. This can be done using
    '' the following two properties.
    Private _IgnoreIncumbent44NewNot As Boolean = False
    Private _IgnoreNew44IncumbentNot As Boolean = False
    ''' <summary>
    ''' Both flags are plain stored values. Setting either one raises no event and does not rebuild
    ''' the tabs shown for the current item.
    ''' </summary>
    Public Property IgnoreIncumbent44NewNot As Boolean
        Get
            Return Me._IgnoreIncumbent44NewNot
        End Get
        Set(value As Boolean)
            Me._IgnoreIncumbent44NewNot = value
        End Set
    End Property
    Public Property IgnoreNew44IncumbentNot As Boolean
        Get
            Return Me._IgnoreNew44IncumbentNot
        End Get
        Set(ByVal value As Boolean)
            Me._IgnoreNew44IncumbentNot = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Selects which analysis GenerateAnalysisForm prepares.
    ''' </summary>
    Public Enum enumAnalysis
        ''' <summary>
        ''' Each member selects one matching set in GenerateAnalysisForm: a Populate method run on
        ''' each notice, a frmAnalysis form with its InitObject, and a results SaveData. Example: CI
        ''' pairs PopulateCIData with frmAnalysis_CI and ctrlCIResults.SaveData.
        ''' </summary>
        AP30B_A4
        AP8
        CI
        PFD
    End Enum

#Region "New and initialization Routine"
    ''' <summary>
    ''' Each child fills its tab page and is registered in lstCR. Pages are not added to tabData
    ''' here, only in UpdateData.
    ''' </summary>
    Sub New()

        InitializeComponent()

        ' Docking to Fill sizes the child to its page. The page is not yet part of tabData, so
        ' nothing from this child shows until UpdateData adds the page.
        ctrlSummary.Dock = DockStyle.Fill
        tabSummary.Controls.Add(ctrlSummary)
        ' The order of lstCR follows these Add calls. It sets the order in which events are wired
        ' and states are reset, not the tab order, which UpdateData sets separately.
        lstCR.Add(ctrlSummary)

        ctrl93Networks.Dock = DockStyle.Fill
        tab93Networks.Controls.Add(ctrl93Networks)
        lstCR.Add(ctrl93Networks)

        ctrl95BNetworks.Dock = DockStyle.Fill
        tab95BNetworks.Controls.Add(ctrl95BNetworks)
        lstCR.Add(ctrl95BNetworks)

        ctrl97Networks.Dock = DockStyle.Fill
        tab97Networks.Controls.Add(ctrl97Networks)
        lstCR.Add(ctrl97Networks)

        ' The Resolution 554 views are created, placed and wired for every item, even though only
        ' CR/F items with 9.7 group data ever show them.
        ctrl97Res554Networks.Dock = DockStyle.Fill
        tab97Res554Networks.Controls.Add(ctrl97Res554Networks)
        lstCR.Add(ctrl97Res554Networks)

        ctrl941Networks.Dock = DockStyle.Fill
        tab941Networks.Controls.Add(ctrl941Networks)
        lstCR.Add(ctrl941Networks)

        ctrl97ANetworks.Dock = DockStyle.Fill
        tab97ANetworks.Controls.Add(ctrl97ANetworks)
        lstCR.Add(ctrl97ANetworks)

        ctrl97BNetworks.Dock = DockStyle.Fill
        tab97BNetworks.Controls.Add(ctrl97BNetworks)
        lstCR.Add(ctrl97BNetworks)

        ' The AP30#7.1 networks view is registered here, apart from its group view further down.
        ' UpdateData nonetheless adds their two pages back to back.
        ctrlAP3071Networks.Dock = DockStyle.Fill
        tabAP3071Networks.Controls.Add(ctrlAP3071Networks)
        lstCR.Add(ctrlAP3071Networks)

        ctrlAP30A71Networks.Dock = DockStyle.Fill
        tabAP30A71Networks.Controls.Add(ctrlAP30A71Networks)
        lstCR.Add(ctrlAP30A71Networks)

        ' From here the group views are registered, after the network views. In UpdateData each
        ' group tab instead follows its own networks tab directly.
        ctrl97Group.Dock = DockStyle.Fill
        tab97Group.Controls.Add(ctrl97Group)
        lstCR.Add(ctrl97Group)

        ctrl97Res554Group.Dock = DockStyle.Fill
        tab97Res554Group.Controls.Add(ctrl97Res554Group)
        lstCR.Add(ctrl97Res554Group)

        ctrl941Group.Dock = DockStyle.Fill
        tab941Group.Controls.Add(ctrl941Group)
        lstCR.Add(ctrl941Group)

        ctrl97AGroup.Dock = DockStyle.Fill
        tab97AGroup.Controls.Add(ctrl97AGroup)
        lstCR.Add(ctrl97AGroup)

        ctrl97BGroup.Dock = DockStyle.Fill
        tab97BGroup.Controls.Add(ctrl97BGroup)
        lstCR.Add(ctrl97BGroup)

        ctrlAP30Group.Dock = DockStyle.Fill
        tabAP30Group.Controls.Add(ctrlAP30Group)
        lstCR.Add(ctrlAP30Group)

        ctrlAP30AGroup.Dock = DockStyle.Fill
        tabAP30AGroup.Controls.Add(ctrlAP30AGroup)
        lstCR.Add(ctrlAP30AGroup)

        ' The 9.12 family is registered as networks, group, networks, group, which is also the
        ' order UpdateData uses for their tabs.
        ctrl912Networks.Dock = DockStyle.Fill
        tab912Networks.Controls.Add(ctrl912Networks)
        lstCR.Add(ctrl912Networks)

        ctrl912Group.Dock = DockStyle.Fill
        tab912Group.Controls.Add(ctrl912Group)
        lstCR.Add(ctrl912Group)

        ctrl912ANetworks.Dock = DockStyle.Fill
        tab912ANetworks.Controls.Add(ctrl912ANetworks)
        lstCR.Add(ctrl912ANetworks)

        ctrl912AGroup.Dock = DockStyle.Fill
        tab912AGroup.Controls.Add(ctrl912AGroup)
        lstCR.Add(ctrl912AGroup)

        ctrl913Networks.Dock = DockStyle.Fill
        tab913Networks.Controls.Add(ctrl913Networks)
        lstCR.Add(ctrl913Networks)

        ctrl913Group.Dock = DockStyle.Fill
        tab913Group.Controls.Add(ctrl913Group)
        lstCR.Add(ctrl913Group)

        ctrl921ANetworks.Dock = DockStyle.Fill
        tab921ANetworks.Controls.Add(ctrl921ANetworks)
        lstCR.Add(ctrl921ANetworks)

        ctrl921AGroup.Dock = DockStyle.Fill
        tab921AGroup.Controls.Add(ctrl921AGroup)
        lstCR.Add(ctrl921AGroup)

        ctrl921BNetworks.Dock = DockStyle.Fill
        tab921BNetworks.Controls.Add(ctrl921BNetworks)
        lstCR.Add(ctrl921BNetworks)

        ctrl921BGroup.Dock = DockStyle.Fill
        tab921BGroup.Controls.Add(ctrl921BGroup)
        lstCR.Add(ctrl921BGroup)

        ctrl2313BGroup.Dock = DockStyle.Fill
        tab2313BGroup.Controls.Add(ctrl2313BGroup)
        lstCR.Add(ctrl2313BGroup)

        ' From here the AP30 Annex views are registered. None of them has a group counterpart, so
        ' each enables a single tab.
        ctrlAP30411ABNetworks.Dock = DockStyle.Fill
        tabAP30411ABNetworks.Controls.Add(ctrlAP30411ABNetworks)
        lstCR.Add(ctrlAP30411ABNetworks)

        ctrlAP30411CNetworks.Dock = DockStyle.Fill
        tabAP30411CNetworks.Controls.Add(ctrlAP30411CNetworks)
        lstCR.Add(ctrlAP30411CNetworks)

        ctrlAP30411ENetworks.Dock = DockStyle.Fill
        tabAP30411ENetworks.Controls.Add(ctrlAP30411ENetworks)
        lstCR.Add(ctrlAP30411ENetworks)

        ctrlAP30423ANetworks.Dock = DockStyle.Fill
        tabAP30423ANetworks.Controls.Add(ctrlAP30423ANetworks)
        lstCR.Add(ctrlAP30423ANetworks)

        ctrlAP30423BNetworks.Dock = DockStyle.Fill
        tabAP30423BNetworks.Controls.Add(ctrlAP30423BNetworks)
        lstCR.Add(ctrlAP30423BNetworks)

        ctrlAP30423CNetworks.Dock = DockStyle.Fill
        tabAP30423CNetworks.Controls.Add(ctrlAP30423CNetworks)
        lstCR.Add(ctrlAP30423CNetworks)

        ctrlAP30423E6Networks.Dock = DockStyle.Fill
        tabAP30423E6Networks.Controls.Add(ctrlAP30423E6Networks)
        lstCR.Add(ctrlAP30423E6Networks)

        ctrlAP30423E7Networks.Dock = DockStyle.Fill
        tabAP30423E7Networks.Controls.Add(ctrlAP30423E7Networks)
        lstCR.Add(ctrlAP30423E7Networks)

        ctrlAP30423FNetworks.Dock = DockStyle.Fill
        tabAP30423FNetworks.Controls.Add(ctrlAP30423FNetworks)
        lstCR.Add(ctrlAP30423FNetworks)

        ' The two AP30A band views are registered one after the other. Each sits in its own page
        ' so that a 14G state cannot recolour the 17G tab.
        ctrlAP30A411AB14Networks.Dock = DockStyle.Fill
        tabAP30A411AB14Networks.Controls.Add(ctrlAP30A411AB14Networks)
        lstCR.Add(ctrlAP30A411AB14Networks)

        ctrlAP30A411AB17Networks.Dock = DockStyle.Fill
        tabAP30A411AB17Networks.Controls.Add(ctrlAP30A411AB17Networks)
        lstCR.Add(ctrlAP30A411AB17Networks)

        ctrlAP30A411CNetworks.Dock = DockStyle.Fill
        tabAP30A411CNetworks.Controls.Add(ctrlAP30A411CNetworks)
        lstCR.Add(ctrlAP30A411CNetworks)

        ctrlAP30A411DNetworks.Dock = DockStyle.Fill
        tabAP30A411DNetworks.Controls.Add(ctrlAP30A411DNetworks)
        lstCR.Add(ctrlAP30A411DNetworks)

        ctrlAP30A422ANetworks.Dock = DockStyle.Fill
        tabAP30A422ANetworks.Controls.Add(ctrlAP30A422ANetworks)
        lstCR.Add(ctrlAP30A422ANetworks)

        ctrlAP30A422BNetworks.Dock = DockStyle.Fill
        tabAP30A422BNetworks.Controls.Add(ctrlAP30A422BNetworks)
        lstCR.Add(ctrlAP30A422BNetworks)

        ctrlAP30A422CNetworks.Dock = DockStyle.Fill
        tabAP30A422CNetworks.Controls.Add(ctrlAP30A422CNetworks)
        lstCR.Add(ctrlAP30A422CNetworks)

        ctrlAP30BAnnex4Networks.Dock = DockStyle.Fill
        tabAP30BAnnex4Networks.Controls.Add(ctrlAP30BAnnex4Networks)
        lstCR.Add(ctrlAP30BAnnex4Networks)

        ' ctrlAP30B66Group has the same type as ctrl2313BGroup but is a distinct instance with its
        ' own page, so each tab can carry its own state colour.
        ctrlAP30B66Group.Dock = DockStyle.Fill
        tabAP30B66Group.Controls.Add(ctrlAP30B66Group)
        lstCR.Add(ctrlAP30B66Group)

        ctrl11_28_1Networks.Dock = DockStyle.Fill
        tab11_28_1Networks.Controls.Add(ctrl11_28_1Networks)
        lstCR.Add(ctrl11_28_1Networks)

        ' This is the last child registered. The wiring loop below covers exactly the views added
        ' to lstCR above.
        ctrl9_52_1Networks.Dock = DockStyle.Fill
        tab9_52_1Networks.Controls.Add(ctrl9_52_1Networks)
        lstCR.Add(ctrl9_52_1Networks)

        ' Every child shares the same handlers; sender is used only by ctrl_StateChanged to find
        ' the tab to colour.
        For Each CR As IFIC_Processing.CoordinationRequirements In lstCR
            ' Each child is wired exactly once, here. Children are reused for every item, so
            ' wiring them again in UpdateData would deliver every forwarded event one more time
            ' per call.
            AddHandler CR.BrowseToHomeData, AddressOf ctrl_BrowseToHomeData
            AddHandler CR.BrowseToInterfererData, AddressOf ctrl_BrowseToInterfererData
            AddHandler CR.RequestAllHomeData, AddressOf ctrl_RequestAllHomeData
            AddHandler CR.RequestHomeData, AddressOf ctrl_RequestHomeData
            AddHandler CR.RequestIndexData, AddressOf ctrl_RequestIndexData
            AddHandler CR.ShowForm, AddressOf ctrl_ShowForm
            ' StateChanged is the route by which tab colours update. ctrl_StateChanged writes the
            ' child's state into its page Tag and then refreshes tabData.
            AddHandler CR.StateChanged, AddressOf ctrl_StateChanged
            AddHandler CR.ErrorOccurred, AddressOf ctrl_ErrorOccurred
            AddHandler CR.WarningOccurred, AddressOf ctrl_WarningOccurred
            AddHandler CR.MessageOccurred, AddressOf ctrl_MessageOccurred
        Next
    End Sub

#End Region

#Region "Properties"
    Dim _Admin As String
    ''' <summary>
    ''' Plain storage with no event. UpdateData assigns it on every call before any status check, so
    ''' it holds the latest admin even when only a message is shown.
    ''' </summary>
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin
        Get
            Return _Admin
        End Get
        Set(ByVal value As String)
            _Admin = value
        End Set
    End Property

    Dim _NetworkOrganisation As String
    ''' <summary>
    ''' The getter assigns to the property name, the older VB way of returning a value; the effect
    ''' is the same as Return _NetworkOrganisation.
    ''' </summary>
    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
        Get
            NetworkOrganisation = _NetworkOrganisation
        End Get
        Set(ByVal value As String)
            _NetworkOrganisation = value
        End Set
    End Property
#End Region

#Region "Public Routines"
    ''' <summary>
    ''' The message views all hide the refresh button and show the label instead of the tabs. Tab
    ''' pages are not removed here; ResetData does that on the next rebuild.
    ''' </summary>
    Public Sub ShowNoData()
        ' Child views and their State values are left as they are; only the label, the button and
        ' the two panels change.
        lblCompatibility.Text = "No data generated for this item."
        btnCompatibilityRefresh.Visible = False

        ' The message panel is uncollapsed before the tab panel is collapsed, so both are never
        ' collapsed at once.
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Public, with no caller in this class. When itemTag is Nothing, UpdateData shows the
    ''' ShowNoData text, not this one.
    ''' </summary>
    Public Sub ShowNoItem()
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' UpdateData chooses this while itemTag.InProcess is set. The tabs appear only after a later
    ''' UpdateData call for the same item once InProcess is cleared.
    ''' </summary>
    Public Sub ShowLoading()
        lblCompatibility.Text = "Generating data please wait..."
        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Chosen by UpdateData when itemTag.Ignored is set and none of the earlier flags matched.
    ''' </summary>
    Public Sub ShowIgnored()
        lblCompatibility.Text = "Processing of this item was ignored due to the options associated with your template."
        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Same as the fixed-text views but with caller text; UpdateData uses it for errors and the
    ''' no-data explanations.
    ''' </summary>
    Public Sub ShowMessage(ByVal strMessage As String)
        ' Control.Text treats Nothing as an empty string, so an itemTag.strError of Nothing leaves
        ' the label blank.
        lblCompatibility.Text = strMessage
        btnCompatibilityRefresh.Visible = False

        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Rebuilds the view for one special-section item. The parameters _Admin and
    ''' _NetworkOrganisation shadow the fields of the same name, so inside this method they mean the
    ''' arguments; the fields change only through the property setters below. dictData must contain
    ''' the key "ssn_ref", and for the no-data message also "ssn_rev" and "d_rcv". The Dictionary
    ''' indexer throws KeyNotFoundException on an absent key.
    ''' </summary>
    Public Sub UpdateData(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _lstCountries As List(Of String), ByVal itemTag As IFIC_Processing.ItemTag, ByVal dictData As Dictionary(Of String, Object))
        ' Child analyses for the previous item are stopped first, before any early return, so none
        ' keeps running for an item no longer shown.
        CancelRunningProcesses()
        ' Set before the status checks because ConstructTextForNoResultData builds its PART
        ' message from the fields, not from these arguments.
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation
        ' The caller's list is kept by reference, not copied; the 23.13B and AP30B 6.6 group views
        ' receive this same list.
        Countries = _lstCountries


        ' Every early return only swaps in the message panel. Tabs from the previous item stay in
        ' tabData, hidden, until the next full rebuild.
        If itemTag Is Nothing Then
            ' A Nothing itemTag gets the no-data text, not the no-item text, and returns before
            ' any field other than Admin, NetworkOrganisation and Countries is touched.
            ShowNoData()
            Return
        End If

        ' These flags are tested in this order and the first match wins. For example, an item
        ' flagged both InProcess and HadError shows the loading message.
        If itemTag.NotPerformed() Then ' not performed
            ' Example of the test order: an item that is both Ignored and FoundNoData shows the
            ' ignored message, because Ignored is tested before FoundNoData.
            ShowNoData()
            Return
        ElseIf itemTag.InProcess Then
            ShowLoading()
            Return
        ElseIf itemTag.HadError() Then
            ' The error text is shown exactly as itemTag.strError holds it, with nothing added.
            ShowMessage(itemTag.strError)
            Return
        ElseIf itemTag.Ignored Then
            ShowIgnored()
            Return
        ElseIf itemTag.FoundNoData Then
            ' This branch and the next two read dictData, so even items that build no tabs need
            ' the keys listed in the summary. A missing key throws before any message is shown.
            ShowMessage(ConstructTextForNoData(dictData))
            Return
        ElseIf itemTag.FoundNoCompatibleData Then
            ' ConstructTextForNoCompatibleData reads only the "ssn_ref" key, unlike the no-data
            ' text, which also needs "ssn_rev" and "d_rcv".
            ShowMessage(ConstructTextForNoCompatibleData(dictData))
            Return
        Else
            '' if there's no summary data then don't display the tab.
            If (itemTag.summaryITU IsNot Nothing AndAlso itemTag.summaryITU.Count > 0) OrElse _
               (itemTag.summarySC IsNot Nothing AndAlso itemTag.summarySC.Count > 0) Then
                '' continue.

            Else
                ' Reached only when no flag matched and neither summary list has entries. Example:
                ' summaryITU empty and summarySC Nothing both fail the test, so the no-result text
                ' is shown and no tabs are built.
                ShowMessage(ConstructTextForNoResultData(dictData))
                Return
            End If
        End If

        ' Stored only after all status checks pass, so iNotice keeps the previous item's notice
        ' whenever a message is shown instead.
        iNotice = itemTag.iNotice

        ' Here "ssn_ref" must hold a value: ToString on Nothing throws. The message builders
        ' accept a Nothing value but not an absent key.
        Dim ssn_ref As String = dictData("ssn_ref").ToString
        ' The heading depends only on ssn_ref and the notice text. It is written before ResetData,
        ' so it updates even for section types whose Select below adds no tab besides the summary.
        If ssn_ref = "API/A" OrElse ssn_ref = "API/B" Then
            ' API sections are headed as resolution of difficulties and all others as
            ' coordination, the same split ConstructTextForNoResultData makes.
            Me.group.Text = "Resolution of Difficulties Summary for: " & itemTag.iNotice.ToString
        Else
            ' itemTag.iNotice must not be Nothing here, since ToString is called on it; none of
            ' the status checks above tests it.
            Me.group.Text = "Coordination Summary for: " & itemTag.iNotice.ToString
        End If

        ' Removes every tab and resets every child's state before the new set is added, so the tab
        ' order is exactly the order of the Add calls below.
        ResetData()

        ' Added first, so the summary is always the leftmost tab whatever the section type.
        tabData.TabPages.Add(tabSummary)
        ' The summary view gets admin, organisation and itemTag only, with no provision, for every
        ' item that reaches this point, including section types that add no other tab.
        ctrlSummary.Initialize(_Admin, _NetworkOrganisation, itemTag)

        ' Each section type adds only the tabs whose provision has data. Any other ssn_ref value,
        ' including PART II-S and PART III-S, gets the summary tab alone.
        Select Case dictData("ssn_ref").ToString
            ' Example: notice-level data for No9_3 with three rows and none for No9_5B gives the
            ' tabs Summary and "9.3 Affected Networks*" only.
            Case "API/A", "API/B"
                ' API sections are tested with notice-level data, not the group-level data used
                ' for the AP30-30A/F and CR sections.
                Dim AffectedNetwork93 As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_3), itemTag)
                Dim AffectedNetwork95B As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_5B), itemTag)

                ' Neither API provision has a group-analysis tab; each adds a single networks tab
                ' when its notice-level data is non-empty.
                If AffectedNetwork93 Then
                    tabData.TabPages.Add(tab93Networks)
                    ctrl93Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_3, itemTag)
                End If

                If AffectedNetwork95B Then
                    tabData.TabPages.Add(tab95BNetworks)
                    ctrl95BNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_5B, itemTag)
                End If

            ' F/C and F/D always use the generic 9.7 pair; the Resolution 554 pair belongs to CR/F
            ' only. The tab order here is 9.7, then AP30#7.1, then AP30A#7.1, each as networks
            ' followed by group.
            Case "AP30-30A/F/C", "AP30-30A/F/D"
                ' Group-level checks; each hit adds both the affected-networks tab and its
                ' group-analysis tab.
                Dim AffectedNetwork As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7), itemTag)
                ' One group-level lookup decides both tabs of a pair, so a networks tab never
                ' appears without its group-analysis tab in this case.
                Dim AP3071Networks As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP307_1), itemTag)
                Dim AP30A71Networks As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A7_1), itemTag)

                If AffectedNetwork Then
                    tabData.TabPages.Add(tab97Networks)
                    ctrl97Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7, itemTag)
                    tabData.TabPages.Add(tab97Group)
                    ctrl97Group.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7, itemTag)
                End If

                ' No provision is passed to either AP30 view; each receives only admin,
                ' organisation and itemTag.
                If AP3071Networks Then
                    tabData.TabPages.Add(tabAP3071Networks)
                    ctrlAP3071Networks.Initialize(_Admin, _NetworkOrganisation, itemTag)

                    tabData.TabPages.Add(tabAP30Group)
                    ctrlAP30Group.Initialize(_Admin, _NetworkOrganisation, itemTag)
                End If

                If AP30A71Networks Then
                    tabData.TabPages.Add(tabAP30A71Networks)
                    ctrlAP30A71Networks.Initialize(_Admin, _NetworkOrganisation, itemTag)

                    tabData.TabPages.Add(tabAP30AGroup)
                    ctrlAP30AGroup.Initialize(_Admin, _NetworkOrganisation, itemTag)
                End If

            ' All three section types run the same checks. An AP30/E item therefore still shows
            ' AP30A tabs when AP30A provisions have data, and an AP30A/E item likewise shows AP30
            ' tabs.
            Case "AP30-30A/E", "AP30/E", "AP30A/E"

                ' SPS tabs need both a non-empty ITU SPS notice list and summary data for a
                ' matching provision; the SC side is not consulted for SPS notices. Either the 14G
                ' or the 17G provision is enough for this single AP30 tab.
                Dim SPSCaseExists As Boolean = SPSNetworkCaseExists(itemTag) AndAlso (SummaryCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_4_1_1AB14G), itemTag) OrElse
                                                                                      SummaryCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_4_1_1AB17G), itemTag))
                ' The non-SPS AP30 and AP30A tabs are decided by notice-level data alone; the SPS
                ' list plays no part in them.
                Dim AffectedNetwork_AP30411C As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_1_1C), itemTag)
                Dim AffectedNetwork_AP30411E As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_1_1E), itemTag)
                Dim AffectedNetwork_AP30423A As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3A), itemTag)
                Dim AffectedNetwork_AP30423B As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3B), itemTag)
                ' Drives the AP30#4.2.3C tab from provision AP30_4_2_3Cmspace.
                Dim SPSCaseExistsAP30423Cmspace As Boolean = SPSNetworkCaseExists(itemTag) AndAlso SummaryCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_4_2_3Cmspace), itemTag)
                ' E6, E7 and F are separate provisions, each tested on its own, so any subset of
                ' the three tabs can appear.
                Dim AffectedNetwork_E6 As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3E6), itemTag)
                Dim AffectedNetwork_E7 As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3E7), itemTag)
                Dim AffectedNetwork_F As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3F), itemTag)
                ' The AP30A 14G and 17G tabs are separate, each reached through either its 4.1.1AB
                ' provision or its band-only provision.
                Dim SPSCaseExistsAP30A1mspace14 As Boolean = SPSNetworkCaseExists(itemTag) AndAlso
                    (SummaryCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_A_4_1_1AB14), itemTag) OrElse
                     SummaryCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_A_14GHz_only), itemTag))

                ' Example: a non-empty ITU SPS list with summary data only for AP30_A_14GHz_only
                ' adds the 14G tab but not the 17G one. With an empty SPS list neither tab
                ' appears, whatever the summaries hold.
                Dim SPSCaseExistsAP30A1mspace17 As Boolean = SPSNetworkCaseExists(itemTag) AndAlso
                    (SummaryCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_A_4_1_1AB17), itemTag) OrElse
                     SummaryCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_A_17GHz_only), itemTag))

                Dim AffectedNetwork_AP30A4111C As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_1_1C), itemTag)
                Dim AffectedNetwork_AP30A4111D As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_1_1D), itemTag)
                ' Tests provision AP30A4_2_2A and drives the AP30A#4.2.2A tab.
                Dim AffectedNetwork_AP30A4222A As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_2_2A), itemTag)

                Dim AffectedNetwork_AP30A4222B As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_2_2B), itemTag)


                ' Same SPS rule for AP30A#4.2.2C: the ITU SPS list must be non-empty and the
                ' AP30_A_4_2_2Cmspace summary must have data.
                Dim SPSCaseExists_AP30A4222Cm As Boolean = SPSNetworkCaseExists(itemTag) AndAlso SummaryCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30_A_4_2_2Cmspace), itemTag)


                ' Every flag is computed before any tab is added. The resulting order is
                ' AP30#4.1.1AB, 4.1.1C, 4.1.1E, 4.2.3A, 4.2.3B, 4.2.3C, 4.2.3E6, 4.2.3E7, 4.2.3F,
                ' then AP30A 14G, 17G, 4.1.1C, 4.1.1D, 4.2.2A, 4.2.2B and 4.2.2C, with 23.13B
                ' last.
                If SPSCaseExists Then
                    tabData.TabPages.Add(tabAP30411ABNetworks)
                    ' The mspace views take a frequency band instead of a provision: None for the
                    ' AP30 ones, and Band14G or Band17G for the two AP30A ones.
                    ctrlAP30411ABNetworks.Initialize(_Admin, _NetworkOrganisation, IFIC_Processing.SPSNoticeLevelData.enumFreqBand.None, itemTag)
                End If

                If AffectedNetwork_AP30411C Then
                    tabData.TabPages.Add(tabAP30411CNetworks)
                    ctrlAP30411CNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_1_1C, itemTag)
                End If

                If AffectedNetwork_AP30411E Then
                    tabData.TabPages.Add(tabAP30411ENetworks)
                    ctrlAP30411ENetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_1_1E, itemTag)
                End If

                If AffectedNetwork_AP30423A Then
                    tabData.TabPages.Add(tabAP30423ANetworks)
                    ctrlAP30423ANetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3A, itemTag)
                End If

                If AffectedNetwork_AP30423B Then
                    tabData.TabPages.Add(tabAP30423BNetworks)
                    ctrlAP30423BNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3B, itemTag)
                End If

                If SPSCaseExistsAP30423Cmspace Then
                    tabData.TabPages.Add(tabAP30423CNetworks)
                    ctrlAP30423CNetworks.Initialize(_Admin, _NetworkOrganisation, IFIC_Processing.SPSNoticeLevelData.enumFreqBand.None, itemTag)
                End If
                If AffectedNetwork_E6 Then
                    tabData.TabPages.Add(tabAP30423E6Networks)
                    ctrlAP30423E6Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3E6, itemTag)
                End If
                If AffectedNetwork_E7 Then
                    tabData.TabPages.Add(tabAP30423E7Networks)
                    ' The E7 view takes no provision argument, unlike the PFD views around it.
                    ctrlAP30423E7Networks.Initialize(_Admin, _NetworkOrganisation, itemTag)
                End If
                If AffectedNetwork_F Then
                    tabData.TabPages.Add(tabAP30423FNetworks)
                    ctrlAP30423FNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP304_2_3F, itemTag)
                End If


                If SPSCaseExistsAP30A1mspace14 Then
                    tabData.TabPages.Add(tabAP30A411AB14Networks)
                    ctrlAP30A411AB14Networks.Initialize(_Admin, _NetworkOrganisation, IFIC_Processing.SPSNoticeLevelData.enumFreqBand.Band14G, itemTag)
                End If

                If SPSCaseExistsAP30A1mspace17 Then
                    tabData.TabPages.Add(tabAP30A411AB17Networks)
                    ctrlAP30A411AB17Networks.Initialize(_Admin, _NetworkOrganisation, IFIC_Processing.SPSNoticeLevelData.enumFreqBand.Band17G, itemTag)
                End If

                If AffectedNetwork_AP30A4111C Then
                    tabData.TabPages.Add(tabAP30A411CNetworks)
                    ctrlAP30A411CNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_1_1C, itemTag)
                End If

                If AffectedNetwork_AP30A4111D Then
                    tabData.TabPages.Add(tabAP30A411DNetworks)
                    ctrlAP30A411DNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_1_1D, itemTag)
                End If

                If AffectedNetwork_AP30A4222A Then
                    tabData.TabPages.Add(tabAP30A422ANetworks)
                    ctrlAP30A422ANetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_2_2A, itemTag)
                End If

                If AffectedNetwork_AP30A4222B Then
                    tabData.TabPages.Add(tabAP30A422BNetworks)
                    ctrlAP30A422BNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A4_2_2B, itemTag)
                End If

                ' Comparing with True gives the same result as testing the flag directly, as the
                ' other tests do.
                If SPSCaseExists_AP30A4222Cm = True Then
                    tabData.TabPages.Add(tabAP30A422CNetworks)
                    ctrlAP30A422CNetworks.Initialize(_Admin, _NetworkOrganisation, IFIC_Processing.SPSNoticeLevelData.enumFreqBand.None, itemTag)
                End If

                ' Added whenever saDataSC is not Nothing; no emptiness check is made.
                If itemTag.saDataSC IsNot Nothing Then
                    tabData.TabPages.Add(tab2313BGroup)

                    ' Countries is the list UpdateData stored at its start, so the group view
                    ' receives the caller's own list object.
                    ctrl2313BGroup.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No23_13B, Countries, itemTag)
                End If


            ' Within this group, the 9.52.1 and 23.13B tabs always follow the provision pairs.
            Case "CR/C", "CR/D", "CR/E", "CR/F"
                ' Eleven group-level lookups run before any tab is added, whatever their results.
                ' The 9.52.1 notice-level lookup comes later, after the group pairs have been
                ' added.
                Dim AffectedNetwork As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7), itemTag)
                Dim AffectedNetwork941 As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41), itemTag)
                Dim AffectedNetworkA As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7A), itemTag)
                Dim AffectedNetwork97B As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7B), itemTag)
                Dim AP3071Networks As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP307_1), itemTag)
                Dim AP30A71Networks As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A7_1), itemTag)
                Dim CIGroupC As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12), itemTag)
                Dim CIGroupCA As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12A), itemTag)
                Dim CIGroupP As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_13), itemTag)
                Dim I921A As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A), itemTag)
                Dim I921B As Boolean = GroupCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B), itemTag)

                ' CR tab order: 9.7 (generic or Resolution 554), 9.41, 9.7A, 9.7B, AP30#7.1,
                ' AP30A#7.1, 9.12, 9.12A, 9.13, 9.21/A, 9.21/B, then 9.52.1 and 23.13B.
                If AffectedNetwork Then
                    ' CR/F swaps in the Resolution 554 views for provision 9.7. They share the
                    ' captions "9.7 Affected Networks" and "9.7 Group Analysis" with the generic
                    ' pair, and only one pair is ever added.
                    If dictData("ssn_ref").ToString = "CR/F" Then
                        ' ssn_ref is read from the dictionary again for this test; it is the same
                        ' value that selected this Case.
                        tabData.TabPages.Add(tab97Res554Networks)
                        ' Both Resolution 554 views take no provision, although the No9_7 lookup
                        ' decided that they are shown.
                        ctrl97Res554Networks.Initialize(_Admin, _NetworkOrganisation, itemTag)
                        tabData.TabPages.Add(tab97Res554Group)
                        ctrl97Res554Group.Initialize(_Admin, _NetworkOrganisation, itemTag)
                    Else
                        tabData.TabPages.Add(tab97Networks)
                        ctrl97Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7, itemTag)
                        tabData.TabPages.Add(tab97Group)
                        ctrl97Group.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7, itemTag)
                    End If
                End If
                ' Provision 9.41 reuses the 9.7 control types, parameterised with No9_41.
                If AffectedNetwork941 Then
                    tabData.TabPages.Add(tab941Networks)
                    ctrl941Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41, itemTag)
                    tabData.TabPages.Add(tab941Group)
                    ctrl941Group.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41, itemTag)
                End If
                If AffectedNetworkA Then
                    tabData.TabPages.Add(tab97ANetworks)
                    ctrl97ANetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7A, itemTag)
                    tabData.TabPages.Add(tab97AGroup)
                    ctrl97AGroup.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7A, itemTag)
                End If
                If AffectedNetwork97B Then
                    tabData.TabPages.Add(tab97BNetworks)
                    ctrl97BNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7B, itemTag)
                    tabData.TabPages.Add(tab97BGroup)
                    ctrl97BGroup.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7B, itemTag)
                End If

                ' The AP30 and AP30A pairs appear here under the same group-level test as in the
                ' AP30-30A/F cases above, and with the same Initialize arguments.
                If AP3071Networks Then
                    tabData.TabPages.Add(tabAP3071Networks)
                    ctrlAP3071Networks.Initialize(_Admin, _NetworkOrganisation, itemTag)

                    tabData.TabPages.Add(tabAP30Group)
                    ctrlAP30Group.Initialize(_Admin, _NetworkOrganisation, itemTag)

                End If

                If AP30A71Networks Then
                    tabData.TabPages.Add(tabAP30A71Networks)
                    ctrlAP30A71Networks.Initialize(_Admin, _NetworkOrganisation, itemTag)

                    tabData.TabPages.Add(tabAP30AGroup)
                    ctrlAP30AGroup.Initialize(_Admin, _NetworkOrganisation, itemTag)

                End If

                ' 9.12, 9.12A and 9.13 all use the 9.11A control types, each given its own
                ' provision.
                If CIGroupC Then
                    ' Example: group data only for No9_12A adds the 9.12A pair alone; the 9.12 and
                    ' 9.13 tabs stay absent.
                    tabData.TabPages.Add(tab912Networks)
                    ctrl912Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12, itemTag)
                    tabData.TabPages.Add(tab912Group)
                    ctrl912Group.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12, itemTag)
                End If

                If CIGroupCA Then
                    tabData.TabPages.Add(tab912ANetworks)
                    ctrl912ANetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12A, itemTag)
                    tabData.TabPages.Add(tab912AGroup)
                    ctrl912AGroup.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12A, itemTag)
                End If


                If CIGroupP Then
                    tabData.TabPages.Add(tab913Networks)
                    ctrl913Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_13, itemTag)
                    tabData.TabPages.Add(tab913Group)
                    ctrl913Group.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_13, itemTag)
                End If

                ' The 9.21/A and 9.21/B pairs are tested independently, so one CR item can show
                ' both.
                If I921A Then
                    tabData.TabPages.Add(tab921ANetworks)
                    ctrl921ANetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A, itemTag)
                    tabData.TabPages.Add(tab921AGroup)
                    ctrl921AGroup.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A, itemTag)
                End If

                If I921B Then
                    tabData.TabPages.Add(tab921BNetworks)
                    ctrl921BNetworks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B, itemTag)
                    tabData.TabPages.Add(tab921BGroup)
                    ctrl921BGroup.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B, itemTag)
                End If

                ' Tested with notice-level data, unlike the group-level checks above.
                Dim IAffectedNetwork952 As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_52_1), itemTag)
                ' 9.52.1 adds a networks tab only; it has no group view.
                If IAffectedNetwork952 Then
                    tabData.TabPages.Add(tab9_52_1Networks)
                    ctrl9_52_1Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_52_1, itemTag)
                End If

                ' As in the AP30 case, the 23.13B tab needs only a non-Nothing saDataSC. It is
                ' checked after all provision tabs, so within this group it is always last.
                If itemTag.saDataSC IsNot Nothing Then
                    tabData.TabPages.Add(tab2313BGroup)

                    ctrl2313BGroup.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No23_13B, Countries, itemTag)
                End If

            ' Example: ap30bnoticeITU empty but ap30bnoticeSC with one entry still adds the Annex
            ' 4 tab.
            Case "AP30B/A6A"
                ' True when either the ITU or the SC AP30B notice list has entries.
                If AP30BNetworkCaseExists(itemTag) Then
                    tabData.TabPages.Add(tabAP30BAnnex4Networks)
                    ctrlAP30BAnnex4Networks.Initialize(_Admin, _NetworkOrganisation, itemTag)
                End If


                ' The 6.6 group tab needs only a non-Nothing saDataSC and does not depend on the
                ' Annex 4 test above; it receives the stored Countries list and provision
                ' AP30B_6_6.
                If itemTag.saDataSC IsNot Nothing Then
                    tabData.TabPages.Add(tabAP30B66Group)

                    ctrlAP30B66Group.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_6, Countries, itemTag)
                End If


            ' PART II-S and PART III-S have no Case, so they keep the summary tab alone; PART I-S
            ' adds at most one more tab.
            Case "PART I-S"
                Dim INet111 As Boolean = AffectedNetworkCaseExists(New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No11_28_1), itemTag)

                If INet111 Then
                    tabData.TabPages.Add(tab11_28_1Networks)
                    ctrl11_28_1Networks.Initialize(_Admin, _NetworkOrganisation, Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No11_28_1, itemTag)
                End If

        End Select

        ' The tab area is uncollapsed before the message area is collapsed, so the two panels are
        ' never collapsed together.
        splitCompatibility.Panel2Collapsed = False
        ' Reached for every ssn_ref that passed the status checks, including values with no Case,
        ' which then show only the summary tab.
        splitCompatibility.Panel1Collapsed = True


    End Sub

    ''' <summary>
    ''' Asks each listed child to stop its work in progress; UpdateData calls this before every
    ''' rebuild. A child view added later must be listed here to be stopped when the item changes.
    ''' </summary>
    Public Sub CancelRunningProcesses()
        ' Runs even when UpdateData is called again with the same item, so work the listed views
        ' have in progress is asked to stop before any of them is reinitialised.
        ctrl93Networks.CancelRunningProcesses()
        ctrl95BNetworks.CancelRunningProcesses()
        ctrl97Networks.CancelRunningProcesses()
        ctrl97Group.CancelRunningProcesses()
        ctrl97Res554Networks.CancelRunningProcesses()
        ctrl97Res554Group.CancelRunningProcesses()
        ctrl941Networks.CancelRunningProcesses()
        ctrl941Group.CancelRunningProcesses()
        ctrl97ANetworks.CancelRunningProcesses()
        ctrl97AGroup.CancelRunningProcesses()
        ctrl97BNetworks.CancelRunningProcesses()
        ctrl97BGroup.CancelRunningProcesses()
        ctrl2313BGroup.CancelRunningProcesses()
        ctrlAP3071Networks.CancelRunningProcesses()
        ctrlAP30Group.CancelRunningProcesses()
        ctrlAP30A71Networks.CancelRunningProcesses()
        ctrlAP30AGroup.CancelRunningProcesses()
        ctrl912Networks.CancelRunningProcesses()
        ctrl912Group.CancelRunningProcesses()
        ctrl912ANetworks.CancelRunningProcesses()
        ctrl912AGroup.CancelRunningProcesses()
        ctrl913Networks.CancelRunningProcesses()
        ctrl913Group.CancelRunningProcesses()
        ctrl921ANetworks.CancelRunningProcesses()
        ctrl921AGroup.CancelRunningProcesses()
        ctrl921BNetworks.CancelRunningProcesses()
        ctrl921BGroup.CancelRunningProcesses()
        ctrlAP30411CNetworks.CancelRunningProcesses()
        ctrlAP30411ENetworks.CancelRunningProcesses()
        ctrlAP30423ANetworks.CancelRunningProcesses()
        ctrlAP30423BNetworks.CancelRunningProcesses()
        ctrlAP30423E6Networks.CancelRunningProcesses()
        ctrlAP30423E7Networks.CancelRunningProcesses()
        ctrlAP30423FNetworks.CancelRunningProcesses()
        ctrlAP30A411CNetworks.CancelRunningProcesses()
        ctrlAP30A411DNetworks.CancelRunningProcesses()
        ctrlAP30A422ANetworks.CancelRunningProcesses()
        ctrlAP30A422BNetworks.CancelRunningProcesses()
        ctrlAP30BAnnex4Networks.CancelRunningProcesses()
        ctrlAP30B66Group.CancelRunningProcesses()
    End Sub

    ''' <summary>
    ''' Maps a result object to the dock form that displays it and sets frmInit to that form's init
    ''' object. Matching compares exact runtime types, so a subclass of a listed result type matches
    ''' nothing. For Nothing or an unlisted type it returns Nothing and leaves frmInit unchanged.
    ''' </summary>
    Public Shared Function GenerateOutputForm(ByVal result As Object, ByRef frmInit As Object) As frmDock
        ' Shared: it uses no instance state, so a caller needs no ctrlCoordinationRequirements
        ' instance to map a result to its form.
        If result IsNot Nothing Then
            Select Case result.GetType
                Case GetType(Coordination.Appendix8.ResultCaseI_Downlink)
                    ' frmInit receives the InitObject, while the returned form is a fresh instance
                    ' with no link to it; pairing the two is left to the caller.
                    frmInit = New frmAppendix8_Downlink.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseI_Downlink))

                    Return New frmAppendix8_Downlink()

                Case GetType(Coordination.Appendix8.ResultCaseI_Uplink)
                    frmInit = New frmAppendix8_Uplink.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseI_Uplink))

                    Return New frmAppendix8_Uplink()


                Case GetType(Coordination.Appendix8.ResultCaseII)
                    frmInit = New frmAppendix8_Bi.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseII))

                    Return New frmAppendix8_Bi()

                Case GetType(Coordination.Appendix8.ResultOverall_CaseI)
                    ' ResultOverall_CaseI is passed on as Object without DirectCast, as
                    ' ResultAggregate is below; every other case casts to the exact type first.
                    frmInit = New frmAppendix8_Overall_CaseI.InitObject(result)

                    Return New frmAppendix8_Overall_CaseI()

                ' Annex 1, Annex 4 and Resolution 554 results all open in the PFD downlink form.
                Case GetType(Coordination.Appendix30_Annex1.ResultData)
                    ' frmPFD_Downlink.InitObject is built from three different result types in
                    ' this Select, so it must accept each of them.
                    frmInit = New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix30_Annex1.ResultData))

                    Return New frmPFD_Downlink()

                Case GetType(Coordination.Appendix30_Annex4.ResultData)
                    frmInit = New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix30_Annex4.ResultData))

                    Return New frmPFD_Downlink()

                Case GetType(Coordination.Appendix5.Res554Data)
                    frmInit = New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix5.Res554Data))

                    Return New frmPFD_Downlink()

                Case GetType(Coordination.Appendix30B_Annex4.ResultDownlink)
                    frmInit = New frmAppendix30B_A4_Downlink.InitObject(DirectCast(result, Coordination.Appendix30B_Annex4.ResultDownlink))

                    Return New frmAppendix30B_A4_Downlink()

                Case GetType(Coordination.Appendix30B_Annex4.ResultUplink)
                    frmInit = New frmAppendix30B_A4_Uplink.InitObject(DirectCast(result, Coordination.Appendix30B_Annex4.ResultUplink))

                    Return New frmAppendix30B_A4_Uplink()

                Case GetType(Coordination.Appendix30B_Annex4.ResultAggregate)
                    frmInit = New frmAppendix30B_A4_Aggregate.InitObject(result)

                    Return New frmAppendix30B_A4_Aggregate()

            End Select
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a report from the built-in template for the result's exact runtime type. Nothing or
    ''' an unlisted type does nothing. If the template file does not exist, the user is offered a
    ''' support request carrying the message key and the examined path.
    ''' </summary>
    Public Shared Sub GenerateOutputReportDefault(ByVal parentForm As Form, ByVal result As Object)
        If result IsNot Nothing Then
            Select Case result.GetType
                Case GetType(Coordination.Appendix8.ResultCaseI_Downlink)
                    ' REPORT_AP8DOWN is a FileInfo held outside this method; its Exists value
                    ' decides between building the report and offering the support prompt.
                    Dim fileTemplate As IO.FileInfo = REPORT_AP8DOWN

                    If fileTemplate.Exists Then
                        ' The InitObject is built only to obtain currentData, which
                        ' ConstructLocalVariables turns into the template variables; the
                        ' InitObject is not kept. The argument after the variables is left at its
                        ' default and the last is Nothing.
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmAppendix8_Downlink.ConstructLocalVariables(New frmAppendix8_Downlink.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseI_Downlink)).currentData), , Nothing)

                        ' An empty name means no report was produced; Nothing counts too, since VB
                        ' compares Nothing equal to "". The report is opened only when the parent
                        ' is a frmDock; otherwise it is built but not shown.
                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        ' Button2 is the second caption, "Contact Support". Any other answer ends
                        ' here.
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundDownlink", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix8 Downlink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            ' Subject and body are built only after the user picks Contact
                            ' Support. The body repeats the message key and the full path that was
                            ' checked.
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundDownlink" & ". Examined Path: " & fileTemplate.FullName

                            ' Nothing more happens after the support call; no report is built for
                            ' this result.
                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If

                ' Same flow as the downlink case, with the uplink template, form variables and
                ' message key.
                Case GetType(Coordination.Appendix8.ResultCaseI_Uplink)
                    Dim fileTemplate As IO.FileInfo = REPORT_AP8UP

                    If fileTemplate.Exists Then
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmAppendix8_Uplink.ConstructLocalVariables(New frmAppendix8_Uplink.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseI_Uplink)).currentData), , Nothing)

                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundUplink", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix8 Uplink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundUplink" & ". Examined Path: " & fileTemplate.FullName

                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If

                ' Bidirectional case: ResultCaseII uses the Bi form's variables and its own
                ' message key, PathNotFoundBI.
                Case GetType(Coordination.Appendix8.ResultCaseII)
                    Dim fileTemplate As IO.FileInfo = REPORT_AP8BI

                    If fileTemplate.Exists Then
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmAppendix8_Bi.ConstructLocalVariables(New frmAppendix8_Bi.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseII)).currentData), , Nothing)

                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundBI", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix8 Bidirectional Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundBI" & ". Examined Path: " & fileTemplate.FullName

                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If

                Case GetType(Coordination.Appendix30_Annex1.ResultData)
                    ' Annex 1, Annex 4 and Resolution 554 results share REPORT_PFD, and Annex 1
                    ' and Annex 4 also share the message key PathNotFoundAP30An4.
                    Dim fileTemplate As IO.FileInfo = REPORT_PFD

                    If fileTemplate.Exists Then
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmPFD_Downlink.ConstructLocalVariables(New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix30_Annex1.ResultData)).currentData), , Nothing)

                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30An4", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for a PFD Downlink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30An4" & ". Examined Path: " & fileTemplate.FullName

                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If

                ' Annex 4 shares both the template and the message key with Annex 1; only the cast
                ' type differs.
                Case GetType(Coordination.Appendix30_Annex4.ResultData)
                    Dim fileTemplate As IO.FileInfo = REPORT_PFD

                    If fileTemplate.Exists Then
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmPFD_Downlink.ConstructLocalVariables(New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix30_Annex4.ResultData)).currentData), , Nothing)

                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30An4", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for a PFD Downlink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30An4" & ". Examined Path: " & fileTemplate.FullName

                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If

                ' Resolution 554 also uses REPORT_PFD but has its own message key and text.
                Case GetType(Coordination.Appendix5.Res554Data)
                    Dim fileTemplate As IO.FileInfo = REPORT_PFD

                    If fileTemplate.Exists Then
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmPFD_Downlink.ConstructLocalVariables(New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix5.Res554Data)).currentData), , Nothing)

                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundRes554", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for a Resolution 554 analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundRes554" & ". Examined Path: " & fileTemplate.FullName

                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If


                ' The AP30B Annex 4 downlink, uplink and aggregate results each have their own
                ' template, form variables and message key.
                Case GetType(Coordination.Appendix30B_Annex4.ResultDownlink)
                    Dim fileTemplate As IO.FileInfo = REPORT_AP30BDOWN

                    If fileTemplate.Exists Then
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmAppendix30B_A4_Downlink.ConstructLocalVariables(New frmAppendix30B_A4_Downlink.InitObject(DirectCast(result, Coordination.Appendix30B_Annex4.ResultDownlink)).currentData), , Nothing)

                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30BAn4Downlink", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix30B Annex 4 Downlink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30BAn4Downlink" & ". Examined Path: " & fileTemplate.FullName

                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If

                Case GetType(Coordination.Appendix30B_Annex4.ResultUplink)
                    Dim fileTemplate As IO.FileInfo = REPORT_AP30BUP

                    If fileTemplate.Exists Then
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmAppendix30B_A4_Uplink.ConstructLocalVariables(New frmAppendix30B_A4_Uplink.InitObject(DirectCast(result, Coordination.Appendix30B_Annex4.ResultUplink)).currentData), , Nothing)

                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30BAn4Uplink", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix30B Annex 4 Uplink Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30BAn4Uplink" & ". Examined Path: " & fileTemplate.FullName

                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If

                Case GetType(Coordination.Appendix30B_Annex4.ResultAggregate)
                    Dim fileTemplate As IO.FileInfo = REPORT_AP30BAGG

                    If fileTemplate.Exists Then

                        ' The InitObject receives result uncast here, as in GenerateOutputForm.
                        Dim locFNm As String = ConstructReport(parentForm, fileTemplate.FullName, frmAppendix30B_A4_Aggregate.ConstructLocalVariables(New frmAppendix30B_A4_Aggregate.InitObject(result).currentData), , Nothing)

                        If locFNm <> "" Then
                            If TypeOf (parentForm) Is frmDock Then
                                Call OpenLink(parentForm, locFNm)
                            End If
                        End If
                    Else
                        If MessageBox(parentForm, "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30BAn4Aggregate", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix30B Annex 4 Aggregate Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strBody As String = "Error Message: " & "ctrlCoordinationRequirements.GenerateOutputReportDefault.PathNotFoundAP30BAn4Aggregate" & ". Examined Path: " & fileTemplate.FullName

                            Call ContactSupport(strSubject, strBody)
                        End If
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Like GenerateOutputReportDefault, but the user picks an .rtf template. A cancelled dialog or
    ''' a path that does not exist ends silently, with no support prompt.
    ''' </summary>
    Public Shared Sub GenerateOutputReportCustom(ByVal parentForm As Form, ByVal result As Object)
        ' Same type list as GenerateOutputReportDefault, but the template comes from the user, and
        ' no path leads to a support prompt.
        If result IsNot Nothing Then
            Select Case result.GetType
                Case GetType(Coordination.Appendix8.ResultCaseI_Downlink)
                    ' strFileDialog starts empty and is used only after OpenFileDialog returns
                    ' True, so the chosen path has to come back through this argument.
                    Dim strFileDialog As String = ""
                    If OpenFileDialog(strFileDialog,, "Appendix8 Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        ' The returned path is checked for existence before any report is built; a
                        ' path that does not exist ends the case without a message.
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmAppendix8_Downlink.ConstructLocalVariables(New frmAppendix8_Downlink.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseI_Downlink)).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

                Case GetType(Coordination.Appendix8.ResultCaseI_Uplink)
                    Dim strFileDialog As String = ""
                    If OpenFileDialog(strFileDialog,, "Appendix8 Uplink Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmAppendix8_Uplink.ConstructLocalVariables(New frmAppendix8_Uplink.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseI_Uplink)).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

                Case GetType(Coordination.Appendix8.ResultCaseII)
                    Dim strFileDialog As String = ""
                    If OpenFileDialog(strFileDialog,, "Appendix8 Bidirectional Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmAppendix8_Bi.ConstructLocalVariables(New frmAppendix8_Bi.InitObject(DirectCast(result, Coordination.Appendix8.ResultCaseII)).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

                Case GetType(Coordination.Appendix30_Annex1.ResultData)
                    Dim strFileDialog As String = ""
                    ' Annex 1, Annex 4 and Resolution 554 share the dialog title "PFD Downlink
                    ' Analysis Template" and the PFD form's variables.
                    If OpenFileDialog(strFileDialog,, "PFD Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmPFD_Downlink.ConstructLocalVariables(New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix30_Annex1.ResultData)).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

                Case GetType(Coordination.Appendix30_Annex4.ResultData)
                    Dim strFileDialog As String = ""
                    If OpenFileDialog(strFileDialog,, "PFD Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmPFD_Downlink.ConstructLocalVariables(New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix30_Annex4.ResultData)).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

                Case GetType(Coordination.Appendix5.Res554Data)
                    Dim strFileDialog As String = ""
                    If OpenFileDialog(strFileDialog,, "PFD Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmPFD_Downlink.ConstructLocalVariables(New frmPFD_Downlink.InitObject(DirectCast(result, Coordination.Appendix5.Res554Data)).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

                Case GetType(Coordination.Appendix30B_Annex4.ResultDownlink)
                    Dim strFileDialog As String = ""
                    If OpenFileDialog(strFileDialog,, "Appendix 30B Annex 4 Downlink Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmAppendix30B_A4_Downlink.ConstructLocalVariables(New frmAppendix30B_A4_Downlink.InitObject(DirectCast(result, Coordination.Appendix30B_Annex4.ResultDownlink)).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

                Case GetType(Coordination.Appendix30B_Annex4.ResultUplink)
                    Dim strFileDialog As String = ""
                    If OpenFileDialog(strFileDialog,, "Appendix 30B Annex 4 Uplink Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmAppendix30B_A4_Uplink.ConstructLocalVariables(New frmAppendix30B_A4_Uplink.InitObject(DirectCast(result, Coordination.Appendix30B_Annex4.ResultUplink)).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

                Case GetType(Coordination.Appendix30B_Annex4.ResultAggregate)
                    Dim strFileDialog As String = ""
                    If OpenFileDialog(strFileDialog,, "Appendix 30B Annex 4 Aggregate Analysis Template", "Rich Text File (*.rtf)|*.rtf") = True Then
                        Dim fileTemplate As New IO.FileInfo(strFileDialog)

                        If fileTemplate.Exists = True Then

                            ' As in the default path, the aggregate result goes to its InitObject
                            ' uncast.
                            Dim locFNm As String = ConstructReport(parentForm, strFileDialog, frmAppendix30B_A4_Aggregate.ConstructLocalVariables(New frmAppendix30B_A4_Aggregate.InitObject(result).currentData), , Nothing)

                            If locFNm <> "" Then
                                If TypeOf (parentForm) Is frmDock Then
                                    Call OpenLink(parentForm, locFNm)
                                End If
                            End If
                        End If
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Prepares an analysis form with one notice on each side: vNotice fills vNotices and iNotice
    ''' fills iNotices, one entry each. The Populate call for the chosen analysis runs on each
    ''' notice before it is wrapped in cNoticeData. An unlisted typAnalysis returns Nothing and
    ''' leaves frmInit unchanged.
    ''' </summary>
    Public Shared Function GenerateAnalysisForm(ByVal vNotice As FilingData.NoticeData, ByVal iNotice As FilingData.NoticeData, ByVal typAnalysis As enumAnalysis, ByRef frmInit As Object) As frmDock
        ' If vNotice and iNotice are the same object, the chosen Populate method runs on it twice,
        ' once for each side.
        Dim analysisData As FilingData.NoticeData = vNotice
        Dim coordinationData As FilingData.NoticeData = iNotice

        Select Case typAnalysis
            Case enumAnalysis.AP30B_A4
                Dim vNotices As New List(Of Coordination.Data.cNoticeData)
                ' Each notice goes into its own one-entry list; the analysis init objects take
                ' lists, and this method always passes exactly one notice per side.
                analysisData.PopulateAppendix30B_Annex4Data() : vNotices.Add(New Coordination.Data.cNoticeData(analysisData))
                Dim iNotices As New List(Of Coordination.Data.cNoticeData)
                coordinationData.PopulateAppendix30B_Annex4Data() : iNotices.Add(New Coordination.Data.cNoticeData(coordinationData))

                ' A new results SaveData object is created on every call, so none is shared
                ' between prepared forms.
                frmInit = New frmAnalysis_Appendix30B_A4.InitObject(vNotices, iNotices, New ctrlAppendix30B_A4Results.SaveData())

                Return New frmAnalysis_Appendix30B_A4()

            Case enumAnalysis.AP8
                Dim vNotices As New List(Of Coordination.Data.cNoticeData)
                analysisData.PopulateAppendix8Data() : vNotices.Add(New Coordination.Data.cNoticeData(analysisData))
                Dim iNotices As New List(Of Coordination.Data.cNoticeData)
                coordinationData.PopulateAppendix8Data() : iNotices.Add(New Coordination.Data.cNoticeData(coordinationData))

                frmInit = New frmAnalysis_Appendix8.InitObject(vNotices, iNotices, New ctrlAppendix8Results.SaveData())

                Return New frmAnalysis_Appendix8()

            ' CI is the only analysis whose InitObject call skips two positional arguments.
            Case enumAnalysis.CI
                Dim vNotices As New List(Of Coordination.Data.cNoticeData)
                analysisData.PopulateCIData() : vNotices.Add(New Coordination.Data.cNoticeData(analysisData))
                Dim iNotices As New List(Of Coordination.Data.cNoticeData)
                coordinationData.PopulateCIData() : iNotices.Add(New Coordination.Data.cNoticeData(coordinationData))

                ' The two omitted arguments take the optional defaults of the CI init object.
                frmInit = New frmAnalysis_CI.InitObject(vNotices, iNotices,,,
                                                                New ctrlCIResults.SaveData())

                Return New frmAnalysis_CI()

            Case enumAnalysis.PFD
                Dim vNotices As New List(Of Coordination.Data.cNoticeData)
                analysisData.PopulatePFDDownlinkData() : vNotices.Add(New Coordination.Data.cNoticeData(analysisData))
                Dim iNotices As New List(Of Coordination.Data.cNoticeData)
                coordinationData.PopulatePFDDownlinkData() : iNotices.Add(New Coordination.Data.cNoticeData(coordinationData))

                frmInit = New frmAnalysis_PFDDownlink.InitObject(vNotices, iNotices, New ctrlPFDDownlinkResults.SaveData())

                Return New frmAnalysis_PFDDownlink()

        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Overload for an iNotice already in cNoticeData form. It is added as given, with no Populate
    ''' call, so it must already carry the data the chosen analysis needs. Only vNotice is populated
    ''' here.
    ''' </summary>
    Public Shared Function GenerateAnalysisForm(ByVal vNotice As FilingData.NoticeData, ByVal iNotice As Coordination.Data.cNoticeData, ByVal typAnalysis As enumAnalysis, ByRef frmInit As Object) As frmDock
        Dim analysisData As FilingData.NoticeData = vNotice
        Dim coordinationData As Coordination.Data.cNoticeData = iNotice

        Select Case typAnalysis
            Case enumAnalysis.AP30B_A4
                Dim vNotices As New List(Of Coordination.Data.cNoticeData)
                analysisData.PopulateAppendix30B_Annex4Data() : vNotices.Add(New Coordination.Data.cNoticeData(analysisData))
                Dim iNotices As New List(Of Coordination.Data.cNoticeData)
                iNotices.Add(coordinationData)

                frmInit = New frmAnalysis_Appendix30B_A4.InitObject(vNotices, iNotices, New ctrlAppendix30B_A4Results.SaveData())

                Return New frmAnalysis_Appendix30B_A4()

            Case enumAnalysis.AP8
                Dim vNotices As New List(Of Coordination.Data.cNoticeData)
                analysisData.PopulateAppendix8Data() : vNotices.Add(New Coordination.Data.cNoticeData(analysisData))
                Dim iNotices As New List(Of Coordination.Data.cNoticeData)
                iNotices.Add(coordinationData)

                frmInit = New frmAnalysis_Appendix8.InitObject(vNotices, iNotices, New ctrlAppendix8Results.SaveData())

                Return New frmAnalysis_Appendix8()

            Case enumAnalysis.CI
                Dim vNotices As New List(Of Coordination.Data.cNoticeData)
                analysisData.PopulateCIData() : vNotices.Add(New Coordination.Data.cNoticeData(analysisData))
                Dim iNotices As New List(Of Coordination.Data.cNoticeData)
                iNotices.Add(coordinationData)

                ' The CI InitObject again gets two omitted arguments, as in the first overload.
                frmInit = New frmAnalysis_CI.InitObject(vNotices, iNotices,,, New ctrlCIResults.SaveData())

                Return New frmAnalysis_CI()

            Case enumAnalysis.PFD
                Dim vNotices As New List(Of Coordination.Data.cNoticeData)
                analysisData.PopulatePFDDownlinkData() : vNotices.Add(New Coordination.Data.cNoticeData(analysisData))
                Dim iNotices As New List(Of Coordination.Data.cNoticeData)
                iNotices.Add(coordinationData)


                frmInit = New frmAnalysis_PFDDownlink.InitObject(vNotices, iNotices, New ctrlPFDDownlinkResults.SaveData())

                Return New frmAnalysis_PFDDownlink()

        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' The On* methods raise this control's events; a derived class can override them to intercept
    ''' forwarded child events.
    ''' </summary>
    Protected Overridable Sub OnBrowseToHomeData(ByVal e As IFIC_Processing.HomeDataEventArgs)
        ' Every On* method raises with Me as sender, which is why a child's own sender never
        ' reaches this control's listeners.
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnBrowseToInterfererData(ByVal e As IFIC_Processing.InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub


    Protected Overridable Sub OnRequestAllHomeData(ByVal e As IFIC_Processing.RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestHomeData(ByVal e As IFIC_Processing.RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub

    Protected Overridable Sub OnRequestIndexData(ByVal e As IFIC_Processing.RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub


    Protected Overridable Sub OnShowForm(ByVal e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub

    ''' <summary>
    ''' Called from two places: the State setter and ctrl_StateChanged.
    ''' </summary>
    Protected Overridable Sub OnStateChanged(e As IFIC_Processing.StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub


    Protected Overridable Sub OnErrorOccurred(ByVal e As Coordination.InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnWarningOccurred(ByVal e As Coordination.InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub

    Protected Overridable Sub OnMessageOccurred(ByVal e As Coordination.InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub

#End Region

#Region "Private Routines"
    ''' <summary>
    ''' Removes every tab that UpdateData may add and sets every child back to E_NoData. A new tab
    ''' must be removed here as well as added in UpdateData, or it would stay on screen for the next
    ''' item.
    ''' </summary>
    Private Sub ResetData()

        ' Each removed page is only detached from tabData; the field keeps the TabPage and its
        ' child alive for the next UpdateData.
        If tabData.TabPages.Contains(tabSummary) Then tabData.TabPages.Remove(tabSummary)

        If tabData.TabPages.Contains(tab93Networks) Then tabData.TabPages.Remove(tab93Networks)
        If tabData.TabPages.Contains(tab95BNetworks) Then tabData.TabPages.Remove(tab95BNetworks)

        If tabData.TabPages.Contains(tab97Networks) Then tabData.TabPages.Remove(tab97Networks)
        If tabData.TabPages.Contains(tab97Group) Then tabData.TabPages.Remove(tab97Group)

        ' Both 9.7 pairs are removed, since either may have been shown for the previous CR item.
        If tabData.TabPages.Contains(tab97Res554Networks) Then tabData.TabPages.Remove(tab97Res554Networks)
        If tabData.TabPages.Contains(tab97Res554Group) Then tabData.TabPages.Remove(tab97Res554Group)

        If tabData.TabPages.Contains(tab941Networks) Then tabData.TabPages.Remove(tab941Networks)
        If tabData.TabPages.Contains(tab941Group) Then tabData.TabPages.Remove(tab941Group)

        If tabData.TabPages.Contains(tab97ANetworks) Then tabData.TabPages.Remove(tab97ANetworks)
        If tabData.TabPages.Contains(tab97AGroup) Then tabData.TabPages.Remove(tab97AGroup)

        If tabData.TabPages.Contains(tab97BNetworks) Then tabData.TabPages.Remove(tab97BNetworks)
        If tabData.TabPages.Contains(tab97BGroup) Then tabData.TabPages.Remove(tab97BGroup)

        If tabData.TabPages.Contains(tabAP3071Networks) Then tabData.TabPages.Remove(tabAP3071Networks)
        If tabData.TabPages.Contains(tabAP30Group) Then tabData.TabPages.Remove(tabAP30Group)

        If tabData.TabPages.Contains(tabAP30A71Networks) Then tabData.TabPages.Remove(tabAP30A71Networks)
        If tabData.TabPages.Contains(tabAP30AGroup) Then tabData.TabPages.Remove(tabAP30AGroup)

        If tabData.TabPages.Contains(tab912Networks) Then tabData.TabPages.Remove(tab912Networks)
        If tabData.TabPages.Contains(tab912Group) Then tabData.TabPages.Remove(tab912Group)

        If tabData.TabPages.Contains(tab912ANetworks) Then tabData.TabPages.Remove(tab912ANetworks)
        If tabData.TabPages.Contains(tab912AGroup) Then tabData.TabPages.Remove(tab912AGroup)

        If tabData.TabPages.Contains(tab913Networks) Then tabData.TabPages.Remove(tab913Networks)
        If tabData.TabPages.Contains(tab913Group) Then tabData.TabPages.Remove(tab913Group)

        If tabData.TabPages.Contains(tab921ANetworks) Then tabData.TabPages.Remove(tab921ANetworks)
        If tabData.TabPages.Contains(tab921AGroup) Then tabData.TabPages.Remove(tab921AGroup)

        If tabData.TabPages.Contains(tab921BNetworks) Then tabData.TabPages.Remove(tab921BNetworks)
        If tabData.TabPages.Contains(tab921BGroup) Then tabData.TabPages.Remove(tab921BGroup)

        ' The 23.13B page is removed once here, although two different Case branches of UpdateData
        ' can add it.
        If tabData.TabPages.Contains(tab2313BGroup) Then tabData.TabPages.Remove(tab2313BGroup)

        If tabData.TabPages.Contains(tabAP30411ABNetworks) Then tabData.TabPages.Remove(tabAP30411ABNetworks)
        If tabData.TabPages.Contains(tabAP30411CNetworks) Then tabData.TabPages.Remove(tabAP30411CNetworks)
        If tabData.TabPages.Contains(tabAP30411ENetworks) Then tabData.TabPages.Remove(tabAP30411ENetworks)

        If tabData.TabPages.Contains(tabAP30423ANetworks) Then tabData.TabPages.Remove(tabAP30423ANetworks)
        If tabData.TabPages.Contains(tabAP30423BNetworks) Then tabData.TabPages.Remove(tabAP30423BNetworks)
        If tabData.TabPages.Contains(tabAP30423CNetworks) Then tabData.TabPages.Remove(tabAP30423CNetworks)
        If tabData.TabPages.Contains(tabAP30423E6Networks) Then tabData.TabPages.Remove(tabAP30423E6Networks)
        If tabData.TabPages.Contains(tabAP30423E7Networks) Then tabData.TabPages.Remove(tabAP30423E7Networks)

        If tabData.TabPages.Contains(tabAP30423FNetworks) Then tabData.TabPages.Remove(tabAP30423FNetworks)

        If tabData.TabPages.Contains(tabAP30A411AB14Networks) Then tabData.TabPages.Remove(tabAP30A411AB14Networks)
        If tabData.TabPages.Contains(tabAP30A411AB17Networks) Then tabData.TabPages.Remove(tabAP30A411AB17Networks)
        If tabData.TabPages.Contains(tabAP30A411CNetworks) Then tabData.TabPages.Remove(tabAP30A411CNetworks)
        If tabData.TabPages.Contains(tabAP30A411DNetworks) Then tabData.TabPages.Remove(tabAP30A411DNetworks)

        If tabData.TabPages.Contains(tabAP30A422ANetworks) Then tabData.TabPages.Remove(tabAP30A422ANetworks)
        If tabData.TabPages.Contains(tabAP30A422BNetworks) Then tabData.TabPages.Remove(tabAP30A422BNetworks)
        If tabData.TabPages.Contains(tabAP30A422CNetworks) Then tabData.TabPages.Remove(tabAP30A422CNetworks)


        If tabData.TabPages.Contains(tabAP30BAnnex4Networks) Then tabData.TabPages.Remove(tabAP30BAnnex4Networks)
        If tabData.TabPages.Contains(tabAP30B66Group) Then tabData.TabPages.Remove(tabAP30B66Group)

        If tabData.TabPages.Contains(tab11_28_1Networks) Then tabData.TabPages.Remove(tab11_28_1Networks)

        If tabData.TabPages.Contains(tab9_52_1Networks) Then tabData.TabPages.Remove(tab9_52_1Networks)

        ' lstCR includes the summary view, so its state is reset too.
        For Each CR As IFIC_Processing.CoordinationRequirements In lstCR
            ' If a child's State setter raises StateChanged, as this control's own does, each
            ' reset runs through ctrl_StateChanged, retagging that child's page and refreshing
            ' tabData once per child.
            CR.State = IFIC_Processing.tabState.E_NoData
        Next

    End Sub

    ''' <summary>
    ''' True when the ITU or the SC summary list has an entry for the provision with non-empty Data.
    ''' A match whose Data is Nothing or empty counts as absent.
    ''' </summary>
    Private Function SummaryCaseExists(
        ByVal Provision As Coordination.Space_Coordination_Provision,
        ByVal itemTag As IFIC_Processing.ItemTag
    ) As Boolean

        ' FindDataByProvision receives each list as it is, possibly Nothing; its result is tested
        ' for Nothing before Data is read.
        Dim summaryITU As IFIC_Processing.SummaryData = IFIC_Processing.SummaryData.FindDataByProvision(Provision, itemTag.summaryITU)
        Dim summarySC As IFIC_Processing.SummaryData = IFIC_Processing.SummaryData.FindDataByProvision(Provision, itemTag.summarySC)

        ' Example: an ITU entry with empty Data and an SC entry with two items returns True,
        ' because either side is enough.
        If (summaryITU IsNot Nothing AndAlso summaryITU.Data IsNot Nothing AndAlso summaryITU.Data.Count > 0) OrElse
            (summarySC IsNot Nothing AndAlso summarySC.Data IsNot Nothing AndAlso summarySC.Data.Count > 0) Then

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Only the ITU SPS notice list is checked.
    ''' </summary>
    Private Function SPSNetworkCaseExists(
        ByVal itemTag As IFIC_Processing.ItemTag
    ) As Boolean
        ' Example: spsnoticeITU with one entry returns True; an empty or Nothing list returns
        ' False.
        Return (itemTag.spsnoticeITU IsNot Nothing AndAlso itemTag.spsnoticeITU.Count > 0)
    End Function
    ''' <summary>
    ''' Either the ITU or the SC AP30B notice list is enough.
    ''' </summary>
    Private Function AP30BNetworkCaseExists(
       ByVal itemTag As IFIC_Processing.ItemTag
   ) As Boolean
        Return (itemTag.ap30bnoticeITU IsNot Nothing AndAlso itemTag.ap30bnoticeITU.Count > 0) OrElse
                (itemTag.ap30bnoticeSC IsNot Nothing AndAlso itemTag.ap30bnoticeSC.Count > 0)
    End Function

    ''' <summary>
    ''' Same rule as SummaryCaseExists, applied to notice-level data.
    ''' </summary>
    Private Function AffectedNetworkCaseExists(
        ByVal Provision As Coordination.Space_Coordination_Provision,
        ByVal itemTag As IFIC_Processing.ItemTag
    ) As Boolean

        ' Same lookup pattern as SummaryCaseExists but on noticeITU and noticeSC; it decides the
        ' API, non-SPS AP30 and AP30A, 9.52.1 and 11.28.1 tabs.
        Dim noticeITU As IFIC_Processing.NoticeLevelData = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, itemTag.noticeITU)
        Dim noticeSC As IFIC_Processing.NoticeLevelData = IFIC_Processing.NoticeLevelData.FindDataByProvision(Provision, itemTag.noticeSC)

        If (noticeITU IsNot Nothing AndAlso noticeITU.Data IsNot Nothing AndAlso noticeITU.Data.Count > 0) OrElse
            (noticeSC IsNot Nothing AndAlso noticeSC.Data IsNot Nothing AndAlso noticeSC.Data.Count > 0) Then

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same rule as SummaryCaseExists, applied to group-level data.
    ''' </summary>
    Private Function GroupCaseExists(
        ByVal Provision As Coordination.Space_Coordination_Provision,
        ByVal itemTag As IFIC_Processing.ItemTag
    ) As Boolean

        ' Uses groupITU and groupSC, and decides every tab that comes as part of a
        ' networks-plus-group pair.
        Dim groupITU As IFIC_Processing.GroupLevelData = IFIC_Processing.GroupLevelData.FindDataByProvision(Provision, itemTag.groupITU)
        Dim groupSC As IFIC_Processing.GroupLevelData = IFIC_Processing.GroupLevelData.FindDataByProvision(Provision, itemTag.groupSC)

        If (groupITU IsNot Nothing AndAlso groupITU.Data IsNot Nothing AndAlso groupITU.Data.Count > 0) OrElse
            (groupSC IsNot Nothing AndAlso groupSC.Data IsNot Nothing AndAlso groupSC.Data.Count > 0) Then

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Moves each RGB channel by 255 * sngAmount and keeps alpha. White cannot get lighter, so it
    ''' is darkened instead to contrast with a selected white tab. With the default 0.1, white
    ''' (255,255,255) becomes (230,230,230): 229.5 converts to Integer by rounding half to even.
    ''' Likewise (100,50,0) becomes (126,76,26).
    ''' </summary>
    Private Function LightenColor(ByVal colour As Color, Optional ByVal sngAmount As Single = 0.1) As Color
        ' Only the named Color.White takes this branch, because Color equality also compares the
        ' known-colour name. White built with Color.FromArgb(255, 255, 255) therefore goes to the
        ' other branch and stays (255, 255, 255) after clamping.
        If colour = Color.White Then
            ' Math.Max keeps each channel at 0 or above. That lower bound matters only for amounts
            ' above 1.0; for example, 2.0 would give 255 - 510, which is clamped to 0.
            Return Color.FromArgb(colour.A, Math.Max(0, Math.Min(255, colour.R - (255 * sngAmount))), Math.Max(0, Math.Min(255, colour.G - (255 * sngAmount))), Math.Max(0, Math.Min(255, colour.B - (255 * sngAmount))))
        Else
            ' sngAmount must not be negative. Only the upper bound is clamped in this branch, and
            ' Color.FromArgb throws ArgumentException for a channel below 0.
            Return Color.FromArgb(colour.A, Math.Min(255, colour.R + (255 * sngAmount)), Math.Min(255, colour.G + (255 * sngAmount)), Math.Min(255, colour.B + (255 * sngAmount)))

        End If
    End Function

    ''' <summary>
    ''' The keys "ssn_ref", "ssn_rev" and "d_rcv" must be present; their values may be Nothing.
    ''' </summary>
    Private Function ConstructTextForNoData(ByVal dictData As Dictionary(Of String, Object)) As String
        ' Nothing values become empty strings. Example: ssn_ref Nothing and d_rcv Nothing yields
        ' "This  special section is a removal...", with two spaces where the reference would be.
        Dim ssn_ref As String = ""
        If dictData("ssn_ref") IsNot Nothing Then ssn_ref = dictData("ssn_ref").ToString
        Dim ssn_rev As String = ""
        If dictData("ssn_rev") IsNot Nothing Then ssn_rev = dictData("ssn_rev").ToString

        ' d_rcv is checked before ssn_rev, so an item with no d_rcv is reported as a removal even
        ' when ssn_rev is "S".
        If dictData("d_rcv") Is Nothing Then
            Return "This " & ssn_ref & " special section is a removal and therefore there is no data associated with this item."
        Else
            ' ssn_rev must be exactly "S"; any other value, including an empty one, gives the
            ' generic no-data text.
            If ssn_rev = "S" Then
                Return "This " & ssn_ref & " special section is a suppression and therefore there is no new data associated with this item."
            Else
                Return "No data was found associated with this " & ssn_ref & " special section. Please check the special section. If you believe this special section should have been taken into account in the analysis, ensure you are pointing to the correct database files."
            End If
        End If
    End Function
    Private Function ConstructTextForNoCompatibleData(ByVal dictData As Dictionary(Of String, Object)) As String
        Dim ssn_ref As String = ""
        If dictData("ssn_ref") IsNot Nothing Then ssn_ref = dictData("ssn_ref").ToString

        ' Unlike ConstructTextForNoData, only "ssn_ref" is read, so the other keys need not be
        ' present.
        Return "No compatible data was found associated with this " & ssn_ref & " special section. There may be no new data on this IFIC, or the period for comment may not have been re-opened. Please check the special section. If you believe this special section should have been taken into account in the analysis, ensure you are pointing to the correct database files."
    End Function
    ''' <summary>
    ''' Picks the message by section type for an item that passed all checks but has no summary
    ''' data.
    ''' </summary>
    Private Function ConstructTextForNoResultData(ByVal dictData As Dictionary(Of String, Object)) As String
        Dim ssn_ref As String = ""
        If dictData("ssn_ref") IsNot Nothing Then ssn_ref = dictData("ssn_ref").ToString

        ' The Case lists cover every section type UpdateData builds tabs for, plus PART II-S and
        ' PART III-S.
        Select Case ssn_ref
            Case "API/A", "API/B"
                Return "No resolution of difficulties information was found associated with your networks."
            Case "CR/C", "CR/D", "CR/E", "CR/F", "AP30-30A/F/C", "AP30-30A/F/D", "AP30/E", "AP30A/E", "AP30-30A/E", "AP30B/A6A"
                Return "No coordination information was found associated with your networks."
            Case "PART I-S", "PART II-S", "PART III-S"
                ' Reads the fields _Admin and _NetworkOrganisation, which UpdateData sets before
                ' calling here.
                Return "No claims of completed coordination were found associated with the administration of " & IFIC_Processing.CommonRoutines.AdminNetworkOrg_Combine(_Admin, _NetworkOrganisation) & "."
            Case Else
                ' Any other section type gets the not-processed message, including a Nothing
                ' ssn_ref, which becomes an empty string above.
                Return ssn_ref & " special sections are not processed by ZendaDor."
        End Select
    End Function
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Called once per tab because tabData uses OwnerDrawFixed. The colour comes from the state
    ''' that ctrl_StateChanged stored in the page's Tag.
    ''' </summary>
    Private Sub tabData_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles tabData.DrawItem
        ' e.Index is the page's position in TabPages, which follows the Add order in UpdateData.
        Dim tp As TabPage = tabData.TabPages(e.Index)

        Dim tabState As IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData
        ' A page whose Tag is not a tabState, such as one no child has reported on yet, is drawn
        ' as E_NoData.
        If tp.Tag IsNot Nothing AndAlso TypeOf (tp.Tag) Is IFIC_Processing.tabState Then tabState = CType(tp.Tag, IFIC_Processing.tabState)

        ' GetTabRect gives the tab header's rectangle in tabData's own coordinates; this is the
        ' area filled and labelled below.
        Dim tabRect As Rectangle = tabData.GetTabRect(e.Index)
        ' Centring both horizontally and vertically puts the caption in the middle of the
        ' rectangle, whether or not it is rotated afterwards.
        Dim drawFormat As New StringFormat()
        drawFormat.Alignment = StringAlignment.Center
        drawFormat.LineAlignment = StringAlignment.Center

        ' Gray survives only for a state value not listed in the Select below; the text is always
        ' drawn black.
        Using backgroundBrush As New SolidBrush(Color.Gray)
            Using foregroundBrush As New SolidBrush(Color.Black)

                ' This first pass picks the lightened colour for each known state; for a selected
                ' tab the block below replaces it with the full colour.
                Select Case tabState
                    Case ZendaDor.IFIC_Processing.tabState.A_SC_notITU
                        backgroundBrush.Color = LightenColor(frmIFICProcessing.COLOUR_RED)

                    Case ZendaDor.IFIC_Processing.tabState.C_SCoptional_notITU
                        backgroundBrush.Color = LightenColor(frmIFICProcessing.COLOUR_BLUE)

                    Case ZendaDor.IFIC_Processing.tabState.B_SC_ITU
                        ' LightenColor darkens white instead of lightening it, so an unselected
                        ' B_SC_ITU tab is light grey and a selected one pure white.
                        backgroundBrush.Color = LightenColor(Color.White)

                    Case ZendaDor.IFIC_Processing.tabState.D_notSC_ITU
                        backgroundBrush.Color = LightenColor(frmIFICProcessing.COLOUR_YELLOW)

                    Case ZendaDor.IFIC_Processing.tabState.E_NoData
                        backgroundBrush.Color = LightenColor(frmIFICProcessing.COLOUR_GREEN)
                End Select

                ' Selected tabs get the full colour and a rectangle grown by 2 px on every side (4
                ' px wider and 4 px taller); unselected tabs get the lightened colour.
                If e.State And DrawItemState.Selected Then
                    Select Case tabState
                        Case ZendaDor.IFIC_Processing.tabState.A_SC_notITU
                            backgroundBrush.Color = frmIFICProcessing.COLOUR_RED

                        Case ZendaDor.IFIC_Processing.tabState.C_SCoptional_notITU
                            backgroundBrush.Color = frmIFICProcessing.COLOUR_BLUE

                        Case ZendaDor.IFIC_Processing.tabState.B_SC_ITU
                            backgroundBrush.Color = Color.White

                        Case ZendaDor.IFIC_Processing.tabState.D_notSC_ITU
                            backgroundBrush.Color = frmIFICProcessing.COLOUR_YELLOW

                        Case ZendaDor.IFIC_Processing.tabState.E_NoData
                            backgroundBrush.Color = frmIFICProcessing.COLOUR_GREEN
                    End Select

                    ' Example: a tab at (10, 2) sized 60 x 20 becomes 64 x 24 at (8, 0).
                    tabRect.Inflate(2, 2)
                End If

                ' For side tabs the drawing origin is moved to the tab centre and rotated (270
                ' degrees for Left, 90 for Right). The rectangle is then rebuilt around the origin
                ' with width and height swapped so the text runs along the tab. Example: a 20 x 80
                ' tab becomes an 80 x 20 rectangle starting at (-40, -10).
                If tabData.Alignment = TabAlignment.Left Or tabData.Alignment = TabAlignment.Right Then
                    ' Only Left and Right alignments rotate; Top and Bottom tabs are drawn in
                    ' place.
                    Dim angle As Single = 90
                    If tabData.Alignment = TabAlignment.Left Then angle = 270

                    ' Integer division truncates, so for odd sizes the pivot sits up to half a
                    ' pixel left of or above the true centre.
                    Dim tmpPoint As New PointF(tabRect.Left + (tabRect.Width \ 2), tabRect.Top + (tabRect.Height \ 2))

                    ' The translation is applied before the rotation, so the rotation turns about
                    ' the tab centre rather than the control's origin.
                    e.Graphics.TranslateTransform(tmpPoint.X, tmpPoint.Y)
                    e.Graphics.RotateTransform(angle)

                    tabRect = New Rectangle(0 - (tabRect.Height \ 2), 0 - (tabRect.Width \ 2), tabRect.Height, tabRect.Width)
                End If

                ' After rotation, the rebuilt rectangle covers the same screen area as the
                ' original tab rectangle, so the fill lines up with the tab header.
                e.Graphics.FillRectangle(backgroundBrush, tabRect)
                ' The caption is drawn exactly as the page's Text, asterisk included, in the font
                ' supplied by the event.
                e.Graphics.DrawString(tp.Text, e.Font, foregroundBrush, tabRect, drawFormat)
                ' Clears the rotation and translation so the next tab starts from untransformed
                ' coordinates.
                e.Graphics.ResetTransform()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Like every forwarding handler below except ctrl_StateChanged, this one ignores the sender
    ''' and passes the args through untouched.
    ''' </summary>
    Private Sub ctrl_BrowseToHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.HomeDataEventArgs)
        OnBrowseToHomeData(e)
    End Sub

    Private Sub ctrl_BrowseToInterfererData(ByVal sender As Object, ByVal e As IFIC_Processing.InterfererDataEventArgs)
        OnBrowseToInterfererData(e)

    End Sub

    Private Sub ctrl_RequestHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestHomeDataEventArgs)
        OnRequestHomeData(e)
    End Sub

    Private Sub ctrl_RequestIndexData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestIndexDataEventArgs)
        OnRequestIndexData(e)
    End Sub

    Private Sub ctrl_RequestAllHomeData(ByVal sender As Object, ByVal e As IFIC_Processing.RequestAllHomeDataEventArgs)
        OnRequestAllHomeData(e)
    End Sub

    Private Sub ctrl_ShowForm(ByVal sender As Object, ByVal e As IFIC_Processing.ShowFormEventArgs)
        OnShowForm(e)
    End Sub

    Private Sub ctrl_StateChanged(sender As Object, e As IFIC_Processing.StateChangedEventArgs)
        ' Only a sender that is both a Control and a CoordinationRequirements can colour its tab;
        ' any other sender still causes the refresh and the forwarded event.
        If TypeOf sender Is IFIC_Processing.CoordinationRequirements AndAlso TypeOf sender Is System.Windows.Forms.Control Then
            ' The child's Parent is the TabPage it was added to in New, so the child's state lands
            ' in that page's Tag, where tabData_DrawItem reads it to pick the tab colour. A child
            ' not placed directly inside its TabPage would tag the wrong control.
            DirectCast(sender, System.Windows.Forms.Control).Parent.Tag = DirectCast(sender, IFIC_Processing.CoordinationRequirements).State
        End If

        '' update the tabcontrol to show the differences.
        tabData.Refresh() ''don't use invalidate.

        ' The child's event args are forwarded unchanged, so listeners see the child's state with
        ' this control as sender; this control's own State is not changed here.
        OnStateChanged(e)
    End Sub

    Private Sub ctrl_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs)
        OnErrorOccurred(e)
    End Sub

    Private Sub ctrl_WarningOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs)
        OnWarningOccurred(e)
    End Sub

    Private Sub ctrl_MessageOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs)
        OnMessageOccurred(e)
    End Sub

#End Region


End Class
