<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lsvOutput = New System.Windows.Forms.ListView
        Me.Status = New System.Windows.Forms.ColumnHeader
        Me.Manitouserialno = New System.Windows.Forms.ColumnHeader
        Me.Manitoucontid = New System.Windows.Forms.ColumnHeader
        Me.Manitouinstid = New System.Windows.Forms.ColumnHeader
        Me.Fullname = New System.Windows.Forms.ColumnHeader
        Me.Manitoucommstate = New System.Windows.Forms.ColumnHeader
        Me.Manitoucommdate = New System.Windows.Forms.ColumnHeader
        Me.Manitoudecomdate = New System.Windows.Forms.ColumnHeader
        Me.Manitouclasscode = New System.Windows.Forms.ColumnHeader
        Me.SedonaOfficeSiteLink = New System.Windows.Forms.ColumnHeader
        Me.SedonaOfficeSystemLink = New System.Windows.Forms.ColumnHeader
        Me.SedonaOfficeAlarmAccount = New System.Windows.Forms.ColumnHeader
        Me.SedonaOfficeCustomerNumber = New System.Windows.Forms.ColumnHeader
        Me.SedonaOfficeSiteName = New System.Windows.Forms.ColumnHeader
        Me.SedonaOfficeCustomerStatus = New System.Windows.Forms.ColumnHeader
        Me.SedonaOfficeCustomerSince = New System.Windows.Forms.ColumnHeader
        Me.SedonaOfficeCustomerType = New System.Windows.Forms.ColumnHeader
        Me.cmdExport = New System.Windows.Forms.Button
        Me.cmdExit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lsvOutput
        '
        Me.lsvOutput.AutoArrange = False
        Me.lsvOutput.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Status, Me.Manitouserialno, Me.Manitoucontid, Me.Manitouinstid, Me.Fullname, Me.Manitoucommstate, Me.Manitoucommdate, Me.Manitoudecomdate, Me.Manitouclasscode, Me.SedonaOfficeSiteLink, Me.SedonaOfficeSystemLink, Me.SedonaOfficeAlarmAccount, Me.SedonaOfficeCustomerNumber, Me.SedonaOfficeSiteName, Me.SedonaOfficeCustomerStatus, Me.SedonaOfficeCustomerSince, Me.SedonaOfficeCustomerType})
        Me.lsvOutput.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvOutput.LabelWrap = False
        Me.lsvOutput.Location = New System.Drawing.Point(12, 12)
        Me.lsvOutput.Name = "lsvOutput"
        Me.lsvOutput.ShowGroups = False
        Me.lsvOutput.Size = New System.Drawing.Size(1091, 566)
        Me.lsvOutput.TabIndex = 0
        Me.lsvOutput.UseCompatibleStateImageBehavior = False
        Me.lsvOutput.View = System.Windows.Forms.View.Details
        '
        'Status
        '
        Me.Status.Text = "Status"
        '
        'Manitouserialno
        '
        Me.Manitouserialno.Text = "Manitou serialno"
        Me.Manitouserialno.Width = 96
        '
        'Manitoucontid
        '
        Me.Manitoucontid.Text = "Manitou contid"
        Me.Manitoucontid.Width = 88
        '
        'Manitouinstid
        '
        Me.Manitouinstid.Text = "Manitou instid"
        Me.Manitouinstid.Width = 86
        '
        'Fullname
        '
        Me.Fullname.Text = "Fullname"
        Me.Fullname.Width = 84
        '
        'Manitoucommstate
        '
        Me.Manitoucommstate.Text = "Manitou commstate"
        Me.Manitoucommstate.Width = 115
        '
        'Manitoucommdate
        '
        Me.Manitoucommdate.Text = "Manitou commdate"
        Me.Manitoucommdate.Width = 111
        '
        'Manitoudecomdate
        '
        Me.Manitoudecomdate.Text = "Manitou decomdate"
        Me.Manitoudecomdate.Width = 109
        '
        'Manitouclasscode
        '
        Me.Manitouclasscode.Text = "Manitou classcode"
        Me.Manitouclasscode.Width = 117
        '
        'SedonaOfficeSiteLink
        '
        Me.SedonaOfficeSiteLink.Text = "SedonaOffice Site Link"
        Me.SedonaOfficeSiteLink.Width = 128
        '
        'SedonaOfficeSystemLink
        '
        Me.SedonaOfficeSystemLink.Text = "SedonaOffice System Link"
        '
        'SedonaOfficeAlarmAccount
        '
        Me.SedonaOfficeAlarmAccount.Text = "SedonaOffice Alarm Account"
        '
        'SedonaOfficeCustomerNumber
        '
        Me.SedonaOfficeCustomerNumber.Text = "SedonaOffice Customer Number"
        '
        'SedonaOfficeSiteName
        '
        Me.SedonaOfficeSiteName.Text = "SedonaOffice Site Name"
        '
        'SedonaOfficeCustomerStatus
        '
        Me.SedonaOfficeCustomerStatus.Text = "SedonaOffice Customer Status"
        '
        'SedonaOfficeCustomerSince
        '
        Me.SedonaOfficeCustomerSince.Text = "SedonaOffice Customer Since"
        '
        'SedonaOfficeCustomerType
        '
        Me.SedonaOfficeCustomerType.Text = "SedonaOffice Customer Type"
        '
        'cmdExport
        '
        Me.cmdExport.Location = New System.Drawing.Point(902, 590)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(85, 28)
        Me.cmdExport.TabIndex = 1
        Me.cmdExport.Text = "&Export"
        Me.cmdExport.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(1006, 591)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(79, 26)
        Me.cmdExit.TabIndex = 2
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1110, 630)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdExport)
        Me.Controls.Add(Me.lsvOutput)
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SedonaOffice Manitou linking verification"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lsvOutput As System.Windows.Forms.ListView
    Friend WithEvents Status As System.Windows.Forms.ColumnHeader
    Friend WithEvents Manitouserialno As System.Windows.Forms.ColumnHeader
    Friend WithEvents Manitoucontid As System.Windows.Forms.ColumnHeader
    Friend WithEvents Manitouinstid As System.Windows.Forms.ColumnHeader
    Friend WithEvents Fullname As System.Windows.Forms.ColumnHeader
    Friend WithEvents Manitoucommstate As System.Windows.Forms.ColumnHeader
    Friend WithEvents Manitoucommdate As System.Windows.Forms.ColumnHeader
    Friend WithEvents Manitoudecomdate As System.Windows.Forms.ColumnHeader
    Friend WithEvents Manitouclasscode As System.Windows.Forms.ColumnHeader
    Friend WithEvents SedonaOfficeSiteLink As System.Windows.Forms.ColumnHeader
    Friend WithEvents SedonaOfficeSystemLink As System.Windows.Forms.ColumnHeader
    Friend WithEvents SedonaOfficeAlarmAccount As System.Windows.Forms.ColumnHeader
    Friend WithEvents SedonaOfficeCustomerNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents SedonaOfficeSiteName As System.Windows.Forms.ColumnHeader
    Friend WithEvents SedonaOfficeCustomerStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents SedonaOfficeCustomerSince As System.Windows.Forms.ColumnHeader
    Friend WithEvents SedonaOfficeCustomerType As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
End Class
