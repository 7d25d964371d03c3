<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ZenmeRel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblBaseUrl = New System.Windows.Forms.Label()
        Me.txtBaseUrl = New System.Windows.Forms.TextBox()
        Me.lblBlogAccount = New System.Windows.Forms.Label()
        Me.txtBlogAccount = New System.Windows.Forms.TextBox()
        Me.lblMonth = New System.Windows.Forms.Label()
        Me.dtpFromMonth = New System.Windows.Forms.DateTimePicker()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.dtpToMonth = New System.Windows.Forms.DateTimePicker()
        Me.lblDownloadDir = New System.Windows.Forms.Label()
        Me.txtDownloadDir = New System.Windows.Forms.TextBox()
        Me.lblEncode = New System.Windows.Forms.Label()
        Me.txtEncode = New System.Windows.Forms.TextBox()
        Me.chkTest = New System.Windows.Forms.CheckBox()
        Me.btnExecute = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblBaseUrl
        '
        Me.lblBaseUrl.AutoSize = True
        Me.lblBaseUrl.Location = New System.Drawing.Point(12, 15)
        Me.lblBaseUrl.Name = "lblBaseUrl"
        Me.lblBaseUrl.Text = "Base URL"
        '
        'txtBaseUrl
        '
        Me.txtBaseUrl.Location = New System.Drawing.Point(130, 12)
        Me.txtBaseUrl.Name = "txtBaseUrl"
        Me.txtBaseUrl.Size = New System.Drawing.Size(340, 20)
        Me.txtBaseUrl.TabIndex = 0
        Me.txtBaseUrl.Text = "http://ameblo.jp/"
        '
        'lblBlogAccount
        '
        Me.lblBlogAccount.AutoSize = True
        Me.lblBlogAccount.Location = New System.Drawing.Point(12, 41)
        Me.lblBlogAccount.Name = "lblBlogAccount"
        Me.lblBlogAccount.Text = "Blog account"
        '
        'txtBlogAccount
        '
        Me.txtBlogAccount.Location = New System.Drawing.Point(130, 38)
        Me.txtBlogAccount.Name = "txtBlogAccount"
        Me.txtBlogAccount.Size = New System.Drawing.Size(200, 20)
        Me.txtBlogAccount.TabIndex = 1
        '
        'lblMonth
        '
        Me.lblMonth.AutoSize = True
        Me.lblMonth.Location = New System.Drawing.Point(12, 67)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Text = "Months"
        '
        'dtpFromMonth
        '
        Me.dtpFromMonth.CustomFormat = "yyyy/MM"
        Me.dtpFromMonth.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFromMonth.Location = New System.Drawing.Point(130, 64)
        Me.dtpFromMonth.Name = "dtpFromMonth"
        Me.dtpFromMonth.Size = New System.Drawing.Size(100, 20)
        Me.dtpFromMonth.TabIndex = 2
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(240, 67)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Text = "-"
        '
        'dtpToMonth
        '
        Me.dtpToMonth.CustomFormat = "yyyy/MM"
        Me.dtpToMonth.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpToMonth.Location = New System.Drawing.Point(260, 64)
        Me.dtpToMonth.Name = "dtpToMonth"
        Me.dtpToMonth.Size = New System.Drawing.Size(100, 20)
        Me.dtpToMonth.TabIndex = 3
        '
        'lblDownloadDir
        '
        Me.lblDownloadDir.AutoSize = True
        Me.lblDownloadDir.Location = New System.Drawing.Point(12, 93)
        Me.lblDownloadDir.Name = "lblDownloadDir"
        Me.lblDownloadDir.Text = "Download folder"
        '
        'txtDownloadDir
        '
        Me.txtDownloadDir.Location = New System.Drawing.Point(130, 90)
        Me.txtDownloadDir.Name = "txtDownloadDir"
        Me.txtDownloadDir.Size = New System.Drawing.Size(340, 20)
        Me.txtDownloadDir.TabIndex = 4
        '
        'lblEncode
        '
        Me.lblEncode.AutoSize = True
        Me.lblEncode.Location = New System.Drawing.Point(12, 119)
        Me.lblEncode.Name = "lblEncode"
        Me.lblEncode.Text = "Encoding"
        '
        'txtEncode
        '
        Me.txtEncode.Location = New System.Drawing.Point(130, 116)
        Me.txtEncode.Name = "txtEncode"
        Me.txtEncode.Size = New System.Drawing.Size(100, 20)
        Me.txtEncode.TabIndex = 5
        Me.txtEncode.Text = "utf-8"
        '
        'chkTest
        '
        Me.chkTest.AutoSize = True
        Me.chkTest.Location = New System.Drawing.Point(130, 142)
        Me.chkTest.Name = "chkTest"
        Me.chkTest.TabIndex = 6
        Me.chkTest.Text = "test run (5 entries)"
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(314, 140)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Size = New System.Drawing.Size(75, 23)
        Me.btnExecute.TabIndex = 7
        Me.btnExecute.Text = "Execute"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(395, 140)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(12, 172)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMessage.Size = New System.Drawing.Size(458, 250)
        Me.txtMessage.TabIndex = 9
        Me.txtMessage.WordWrap = False
        '
        'ZenmeRel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 434)
        Me.Controls.Add(Me.lblBaseUrl)
        Me.Controls.Add(Me.txtBaseUrl)
        Me.Controls.Add(Me.lblBlogAccount)
        Me.Controls.Add(Me.txtBlogAccount)
        Me.Controls.Add(Me.lblMonth)
        Me.Controls.Add(Me.dtpFromMonth)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.dtpToMonth)
        Me.Controls.Add(Me.lblDownloadDir)
        Me.Controls.Add(Me.txtDownloadDir)
        Me.Controls.Add(Me.lblEncode)
        Me.Controls.Add(Me.txtEncode)
        Me.Controls.Add(Me.chkTest)
        Me.Controls.Add(Me.btnExecute)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtMessage)
        Me.Name = "ZenmeRel"
        Me.Text = "ZenmeRel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblBaseUrl As System.Windows.Forms.Label
    Friend WithEvents txtBaseUrl As System.Windows.Forms.TextBox
    Friend WithEvents lblBlogAccount As System.Windows.Forms.Label
    Friend WithEvents txtBlogAccount As System.Windows.Forms.TextBox
    Friend WithEvents lblMonth As System.Windows.Forms.Label
    Friend WithEvents dtpFromMonth As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents dtpToMonth As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDownloadDir As System.Windows.Forms.Label
    Friend WithEvents txtDownloadDir As System.Windows.Forms.TextBox
    Friend WithEvents lblEncode As System.Windows.Forms.Label
    Friend WithEvents txtEncode As System.Windows.Forms.TextBox
    Friend WithEvents chkTest As System.Windows.Forms.CheckBox
    Friend WithEvents btnExecute As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox

End Class
