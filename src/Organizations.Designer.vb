<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Organizations
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Navigator_Form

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
        Me.components = New System.ComponentModel.Container
        Me.grpOrganizationDesignation = New System.Windows.Forms.GroupBox
        Me.txtOrganizationName = New System.Windows.Forms.TextBox
        Me.cboWICType = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.cboOrganizationType = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.lblUseByWic = New System.Windows.Forms.Label
        Me.lblOrganizationType = New System.Windows.Forms.Label
        Me.lblOrganizationsName = New System.Windows.Forms.Label
        Me.grpContactInformation = New System.Windows.Forms.GroupBox
        Me.txtPhoneExtn = New System.Windows.Forms.TextBox
        Me.txtBusinessFaxNumber = New System.Windows.Forms.MaskedTextBox
        Me.txtBusinessPhoneNumber = New System.Windows.Forms.MaskedTextBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.lblExtension = New System.Windows.Forms.Label
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblBusinessFaxNo = New System.Windows.Forms.Label
        Me.lblBusinessPhoneNo = New System.Windows.Forms.Label
        Me.grpAddress = New System.Windows.Forms.GroupBox
        Me.txtZipExtensions = New System.Windows.Forms.TextBox
        Me.txtZip = New System.Windows.Forms.TextBox
        Me.cboCounty = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.cboState = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.txtPOBox = New System.Windows.Forms.TextBox
        Me.txtSuite = New System.Windows.Forms.TextBox
        Me.txtAddressLineTwo = New System.Windows.Forms.TextBox
        Me.txtAddressLineFirst = New System.Windows.Forms.TextBox
        Me.txtAttentionName = New System.Windows.Forms.TextBox
        Me.lblZipExtn = New System.Windows.Forms.Label
        Me.lblCounty = New System.Windows.Forms.Label
        Me.lblZip = New System.Windows.Forms.Label
        Me.lblState = New System.Windows.Forms.Label
        Me.lblCity = New System.Windows.Forms.Label
        Me.lblPOBox = New System.Windows.Forms.Label
        Me.lblSuite = New System.Windows.Forms.Label
        Me.lblAddressLineTwo = New System.Windows.Forms.Label
        Me.lblAddressLineOne = New System.Windows.Forms.Label
        Me.lblAttentionName = New System.Windows.Forms.Label
        Me.grpClinicAssignment = New System.Windows.Forms.GroupBox
        Me.treOrganizationClinics = New TALMEBEX.Infrastructure.Control.WICTreeView
        Me.chkDeactivate = New System.Windows.Forms.CheckBox
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender(Me.components)
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        Me.chkShowAll = New System.Windows.Forms.CheckBox
        Me.bsOrganizations = New System.Windows.Forms.BindingSource(Me.components)
        Me.grpOrganizationDesignation.SuspendLayout()
        Me.grpContactInformation.SuspendLayout()
        Me.grpAddress.SuspendLayout()
        Me.grpClinicAssignment.SuspendLayout()
        CType(Me.bsOrganizations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'baseNavigatorUserControl
        '
        Me.baseNavigatorUserControl.BindingSource = Me.bsOrganizations
        Me.baseNavigatorUserControl.NavigatorAddIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorAddIsUsed = True
        Me.baseNavigatorUserControl.NavigatorDeleteIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorDeleteIsUsed = True
        Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorEditIsUsed = True
        Me.baseNavigatorUserControl.NavigatorLabelText = "Organization Name"
        '
        'lblmodifiedDate
        '
        Me.lblmodifiedDate.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "LocalModifiedDate", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "MM/dd/yyyy"))
        Me.lblmodifiedDate.Location = New System.Drawing.Point(687, 469)
        Me.extBase.SetNeverResize(Me.lblmodifiedDate, False)
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        Me.lblmodifiedDate.UseMnemonic = False
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "ModifiedUserName", True))
        Me.lblModifiedUser.Location = New System.Drawing.Point(20, 469)
        Me.extBase.SetNeverResize(Me.lblModifiedUser, False)
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        Me.lblModifiedUser.UseMnemonic = False
        '
        'txtFocus
        '
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'grpOrganizationDesignation
        '
        Me.grpOrganizationDesignation.Controls.Add(Me.txtOrganizationName)
        Me.grpOrganizationDesignation.Controls.Add(Me.cboWICType)
        Me.grpOrganizationDesignation.Controls.Add(Me.cboOrganizationType)
        Me.grpOrganizationDesignation.Controls.Add(Me.lblUseByWic)
        Me.grpOrganizationDesignation.Controls.Add(Me.lblOrganizationType)
        Me.grpOrganizationDesignation.Controls.Add(Me.lblOrganizationsName)
        Me.grpOrganizationDesignation.Location = New System.Drawing.Point(47, 82)
        Me.grpOrganizationDesignation.Name = "grpOrganizationDesignation"
        Me.grpOrganizationDesignation.Size = New System.Drawing.Size(353, 101)
        Me.grpOrganizationDesignation.TabIndex = 3
        Me.grpOrganizationDesignation.TabStop = False
        Me.grpOrganizationDesignation.Text = "Organization Designation"
        '
        'txtOrganizationName
        '
        Me.extBase.SetCanBeNegative(Me.txtOrganizationName, False)
        Me.txtOrganizationName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "Name", True))
        Me.extBase.SetIntegerLength(Me.txtOrganizationName, CType(0, Byte))
        Me.txtOrganizationName.Location = New System.Drawing.Point(113, 20)
        Me.txtOrganizationName.MaxLength = 50
        Me.txtOrganizationName.Name = "txtOrganizationName"
        Me.txtOrganizationName.Size = New System.Drawing.Size(234, 20)
        Me.txtOrganizationName.TabIndex = 0
        Me.extBase.SetValueType(Me.txtOrganizationName, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'cboWICType
        '
        Me.cboWICType.AllowNull = False
        Me.cboWICType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.bsOrganizations, "WICUseCd", True))
        Me.cboWICType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWICType.FormattingEnabled = True
        Me.cboWICType.Location = New System.Drawing.Point(113, 74)
        Me.cboWICType.MyActiveList = Nothing
        Me.cboWICType.MyList = Nothing
        Me.cboWICType.Name = "cboWICType"
        Me.cboWICType.ReadOnly = False
        Me.cboWICType.Size = New System.Drawing.Size(234, 21)
        Me.cboWICType.TabIndex = 2
        Me.cboWICType.Type = TALMEBEX.Infrastructure.Control.AcceptedType.None
        '
        'cboOrganizationType
        '
        Me.cboOrganizationType.AllowNull = False
        Me.cboOrganizationType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.bsOrganizations, "OrganizationTypeCd", True))
        Me.cboOrganizationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOrganizationType.FormattingEnabled = True
        Me.cboOrganizationType.Location = New System.Drawing.Point(113, 46)
        Me.cboOrganizationType.MyActiveList = Nothing
        Me.cboOrganizationType.MyList = Nothing
        Me.cboOrganizationType.Name = "cboOrganizationType"
        Me.cboOrganizationType.ReadOnly = False
        Me.cboOrganizationType.Size = New System.Drawing.Size(234, 21)
        Me.cboOrganizationType.TabIndex = 1
        Me.cboOrganizationType.Type = TALMEBEX.Infrastructure.Control.AcceptedType.None
        '
        'lblUseByWic
        '
        Me.lblUseByWic.ForeColor = System.Drawing.Color.Black
        Me.lblUseByWic.Location = New System.Drawing.Point(21, 77)
        Me.lblUseByWic.Name = "lblUseByWic"
        Me.extBase.SetNeverResize(Me.lblUseByWic, False)
        Me.extBase.SetRequired(Me.lblUseByWic, False)
        Me.lblUseByWic.Size = New System.Drawing.Size(86, 13)
        Me.lblUseByWic.TabIndex = 3
        Me.lblUseByWic.Text = "Use By WIC"
        Me.lblUseByWic.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblUseByWic.UseMnemonic = False
        '
        'lblOrganizationType
        '
        Me.lblOrganizationType.ForeColor = System.Drawing.Color.Black
        Me.lblOrganizationType.Location = New System.Drawing.Point(6, 49)
        Me.lblOrganizationType.Name = "lblOrganizationType"
        Me.extBase.SetNeverResize(Me.lblOrganizationType, False)
        Me.extBase.SetRequired(Me.lblOrganizationType, False)
        Me.lblOrganizationType.Size = New System.Drawing.Size(101, 13)
        Me.lblOrganizationType.TabIndex = 2
        Me.lblOrganizationType.Text = "Organization Type"
        Me.lblOrganizationType.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblOrganizationType.UseMnemonic = False
        '
        'lblOrganizationsName
        '
        Me.lblOrganizationsName.ForeColor = System.Drawing.Color.Black
        Me.lblOrganizationsName.Location = New System.Drawing.Point(3, 22)
        Me.lblOrganizationsName.Name = "lblOrganizationsName"
        Me.extBase.SetNeverResize(Me.lblOrganizationsName, False)
        Me.extBase.SetRequired(Me.lblOrganizationsName, False)
        Me.lblOrganizationsName.Size = New System.Drawing.Size(104, 13)
        Me.lblOrganizationsName.TabIndex = 0
        Me.lblOrganizationsName.Text = "Organization Name"
        Me.lblOrganizationsName.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblOrganizationsName.UseMnemonic = False
        '
        'grpContactInformation
        '
        Me.grpContactInformation.Controls.Add(Me.txtPhoneExtn)
        Me.grpContactInformation.Controls.Add(Me.txtBusinessFaxNumber)
        Me.grpContactInformation.Controls.Add(Me.txtBusinessPhoneNumber)
        Me.grpContactInformation.Controls.Add(Me.txtEmail)
        Me.grpContactInformation.Controls.Add(Me.lblExtension)
        Me.grpContactInformation.Controls.Add(Me.lblEmail)
        Me.grpContactInformation.Controls.Add(Me.lblBusinessFaxNo)
        Me.grpContactInformation.Controls.Add(Me.lblBusinessPhoneNo)
        Me.grpContactInformation.Location = New System.Drawing.Point(418, 82)
        Me.grpContactInformation.Name = "grpContactInformation"
        Me.grpContactInformation.Size = New System.Drawing.Size(350, 101)
        Me.grpContactInformation.TabIndex = 4
        Me.grpContactInformation.TabStop = False
        Me.grpContactInformation.Text = "Contact Information"
        '
        'txtPhoneExtn
        '
        Me.extBase.SetCanBeNegative(Me.txtPhoneExtn, False)
        Me.txtPhoneExtn.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "BusinessPhoneExt", True))
        Me.extBase.SetIntegerLength(Me.txtPhoneExtn, CType(0, Byte))
        Me.txtPhoneExtn.Location = New System.Drawing.Point(280, 15)
        Me.txtPhoneExtn.MaxLength = 5
        Me.txtPhoneExtn.Name = "txtPhoneExtn"
        Me.txtPhoneExtn.Size = New System.Drawing.Size(61, 20)
        Me.txtPhoneExtn.TabIndex = 4
        Me.extBase.SetValueType(Me.txtPhoneExtn, TALMEBEX.Infrastructure.Control.AcceptedType.Int)
        '
        'txtBusinessFaxNumber
        '
        Me.txtBusinessFaxNumber.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "FaxNumber", True))
        Me.txtBusinessFaxNumber.Location = New System.Drawing.Point(132, 41)
        Me.txtBusinessFaxNumber.Mask = "(999) 000-0000"
        Me.txtBusinessFaxNumber.Name = "txtBusinessFaxNumber"
        Me.txtBusinessFaxNumber.Size = New System.Drawing.Size(100, 20)
        Me.txtBusinessFaxNumber.TabIndex = 5
        '
        'txtBusinessPhoneNumber
        '
        Me.txtBusinessPhoneNumber.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "PhoneNumber", True))
        Me.txtBusinessPhoneNumber.Location = New System.Drawing.Point(131, 14)
        Me.txtBusinessPhoneNumber.Mask = "(999) 000-0000"
        Me.txtBusinessPhoneNumber.Name = "txtBusinessPhoneNumber"
        Me.txtBusinessPhoneNumber.Size = New System.Drawing.Size(100, 20)
        Me.txtBusinessPhoneNumber.TabIndex = 3
        '
        'txtEmail
        '
        Me.extBase.SetCanBeNegative(Me.txtEmail, False)
        Me.txtEmail.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "EmailAddress", True))
        Me.extBase.SetIntegerLength(Me.txtEmail, CType(0, Byte))
        Me.txtEmail.Location = New System.Drawing.Point(131, 70)
        Me.txtEmail.MaxLength = 50
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(211, 20)
        Me.txtEmail.TabIndex = 6
        Me.extBase.SetValueType(Me.txtEmail, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'lblExtension
        '
        Me.lblExtension.AutoSize = True
        Me.lblExtension.Location = New System.Drawing.Point(248, 19)
        Me.lblExtension.Name = "lblExtension"
        Me.extBase.SetNeverResize(Me.lblExtension, False)
        Me.extBase.SetRequired(Me.lblExtension, False)
        Me.lblExtension.Size = New System.Drawing.Size(23, 13)
        Me.lblExtension.TabIndex = 3
        Me.lblExtension.Text = "Ext"
        Me.lblExtension.UseMnemonic = False
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(90, 74)
        Me.lblEmail.Name = "lblEmail"
        Me.extBase.SetNeverResize(Me.lblEmail, False)
        Me.extBase.SetRequired(Me.lblEmail, False)
        Me.lblEmail.Size = New System.Drawing.Size(35, 13)
        Me.lblEmail.TabIndex = 2
        Me.lblEmail.Text = "E-Mail"
        Me.lblEmail.UseMnemonic = False
        '
        'lblBusinessFaxNo
        '
        Me.lblBusinessFaxNo.AutoSize = True
        Me.lblBusinessFaxNo.Location = New System.Drawing.Point(18, 46)
        Me.lblBusinessFaxNo.Name = "lblBusinessFaxNo"
        Me.extBase.SetNeverResize(Me.lblBusinessFaxNo, False)
        Me.extBase.SetRequired(Me.lblBusinessFaxNo, False)
        Me.lblBusinessFaxNo.Size = New System.Drawing.Size(109, 13)
        Me.lblBusinessFaxNo.TabIndex = 1
        Me.lblBusinessFaxNo.Text = "Business Fax Number"
        Me.lblBusinessFaxNo.UseMnemonic = False
        '
        'lblBusinessPhoneNo
        '
        Me.lblBusinessPhoneNo.ForeColor = System.Drawing.Color.Black
        Me.lblBusinessPhoneNo.Location = New System.Drawing.Point(1, 19)
        Me.lblBusinessPhoneNo.Name = "lblBusinessPhoneNo"
        Me.extBase.SetNeverResize(Me.lblBusinessPhoneNo, False)
        Me.extBase.SetRequired(Me.lblBusinessPhoneNo, False)
        Me.lblBusinessPhoneNo.Size = New System.Drawing.Size(127, 13)
        Me.lblBusinessPhoneNo.TabIndex = 0
        Me.lblBusinessPhoneNo.Text = "Business Phone Number"
        Me.lblBusinessPhoneNo.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblBusinessPhoneNo.UseMnemonic = False
        '
        'grpAddress
        '
        Me.grpAddress.Controls.Add(Me.txtZipExtensions)
        Me.grpAddress.Controls.Add(Me.txtZip)
        Me.grpAddress.Controls.Add(Me.cboCounty)
        Me.grpAddress.Controls.Add(Me.cboState)
        Me.grpAddress.Controls.Add(Me.txtCity)
        Me.grpAddress.Controls.Add(Me.txtPOBox)
        Me.grpAddress.Controls.Add(Me.txtSuite)
        Me.grpAddress.Controls.Add(Me.txtAddressLineTwo)
        Me.grpAddress.Controls.Add(Me.txtAddressLineFirst)
        Me.grpAddress.Controls.Add(Me.txtAttentionName)
        Me.grpAddress.Controls.Add(Me.lblZipExtn)
        Me.grpAddress.Controls.Add(Me.lblCounty)
        Me.grpAddress.Controls.Add(Me.lblZip)
        Me.grpAddress.Controls.Add(Me.lblState)
        Me.grpAddress.Controls.Add(Me.lblCity)
        Me.grpAddress.Controls.Add(Me.lblPOBox)
        Me.grpAddress.Controls.Add(Me.lblSuite)
        Me.grpAddress.Controls.Add(Me.lblAddressLineTwo)
        Me.grpAddress.Controls.Add(Me.lblAddressLineOne)
        Me.grpAddress.Controls.Add(Me.lblAttentionName)
        Me.grpAddress.Location = New System.Drawing.Point(418, 189)
        Me.grpAddress.Name = "grpAddress"
        Me.grpAddress.Size = New System.Drawing.Size(350, 265)
        Me.grpAddress.TabIndex = 6
        Me.grpAddress.TabStop = False
        Me.grpAddress.Text = "Address"
        '
        'txtZipExtensions
        '
        Me.extBase.SetCanBeNegative(Me.txtZipExtensions, False)
        Me.txtZipExtensions.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "ZipPlus4", True))
        Me.extBase.SetIntegerLength(Me.txtZipExtensions, CType(0, Byte))
        Me.txtZipExtensions.Location = New System.Drawing.Point(281, 203)
        Me.txtZipExtensions.MaxLength = 4
        Me.txtZipExtensions.Name = "txtZipExtensions"
        Me.txtZipExtensions.Size = New System.Drawing.Size(61, 20)
        Me.txtZipExtensions.TabIndex = 15
        Me.extBase.SetValueType(Me.txtZipExtensions, TALMEBEX.Infrastructure.Control.AcceptedType.Int)
        '
        'txtZip
        '
        Me.extBase.SetCanBeNegative(Me.txtZip, False)
        Me.txtZip.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "ZipCode", True))
        Me.extBase.SetIntegerLength(Me.txtZip, CType(0, Byte))
        Me.txtZip.Location = New System.Drawing.Point(131, 204)
        Me.txtZip.MaxLength = 5
        Me.txtZip.Name = "txtZip"
        Me.txtZip.Size = New System.Drawing.Size(100, 20)
        Me.txtZip.TabIndex = 10
        Me.extBase.SetValueType(Me.txtZip, TALMEBEX.Infrastructure.Control.AcceptedType.Int)
        '
        'cboCounty
        '
        Me.cboCounty.AllowNull = False
        Me.cboCounty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCounty.FormattingEnabled = True
        Me.cboCounty.Location = New System.Drawing.Point(131, 230)
        Me.cboCounty.MyActiveList = Nothing
        Me.cboCounty.MyList = Nothing
        Me.cboCounty.Name = "cboCounty"
        Me.cboCounty.ReadOnly = False
        Me.cboCounty.Size = New System.Drawing.Size(211, 21)
        Me.cboCounty.TabIndex = 16
        Me.cboCounty.Type = TALMEBEX.Infrastructure.Control.AcceptedType.None
        '
        'cboState
        '
        Me.cboState.AllowNull = False
        Me.cboState.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.bsOrganizations, "State", True))
        Me.cboState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboState.FormattingEnabled = True
        Me.cboState.Location = New System.Drawing.Point(131, 175)
        Me.cboState.MyActiveList = Nothing
        Me.cboState.MyList = Nothing
        Me.cboState.Name = "cboState"
        Me.cboState.ReadOnly = False
        Me.cboState.Size = New System.Drawing.Size(211, 21)
        Me.cboState.TabIndex = 14
        Me.cboState.Type = TALMEBEX.Infrastructure.Control.AcceptedType.None
        '
        'txtCity
        '
        Me.extBase.SetCanBeNegative(Me.txtCity, False)
        Me.txtCity.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "City", True))
        Me.extBase.SetIntegerLength(Me.txtCity, CType(0, Byte))
        Me.txtCity.Location = New System.Drawing.Point(131, 148)
        Me.txtCity.MaxLength = 30
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(211, 20)
        Me.txtCity.TabIndex = 13
        Me.extBase.SetValueType(Me.txtCity, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'txtPOBox
        '
        Me.extBase.SetCanBeNegative(Me.txtPOBox, False)
        Me.txtPOBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "POBox", True))
        Me.extBase.SetIntegerLength(Me.txtPOBox, CType(0, Byte))
        Me.txtPOBox.Location = New System.Drawing.Point(131, 121)
        Me.txtPOBox.MaxLength = 10
        Me.txtPOBox.Name = "txtPOBox"
        Me.txtPOBox.Size = New System.Drawing.Size(100, 20)
        Me.txtPOBox.TabIndex = 12
        Me.extBase.SetValueType(Me.txtPOBox, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'txtSuite
        '
        Me.extBase.SetCanBeNegative(Me.txtSuite, False)
        Me.txtSuite.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "Suite", True))
        Me.extBase.SetIntegerLength(Me.txtSuite, CType(0, Byte))
        Me.txtSuite.Location = New System.Drawing.Point(131, 94)
        Me.txtSuite.MaxLength = 5
        Me.txtSuite.Name = "txtSuite"
        Me.txtSuite.Size = New System.Drawing.Size(100, 20)
        Me.txtSuite.TabIndex = 11
        Me.extBase.SetValueType(Me.txtSuite, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'txtAddressLineTwo
        '
        Me.extBase.SetCanBeNegative(Me.txtAddressLineTwo, False)
        Me.txtAddressLineTwo.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "StreetAddrLine2", True))
        Me.extBase.SetIntegerLength(Me.txtAddressLineTwo, CType(0, Byte))
        Me.txtAddressLineTwo.Location = New System.Drawing.Point(131, 67)
        Me.txtAddressLineTwo.MaxLength = 30
        Me.txtAddressLineTwo.Name = "txtAddressLineTwo"
        Me.txtAddressLineTwo.Size = New System.Drawing.Size(211, 20)
        Me.txtAddressLineTwo.TabIndex = 9
        Me.extBase.SetValueType(Me.txtAddressLineTwo, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'txtAddressLineFirst
        '
        Me.extBase.SetCanBeNegative(Me.txtAddressLineFirst, False)
        Me.txtAddressLineFirst.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "StreetAddrLine1", True))
        Me.extBase.SetIntegerLength(Me.txtAddressLineFirst, CType(0, Byte))
        Me.txtAddressLineFirst.Location = New System.Drawing.Point(131, 40)
        Me.txtAddressLineFirst.MaxLength = 30
        Me.txtAddressLineFirst.Name = "txtAddressLineFirst"
        Me.txtAddressLineFirst.Size = New System.Drawing.Size(211, 20)
        Me.txtAddressLineFirst.TabIndex = 8
        Me.extBase.SetValueType(Me.txtAddressLineFirst, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'txtAttentionName
        '
        Me.extBase.SetCanBeNegative(Me.txtAttentionName, False)
        Me.txtAttentionName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsOrganizations, "AttentionNm", True))
        Me.extBase.SetIntegerLength(Me.txtAttentionName, CType(0, Byte))
        Me.txtAttentionName.Location = New System.Drawing.Point(131, 13)
        Me.txtAttentionName.MaxLength = 40
        Me.txtAttentionName.Name = "txtAttentionName"
        Me.txtAttentionName.Size = New System.Drawing.Size(211, 20)
        Me.txtAttentionName.TabIndex = 7
        Me.extBase.SetValueType(Me.txtAttentionName, TALMEBEX.Infrastructure.Control.AcceptedType.None)
        '
        'lblZipExtn
        '
        Me.lblZipExtn.AutoSize = True
        Me.lblZipExtn.Location = New System.Drawing.Point(246, 206)
        Me.lblZipExtn.Name = "lblZipExtn"
        Me.extBase.SetNeverResize(Me.lblZipExtn, False)
        Me.extBase.SetRequired(Me.lblZipExtn, False)
        Me.lblZipExtn.Size = New System.Drawing.Size(29, 13)
        Me.lblZipExtn.TabIndex = 12
        Me.lblZipExtn.Text = "(+4)"
        Me.lblZipExtn.UseMnemonic = False
        '
        'lblCounty
        '
        Me.lblCounty.ForeColor = System.Drawing.Color.Black
        Me.lblCounty.Location = New System.Drawing.Point(80, 233)
        Me.lblCounty.Name = "lblCounty"
        Me.extBase.SetNeverResize(Me.lblCounty, False)
        Me.extBase.SetRequired(Me.lblCounty, False)
        Me.lblCounty.Size = New System.Drawing.Size(48, 13)
        Me.lblCounty.TabIndex = 11
        Me.lblCounty.Text = "County"
        Me.lblCounty.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblCounty.UseMnemonic = False
        '
        'lblZip
        '
        Me.lblZip.ForeColor = System.Drawing.Color.Black
        Me.lblZip.Location = New System.Drawing.Point(77, 205)
        Me.lblZip.Name = "lblZip"
        Me.extBase.SetNeverResize(Me.lblZip, False)
        Me.extBase.SetRequired(Me.lblZip, False)
        Me.lblZip.Size = New System.Drawing.Size(50, 13)
        Me.lblZip.TabIndex = 10
        Me.lblZip.Text = "ZIP"
        Me.lblZip.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblZip.UseMnemonic = False
        '
        'lblState
        '
        Me.lblState.ForeColor = System.Drawing.Color.Black
        Me.lblState.Location = New System.Drawing.Point(88, 178)
        Me.lblState.Name = "lblState"
        Me.extBase.SetNeverResize(Me.lblState, False)
        Me.extBase.SetRequired(Me.lblState, False)
        Me.lblState.Size = New System.Drawing.Size(39, 13)
        Me.lblState.TabIndex = 9
        Me.lblState.Text = "State"
        Me.lblState.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblState.UseMnemonic = False
        '
        'lblCity
        '
        Me.lblCity.ForeColor = System.Drawing.Color.Black
        Me.lblCity.Location = New System.Drawing.Point(95, 151)
        Me.lblCity.Name = "lblCity"
        Me.extBase.SetNeverResize(Me.lblCity, False)
        Me.extBase.SetRequired(Me.lblCity, False)
        Me.lblCity.Size = New System.Drawing.Size(32, 13)
        Me.lblCity.TabIndex = 8
        Me.lblCity.Text = "City"
        Me.lblCity.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblCity.UseMnemonic = False
        '
        'lblPOBox
        '
        Me.lblPOBox.ForeColor = System.Drawing.Color.Black
        Me.lblPOBox.Location = New System.Drawing.Point(74, 124)
        Me.lblPOBox.Name = "lblPOBox"
        Me.extBase.SetNeverResize(Me.lblPOBox, False)
        Me.extBase.SetRequired(Me.lblPOBox, False)
        Me.lblPOBox.Size = New System.Drawing.Size(53, 13)
        Me.lblPOBox.TabIndex = 7
        Me.lblPOBox.Text = "P.O.Box"
        Me.lblPOBox.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblPOBox.UseMnemonic = False
        '
        'lblSuite
        '
        Me.lblSuite.AutoSize = True
        Me.lblSuite.Location = New System.Drawing.Point(94, 97)
        Me.lblSuite.Name = "lblSuite"
        Me.extBase.SetNeverResize(Me.lblSuite, False)
        Me.extBase.SetRequired(Me.lblSuite, False)
        Me.lblSuite.Size = New System.Drawing.Size(31, 13)
        Me.lblSuite.TabIndex = 6
        Me.lblSuite.Text = "Suite"
        Me.lblSuite.UseMnemonic = False
        '
        'lblAddressLineTwo
        '
        Me.lblAddressLineTwo.AutoSize = True
        Me.lblAddressLineTwo.Location = New System.Drawing.Point(48, 69)
        Me.lblAddressLineTwo.Name = "lblAddressLineTwo"
        Me.extBase.SetNeverResize(Me.lblAddressLineTwo, False)
        Me.extBase.SetRequired(Me.lblAddressLineTwo, False)
        Me.lblAddressLineTwo.Size = New System.Drawing.Size(77, 13)
        Me.lblAddressLineTwo.TabIndex = 5
        Me.lblAddressLineTwo.Text = "Address Line 2"
        Me.lblAddressLineTwo.UseMnemonic = False
        '
        'lblAddressLineOne
        '
        Me.lblAddressLineOne.ForeColor = System.Drawing.Color.Black
        Me.lblAddressLineOne.Location = New System.Drawing.Point(42, 42)
        Me.lblAddressLineOne.Name = "lblAddressLineOne"
        Me.extBase.SetNeverResize(Me.lblAddressLineOne, False)
        Me.extBase.SetRequired(Me.lblAddressLineOne, False)
        Me.lblAddressLineOne.Size = New System.Drawing.Size(83, 13)
        Me.lblAddressLineOne.TabIndex = 4
        Me.lblAddressLineOne.Text = "Address Line 1"
        Me.lblAddressLineOne.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblAddressLineOne.UseMnemonic = False
        '
        'lblAttentionName
        '
        Me.lblAttentionName.AutoSize = True
        Me.lblAttentionName.Location = New System.Drawing.Point(43, 16)
        Me.lblAttentionName.Name = "lblAttentionName"
        Me.extBase.SetNeverResize(Me.lblAttentionName, False)
        Me.extBase.SetRequired(Me.lblAttentionName, False)
        Me.lblAttentionName.Size = New System.Drawing.Size(82, 13)
        Me.lblAttentionName.TabIndex = 3
        Me.lblAttentionName.Text = "Attention Name"
        Me.lblAttentionName.UseMnemonic = False
        '
        'grpClinicAssignment
        '
        Me.grpClinicAssignment.Controls.Add(Me.treOrganizationClinics)
        Me.grpClinicAssignment.Location = New System.Drawing.Point(47, 189)
        Me.grpClinicAssignment.Name = "grpClinicAssignment"
        Me.grpClinicAssignment.Size = New System.Drawing.Size(353, 265)
        Me.grpClinicAssignment.TabIndex = 17
        Me.grpClinicAssignment.TabStop = False
        Me.grpClinicAssignment.Text = "Clinic Assignment"
        '
        'treOrganizationClinics
        '
        Me.treOrganizationClinics.DataMember = ""
        Me.treOrganizationClinics.DataSource = Nothing
        Me.treOrganizationClinics.DisplayMember = ""
        Me.treOrganizationClinics.Location = New System.Drawing.Point(3, 16)
        Me.treOrganizationClinics.Name = "treOrganizationClinics"
        Me.treOrganizationClinics.ReadOnly = False
        Me.treOrganizationClinics.Size = New System.Drawing.Size(344, 243)
        Me.treOrganizationClinics.TabIndex = 17
        Me.treOrganizationClinics.ValueMember = ""
        '
        'chkDeactivate
        '
        Me.chkDeactivate.AutoSize = True
        Me.chkDeactivate.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsOrganizations, "Deactivate", True))
        Me.chkDeactivate.Location = New System.Drawing.Point(667, 57)
        Me.chkDeactivate.Name = "chkDeactivate"
        Me.chkDeactivate.Size = New System.Drawing.Size(78, 17)
        Me.chkDeactivate.TabIndex = 19
        Me.chkDeactivate.Text = "Deactivate"
        Me.chkDeactivate.UseVisualStyleBackColor = True
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'chkShowAll
        '
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Location = New System.Drawing.Point(53, 57)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(66, 17)
        Me.chkShowAll.TabIndex = 403
        Me.chkShowAll.Text = "Show All"
        Me.chkShowAll.UseVisualStyleBackColor = True
        '
        'bsOrganizations
        '
        Me.bsOrganizations.AllowNew = False
        Me.bsOrganizations.DataMember = "cOrganizationList"
        Me.bsOrganizations.DataSource = GetType(TALMEBEX.Organizations.Interface.BusinessEntities.cOrganizationDatasetEntity)
        '
        'Organizations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.chkDeactivate)
        Me.Controls.Add(Me.grpAddress)
        Me.Controls.Add(Me.grpClinicAssignment)
        Me.Controls.Add(Me.grpContactInformation)
        Me.Controls.Add(Me.grpOrganizationDesignation)
        Me.HeaderText = "Organizations"
        Me.hpHelp.SetHelpKeyword(Me, "/System_Administration_Panels/Clinic_Services_Panels/Organizations_Panel.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "Organizations"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Controls.SetChildIndex(Me.grpOrganizationDesignation, 0)
        Me.Controls.SetChildIndex(Me.grpContactInformation, 0)
        Me.Controls.SetChildIndex(Me.grpClinicAssignment, 0)
        Me.Controls.SetChildIndex(Me.grpAddress, 0)
        Me.Controls.SetChildIndex(Me.chkDeactivate, 0)
        Me.Controls.SetChildIndex(Me.baseNavigatorUserControl, 0)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.chkShowAll, 0)
        Me.grpOrganizationDesignation.ResumeLayout(False)
        Me.grpOrganizationDesignation.PerformLayout()
        Me.grpContactInformation.ResumeLayout(False)
        Me.grpContactInformation.PerformLayout()
        Me.grpAddress.ResumeLayout(False)
        Me.grpAddress.PerformLayout()
        Me.grpClinicAssignment.ResumeLayout(False)
        CType(Me.bsOrganizations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpOrganizationDesignation As System.Windows.Forms.GroupBox
    Friend WithEvents grpContactInformation As System.Windows.Forms.GroupBox
    Friend WithEvents grpAddress As System.Windows.Forms.GroupBox
    Friend WithEvents grpClinicAssignment As System.Windows.Forms.GroupBox
    Friend WithEvents lblOrganizationsName As System.Windows.Forms.Label
    Friend WithEvents lblUseByWic As System.Windows.Forms.Label
    Friend WithEvents lblOrganizationType As System.Windows.Forms.Label
    Friend WithEvents cboWICType As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents cboOrganizationType As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblExtension As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblBusinessFaxNo As System.Windows.Forms.Label
    Friend WithEvents lblBusinessPhoneNo As System.Windows.Forms.Label
    Friend WithEvents lblCity As System.Windows.Forms.Label
    Friend WithEvents lblPOBox As System.Windows.Forms.Label
    Friend WithEvents lblSuite As System.Windows.Forms.Label
    Friend WithEvents lblAddressLineTwo As System.Windows.Forms.Label
    Friend WithEvents lblAttentionName As System.Windows.Forms.Label
    Friend WithEvents lblZipExtn As System.Windows.Forms.Label
    Friend WithEvents lblCounty As System.Windows.Forms.Label
    Friend WithEvents lblZip As System.Windows.Forms.Label
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtAddressLineFirst As System.Windows.Forms.TextBox
    Friend WithEvents txtAttentionName As System.Windows.Forms.TextBox
    Friend WithEvents cboCounty As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents cboState As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents txtPOBox As System.Windows.Forms.TextBox
    Friend WithEvents txtSuite As System.Windows.Forms.TextBox
    Friend WithEvents txtAddressLineTwo As System.Windows.Forms.TextBox
    Friend WithEvents txtZip As System.Windows.Forms.TextBox
    Friend WithEvents txtZipExtensions As System.Windows.Forms.TextBox
    Friend WithEvents chkDeactivate As System.Windows.Forms.CheckBox
    Friend WithEvents txtBusinessFaxNumber As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtBusinessPhoneNumber As System.Windows.Forms.MaskedTextBox
    Friend WithEvents bsOrganizations As System.Windows.Forms.BindingSource
    Friend WithEvents treOrganizationClinics As TALMEBEX.Infrastructure.Control.WICTreeView
    Friend WithEvents txtPhoneExtn As System.Windows.Forms.TextBox
    Friend WithEvents lblAddressLineOne As System.Windows.Forms.Label
    Friend WithEvents extBase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents txtOrganizationName As System.Windows.Forms.TextBox
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox

End Class
