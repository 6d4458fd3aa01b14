Public Class frmAddSACountry
    ' Class that returns the selected Service Region Country Code values

    ''' <summary>
    ''' Gets the checked country codes.
    ''' </summary>
    Public ReadOnly Property CountryCodes() As List(Of String)
        Get
            ' Create a new list of country codes
            Dim lst As New List(Of String)

            ' Initialize adds a single root that holds the codes; with any other root count the
            ' list comes back empty.
            If tree.Nodes.Count = 1 Then
                For Each tn As TreeNode In tree.Nodes(0).Nodes
                    ' Trim strips the leading space Initialize puts before each code.
                    If tn.Checked Then lst.Add(Trim(tn.Text))
                Next
            End If

            ' Return list
            Return lst
        End Get
    End Property

    ''' <summary>
    ''' sat_pos is converted from degrees to radians for the visibility query, e.g. 90 gives about
    ''' 1.5708.
    ''' </summary>
    Public Sub Initialize(ByVal clsIDWM As ITUAPI.IDWM, ByVal obj As ITUAPI.GIMS.ServiceArea_Data)
        Dim lstCC As List(Of String)

        ' UnLock sits in Finally so the lock is released even if the query fails.
        Try
            ' Lock
            clsIDWM.Lock()

            ' Get the country codes
            lstCC = clsIDWM.SpaceCountriesVisible(obj.sat_pos * Math.PI / 180, 0)

            ' Start update
            tree.BeginUpdate()

            ' Add the node
            Dim tn As TreeNode = tree.Nodes.Add("Visible Country Codes")

            ' Iterate through country codes
            For Each cc As String In lstCC

                ' Add
                tn.Nodes.Add(New TreeNode(" " & cc))

            Next

            ' Expand all nodes
            tn.Expand()

            ' End Update
            tree.EndUpdate()

        Finally
            ' Unlock
            clsIDWM.UnLock()
        End Try
    End Sub

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Load from settings
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save settings
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

End Class
