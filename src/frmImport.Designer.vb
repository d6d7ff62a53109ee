<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImport))
        Me.lblFolderName = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optCopy = New System.Windows.Forms.RadioButton()
        Me.optMove = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnLookupAuthor = New System.Windows.Forms.Button()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.imgSubClass = New System.Windows.Forms.PictureBox()
        Me.lblSubClass = New System.Windows.Forms.Label()
        Me.btnLookupSubClass = New System.Windows.Forms.Button()
        Me.txtSubClass = New System.Windows.Forms.TextBox()
        Me.btnLookupClass = New System.Windows.Forms.Button()
        Me.txtClass = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnDir = New System.Windows.Forms.Button()
        Me.txtImportDir = New System.Windows.Forms.TextBox()
        Me.btnAdvanced = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblConvertEML = New System.Windows.Forms.Label()
        Me.chkConvertEML = New System.Windows.Forms.CheckBox()
        Me.btnAmendAppMapping = New System.Windows.Forms.Button()
        Me.chkEmailMetadata = New System.Windows.Forms.CheckBox()
        Me.chkEmptyFolders = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblTotalFailedFileCount = New System.Windows.Forms.Label()
        Me.lblTotalFileCount = New System.Windows.Forms.Label()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkSkip = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.imgSubClass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFolderName
        '
        Me.lblFolderName.ForeColor = System.Drawing.Color.Blue
        Me.lblFolderName.Location = New System.Drawing.Point(6, 6)
        Me.lblFolderName.Name = "lblFolderName"
        Me.lblFolderName.Size = New System.Drawing.Size(426, 45)
        Me.lblFolderName.TabIndex = 0
        Me.lblFolderName.Text = "Label1"
        Me.lblFolderName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optCopy)
        Me.GroupBox1.Controls.Add(Me.optMove)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.btnLookupAuthor)
        Me.GroupBox1.Controls.Add(Me.txtAuthor)
        Me.GroupBox1.Controls.Add(Me.imgSubClass)
        Me.GroupBox1.Controls.Add(Me.lblSubClass)
        Me.GroupBox1.Controls.Add(Me.btnLookupSubClass)
        Me.GroupBox1.Controls.Add(Me.txtSubClass)
        Me.GroupBox1.Controls.Add(Me.btnLookupClass)
        Me.GroupBox1.Controls.Add(Me.txtClass)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.btnDir)
        Me.GroupBox1.Controls.Add(Me.txtImportDir)
        Me.GroupBox1.Controls.Add(Me.btnAdvanced)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 67)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(426, 179)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Import Options"
        '
        'optCopy
        '
        Me.optCopy.AutoSize = True
        Me.optCopy.Location = New System.Drawing.Point(268, 148)
        Me.optCopy.Name = "optCopy"
        Me.optCopy.Size = New System.Drawing.Size(49, 17)
        Me.optCopy.TabIndex = 15
        Me.optCopy.TabStop = True
        Me.optCopy.Text = "Copy"
        Me.optCopy.UseVisualStyleBackColor = True
        '
        'optMove
        '
        Me.optMove.AutoSize = True
        Me.optMove.Location = New System.Drawing.Point(179, 148)
        Me.optMove.Name = "optMove"
        Me.optMove.Size = New System.Drawing.Size(52, 17)
        Me.optMove.TabIndex = 14
        Me.optMove.TabStop = True
        Me.optMove.Text = "Move"
        Me.optMove.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(84, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Defaul Author"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnLookupAuthor
        '
        Me.btnLookupAuthor.Location = New System.Drawing.Point(388, 121)
        Me.btnLookupAuthor.Name = "btnLookupAuthor"
        Me.btnLookupAuthor.Size = New System.Drawing.Size(25, 21)
        Me.btnLookupAuthor.TabIndex = 12
        Me.btnLookupAuthor.Text = "..."
        Me.btnLookupAuthor.UseVisualStyleBackColor = True
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(179, 122)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(201, 20)
        Me.txtAuthor.TabIndex = 11
        '
        'imgSubClass
        '
        Me.imgSubClass.Image = CType(resources.GetObject("imgSubClass.Image"), System.Drawing.Image)
        Me.imgSubClass.Location = New System.Drawing.Point(162, 99)
        Me.imgSubClass.Name = "imgSubClass"
        Me.imgSubClass.Size = New System.Drawing.Size(16, 16)
        Me.imgSubClass.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgSubClass.TabIndex = 10
        Me.imgSubClass.TabStop = False
        '
        'lblSubClass
        '
        Me.lblSubClass.AutoSize = True
        Me.lblSubClass.Location = New System.Drawing.Point(65, 99)
        Me.lblSubClass.Name = "lblSubClass"
        Me.lblSubClass.Size = New System.Drawing.Size(91, 13)
        Me.lblSubClass.TabIndex = 9
        Me.lblSubClass.Text = "Default Sub Class"
        Me.lblSubClass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnLookupSubClass
        '
        Me.btnLookupSubClass.Location = New System.Drawing.Point(388, 96)
        Me.btnLookupSubClass.Name = "btnLookupSubClass"
        Me.btnLookupSubClass.Size = New System.Drawing.Size(25, 19)
        Me.btnLookupSubClass.TabIndex = 8
        Me.btnLookupSubClass.Text = "..."
        Me.btnLookupSubClass.UseVisualStyleBackColor = True
        '
        'txtSubClass
        '
        Me.txtSubClass.Location = New System.Drawing.Point(180, 96)
        Me.txtSubClass.Name = "txtSubClass"
        Me.txtSubClass.Size = New System.Drawing.Size(199, 20)
        Me.txtSubClass.TabIndex = 7
        '
        'btnLookupClass
        '
        Me.btnLookupClass.Location = New System.Drawing.Point(388, 69)
        Me.btnLookupClass.Name = "btnLookupClass"
        Me.btnLookupClass.Size = New System.Drawing.Size(26, 19)
        Me.btnLookupClass.TabIndex = 6
        Me.btnLookupClass.Text = "..."
        Me.btnLookupClass.UseVisualStyleBackColor = True
        '
        'txtClass
        '
        Me.txtClass.Location = New System.Drawing.Point(179, 69)
        Me.txtClass.Name = "txtClass"
        Me.txtClass.Size = New System.Drawing.Size(200, 20)
        Me.txtClass.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Default Document Class"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnDir
        '
        Me.btnDir.Location = New System.Drawing.Point(388, 43)
        Me.btnDir.Name = "btnDir"
        Me.btnDir.Size = New System.Drawing.Size(27, 20)
        Me.btnDir.TabIndex = 3
        Me.btnDir.Text = "..."
        Me.btnDir.UseVisualStyleBackColor = True
        '
        'txtImportDir
        '
        Me.txtImportDir.Location = New System.Drawing.Point(7, 43)
        Me.txtImportDir.Name = "txtImportDir"
        Me.txtImportDir.Size = New System.Drawing.Size(373, 20)
        Me.txtImportDir.TabIndex = 2
        '
        'btnAdvanced
        '
        Me.btnAdvanced.Location = New System.Drawing.Point(288, 16)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Size = New System.Drawing.Size(128, 22)
        Me.btnAdvanced.TabIndex = 1
        Me.btnAdvanced.Text = "Advanced"
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select folder to be imported"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkSkip)
        Me.GroupBox2.Controls.Add(Me.lblConvertEML)
        Me.GroupBox2.Controls.Add(Me.chkConvertEML)
        Me.GroupBox2.Controls.Add(Me.btnAmendAppMapping)
        Me.GroupBox2.Controls.Add(Me.chkEmailMetadata)
        Me.GroupBox2.Controls.Add(Me.chkEmptyFolders)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 252)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(426, 111)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Options"
        '
        'lblConvertEML
        '
        Me.lblConvertEML.AutoSize = True
        Me.lblConvertEML.ForeColor = System.Drawing.Color.Maroon
        Me.lblConvertEML.Location = New System.Drawing.Point(202, 66)
        Me.lblConvertEML.Name = "lblConvertEML"
        Me.lblConvertEML.Size = New System.Drawing.Size(211, 13)
        Me.lblConvertEML.TabIndex = 4
        Me.lblConvertEML.Text = "Make sure EML is added to Application List"
        Me.lblConvertEML.Visible = False
        '
        'chkConvertEML
        '
        Me.chkConvertEML.AutoSize = True
        Me.chkConvertEML.Location = New System.Drawing.Point(16, 66)
        Me.chkConvertEML.Name = "chkConvertEML"
        Me.chkConvertEML.Size = New System.Drawing.Size(127, 17)
        Me.chkConvertEML.TabIndex = 2
        Me.chkConvertEML.Text = "Convert EML to MSG"
        Me.chkConvertEML.UseVisualStyleBackColor = True
        '
        'btnAmendAppMapping
        '
        Me.btnAmendAppMapping.Location = New System.Drawing.Point(285, 16)
        Me.btnAmendAppMapping.Name = "btnAmendAppMapping"
        Me.btnAmendAppMapping.Size = New System.Drawing.Size(130, 30)
        Me.btnAmendAppMapping.TabIndex = 2
        Me.btnAmendAppMapping.Text = "Amend Application List"
        Me.btnAmendAppMapping.UseVisualStyleBackColor = True
        '
        'chkEmailMetadata
        '
        Me.chkEmailMetadata.AutoSize = True
        Me.chkEmailMetadata.Location = New System.Drawing.Point(16, 43)
        Me.chkEmailMetadata.Name = "chkEmailMetadata"
        Me.chkEmailMetadata.Size = New System.Drawing.Size(209, 17)
        Me.chkEmailMetadata.TabIndex = 1
        Me.chkEmailMetadata.Text = "Extract email metadata (MSG files only)"
        Me.chkEmailMetadata.UseVisualStyleBackColor = True
        '
        'chkEmptyFolders
        '
        Me.chkEmptyFolders.AutoSize = True
        Me.chkEmptyFolders.Location = New System.Drawing.Point(16, 20)
        Me.chkEmptyFolders.Name = "chkEmptyFolders"
        Me.chkEmptyFolders.Size = New System.Drawing.Size(126, 17)
        Me.chkEmptyFolders.TabIndex = 0
        Me.chkEmptyFolders.Text = "Create Empty Folders"
        Me.chkEmptyFolders.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblTotalFailedFileCount)
        Me.GroupBox3.Controls.Add(Me.lblTotalFileCount)
        Me.GroupBox3.Controls.Add(Me.lblProgress)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 364)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(427, 86)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        '
        'lblTotalFailedFileCount
        '
        Me.lblTotalFailedFileCount.Location = New System.Drawing.Point(232, 63)
        Me.lblTotalFailedFileCount.Name = "lblTotalFailedFileCount"
        Me.lblTotalFailedFileCount.Size = New System.Drawing.Size(189, 20)
        Me.lblTotalFailedFileCount.TabIndex = 2
        '
        'lblTotalFileCount
        '
        Me.lblTotalFileCount.Location = New System.Drawing.Point(4, 64)
        Me.lblTotalFileCount.Name = "lblTotalFileCount"
        Me.lblTotalFileCount.Size = New System.Drawing.Size(196, 19)
        Me.lblTotalFileCount.TabIndex = 1
        '
        'lblProgress
        '
        Me.lblProgress.Location = New System.Drawing.Point(5, 16)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(410, 39)
        Me.lblProgress.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(259, 457)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(84, 25)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(355, 458)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(7, 451)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "www.tornefen.example"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.ForeColor = System.Drawing.Color.Maroon
        Me.lblVersion.Location = New System.Drawing.Point(7, 470)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(39, 13)
        Me.lblVersion.TabIndex = 7
        Me.lblVersion.Text = "Label6"
        '
        'chkSkip
        '
        Me.chkSkip.AutoSize = True
        Me.chkSkip.Location = New System.Drawing.Point(16, 90)
        Me.chkSkip.Name = "chkSkip"
        Me.chkSkip.Size = New System.Drawing.Size(148, 17)
        Me.chkSkip.TabIndex = 3
        Me.chkSkip.Text = "Skip files already imported"
        Me.chkSkip.UseVisualStyleBackColor = True
        '
        'frmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 490)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblFolderName)
        Me.Name = "frmImport"
        Me.Text = "Import Folders and Documents"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.imgSubClass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFolderName As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents imgSubClass As PictureBox
    Friend WithEvents lblSubClass As Label
    Friend WithEvents btnLookupSubClass As Button
    Friend WithEvents txtSubClass As TextBox
    Friend WithEvents btnLookupClass As Button
    Friend WithEvents txtClass As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btnDir As Button
    Friend WithEvents txtImportDir As TextBox
    Friend WithEvents optCopy As RadioButton
    Friend WithEvents optMove As RadioButton
    Friend WithEvents Label4 As Label
    Friend WithEvents btnLookupAuthor As Button
    Friend WithEvents txtAuthor As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkEmptyFolders As CheckBox
    Friend WithEvents btnAmendAppMapping As Button
    Friend WithEvents chkEmailMetadata As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents lblTotalFailedFileCount As Label
    Friend WithEvents lblTotalFileCount As Label
    Friend WithEvents lblProgress As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents lblConvertEML As Label
    Friend WithEvents chkConvertEML As CheckBox
    Friend WithEvents chkSkip As CheckBox
End Class
