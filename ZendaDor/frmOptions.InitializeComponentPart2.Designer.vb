Partial Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.groupLicence.Controls.Add(Me.picLicenceImageAntenna)
        Me.groupLicence.Controls.Add(Me.picLicenceImageFreq)
        Me.groupLicence.Controls.Add(Me.picLicenceImageBeamE)
        Me.groupLicence.Controls.Add(Me.picLicenceImageBeamV)
        Me.groupLicence.Controls.Add(Me.picLicenceImageUCS)
        Me.groupLicence.Controls.Add(Me.picLicenceImageSNL)
        Me.groupLicence.Controls.Add(Me.picLicenceImageSNS)
        Me.groupLicence.Controls.Add(Me.btnLicenceUpdate)
        Me.groupLicence.Controls.Add(Me.lblLicenceIFIC)
        Me.groupLicence.Controls.Add(Me.picLicenceIFIC)
        Me.groupLicence.Controls.Add(Me.lblLicenceCI)
        Me.groupLicence.Controls.Add(Me.picLicenceCI)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP30B_A4)
        Me.groupLicence.Controls.Add(Me.picLicenceAP30B_A4)
        Me.groupLicence.Controls.Add(Me.lblLicenceAP8)
        Me.groupLicence.Controls.Add(Me.picLicenceAP8)
        Me.groupLicence.Controls.Add(Me.lblLicencePFD)
        Me.groupLicence.Controls.Add(Me.picLicencePFD)
        Me.groupLicence.Controls.Add(Me.lblLicenceAntenna)
        Me.groupLicence.Controls.Add(Me.picLicenceAntenna)
        Me.groupLicence.Controls.Add(Me.lblLicenceFreq)
        Me.groupLicence.Controls.Add(Me.picLicenceFreq)
        Me.groupLicence.Controls.Add(Me.lblLicenceBeamE)
        Me.groupLicence.Controls.Add(Me.picLicenceBeamE)
        Me.groupLicence.Controls.Add(Me.lblLicenceBeamV)
        Me.groupLicence.Controls.Add(Me.picLicenceBeamV)
        Me.groupLicence.Controls.Add(Me.lblLicenceUCS)
        Me.groupLicence.Controls.Add(Me.picLicenceUCS)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNL)
        Me.groupLicence.Controls.Add(Me.picLicenceSNL)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNSExpiry)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNSExpiryHeader)
        Me.groupLicence.Controls.Add(Me.lblLicenceSNS)
        Me.groupLicence.Controls.Add(Me.picLicenceSNS)
        Me.groupLicence.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupLicence.Location = New System.Drawing.Point(0, 129)
        Me.groupLicence.Margin = New System.Windows.Forms.Padding(4)
        Me.groupLicence.Name = "groupLicence"
        Me.groupLicence.Padding = New System.Windows.Forms.Padding(4)
        Me.groupLicence.Size = New System.Drawing.Size(1102, 785)
        Me.groupLicence.TabIndex = 68
        Me.groupLicence.TabStop = false
        Me.groupLicence.Text = "Licence Information"
        'btnLicenceQuotation
        Me.btnLicenceQuotation.Image = My.Resources.Resources.certificate
        Me.btnLicenceQuotation.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLicenceQuotation.Location = New System.Drawing.Point(765, 30)
        Me.btnLicenceQuotation.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceQuotation.Name = "btnLicenceQuotation"
        Me.btnLicenceQuotation.Size = New System.Drawing.Size(240, 38)
        Me.btnLicenceQuotation.TabIndex = 72
        Me.btnLicenceQuotation.Text = "Request Quotation"
        Me.btnLicenceQuotation.UseVisualStyleBackColor = true
        Me.btnLicenceQuotation.Visible = false
        'btnLicenceRequest
        Me.btnLicenceRequest.Image = CType(resources.GetObject("btnLicenceRequest.Image"),System.Drawing.Image)
        Me.btnLicenceRequest.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLicenceRequest.Location = New System.Drawing.Point(267, 30)
        Me.btnLicenceRequest.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceRequest.Name = "btnLicenceRequest"
        Me.btnLicenceRequest.Size = New System.Drawing.Size(240, 38)
        Me.btnLicenceRequest.TabIndex = 70
        Me.btnLicenceRequest.Text = "Request Licence Code"
        Me.btnLicenceRequest.UseVisualStyleBackColor = true
        Me.btnLicenceRequest.Visible = false
        'btnLicenceDetails
        Me.btnLicenceDetails.Image = My.Resources.Resources.edit2
        Me.btnLicenceDetails.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLicenceDetails.Location = New System.Drawing.Point(18, 30)
        Me.btnLicenceDetails.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceDetails.Name = "btnLicenceDetails"
        Me.btnLicenceDetails.Size = New System.Drawing.Size(240, 38)
        Me.btnLicenceDetails.TabIndex = 69
        Me.btnLicenceDetails.Text = "Add Licence Details"
        Me.btnLicenceDetails.UseVisualStyleBackColor = true
        'lblLicenceIFICFullExpiry
        Me.lblLicenceIFICFullExpiry.AutoSize = true
        Me.lblLicenceIFICFullExpiry.Location = New System.Drawing.Point(892, 586)
        Me.lblLicenceIFICFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceIFICFullExpiry.Name = "lblLicenceIFICFullExpiry"
        Me.lblLicenceIFICFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceIFICFullExpiry.TabIndex = 142
        Me.lblLicenceIFICFullExpiry.Text = "<full expiry>"
        'lblLicenceIFICFullExpiryHeader
        Me.lblLicenceIFICFullExpiryHeader.AutoSize = true
        Me.lblLicenceIFICFullExpiryHeader.Location = New System.Drawing.Point(726, 586)
        Me.lblLicenceIFICFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceIFICFullExpiryHeader.Name = "lblLicenceIFICFullExpiryHeader"
        Me.lblLicenceIFICFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceIFICFullExpiryHeader.TabIndex = 141
        Me.lblLicenceIFICFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceIFICExpiry
        Me.lblLicenceIFICExpiry.AutoSize = true
        Me.lblLicenceIFICExpiry.Location = New System.Drawing.Point(554, 586)
        Me.lblLicenceIFICExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceIFICExpiry.Name = "lblLicenceIFICExpiry"
        Me.lblLicenceIFICExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceIFICExpiry.TabIndex = 140
        Me.lblLicenceIFICExpiry.Text = "<expiry>"
        'lblLicenceIFICExpiryHeader
        Me.lblLicenceIFICExpiryHeader.AutoSize = true
        Me.lblLicenceIFICExpiryHeader.Location = New System.Drawing.Point(384, 586)
        Me.lblLicenceIFICExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceIFICExpiryHeader.Name = "lblLicenceIFICExpiryHeader"
        Me.lblLicenceIFICExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceIFICExpiryHeader.TabIndex = 139
        Me.lblLicenceIFICExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceCIFullExpiry
        Me.lblLicenceCIFullExpiry.AutoSize = true
        Me.lblLicenceCIFullExpiry.Location = New System.Drawing.Point(892, 542)
        Me.lblLicenceCIFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceCIFullExpiry.Name = "lblLicenceCIFullExpiry"
        Me.lblLicenceCIFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceCIFullExpiry.TabIndex = 138
        Me.lblLicenceCIFullExpiry.Text = "<full expiry>"
        'lblLicenceCIFullExpiryHeader
        Me.lblLicenceCIFullExpiryHeader.AutoSize = true
        Me.lblLicenceCIFullExpiryHeader.Location = New System.Drawing.Point(726, 542)
        Me.lblLicenceCIFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceCIFullExpiryHeader.Name = "lblLicenceCIFullExpiryHeader"
        Me.lblLicenceCIFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceCIFullExpiryHeader.TabIndex = 137
        Me.lblLicenceCIFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceCIExpiry
        Me.lblLicenceCIExpiry.AutoSize = true
        Me.lblLicenceCIExpiry.Location = New System.Drawing.Point(554, 542)
        Me.lblLicenceCIExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceCIExpiry.Name = "lblLicenceCIExpiry"
        Me.lblLicenceCIExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceCIExpiry.TabIndex = 136
        Me.lblLicenceCIExpiry.Text = "<expiry>"
        'lblLicenceCIExpiryHeader
        Me.lblLicenceCIExpiryHeader.AutoSize = true
        Me.lblLicenceCIExpiryHeader.Location = New System.Drawing.Point(384, 542)
        Me.lblLicenceCIExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceCIExpiryHeader.Name = "lblLicenceCIExpiryHeader"
        Me.lblLicenceCIExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceCIExpiryHeader.TabIndex = 135
        Me.lblLicenceCIExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceAP30B_A4FullExpiry
        Me.lblLicenceAP30B_A4FullExpiry.AutoSize = true
        Me.lblLicenceAP30B_A4FullExpiry.Location = New System.Drawing.Point(892, 496)
        Me.lblLicenceAP30B_A4FullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP30B_A4FullExpiry.Name = "lblLicenceAP30B_A4FullExpiry"
        Me.lblLicenceAP30B_A4FullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceAP30B_A4FullExpiry.TabIndex = 134
        Me.lblLicenceAP30B_A4FullExpiry.Text = "<full expiry>"
        'lblLicenceAP30B_A4FullExpiryHeader
        Me.lblLicenceAP30B_A4FullExpiryHeader.AutoSize = true
        Me.lblLicenceAP30B_A4FullExpiryHeader.Location = New System.Drawing.Point(726, 496)
        Me.lblLicenceAP30B_A4FullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP30B_A4FullExpiryHeader.Name = "lblLicenceAP30B_A4FullExpiryHeader"
        Me.lblLicenceAP30B_A4FullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceAP30B_A4FullExpiryHeader.TabIndex = 133
        Me.lblLicenceAP30B_A4FullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceAP30B_A4Expiry
        Me.lblLicenceAP30B_A4Expiry.AutoSize = true
        Me.lblLicenceAP30B_A4Expiry.Location = New System.Drawing.Point(554, 496)
        Me.lblLicenceAP30B_A4Expiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP30B_A4Expiry.Name = "lblLicenceAP30B_A4Expiry"
        Me.lblLicenceAP30B_A4Expiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceAP30B_A4Expiry.TabIndex = 132
        Me.lblLicenceAP30B_A4Expiry.Text = "<expiry>"
        'lblLicenceAP30B_A4ExpiryHeader
        Me.lblLicenceAP30B_A4ExpiryHeader.AutoSize = true
        Me.lblLicenceAP30B_A4ExpiryHeader.Location = New System.Drawing.Point(384, 496)
        Me.lblLicenceAP30B_A4ExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP30B_A4ExpiryHeader.Name = "lblLicenceAP30B_A4ExpiryHeader"
        Me.lblLicenceAP30B_A4ExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceAP30B_A4ExpiryHeader.TabIndex = 131
        Me.lblLicenceAP30B_A4ExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceAP8FullExpiry
        Me.lblLicenceAP8FullExpiry.AutoSize = true
        Me.lblLicenceAP8FullExpiry.Location = New System.Drawing.Point(892, 452)
        Me.lblLicenceAP8FullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP8FullExpiry.Name = "lblLicenceAP8FullExpiry"
        Me.lblLicenceAP8FullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceAP8FullExpiry.TabIndex = 130
        Me.lblLicenceAP8FullExpiry.Text = "<full expiry>"
        'lblLicenceAP8FullExpiryHeader
        Me.lblLicenceAP8FullExpiryHeader.AutoSize = true
        Me.lblLicenceAP8FullExpiryHeader.Location = New System.Drawing.Point(726, 452)
        Me.lblLicenceAP8FullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP8FullExpiryHeader.Name = "lblLicenceAP8FullExpiryHeader"
        Me.lblLicenceAP8FullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceAP8FullExpiryHeader.TabIndex = 129
        Me.lblLicenceAP8FullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceAP8Expiry
        Me.lblLicenceAP8Expiry.AutoSize = true
        Me.lblLicenceAP8Expiry.Location = New System.Drawing.Point(554, 452)
        Me.lblLicenceAP8Expiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP8Expiry.Name = "lblLicenceAP8Expiry"
        Me.lblLicenceAP8Expiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceAP8Expiry.TabIndex = 128
        Me.lblLicenceAP8Expiry.Text = "<expiry>"
        'lblLicenceAP8ExpiryHeader
        Me.lblLicenceAP8ExpiryHeader.AutoSize = true
        Me.lblLicenceAP8ExpiryHeader.Location = New System.Drawing.Point(384, 452)
        Me.lblLicenceAP8ExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP8ExpiryHeader.Name = "lblLicenceAP8ExpiryHeader"
        Me.lblLicenceAP8ExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceAP8ExpiryHeader.TabIndex = 127
        Me.lblLicenceAP8ExpiryHeader.Text = "Current Expiry Date:"
        'lblLicencePFDFullExpiry
        Me.lblLicencePFDFullExpiry.AutoSize = true
        Me.lblLicencePFDFullExpiry.Location = New System.Drawing.Point(892, 406)
        Me.lblLicencePFDFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicencePFDFullExpiry.Name = "lblLicencePFDFullExpiry"
        Me.lblLicencePFDFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicencePFDFullExpiry.TabIndex = 126
        Me.lblLicencePFDFullExpiry.Text = "<full expiry>"
        'lblLicencePFDFullExpiryHeader
        Me.lblLicencePFDFullExpiryHeader.AutoSize = true
        Me.lblLicencePFDFullExpiryHeader.Location = New System.Drawing.Point(726, 406)
        Me.lblLicencePFDFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicencePFDFullExpiryHeader.Name = "lblLicencePFDFullExpiryHeader"
        Me.lblLicencePFDFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicencePFDFullExpiryHeader.TabIndex = 125
        Me.lblLicencePFDFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicencePFDExpiry
        Me.lblLicencePFDExpiry.AutoSize = true
        Me.lblLicencePFDExpiry.Location = New System.Drawing.Point(554, 406)
        Me.lblLicencePFDExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicencePFDExpiry.Name = "lblLicencePFDExpiry"
        Me.lblLicencePFDExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicencePFDExpiry.TabIndex = 124
        Me.lblLicencePFDExpiry.Text = "<expiry>"
        'lblLicencePFDExpiryHeader
        Me.lblLicencePFDExpiryHeader.AutoSize = true
        Me.lblLicencePFDExpiryHeader.Location = New System.Drawing.Point(384, 406)
        Me.lblLicencePFDExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicencePFDExpiryHeader.Name = "lblLicencePFDExpiryHeader"
        Me.lblLicencePFDExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicencePFDExpiryHeader.TabIndex = 123
        Me.lblLicencePFDExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceANTENNAFullExpiry
        Me.lblLicenceANTENNAFullExpiry.AutoSize = true
        Me.lblLicenceANTENNAFullExpiry.Location = New System.Drawing.Point(892, 362)
        Me.lblLicenceANTENNAFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceANTENNAFullExpiry.Name = "lblLicenceANTENNAFullExpiry"
        Me.lblLicenceANTENNAFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceANTENNAFullExpiry.TabIndex = 122
        Me.lblLicenceANTENNAFullExpiry.Text = "<full expiry>"
        'lblLicenceANTENNAFullExpiryHeader
        Me.lblLicenceANTENNAFullExpiryHeader.AutoSize = true
        Me.lblLicenceANTENNAFullExpiryHeader.Location = New System.Drawing.Point(726, 362)
        Me.lblLicenceANTENNAFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceANTENNAFullExpiryHeader.Name = "lblLicenceANTENNAFullExpiryHeader"
        Me.lblLicenceANTENNAFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceANTENNAFullExpiryHeader.TabIndex = 121
        Me.lblLicenceANTENNAFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceANTENNAExpiry
        Me.lblLicenceANTENNAExpiry.AutoSize = true
        Me.lblLicenceANTENNAExpiry.Location = New System.Drawing.Point(554, 362)
        Me.lblLicenceANTENNAExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceANTENNAExpiry.Name = "lblLicenceANTENNAExpiry"
        Me.lblLicenceANTENNAExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceANTENNAExpiry.TabIndex = 120
        Me.lblLicenceANTENNAExpiry.Text = "<expiry>"
        'lblLicenceANTENNAExpiryHeader
        Me.lblLicenceANTENNAExpiryHeader.AutoSize = true
        Me.lblLicenceANTENNAExpiryHeader.Location = New System.Drawing.Point(384, 362)
        Me.lblLicenceANTENNAExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceANTENNAExpiryHeader.Name = "lblLicenceANTENNAExpiryHeader"
        Me.lblLicenceANTENNAExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceANTENNAExpiryHeader.TabIndex = 119
        Me.lblLicenceANTENNAExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceFREQFullExpiry
        Me.lblLicenceFREQFullExpiry.AutoSize = true
        Me.lblLicenceFREQFullExpiry.Location = New System.Drawing.Point(892, 316)
        Me.lblLicenceFREQFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceFREQFullExpiry.Name = "lblLicenceFREQFullExpiry"
        Me.lblLicenceFREQFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceFREQFullExpiry.TabIndex = 118
        Me.lblLicenceFREQFullExpiry.Text = "<full expiry>"
        'lblLicenceFREQFullExpiryHeader
        Me.lblLicenceFREQFullExpiryHeader.AutoSize = true
        Me.lblLicenceFREQFullExpiryHeader.Location = New System.Drawing.Point(726, 316)
        Me.lblLicenceFREQFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceFREQFullExpiryHeader.Name = "lblLicenceFREQFullExpiryHeader"
        Me.lblLicenceFREQFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceFREQFullExpiryHeader.TabIndex = 117
        Me.lblLicenceFREQFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceFREQExpiry
        Me.lblLicenceFREQExpiry.AutoSize = true
        Me.lblLicenceFREQExpiry.Location = New System.Drawing.Point(554, 316)
        Me.lblLicenceFREQExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceFREQExpiry.Name = "lblLicenceFREQExpiry"
        Me.lblLicenceFREQExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceFREQExpiry.TabIndex = 116
        Me.lblLicenceFREQExpiry.Text = "<expiry>"
        'lblLicenceFREQExpiryHeader
        Me.lblLicenceFREQExpiryHeader.AutoSize = true
        Me.lblLicenceFREQExpiryHeader.Location = New System.Drawing.Point(384, 316)
        Me.lblLicenceFREQExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceFREQExpiryHeader.Name = "lblLicenceFREQExpiryHeader"
        Me.lblLicenceFREQExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceFREQExpiryHeader.TabIndex = 115
        Me.lblLicenceFREQExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceBEAMEFullExpiry
        Me.lblLicenceBEAMEFullExpiry.AutoSize = true
        Me.lblLicenceBEAMEFullExpiry.Location = New System.Drawing.Point(892, 272)
        Me.lblLicenceBEAMEFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBEAMEFullExpiry.Name = "lblLicenceBEAMEFullExpiry"
        Me.lblLicenceBEAMEFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceBEAMEFullExpiry.TabIndex = 114
        Me.lblLicenceBEAMEFullExpiry.Text = "<full expiry>"
        'lblLicenceBEAMEFullExpiryHeader
        Me.lblLicenceBEAMEFullExpiryHeader.AutoSize = true
        Me.lblLicenceBEAMEFullExpiryHeader.Location = New System.Drawing.Point(726, 272)
        Me.lblLicenceBEAMEFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBEAMEFullExpiryHeader.Name = "lblLicenceBEAMEFullExpiryHeader"
        Me.lblLicenceBEAMEFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceBEAMEFullExpiryHeader.TabIndex = 113
        Me.lblLicenceBEAMEFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceBEAMEExpiry
        Me.lblLicenceBEAMEExpiry.AutoSize = true
        Me.lblLicenceBEAMEExpiry.Location = New System.Drawing.Point(554, 272)
        Me.lblLicenceBEAMEExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBEAMEExpiry.Name = "lblLicenceBEAMEExpiry"
        Me.lblLicenceBEAMEExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceBEAMEExpiry.TabIndex = 112
        Me.lblLicenceBEAMEExpiry.Text = "<expiry>"
        'lblLicenceBEAMEExpiryHeader
        Me.lblLicenceBEAMEExpiryHeader.AutoSize = true
        Me.lblLicenceBEAMEExpiryHeader.Location = New System.Drawing.Point(384, 272)
        Me.lblLicenceBEAMEExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBEAMEExpiryHeader.Name = "lblLicenceBEAMEExpiryHeader"
        Me.lblLicenceBEAMEExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceBEAMEExpiryHeader.TabIndex = 111
        Me.lblLicenceBEAMEExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceBEAMVFullExpiry
        Me.lblLicenceBEAMVFullExpiry.AutoSize = true
        Me.lblLicenceBEAMVFullExpiry.Location = New System.Drawing.Point(892, 226)
        Me.lblLicenceBEAMVFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBEAMVFullExpiry.Name = "lblLicenceBEAMVFullExpiry"
        Me.lblLicenceBEAMVFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceBEAMVFullExpiry.TabIndex = 110
        Me.lblLicenceBEAMVFullExpiry.Text = "<full expiry>"
        'lblLicenceBEAMVFullExpiryHeader
        Me.lblLicenceBEAMVFullExpiryHeader.AutoSize = true
        Me.lblLicenceBEAMVFullExpiryHeader.Location = New System.Drawing.Point(726, 226)
        Me.lblLicenceBEAMVFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBEAMVFullExpiryHeader.Name = "lblLicenceBEAMVFullExpiryHeader"
        Me.lblLicenceBEAMVFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceBEAMVFullExpiryHeader.TabIndex = 109
        Me.lblLicenceBEAMVFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceBEAMVExpiry
        Me.lblLicenceBEAMVExpiry.AutoSize = true
        Me.lblLicenceBEAMVExpiry.Location = New System.Drawing.Point(554, 226)
        Me.lblLicenceBEAMVExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBEAMVExpiry.Name = "lblLicenceBEAMVExpiry"
        Me.lblLicenceBEAMVExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceBEAMVExpiry.TabIndex = 108
        Me.lblLicenceBEAMVExpiry.Text = "<expiry>"
        'lblLicenceBEAMVExpiryHeader
        Me.lblLicenceBEAMVExpiryHeader.AutoSize = true
        Me.lblLicenceBEAMVExpiryHeader.Location = New System.Drawing.Point(384, 226)
        Me.lblLicenceBEAMVExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBEAMVExpiryHeader.Name = "lblLicenceBEAMVExpiryHeader"
        Me.lblLicenceBEAMVExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceBEAMVExpiryHeader.TabIndex = 107
        Me.lblLicenceBEAMVExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceUCSFullExpiry
        Me.lblLicenceUCSFullExpiry.AutoSize = true
        Me.lblLicenceUCSFullExpiry.Location = New System.Drawing.Point(892, 182)
        Me.lblLicenceUCSFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceUCSFullExpiry.Name = "lblLicenceUCSFullExpiry"
        Me.lblLicenceUCSFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceUCSFullExpiry.TabIndex = 106
        Me.lblLicenceUCSFullExpiry.Text = "<full expiry>"
        'lblLicenceUCSFullExpiryHeader
        Me.lblLicenceUCSFullExpiryHeader.AutoSize = true
        Me.lblLicenceUCSFullExpiryHeader.Location = New System.Drawing.Point(726, 182)
        Me.lblLicenceUCSFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceUCSFullExpiryHeader.Name = "lblLicenceUCSFullExpiryHeader"
        Me.lblLicenceUCSFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceUCSFullExpiryHeader.TabIndex = 105
        Me.lblLicenceUCSFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceUCSExpiry
        Me.lblLicenceUCSExpiry.AutoSize = true
        Me.lblLicenceUCSExpiry.Location = New System.Drawing.Point(554, 182)
        Me.lblLicenceUCSExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceUCSExpiry.Name = "lblLicenceUCSExpiry"
        Me.lblLicenceUCSExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceUCSExpiry.TabIndex = 104
        Me.lblLicenceUCSExpiry.Text = "<expiry>"
        'lblLicenceUCSExpiryHeader
        Me.lblLicenceUCSExpiryHeader.AutoSize = true
        Me.lblLicenceUCSExpiryHeader.Location = New System.Drawing.Point(384, 182)
        Me.lblLicenceUCSExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceUCSExpiryHeader.Name = "lblLicenceUCSExpiryHeader"
        Me.lblLicenceUCSExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceUCSExpiryHeader.TabIndex = 103
        Me.lblLicenceUCSExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceSNLFullExpiry
        Me.lblLicenceSNLFullExpiry.AutoSize = true
        Me.lblLicenceSNLFullExpiry.Location = New System.Drawing.Point(892, 136)
        Me.lblLicenceSNLFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNLFullExpiry.Name = "lblLicenceSNLFullExpiry"
        Me.lblLicenceSNLFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceSNLFullExpiry.TabIndex = 102
        Me.lblLicenceSNLFullExpiry.Text = "<full expiry>"
        'lblLicenceSNLFullExpiryHeader
        Me.lblLicenceSNLFullExpiryHeader.AutoSize = true
        Me.lblLicenceSNLFullExpiryHeader.Location = New System.Drawing.Point(726, 136)
        Me.lblLicenceSNLFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNLFullExpiryHeader.Name = "lblLicenceSNLFullExpiryHeader"
        Me.lblLicenceSNLFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceSNLFullExpiryHeader.TabIndex = 101
        Me.lblLicenceSNLFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceSNLExpiry
        Me.lblLicenceSNLExpiry.AutoSize = true
        Me.lblLicenceSNLExpiry.Location = New System.Drawing.Point(554, 136)
        Me.lblLicenceSNLExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNLExpiry.Name = "lblLicenceSNLExpiry"
        Me.lblLicenceSNLExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceSNLExpiry.TabIndex = 100
        Me.lblLicenceSNLExpiry.Text = "<expiry>"
        'lblLicenceSNLExpiryHeader
        Me.lblLicenceSNLExpiryHeader.AutoSize = true
        Me.lblLicenceSNLExpiryHeader.Location = New System.Drawing.Point(384, 136)
        Me.lblLicenceSNLExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNLExpiryHeader.Name = "lblLicenceSNLExpiryHeader"
        Me.lblLicenceSNLExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceSNLExpiryHeader.TabIndex = 99
        Me.lblLicenceSNLExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceSNSFullExpiry
        Me.lblLicenceSNSFullExpiry.AutoSize = true
        Me.lblLicenceSNSFullExpiry.Location = New System.Drawing.Point(892, 92)
        Me.lblLicenceSNSFullExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNSFullExpiry.Name = "lblLicenceSNSFullExpiry"
        Me.lblLicenceSNSFullExpiry.Size = New System.Drawing.Size(105, 21)
        Me.lblLicenceSNSFullExpiry.TabIndex = 98
        Me.lblLicenceSNSFullExpiry.Text = "<full expiry>"
        'lblLicenceSNSFullExpiryHeader
        Me.lblLicenceSNSFullExpiryHeader.AutoSize = true
        Me.lblLicenceSNSFullExpiryHeader.Location = New System.Drawing.Point(726, 92)
        Me.lblLicenceSNSFullExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNSFullExpiryHeader.Name = "lblLicenceSNSFullExpiryHeader"
        Me.lblLicenceSNSFullExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceSNSFullExpiryHeader.TabIndex = 97
        Me.lblLicenceSNSFullExpiryHeader.Text = "Licence Expiry Date:"
        'lblLicenceNote
        Me.lblLicenceNote.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblLicenceNote.Location = New System.Drawing.Point(14, 633)
        Me.lblLicenceNote.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceNote.Name = "lblLicenceNote"
        Me.lblLicenceNote.Size = New System.Drawing.Size(1047, 139)
        Me.lblLicenceNote.TabIndex = 96
        Me.lblLicenceNote.Text = "Please note that licences are only unlocked for a maximum of 365 days. You can re" &
    "-register as many times as you wish during your licence period to update the cur" &
    "rent licence expiry date."
        'btnLicenceIFIC
        Me.btnLicenceIFIC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceIFIC.Image = My.Resources.Resources.help
        Me.btnLicenceIFIC.Location = New System.Drawing.Point(1048, 578)
        Me.btnLicenceIFIC.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceIFIC.Name = "btnLicenceIFIC"
        Me.btnLicenceIFIC.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceIFIC.TabIndex = 95
        Me.btnLicenceIFIC.UseVisualStyleBackColor = true
        'btnLicenceCI
        Me.btnLicenceCI.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceCI.Image = My.Resources.Resources.help
        Me.btnLicenceCI.Location = New System.Drawing.Point(1048, 532)
        Me.btnLicenceCI.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceCI.Name = "btnLicenceCI"
        Me.btnLicenceCI.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceCI.TabIndex = 94
        Me.btnLicenceCI.UseVisualStyleBackColor = true
        'btnLicenceAP30B_A4
        Me.btnLicenceAP30B_A4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceAP30B_A4.Image = My.Resources.Resources.help
        Me.btnLicenceAP30B_A4.Location = New System.Drawing.Point(1048, 488)
        Me.btnLicenceAP30B_A4.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceAP30B_A4.Name = "btnLicenceAP30B_A4"
        Me.btnLicenceAP30B_A4.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceAP30B_A4.TabIndex = 93
        Me.btnLicenceAP30B_A4.UseVisualStyleBackColor = true
        'btnLicenceAP8
        Me.btnLicenceAP8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceAP8.Image = My.Resources.Resources.help
        Me.btnLicenceAP8.Location = New System.Drawing.Point(1048, 442)
        Me.btnLicenceAP8.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceAP8.Name = "btnLicenceAP8"
        Me.btnLicenceAP8.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceAP8.TabIndex = 92
        Me.btnLicenceAP8.UseVisualStyleBackColor = true
        'btnLicencePFD
        Me.btnLicencePFD.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicencePFD.Image = My.Resources.Resources.help
        Me.btnLicencePFD.Location = New System.Drawing.Point(1048, 398)
        Me.btnLicencePFD.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicencePFD.Name = "btnLicencePFD"
        Me.btnLicencePFD.Size = New System.Drawing.Size(36, 36)
        Me.btnLicencePFD.TabIndex = 91
        Me.btnLicencePFD.UseVisualStyleBackColor = true
        'btnLicenceAntenna
        Me.btnLicenceAntenna.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceAntenna.Image = My.Resources.Resources.help
        Me.btnLicenceAntenna.Location = New System.Drawing.Point(1048, 352)
        Me.btnLicenceAntenna.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceAntenna.Name = "btnLicenceAntenna"
        Me.btnLicenceAntenna.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceAntenna.TabIndex = 90
        Me.btnLicenceAntenna.UseVisualStyleBackColor = true
        'btnLicenceFreq
        Me.btnLicenceFreq.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceFreq.Image = My.Resources.Resources.help
        Me.btnLicenceFreq.Location = New System.Drawing.Point(1048, 308)
        Me.btnLicenceFreq.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceFreq.Name = "btnLicenceFreq"
        Me.btnLicenceFreq.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceFreq.TabIndex = 89
        Me.btnLicenceFreq.UseVisualStyleBackColor = true
        'btnLicenceBeamE
        Me.btnLicenceBeamE.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceBeamE.Image = My.Resources.Resources.help
        Me.btnLicenceBeamE.Location = New System.Drawing.Point(1048, 262)
        Me.btnLicenceBeamE.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceBeamE.Name = "btnLicenceBeamE"
        Me.btnLicenceBeamE.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceBeamE.TabIndex = 88
        Me.btnLicenceBeamE.UseVisualStyleBackColor = true
        'btnLicenceBeamV
        Me.btnLicenceBeamV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceBeamV.Image = My.Resources.Resources.help
        Me.btnLicenceBeamV.Location = New System.Drawing.Point(1048, 218)
        Me.btnLicenceBeamV.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceBeamV.Name = "btnLicenceBeamV"
        Me.btnLicenceBeamV.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceBeamV.TabIndex = 87
        Me.btnLicenceBeamV.UseVisualStyleBackColor = true
        'btnLicenceUCS
        Me.btnLicenceUCS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceUCS.Image = My.Resources.Resources.help
        Me.btnLicenceUCS.Location = New System.Drawing.Point(1048, 172)
        Me.btnLicenceUCS.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceUCS.Name = "btnLicenceUCS"
        Me.btnLicenceUCS.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceUCS.TabIndex = 86
        Me.btnLicenceUCS.UseVisualStyleBackColor = true
        'btnLicenceSNL
        Me.btnLicenceSNL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceSNL.Image = My.Resources.Resources.help
        Me.btnLicenceSNL.Location = New System.Drawing.Point(1048, 128)
        Me.btnLicenceSNL.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceSNL.Name = "btnLicenceSNL"
        Me.btnLicenceSNL.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceSNL.TabIndex = 85
        Me.btnLicenceSNL.UseVisualStyleBackColor = true
        'btnLicenceSNS
        Me.btnLicenceSNS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLicenceSNS.Image = My.Resources.Resources.help
        Me.btnLicenceSNS.Location = New System.Drawing.Point(1048, 82)
        Me.btnLicenceSNS.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceSNS.Name = "btnLicenceSNS"
        Me.btnLicenceSNS.Size = New System.Drawing.Size(36, 36)
        Me.btnLicenceSNS.TabIndex = 84
        Me.btnLicenceSNS.UseVisualStyleBackColor = true
        'picLicenceImageIFIC
        Me.picLicenceImageIFIC.Image = CType(resources.GetObject("picLicenceImageIFIC.Image"),System.Drawing.Image)
        Me.picLicenceImageIFIC.Location = New System.Drawing.Point(51, 584)
        Me.picLicenceImageIFIC.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageIFIC.Name = "picLicenceImageIFIC"
        Me.picLicenceImageIFIC.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageIFIC.TabIndex = 83
        Me.picLicenceImageIFIC.TabStop = false
        'picLicenceImageCI
        Me.picLicenceImageCI.Image = My.Resources.Resources.analysis_ci
        Me.picLicenceImageCI.Location = New System.Drawing.Point(51, 538)
        Me.picLicenceImageCI.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageCI.Name = "picLicenceImageCI"
        Me.picLicenceImageCI.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageCI.TabIndex = 82
        Me.picLicenceImageCI.TabStop = false
        'picLicenceImageAP30B_A4
        Me.picLicenceImageAP30B_A4.Image = My.Resources.Resources.analysis_ap30b
        Me.picLicenceImageAP30B_A4.Location = New System.Drawing.Point(51, 494)
        Me.picLicenceImageAP30B_A4.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageAP30B_A4.Name = "picLicenceImageAP30B_A4"
        Me.picLicenceImageAP30B_A4.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageAP30B_A4.TabIndex = 81
        Me.picLicenceImageAP30B_A4.TabStop = false
        'picLicenceImageAP8
        Me.picLicenceImageAP8.Image = My.Resources.Resources.analysis_ap8
        Me.picLicenceImageAP8.Location = New System.Drawing.Point(51, 448)
        Me.picLicenceImageAP8.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageAP8.Name = "picLicenceImageAP8"
        Me.picLicenceImageAP8.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageAP8.TabIndex = 80
        Me.picLicenceImageAP8.TabStop = false
        'picLicenceImagePFD
        Me.picLicenceImagePFD.Image = My.Resources.Resources.analysis_pfd_downlink
        Me.picLicenceImagePFD.Location = New System.Drawing.Point(51, 404)
        Me.picLicenceImagePFD.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImagePFD.Name = "picLicenceImagePFD"
        Me.picLicenceImagePFD.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImagePFD.TabIndex = 79
        Me.picLicenceImagePFD.TabStop = false
        'picLicenceImageAntenna
        Me.picLicenceImageAntenna.Image = My.Resources.Resources.es_antenna
        Me.picLicenceImageAntenna.Location = New System.Drawing.Point(51, 358)
        Me.picLicenceImageAntenna.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageAntenna.Name = "picLicenceImageAntenna"
        Me.picLicenceImageAntenna.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageAntenna.TabIndex = 78
        Me.picLicenceImageAntenna.TabStop = false
        'picLicenceImageFreq
        Me.picLicenceImageFreq.Image = My.Resources.Resources.freq_transponders
        Me.picLicenceImageFreq.Location = New System.Drawing.Point(51, 314)
        Me.picLicenceImageFreq.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageFreq.Name = "picLicenceImageFreq"
        Me.picLicenceImageFreq.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageFreq.TabIndex = 77
        Me.picLicenceImageFreq.TabStop = false
        'picLicenceImageBeamE
        Me.picLicenceImageBeamE.Image = My.Resources.Resources.beam
        Me.picLicenceImageBeamE.Location = New System.Drawing.Point(51, 268)
        Me.picLicenceImageBeamE.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageBeamE.Name = "picLicenceImageBeamE"
        Me.picLicenceImageBeamE.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageBeamE.TabIndex = 76
        Me.picLicenceImageBeamE.TabStop = false
        'picLicenceImageBeamV
        Me.picLicenceImageBeamV.Image = My.Resources.Resources.beam
        Me.picLicenceImageBeamV.Location = New System.Drawing.Point(51, 224)
        Me.picLicenceImageBeamV.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageBeamV.Name = "picLicenceImageBeamV"
        Me.picLicenceImageBeamV.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageBeamV.TabIndex = 75
        Me.picLicenceImageBeamV.TabStop = false
        'picLicenceImageUCS
        Me.picLicenceImageUCS.Image = CType(resources.GetObject("picLicenceImageUCS.Image"),System.Drawing.Image)
        Me.picLicenceImageUCS.Location = New System.Drawing.Point(51, 178)
        Me.picLicenceImageUCS.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageUCS.Name = "picLicenceImageUCS"
        Me.picLicenceImageUCS.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageUCS.TabIndex = 74
        Me.picLicenceImageUCS.TabStop = false
        'picLicenceImageSNL
        Me.picLicenceImageSNL.Image = My.Resources.Resources.database_snl
        Me.picLicenceImageSNL.Location = New System.Drawing.Point(51, 134)
        Me.picLicenceImageSNL.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageSNL.Name = "picLicenceImageSNL"
        Me.picLicenceImageSNL.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageSNL.TabIndex = 73
        Me.picLicenceImageSNL.TabStop = false
        'picLicenceImageSNS
        Me.picLicenceImageSNS.Image = My.Resources.Resources.database_browse
        Me.picLicenceImageSNS.Location = New System.Drawing.Point(51, 88)
        Me.picLicenceImageSNS.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceImageSNS.Name = "picLicenceImageSNS"
        Me.picLicenceImageSNS.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceImageSNS.TabIndex = 72
        Me.picLicenceImageSNS.TabStop = false
        'btnLicenceUpdate
        Me.btnLicenceUpdate.Image = My.Resources.Resources.registration
        Me.btnLicenceUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLicenceUpdate.Location = New System.Drawing.Point(516, 30)
        Me.btnLicenceUpdate.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLicenceUpdate.Name = "btnLicenceUpdate"
        Me.btnLicenceUpdate.Size = New System.Drawing.Size(240, 38)
        Me.btnLicenceUpdate.TabIndex = 71
        Me.btnLicenceUpdate.Text = "Update Licence"
        Me.btnLicenceUpdate.UseVisualStyleBackColor = true
        Me.btnLicenceUpdate.Visible = false
        'lblLicenceIFIC
        Me.lblLicenceIFIC.AutoSize = true
        Me.lblLicenceIFIC.Location = New System.Drawing.Point(84, 586)
        Me.lblLicenceIFIC.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceIFIC.Name = "lblLicenceIFIC"
        Me.lblLicenceIFIC.Size = New System.Drawing.Size(125, 21)
        Me.lblLicenceIFIC.TabIndex = 45
        Me.lblLicenceIFIC.Text = "IFIC Processing"
        'picLicenceIFIC
        Me.picLicenceIFIC.Image = My.Resources.Resources.validate
        Me.picLicenceIFIC.Location = New System.Drawing.Point(18, 584)
        Me.picLicenceIFIC.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceIFIC.Name = "picLicenceIFIC"
        Me.picLicenceIFIC.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceIFIC.TabIndex = 44
        Me.picLicenceIFIC.TabStop = false
        'lblLicenceCI
        Me.lblLicenceCI.AutoSize = true
        Me.lblLicenceCI.Location = New System.Drawing.Point(84, 542)
        Me.lblLicenceCI.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceCI.Name = "lblLicenceCI"
        Me.lblLicenceCI.Size = New System.Drawing.Size(99, 21)
        Me.lblLicenceCI.TabIndex = 41
        Me.lblLicenceCI.Text = "C/I Analysis"
        'picLicenceCI
        Me.picLicenceCI.Image = My.Resources.Resources.validate
        Me.picLicenceCI.Location = New System.Drawing.Point(18, 538)
        Me.picLicenceCI.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceCI.Name = "picLicenceCI"
        Me.picLicenceCI.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceCI.TabIndex = 40
        Me.picLicenceCI.TabStop = false
        'lblLicenceAP30B_A4
        Me.lblLicenceAP30B_A4.AutoSize = true
        Me.lblLicenceAP30B_A4.Location = New System.Drawing.Point(84, 496)
        Me.lblLicenceAP30B_A4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP30B_A4.Name = "lblLicenceAP30B_A4"
        Me.lblLicenceAP30B_A4.Size = New System.Drawing.Size(242, 21)
        Me.lblLicenceAP30B_A4.TabIndex = 37
        Me.lblLicenceAP30B_A4.Text = "Appendix 30B Annex 4 Analysis"
        'picLicenceAP30B_A4
        Me.picLicenceAP30B_A4.Image = My.Resources.Resources.validate
        Me.picLicenceAP30B_A4.Location = New System.Drawing.Point(18, 494)
        Me.picLicenceAP30B_A4.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceAP30B_A4.Name = "picLicenceAP30B_A4"
        Me.picLicenceAP30B_A4.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceAP30B_A4.TabIndex = 36
        Me.picLicenceAP30B_A4.TabStop = false
        'lblLicenceAP8
        Me.lblLicenceAP8.AutoSize = true
        Me.lblLicenceAP8.Location = New System.Drawing.Point(84, 452)
        Me.lblLicenceAP8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAP8.Name = "lblLicenceAP8"
        Me.lblLicenceAP8.Size = New System.Drawing.Size(158, 21)
        Me.lblLicenceAP8.TabIndex = 33
        Me.lblLicenceAP8.Text = "Appendix 8 Analysis"
        'picLicenceAP8
        Me.picLicenceAP8.Image = My.Resources.Resources.validate
        Me.picLicenceAP8.Location = New System.Drawing.Point(18, 448)
        Me.picLicenceAP8.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceAP8.Name = "picLicenceAP8"
        Me.picLicenceAP8.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceAP8.TabIndex = 32
        Me.picLicenceAP8.TabStop = false
        'lblLicencePFD
        Me.lblLicencePFD.AutoSize = true
        Me.lblLicencePFD.Location = New System.Drawing.Point(84, 406)
        Me.lblLicencePFD.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicencePFD.Name = "lblLicencePFD"
        Me.lblLicencePFD.Size = New System.Drawing.Size(179, 21)
        Me.lblLicencePFD.TabIndex = 29
        Me.lblLicencePFD.Text = "PFD Downlink Analysis"
        'picLicencePFD
        Me.picLicencePFD.Image = My.Resources.Resources.validate
        Me.picLicencePFD.Location = New System.Drawing.Point(18, 404)
        Me.picLicencePFD.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicencePFD.Name = "picLicencePFD"
        Me.picLicencePFD.Size = New System.Drawing.Size(24, 24)
        Me.picLicencePFD.TabIndex = 28
        Me.picLicencePFD.TabStop = false
        'lblLicenceAntenna
        Me.lblLicenceAntenna.AutoSize = true
        Me.lblLicenceAntenna.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLicenceAntenna.Location = New System.Drawing.Point(84, 362)
        Me.lblLicenceAntenna.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceAntenna.Name = "lblLicenceAntenna"
        Me.lblLicenceAntenna.Size = New System.Drawing.Size(228, 21)
        Me.lblLicenceAntenna.TabIndex = 25
        Me.lblLicenceAntenna.Text = "Earth Station Antenna Plotter"
        'picLicenceAntenna
        Me.picLicenceAntenna.Image = My.Resources.Resources.validate
        Me.picLicenceAntenna.Location = New System.Drawing.Point(18, 358)
        Me.picLicenceAntenna.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceAntenna.Name = "picLicenceAntenna"
        Me.picLicenceAntenna.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceAntenna.TabIndex = 24
        Me.picLicenceAntenna.TabStop = false
        'lblLicenceFreq
        Me.lblLicenceFreq.AutoSize = true
        Me.lblLicenceFreq.Location = New System.Drawing.Point(84, 316)
        Me.lblLicenceFreq.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceFreq.Name = "lblLicenceFreq"
        Me.lblLicenceFreq.Size = New System.Drawing.Size(140, 21)
        Me.lblLicenceFreq.TabIndex = 21
        Me.lblLicenceFreq.Text = "Frequency Plotter"
        'picLicenceFreq
        Me.picLicenceFreq.Image = My.Resources.Resources.validate
        Me.picLicenceFreq.Location = New System.Drawing.Point(18, 314)
        Me.picLicenceFreq.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceFreq.Name = "picLicenceFreq"
        Me.picLicenceFreq.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceFreq.TabIndex = 20
        Me.picLicenceFreq.TabStop = false
        'lblLicenceBeamE
        Me.lblLicenceBeamE.AutoSize = true
        Me.lblLicenceBeamE.Location = New System.Drawing.Point(84, 272)
        Me.lblLicenceBeamE.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBeamE.Name = "lblLicenceBeamE"
        Me.lblLicenceBeamE.Size = New System.Drawing.Size(101, 21)
        Me.lblLicenceBeamE.TabIndex = 17
        Me.lblLicenceBeamE.Text = "Beam Editor"
        'picLicenceBeamE
        Me.picLicenceBeamE.Image = My.Resources.Resources.validate
        Me.picLicenceBeamE.Location = New System.Drawing.Point(18, 268)
        Me.picLicenceBeamE.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceBeamE.Name = "picLicenceBeamE"
        Me.picLicenceBeamE.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceBeamE.TabIndex = 16
        Me.picLicenceBeamE.TabStop = false
        'lblLicenceBeamV
        Me.lblLicenceBeamV.AutoSize = true
        Me.lblLicenceBeamV.Location = New System.Drawing.Point(84, 226)
        Me.lblLicenceBeamV.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceBeamV.Name = "lblLicenceBeamV"
        Me.lblLicenceBeamV.Size = New System.Drawing.Size(108, 21)
        Me.lblLicenceBeamV.TabIndex = 13
        Me.lblLicenceBeamV.Text = "Beam Viewer"
        'picLicenceBeamV
        Me.picLicenceBeamV.Image = My.Resources.Resources.validate
        Me.picLicenceBeamV.Location = New System.Drawing.Point(18, 224)
        Me.picLicenceBeamV.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceBeamV.Name = "picLicenceBeamV"
        Me.picLicenceBeamV.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceBeamV.TabIndex = 12
        Me.picLicenceBeamV.TabStop = false
        'lblLicenceUCS
        Me.lblLicenceUCS.AutoSize = true
        Me.lblLicenceUCS.Location = New System.Drawing.Point(84, 182)
        Me.lblLicenceUCS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceUCS.Name = "lblLicenceUCS"
        Me.lblLicenceUCS.Size = New System.Drawing.Size(247, 21)
        Me.lblLicenceUCS.TabIndex = 9
        Me.lblLicenceUCS.Text = "Real World Satellite Information"
        'picLicenceUCS
        Me.picLicenceUCS.Image = My.Resources.Resources.validate
        Me.picLicenceUCS.Location = New System.Drawing.Point(18, 178)
        Me.picLicenceUCS.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceUCS.Name = "picLicenceUCS"
        Me.picLicenceUCS.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceUCS.TabIndex = 8
        Me.picLicenceUCS.TabStop = false
        'lblLicenceSNL
        Me.lblLicenceSNL.AutoSize = true
        Me.lblLicenceSNL.Location = New System.Drawing.Point(84, 136)
        Me.lblLicenceSNL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNL.Name = "lblLicenceSNL"
        Me.lblLicenceSNL.Size = New System.Drawing.Size(187, 21)
        Me.lblLicenceSNL.TabIndex = 5
        Me.lblLicenceSNL.Text = "SNL Database Browsing"
        'picLicenceSNL
        Me.picLicenceSNL.Image = My.Resources.Resources.validate
        Me.picLicenceSNL.Location = New System.Drawing.Point(18, 134)
        Me.picLicenceSNL.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceSNL.Name = "picLicenceSNL"
        Me.picLicenceSNL.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceSNL.TabIndex = 4
        Me.picLicenceSNL.TabStop = false
        'lblLicenceSNSExpiry
        Me.lblLicenceSNSExpiry.AutoSize = true
        Me.lblLicenceSNSExpiry.Location = New System.Drawing.Point(554, 92)
        Me.lblLicenceSNSExpiry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNSExpiry.Name = "lblLicenceSNSExpiry"
        Me.lblLicenceSNSExpiry.Size = New System.Drawing.Size(78, 21)
        Me.lblLicenceSNSExpiry.TabIndex = 3
        Me.lblLicenceSNSExpiry.Text = "<expiry>"
        'lblLicenceSNSExpiryHeader
        Me.lblLicenceSNSExpiryHeader.AutoSize = true
        Me.lblLicenceSNSExpiryHeader.Location = New System.Drawing.Point(384, 92)
        Me.lblLicenceSNSExpiryHeader.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNSExpiryHeader.Name = "lblLicenceSNSExpiryHeader"
        Me.lblLicenceSNSExpiryHeader.Size = New System.Drawing.Size(162, 21)
        Me.lblLicenceSNSExpiryHeader.TabIndex = 2
        Me.lblLicenceSNSExpiryHeader.Text = "Current Expiry Date:"
        'lblLicenceSNS
        Me.lblLicenceSNS.AutoSize = true
        Me.lblLicenceSNS.Location = New System.Drawing.Point(84, 92)
        Me.lblLicenceSNS.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceSNS.Name = "lblLicenceSNS"
        Me.lblLicenceSNS.Size = New System.Drawing.Size(188, 21)
        Me.lblLicenceSNS.TabIndex = 1
        Me.lblLicenceSNS.Text = "SNS Database Browsing"
        'picLicenceSNS
        Me.picLicenceSNS.Image = My.Resources.Resources.validate
        Me.picLicenceSNS.ImageLocation = ""
        Me.picLicenceSNS.Location = New System.Drawing.Point(18, 88)
        Me.picLicenceSNS.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicenceSNS.Name = "picLicenceSNS"
        Me.picLicenceSNS.Size = New System.Drawing.Size(24, 24)
        Me.picLicenceSNS.TabIndex = 0
        Me.picLicenceSNS.TabStop = false
        'pnlLicenceTop
        Me.pnlLicenceTop.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLicenceTop.Controls.Add(Me.lblLicenceText)
        Me.pnlLicenceTop.Controls.Add(Me.lblLicenceTitle)
        Me.pnlLicenceTop.Controls.Add(Me.picLicence)
        Me.pnlLicenceTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLicenceTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlLicenceTop.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlLicenceTop.Name = "pnlLicenceTop"
        Me.pnlLicenceTop.Size = New System.Drawing.Size(1102, 129)
        Me.pnlLicenceTop.TabIndex = 0
        'lblLicenceText
        Me.lblLicenceText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblLicenceText.Location = New System.Drawing.Point(104, 46)
        Me.lblLicenceText.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceText.Name = "lblLicenceText"
        Me.lblLicenceText.Size = New System.Drawing.Size(981, 69)
        Me.lblLicenceText.TabIndex = 2
        Me.lblLicenceText.Text = "Here you can see and update your licence information associated with ZendaDor."
        'lblLicenceTitle
        Me.lblLicenceTitle.AutoSize = true
        Me.lblLicenceTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblLicenceTitle.Location = New System.Drawing.Point(75, 18)
        Me.lblLicenceTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicenceTitle.Name = "lblLicenceTitle"
        Me.lblLicenceTitle.Size = New System.Drawing.Size(183, 21)
        Me.lblLicenceTitle.TabIndex = 1
        Me.lblLicenceTitle.Text = "Licence Information"
        'picLicence
        Me.picLicence.Image = My.Resources.Resources.certificate_large
        Me.picLicence.Location = New System.Drawing.Point(18, 18)
        Me.picLicence.Margin = New System.Windows.Forms.Padding(4)
        Me.picLicence.Name = "picLicence"
        Me.picLicence.Size = New System.Drawing.Size(48, 48)
        Me.picLicence.TabIndex = 0
        Me.picLicence.TabStop = false
        'pnlReport
        Me.pnlReport.BackColor = System.Drawing.SystemColors.Window
        Me.pnlReport.Controls.Add(Me.groupReport)
        Me.pnlReport.Controls.Add(Me.pnlReportTop)
        Me.pnlReport.Location = New System.Drawing.Point(1500, 1500)
        Me.pnlReport.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(878, 777)
        Me.pnlReport.TabIndex = 51
        'groupReport
        Me.groupReport.Controls.Add(Me.pnlReportingListView)
        Me.groupReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupReport.Location = New System.Drawing.Point(0, 129)
        Me.groupReport.Margin = New System.Windows.Forms.Padding(4)
        Me.groupReport.Name = "groupReport"
        Me.groupReport.Padding = New System.Windows.Forms.Padding(4)
        Me.groupReport.Size = New System.Drawing.Size(878, 648)
        Me.groupReport.TabIndex = 52
        Me.groupReport.TabStop = false
        Me.groupReport.Text = "Reporting Custom Values"
        'pnlReportingListView
        Me.pnlReportingListView.Controls.Add(Me.lvReport)
        Me.pnlReportingListView.Controls.Add(Me.toolReport)
        Me.pnlReportingListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReportingListView.Location = New System.Drawing.Point(4, 24)
        Me.pnlReportingListView.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlReportingListView.Name = "pnlReportingListView"
        Me.pnlReportingListView.Size = New System.Drawing.Size(870, 620)
        Me.pnlReportingListView.TabIndex = 2
        'lvReport
        Me.lvReport.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colValue})
        Me.lvReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvReport.FullRowSelect = true
        Me.lvReport.HideSelection = false
        Me.lvReport.Location = New System.Drawing.Point(0, 33)
        Me.lvReport.Margin = New System.Windows.Forms.Padding(4)
        Me.lvReport.Name = "lvReport"
        Me.lvReport.Size = New System.Drawing.Size(870, 587)
        Me.lvReport.TabIndex = 54
        Me.lvReport.UseCompatibleStateImageBehavior = false
        Me.lvReport.View = System.Windows.Forms.View.Details
        'colName
        Me.colName.Text = "Name"
        Me.colName.Width = 150
        'colValue
        Me.colValue.Text = "Value"
        Me.colValue.Width = 500
        'toolReport
        Me.toolReport.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolReport.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.toolReport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolReportAdd, Me.toolReportEdit, Me.toolReportSep, Me.toolReportRemove, Me.toolReportSep2, Me.toolReportImport})
        Me.toolReport.Location = New System.Drawing.Point(0, 0)
        Me.toolReport.Name = "toolReport"
        Me.toolReport.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.toolReport.Size = New System.Drawing.Size(870, 33)
        Me.toolReport.TabIndex = 53
        Me.toolReport.Text = "ToolStrip1"
        'toolReportAdd
        Me.toolReportAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolReportAdd.Image = My.Resources.Resources.add1
        Me.toolReportAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolReportAdd.Name = "toolReportAdd"
    End Sub
End Class
