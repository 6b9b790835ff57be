<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransmittal
    Inherits frmLTBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpRespAddress = New System.Windows.Forms.GroupBox()
        Me.lblZipCodeEx = New System.Windows.Forms.Label()
        Me.txtInstZipCode = New System.Windows.Forms.TextBox()
        Me.txtInstState = New System.Windows.Forms.TextBox()
        Me.txtInstCity = New System.Windows.Forms.TextBox()
        Me.txtInstAddress = New System.Windows.Forms.TextBox()
        Me.txtInstName = New System.Windows.Forms.TextBox()
        Me.lblInstZipCode = New System.Windows.Forms.Label()
        Me.lblInstState = New System.Windows.Forms.Label()
        Me.lblInstCity = New System.Windows.Forms.Label()
        Me.lblInstAddress = New System.Windows.Forms.Label()
        Me.lblInstName = New System.Windows.Forms.Label()
        Me.grpContactInfo = New System.Windows.Forms.GroupBox()
        Me.txtContactFax = New System.Windows.Forms.MaskedTextBox()
        Me.txtContactPhone = New System.Windows.Forms.MaskedTextBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblContactEmail = New System.Windows.Forms.Label()
        Me.lblContactFaxEx = New System.Windows.Forms.Label()
        Me.lblContactPhoneEx = New System.Windows.Forms.Label()
        Me.txtContactName = New System.Windows.Forms.TextBox()
        Me.lblContactFax = New System.Windows.Forms.Label()
        Me.lblContactPhone = New System.Windows.Forms.Label()
        Me.lblContactName = New System.Windows.Forms.Label()
        Me.grpRespInfo = New System.Windows.Forms.GroupBox()
        Me.lblActYearWarn = New System.Windows.Forms.Label()
        Me.txtTaxID = New System.Windows.Forms.MaskedTextBox()
        Me.lblTaxIDEx = New System.Windows.Forms.Label()
        Me.txtYear = New System.Windows.Forms.TextBox()
        Me.ddlAgencyCode = New System.Windows.Forms.ComboBox()
        Me.txtRID = New System.Windows.Forms.TextBox()
        Me.lblTaxID = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.lblAgencyCode = New System.Windows.Forms.Label()
        Me.lblRID = New System.Windows.Forms.Label()
        Me.grpRespAddress.SuspendLayout()
        Me.grpContactInfo.SuspendLayout()
        Me.grpRespInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpRespAddress
        '
        Me.grpRespAddress.Controls.Add(Me.lblZipCodeEx)
        Me.grpRespAddress.Controls.Add(Me.txtInstZipCode)
        Me.grpRespAddress.Controls.Add(Me.txtInstState)
        Me.grpRespAddress.Controls.Add(Me.txtInstCity)
        Me.grpRespAddress.Controls.Add(Me.txtInstAddress)
        Me.grpRespAddress.Controls.Add(Me.txtInstName)
        Me.grpRespAddress.Controls.Add(Me.lblInstZipCode)
        Me.grpRespAddress.Controls.Add(Me.lblInstState)
        Me.grpRespAddress.Controls.Add(Me.lblInstCity)
        Me.grpRespAddress.Controls.Add(Me.lblInstAddress)
        Me.grpRespAddress.Controls.Add(Me.lblInstName)
        Me.grpRespAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpRespAddress.Location = New System.Drawing.Point(12, 202)
        Me.grpRespAddress.Name = "grpRespAddress"
        Me.grpRespAddress.Size = New System.Drawing.Size(333, 133)
        Me.grpRespAddress.TabIndex = 17
        Me.grpRespAddress.TabStop = False
        Me.grpRespAddress.Text = "Respondent Mailing Address"
        '
        'lblZipCodeEx
        '
        Me.lblZipCodeEx.AutoSize = True
        Me.lblZipCodeEx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZipCodeEx.Location = New System.Drawing.Point(257, 104)
        Me.lblZipCodeEx.Name = "lblZipCodeEx"
        Me.lblZipCodeEx.Size = New System.Drawing.Size(70, 13)
        Me.lblZipCodeEx.TabIndex = 23
        Me.lblZipCodeEx.Text = "(00000-0000)"
        '
        'txtInstZipCode
        '
        Me.txtInstZipCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInstZipCode.Location = New System.Drawing.Point(181, 101)
        Me.txtInstZipCode.MaxLength = 10
        Me.txtInstZipCode.Name = "txtInstZipCode"
        Me.txtInstZipCode.Size = New System.Drawing.Size(73, 20)
        Me.txtInstZipCode.TabIndex = 8
        '
        'txtInstState
        '
        Me.txtInstState.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtInstState.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInstState.Location = New System.Drawing.Point(81, 101)
        Me.txtInstState.MaxLength = 2
        Me.txtInstState.Name = "txtInstState"
        Me.txtInstState.Size = New System.Drawing.Size(38, 20)
        Me.txtInstState.TabIndex = 7
        '
        'txtInstCity
        '
        Me.txtInstCity.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtInstCity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInstCity.Location = New System.Drawing.Point(81, 74)
        Me.txtInstCity.MaxLength = 25
        Me.txtInstCity.Name = "txtInstCity"
        Me.txtInstCity.Size = New System.Drawing.Size(173, 20)
        Me.txtInstCity.TabIndex = 6
        '
        'txtInstAddress
        '
        Me.txtInstAddress.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtInstAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInstAddress.Location = New System.Drawing.Point(81, 47)
        Me.txtInstAddress.MaxLength = 40
        Me.txtInstAddress.Name = "txtInstAddress"
        Me.txtInstAddress.Size = New System.Drawing.Size(246, 20)
        Me.txtInstAddress.TabIndex = 5
        '
        'txtInstName
        '
        Me.txtInstName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtInstName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInstName.Location = New System.Drawing.Point(81, 20)
        Me.txtInstName.MaxLength = 30
        Me.txtInstName.Name = "txtInstName"
        Me.txtInstName.Size = New System.Drawing.Size(246, 20)
        Me.txtInstName.TabIndex = 4
        '
        'lblInstZipCode
        '
        Me.lblInstZipCode.AutoSize = True
        Me.lblInstZipCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstZipCode.Location = New System.Drawing.Point(122, 104)
        Me.lblInstZipCode.Name = "lblInstZipCode"
        Me.lblInstZipCode.Size = New System.Drawing.Size(53, 13)
        Me.lblInstZipCode.TabIndex = 22
        Me.lblInstZipCode.Text = "Zip Code:"
        '
        'lblInstState
        '
        Me.lblInstState.AutoSize = True
        Me.lblInstState.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstState.Location = New System.Drawing.Point(39, 104)
        Me.lblInstState.Name = "lblInstState"
        Me.lblInstState.Size = New System.Drawing.Size(35, 13)
        Me.lblInstState.TabIndex = 21
        Me.lblInstState.Text = "State:"
        '
        'lblInstCity
        '
        Me.lblInstCity.AutoSize = True
        Me.lblInstCity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstCity.Location = New System.Drawing.Point(47, 77)
        Me.lblInstCity.Name = "lblInstCity"
        Me.lblInstCity.Size = New System.Drawing.Size(27, 13)
        Me.lblInstCity.TabIndex = 20
        Me.lblInstCity.Text = "City:"
        '
        'lblInstAddress
        '
        Me.lblInstAddress.AutoSize = True
        Me.lblInstAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstAddress.Location = New System.Drawing.Point(26, 50)
        Me.lblInstAddress.Name = "lblInstAddress"
        Me.lblInstAddress.Size = New System.Drawing.Size(48, 13)
        Me.lblInstAddress.TabIndex = 19
        Me.lblInstAddress.Text = "Address:"
        '
        'lblInstName
        '
        Me.lblInstName.AutoSize = True
        Me.lblInstName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstName.Location = New System.Drawing.Point(5, 23)
        Me.lblInstName.Name = "lblInstName"
        Me.lblInstName.Size = New System.Drawing.Size(69, 13)
        Me.lblInstName.TabIndex = 18
        Me.lblInstName.Text = "Resp. Name:"
        '
        'grpContactInfo
        '
        Me.grpContactInfo.Controls.Add(Me.txtContactFax)
        Me.grpContactInfo.Controls.Add(Me.txtContactPhone)
        Me.grpContactInfo.Controls.Add(Me.txtEmail)
        Me.grpContactInfo.Controls.Add(Me.lblContactEmail)
        Me.grpContactInfo.Controls.Add(Me.lblContactFaxEx)
        Me.grpContactInfo.Controls.Add(Me.lblContactPhoneEx)
        Me.grpContactInfo.Controls.Add(Me.txtContactName)
        Me.grpContactInfo.Controls.Add(Me.lblContactFax)
        Me.grpContactInfo.Controls.Add(Me.lblContactPhone)
        Me.grpContactInfo.Controls.Add(Me.lblContactName)
        Me.grpContactInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpContactInfo.Location = New System.Drawing.Point(351, 63)
        Me.grpContactInfo.Name = "grpContactInfo"
        Me.grpContactInfo.Size = New System.Drawing.Size(276, 136)
        Me.grpContactInfo.TabIndex = 18
        Me.grpContactInfo.TabStop = False
        Me.grpContactInfo.Text = "Contact Information"
        '
        'txtContactFax
        '
        Me.txtContactFax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtContactFax.Location = New System.Drawing.Point(56, 76)
        Me.txtContactFax.Mask = "000-000-0000"
        Me.txtContactFax.Name = "txtContactFax"
        Me.txtContactFax.Size = New System.Drawing.Size(81, 20)
        Me.txtContactFax.SkipLiterals = False
        Me.txtContactFax.TabIndex = 11
        '
        'txtContactPhone
        '
        Me.txtContactPhone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtContactPhone.Location = New System.Drawing.Point(56, 50)
        Me.txtContactPhone.Mask = "000-000-0000"
        Me.txtContactPhone.Name = "txtContactPhone"
        Me.txtContactPhone.Size = New System.Drawing.Size(81, 20)
        Me.txtContactPhone.SkipLiterals = False
        Me.txtContactPhone.TabIndex = 10
        '
        'txtEmail
        '
        Me.txtEmail.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail.Location = New System.Drawing.Point(56, 103)
        Me.txtEmail.MaxLength = 66
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(214, 20)
        Me.txtEmail.TabIndex = 12
        '
        'lblContactEmail
        '
        Me.lblContactEmail.AutoSize = True
        Me.lblContactEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactEmail.Location = New System.Drawing.Point(12, 106)
        Me.lblContactEmail.Name = "lblContactEmail"
        Me.lblContactEmail.Size = New System.Drawing.Size(38, 13)
        Me.lblContactEmail.TabIndex = 27
        Me.lblContactEmail.Text = "E-mail:"
        '
        'lblContactFaxEx
        '
        Me.lblContactFaxEx.AutoSize = True
        Me.lblContactFaxEx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactFaxEx.Location = New System.Drawing.Point(141, 79)
        Me.lblContactFaxEx.Name = "lblContactFaxEx"
        Me.lblContactFaxEx.Size = New System.Drawing.Size(79, 13)
        Me.lblContactFaxEx.TabIndex = 29
        Me.lblContactFaxEx.Text = "(000-000-0000)"
        '
        'lblContactPhoneEx
        '
        Me.lblContactPhoneEx.AutoSize = True
        Me.lblContactPhoneEx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactPhoneEx.Location = New System.Drawing.Point(141, 53)
        Me.lblContactPhoneEx.Name = "lblContactPhoneEx"
        Me.lblContactPhoneEx.Size = New System.Drawing.Size(79, 13)
        Me.lblContactPhoneEx.TabIndex = 28
        Me.lblContactPhoneEx.Text = "(000-000-0000)"
        '
        'txtContactName
        '
        Me.txtContactName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtContactName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtContactName.Location = New System.Drawing.Point(56, 23)
        Me.txtContactName.MaxLength = 30
        Me.txtContactName.Name = "txtContactName"
        Me.txtContactName.Size = New System.Drawing.Size(214, 20)
        Me.txtContactName.TabIndex = 9
        '
        'lblContactFax
        '
        Me.lblContactFax.AutoSize = True
        Me.lblContactFax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactFax.Location = New System.Drawing.Point(23, 79)
        Me.lblContactFax.Name = "lblContactFax"
        Me.lblContactFax.Size = New System.Drawing.Size(27, 13)
        Me.lblContactFax.TabIndex = 26
        Me.lblContactFax.Text = "Fax:"
        '
        'lblContactPhone
        '
        Me.lblContactPhone.AutoSize = True
        Me.lblContactPhone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactPhone.Location = New System.Drawing.Point(9, 53)
        Me.lblContactPhone.Name = "lblContactPhone"
        Me.lblContactPhone.Size = New System.Drawing.Size(41, 13)
        Me.lblContactPhone.TabIndex = 25
        Me.lblContactPhone.Text = "Phone:"
        '
        'lblContactName
        '
        Me.lblContactName.AutoSize = True
        Me.lblContactName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContactName.Location = New System.Drawing.Point(12, 26)
        Me.lblContactName.Name = "lblContactName"
        Me.lblContactName.Size = New System.Drawing.Size(38, 13)
        Me.lblContactName.TabIndex = 24
        Me.lblContactName.Text = "Name:"
        '
        'grpRespInfo
        '
        Me.grpRespInfo.Controls.Add(Me.lblActYearWarn)
        Me.grpRespInfo.Controls.Add(Me.txtTaxID)
        Me.grpRespInfo.Controls.Add(Me.lblTaxIDEx)
        Me.grpRespInfo.Controls.Add(Me.txtYear)
        Me.grpRespInfo.Controls.Add(Me.ddlAgencyCode)
        Me.grpRespInfo.Controls.Add(Me.txtRID)
        Me.grpRespInfo.Controls.Add(Me.lblTaxID)
        Me.grpRespInfo.Controls.Add(Me.lblYear)
        Me.grpRespInfo.Controls.Add(Me.lblAgencyCode)
        Me.grpRespInfo.Controls.Add(Me.lblRID)
        Me.grpRespInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpRespInfo.Location = New System.Drawing.Point(12, 63)
        Me.grpRespInfo.Name = "grpRespInfo"
        Me.grpRespInfo.Size = New System.Drawing.Size(333, 136)
        Me.grpRespInfo.TabIndex = 16
        Me.grpRespInfo.TabStop = False
        Me.grpRespInfo.Text = "Respondent Information"
        '
        'lblActYearWarn
        '
        Me.lblActYearWarn.AutoSize = True
        Me.lblActYearWarn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActYearWarn.Location = New System.Drawing.Point(141, 72)
        Me.lblActYearWarn.Name = "lblActYearWarn"
        Me.lblActYearWarn.Size = New System.Drawing.Size(168, 26)
        Me.lblActYearWarn.TabIndex = 18
        Me.lblActYearWarn.Text = "(Activity Year cannot be changed;" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " see Help text)"
        Me.lblActYearWarn.Visible = False
        '
        'txtTaxID
        '
        Me.txtTaxID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTaxID.Location = New System.Drawing.Point(88, 101)
        Me.txtTaxID.Mask = "00-0000000"
        Me.txtTaxID.Name = "txtTaxID"
        Me.txtTaxID.Size = New System.Drawing.Size(100, 20)
        Me.txtTaxID.SkipLiterals = False
        Me.txtTaxID.TabIndex = 3
        '
        'lblTaxIDEx
        '
        Me.lblTaxIDEx.AutoSize = True
        Me.lblTaxIDEx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaxIDEx.Location = New System.Drawing.Point(194, 104)
        Me.lblTaxIDEx.Name = "lblTaxIDEx"
        Me.lblTaxIDEx.Size = New System.Drawing.Size(70, 13)
        Me.lblTaxIDEx.TabIndex = 17
        Me.lblTaxIDEx.Text = "(00-0000000)"
        '
        'txtYear
        '
        Me.txtYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtYear.Location = New System.Drawing.Point(88, 76)
        Me.txtYear.MaxLength = 4
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(47, 20)
        Me.txtYear.TabIndex = 2
        '
        'ddlAgencyCode
        '
        Me.ddlAgencyCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ddlAgencyCode.FormattingEnabled = True
        Me.ddlAgencyCode.Location = New System.Drawing.Point(88, 47)
        Me.ddlAgencyCode.MaxDropDownItems = 7
        Me.ddlAgencyCode.Name = "ddlAgencyCode"
        Me.ddlAgencyCode.Size = New System.Drawing.Size(239, 21)
        Me.ddlAgencyCode.TabIndex = 1
        '
        'txtRID
        '
        Me.txtRID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRID.Location = New System.Drawing.Point(88, 20)
        Me.txtRID.MaxLength = 10
        Me.txtRID.Name = "txtRID"
        Me.txtRID.Size = New System.Drawing.Size(121, 20)
        Me.txtRID.TabIndex = 0
        Me.txtRID.WordWrap = False
        '
        'lblTaxID
        '
        Me.lblTaxID.AutoSize = True
        Me.lblTaxID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaxID.Location = New System.Drawing.Point(45, 104)
        Me.lblTaxID.Name = "lblTaxID"
        Me.lblTaxID.Size = New System.Drawing.Size(42, 13)
        Me.lblTaxID.TabIndex = 16
        Me.lblTaxID.Text = "Tax-ID:"
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYear.Location = New System.Drawing.Point(18, 78)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(69, 13)
        Me.lblYear.TabIndex = 15
        Me.lblYear.Text = "Activity Year:"
        '
        'lblAgencyCode
        '
        Me.lblAgencyCode.AutoSize = True
        Me.lblAgencyCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAgencyCode.Location = New System.Drawing.Point(13, 50)
        Me.lblAgencyCode.Name = "lblAgencyCode"
        Me.lblAgencyCode.Size = New System.Drawing.Size(74, 13)
        Me.lblAgencyCode.TabIndex = 14
        Me.lblAgencyCode.Text = "Agency Code:"
        '
        'lblRID
        '
        Me.lblRID.AutoSize = True
        Me.lblRID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRID.Location = New System.Drawing.Point(5, 23)
        Me.lblRID.Name = "lblRID"
        Me.lblRID.Size = New System.Drawing.Size(82, 13)
        Me.lblRID.TabIndex = 13
        Me.lblRID.Text = "Respondent-ID:"
        '
        'frmTransmittal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(630, 445)
        Me.Controls.Add(Me.grpRespAddress)
        Me.Controls.Add(Me.grpContactInfo)
        Me.Controls.Add(Me.grpRespInfo)
        Me.Name = "frmTransmittal"
        Me.Controls.SetChildIndex(Me.grpRespInfo, 0)
        Me.Controls.SetChildIndex(Me.grpContactInfo, 0)
        Me.Controls.SetChildIndex(Me.grpRespAddress, 0)
        Me.grpRespAddress.ResumeLayout(False)
        Me.grpRespAddress.PerformLayout()
        Me.grpContactInfo.ResumeLayout(False)
        Me.grpContactInfo.PerformLayout()
        Me.grpRespInfo.ResumeLayout(False)
        Me.grpRespInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected Friend WithEvents grpRespAddress As System.Windows.Forms.GroupBox
    Protected Friend WithEvents lblZipCodeEx As System.Windows.Forms.Label
    Protected Friend WithEvents txtInstZipCode As System.Windows.Forms.TextBox
    Protected Friend WithEvents txtInstState As System.Windows.Forms.TextBox
    Protected Friend WithEvents txtInstCity As System.Windows.Forms.TextBox
    Protected Friend WithEvents txtInstAddress As System.Windows.Forms.TextBox
    Protected Friend WithEvents txtInstName As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblInstZipCode As System.Windows.Forms.Label
    Protected Friend WithEvents lblInstState As System.Windows.Forms.Label
    Protected Friend WithEvents lblInstCity As System.Windows.Forms.Label
    Protected Friend WithEvents lblInstAddress As System.Windows.Forms.Label
    Protected Friend WithEvents lblInstName As System.Windows.Forms.Label
    Protected Friend WithEvents grpContactInfo As System.Windows.Forms.GroupBox
    Protected Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblContactEmail As System.Windows.Forms.Label
    Protected Friend WithEvents lblContactFaxEx As System.Windows.Forms.Label
    Protected Friend WithEvents lblContactPhoneEx As System.Windows.Forms.Label
    Protected Friend WithEvents txtContactName As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblContactFax As System.Windows.Forms.Label
    Protected Friend WithEvents lblContactPhone As System.Windows.Forms.Label
    Protected Friend WithEvents lblContactName As System.Windows.Forms.Label
    Protected Friend WithEvents grpRespInfo As System.Windows.Forms.GroupBox
    Protected Friend WithEvents lblTaxIDEx As System.Windows.Forms.Label
    Protected Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Protected Friend WithEvents ddlAgencyCode As System.Windows.Forms.ComboBox
    Protected Friend WithEvents txtRID As System.Windows.Forms.TextBox
    Protected Friend WithEvents lblTaxID As System.Windows.Forms.Label
    Protected Friend WithEvents lblYear As System.Windows.Forms.Label
    Protected Friend WithEvents lblAgencyCode As System.Windows.Forms.Label
    Protected Friend WithEvents lblRID As System.Windows.Forms.Label
    Protected Friend WithEvents txtContactPhone As System.Windows.Forms.MaskedTextBox
    Protected Friend WithEvents txtContactFax As System.Windows.Forms.MaskedTextBox
    Protected Friend WithEvents txtTaxID As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblActYearWarn As System.Windows.Forms.Label

End Class
